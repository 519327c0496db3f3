<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportedPurlinSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblPurlinDistanceFrom As System.Windows.Forms.Label
    Friend WithEvents cboPurlinDistanceFrom As System.Windows.Forms.ComboBox
    Friend WithEvents lblSystemType As System.Windows.Forms.Label
    Friend WithEvents cboSystemType As System.Windows.Forms.ComboBox
    Friend WithEvents chkOverrideImportedSections As System.Windows.Forms.CheckBox
    Friend WithEvents lblSectionDepth As System.Windows.Forms.Label
    Friend WithEvents cboSectionDepth As System.Windows.Forms.ComboBox
    Friend WithEvents chkRestrictSectionSelection As System.Windows.Forms.CheckBox
    Friend WithEvents chkOverrideImportedLayout As System.Windows.Forms.CheckBox
    Friend WithEvents txtDeflectionLimit_Downward As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblDeflectionLimit_Downward As System.Windows.Forms.Label
    Friend WithEvents txtDeflectionLimit_Upward As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblDeflectionLimit_Upward As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblPurlinDistanceFrom = New System.Windows.Forms.Label()
        Me.cboPurlinDistanceFrom = New System.Windows.Forms.ComboBox()
        Me.lblSystemType = New System.Windows.Forms.Label()
        Me.cboSystemType = New System.Windows.Forms.ComboBox()
        Me.chkOverrideImportedSections = New System.Windows.Forms.CheckBox()
        Me.txtDeflectionLimit_Downward = New Evriria.Windows.Forms.NumericTextBox()
        Me.lblDeflectionLimit_Downward = New System.Windows.Forms.Label()
        Me.lblSectionDepth = New System.Windows.Forms.Label()
        Me.cboSectionDepth = New System.Windows.Forms.ComboBox()
        Me.chkRestrictSectionSelection = New System.Windows.Forms.CheckBox()
        Me.chkOverrideImportedLayout = New System.Windows.Forms.CheckBox()
        Me.txtDeflectionLimit_Upward = New Evriria.Windows.Forms.NumericTextBox()
        Me.lblDeflectionLimit_Upward = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(308, 242)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(189, 242)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "&OK"
        '
        'lblPurlinDistanceFrom
        '
        Me.lblPurlinDistanceFrom.Location = New System.Drawing.Point(8, 74)
        Me.lblPurlinDistanceFrom.Name = "lblPurlinDistanceFrom"
        Me.lblPurlinDistanceFrom.Size = New System.Drawing.Size(180, 21)
        Me.lblPurlinDistanceFrom.TabIndex = 3
        Me.lblPurlinDistanceFrom.Text = "Position Imported Purlins From"
        Me.lblPurlinDistanceFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPurlinDistanceFrom
        '
        Me.cboPurlinDistanceFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPurlinDistanceFrom.Location = New System.Drawing.Point(188, 74)
        Me.cboPurlinDistanceFrom.Name = "cboPurlinDistanceFrom"
        Me.cboPurlinDistanceFrom.Size = New System.Drawing.Size(210, 21)
        Me.cboPurlinDistanceFrom.TabIndex = 4
        '
        'lblSystemType
        '
        Me.lblSystemType.Location = New System.Drawing.Point(8, 10)
        Me.lblSystemType.Name = "lblSystemType"
        Me.lblSystemType.Size = New System.Drawing.Size(180, 21)
        Me.lblSystemType.TabIndex = 0
        Me.lblSystemType.Text = "System Type of Imported Purlins"
        Me.lblSystemType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSystemType
        '
        Me.cboSystemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSystemType.Location = New System.Drawing.Point(188, 10)
        Me.cboSystemType.Name = "cboSystemType"
        Me.cboSystemType.Size = New System.Drawing.Size(210, 21)
        Me.cboSystemType.TabIndex = 1
        '
        'chkOverrideImportedSections
        '
        Me.chkOverrideImportedSections.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOverrideImportedSections.Location = New System.Drawing.Point(8, 170)
        Me.chkOverrideImportedSections.Name = "chkOverrideImportedSections"
        Me.chkOverrideImportedSections.Size = New System.Drawing.Size(194, 21)
        Me.chkOverrideImportedSections.TabIndex = 9
        Me.chkOverrideImportedSections.Text = "Override Imported Purlin Sections"
        '
        'txtDeflectionLimit_Downward
        '
        Me.txtDeflectionLimit_Downward.CanBeNegative = False
        Me.txtDeflectionLimit_Downward.CausesValidation = False
        Me.txtDeflectionLimit_Downward.FormatString = "######0"
        Me.txtDeflectionLimit_Downward.FormatZeroASBlank = True
        Me.txtDeflectionLimit_Downward.Location = New System.Drawing.Point(188, 106)
        Me.txtDeflectionLimit_Downward.Max = 0.0R
        Me.txtDeflectionLimit_Downward.MaxLength = 7
        Me.txtDeflectionLimit_Downward.Min = 0.0R
        Me.txtDeflectionLimit_Downward.Name = "txtDeflectionLimit_Downward"
        Me.txtDeflectionLimit_Downward.Numeric = True
        Me.txtDeflectionLimit_Downward.Size = New System.Drawing.Size(210, 20)
        Me.txtDeflectionLimit_Downward.TabIndex = 6
        Me.txtDeflectionLimit_Downward.Tag = ""
        Me.txtDeflectionLimit_Downward.Text = ""
        '
        'lblDeflectionLimit_Downward
        '
        Me.lblDeflectionLimit_Downward.Location = New System.Drawing.Point(8, 106)
        Me.lblDeflectionLimit_Downward.Name = "lblDeflectionLimit_Downward"
        Me.lblDeflectionLimit_Downward.Size = New System.Drawing.Size(180, 21)
        Me.lblDeflectionLimit_Downward.TabIndex = 5
        Me.lblDeflectionLimit_Downward.Text = "Downward Purlin Deflection Limit"
        Me.lblDeflectionLimit_Downward.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSectionDepth
        '
        Me.lblSectionDepth.Enabled = False
        Me.lblSectionDepth.Location = New System.Drawing.Point(211, 202)
        Me.lblSectionDepth.Name = "lblSectionDepth"
        Me.lblSectionDepth.Size = New System.Drawing.Size(130, 21)
        Me.lblSectionDepth.TabIndex = 11
        Me.lblSectionDepth.Text = "Restrict to Section Depth"
        Me.lblSectionDepth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSectionDepth
        '
        Me.cboSectionDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSectionDepth.Enabled = False
        Me.cboSectionDepth.Location = New System.Drawing.Point(341, 202)
        Me.cboSectionDepth.Name = "cboSectionDepth"
        Me.cboSectionDepth.Size = New System.Drawing.Size(57, 21)
        Me.cboSectionDepth.TabIndex = 12
        '
        'chkRestrictSectionSelection
        '
        Me.chkRestrictSectionSelection.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRestrictSectionSelection.Enabled = False
        Me.chkRestrictSectionSelection.Location = New System.Drawing.Point(8, 202)
        Me.chkRestrictSectionSelection.Name = "chkRestrictSectionSelection"
        Me.chkRestrictSectionSelection.Size = New System.Drawing.Size(194, 21)
        Me.chkRestrictSectionSelection.TabIndex = 10
        Me.chkRestrictSectionSelection.Text = "Restrict Purlin Section Selection"
        '
        'chkOverrideImportedLayout
        '
        Me.chkOverrideImportedLayout.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOverrideImportedLayout.Enabled = False
        Me.chkOverrideImportedLayout.Location = New System.Drawing.Point(8, 42)
        Me.chkOverrideImportedLayout.Name = "chkOverrideImportedLayout"
        Me.chkOverrideImportedLayout.Size = New System.Drawing.Size(194, 21)
        Me.chkOverrideImportedLayout.TabIndex = 2
        Me.chkOverrideImportedLayout.Text = "Override Imported Purlin Layout"
        '
        'txtDeflectionLimit_Upward
        '
        Me.txtDeflectionLimit_Upward.CanBeNegative = False
        Me.txtDeflectionLimit_Upward.CausesValidation = False
        Me.txtDeflectionLimit_Upward.FormatString = "######0"
        Me.txtDeflectionLimit_Upward.FormatZeroASBlank = True
        Me.txtDeflectionLimit_Upward.Location = New System.Drawing.Point(188, 138)
        Me.txtDeflectionLimit_Upward.Max = 0.0R
        Me.txtDeflectionLimit_Upward.MaxLength = 7
        Me.txtDeflectionLimit_Upward.Min = 0.0R
        Me.txtDeflectionLimit_Upward.Name = "txtDeflectionLimit_Upward"
        Me.txtDeflectionLimit_Upward.Numeric = True
        Me.txtDeflectionLimit_Upward.Size = New System.Drawing.Size(210, 20)
        Me.txtDeflectionLimit_Upward.TabIndex = 8
        Me.txtDeflectionLimit_Upward.Tag = ""
        Me.txtDeflectionLimit_Upward.Text = ""
        '
        'lblDeflectionLimit_Upward
        '
        Me.lblDeflectionLimit_Upward.Location = New System.Drawing.Point(8, 138)
        Me.lblDeflectionLimit_Upward.Name = "lblDeflectionLimit_Upward"
        Me.lblDeflectionLimit_Upward.Size = New System.Drawing.Size(180, 21)
        Me.lblDeflectionLimit_Upward.TabIndex = 7
        Me.lblDeflectionLimit_Upward.Text = "Upward Purlin Deflection Limit"
        Me.lblDeflectionLimit_Upward.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImportedPurlinSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(406, 272)
        Me.Controls.Add(Me.txtDeflectionLimit_Upward)
        Me.Controls.Add(Me.lblDeflectionLimit_Upward)
        Me.Controls.Add(Me.chkOverrideImportedLayout)
        Me.Controls.Add(Me.txtDeflectionLimit_Downward)
        Me.Controls.Add(Me.lblDeflectionLimit_Downward)
        Me.Controls.Add(Me.lblSectionDepth)
        Me.Controls.Add(Me.cboSectionDepth)
        Me.Controls.Add(Me.chkRestrictSectionSelection)
        Me.Controls.Add(Me.chkOverrideImportedSections)
        Me.Controls.Add(Me.lblSystemType)
        Me.Controls.Add(Me.cboSystemType)
        Me.Controls.Add(Me.lblPurlinDistanceFrom)
        Me.Controls.Add(Me.cboPurlinDistanceFrom)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportedPurlinSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Imported Purlin Settings"
        Me.ResumeLayout(False)

    End Sub

End Class
