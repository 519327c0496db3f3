Partial Class AddPurlinRun
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblPurlinBayPosition As System.Windows.Forms.Label
    Friend WithEvents cboPurlinBayPosition As System.Windows.Forms.ComboBox
    Friend WithEvents txtDistance_mm As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblDistance_mm As System.Windows.Forms.Label
    Friend WithEvents lblPurlinDistanceFrom As System.Windows.Forms.Label
    Friend WithEvents cboPurlinDistanceFrom As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaySpans As System.Windows.Forms.Label
    Friend WithEvents cboBaySpans As System.Windows.Forms.ComboBox
    Friend WithEvents lblSystemType As System.Windows.Forms.Label
    Friend WithEvents cboSystemType As System.Windows.Forms.ComboBox
    Friend WithEvents lblStartBaySpanType As System.Windows.Forms.Label
    Friend WithEvents cboStartBaySpanType As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSectionDepth As System.Windows.Forms.Label
    Friend WithEvents cboSectionDepth As System.Windows.Forms.ComboBox
    Friend WithEvents chkRestrictSectionSelection As System.Windows.Forms.CheckBox
    Friend WithEvents chkRafterStays As System.Windows.Forms.CheckBox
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.txtDistance_mm = New Evriria.Windows.Forms.NumericTextBox
        Me.lblDistance_mm = New System.Windows.Forms.Label
        Me.lblPurlinBayPosition = New System.Windows.Forms.Label
        Me.cboPurlinBayPosition = New System.Windows.Forms.ComboBox
        Me.lblPurlinDistanceFrom = New System.Windows.Forms.Label
        Me.cboPurlinDistanceFrom = New System.Windows.Forms.ComboBox
        Me.lblBaySpans = New System.Windows.Forms.Label
        Me.cboBaySpans = New System.Windows.Forms.ComboBox
        Me.lblSystemType = New System.Windows.Forms.Label
        Me.cboSystemType = New System.Windows.Forms.ComboBox
        Me.lblStartBaySpanType = New System.Windows.Forms.Label
        Me.cboStartBaySpanType = New System.Windows.Forms.ComboBox
        Me.chkRestrictSectionSelection = New System.Windows.Forms.CheckBox
        Me.lblSectionDepth = New System.Windows.Forms.Label
        Me.cboSectionDepth = New System.Windows.Forms.ComboBox
        Me.txtDeflectionLimit_Downward = New Evriria.Windows.Forms.NumericTextBox
        Me.lblDeflectionLimit_Downward = New System.Windows.Forms.Label
        Me.chkRafterStays = New System.Windows.Forms.CheckBox
        Me.txtDeflectionLimit_Upward = New Evriria.Windows.Forms.NumericTextBox
        Me.lblDeflectionLimit_Upward = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(267, 318)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(147, 318)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "&OK"
        '
        'txtDistance_mm
        '
        Me.txtDistance_mm.CanBeNegative = False
        Me.txtDistance_mm.CausesValidation = False
        Me.txtDistance_mm.FormatString = "######0"
        Me.txtDistance_mm.FormatZeroASBlank = True
        Me.txtDistance_mm.Location = New System.Drawing.Point(147, 165)
        Me.txtDistance_mm.Max = 0
        Me.txtDistance_mm.MaxLength = 7
        Me.txtDistance_mm.Min = 0
        Me.txtDistance_mm.Name = "txtDistance_mm"
        Me.txtDistance_mm.Numeric = True
        Me.txtDistance_mm.Size = New System.Drawing.Size(210, 20)
        Me.txtDistance_mm.TabIndex = 1
        Me.txtDistance_mm.Tag = ""
        Me.txtDistance_mm.Text = ""
        '
        'lblDistance_mm
        '
        Me.lblDistance_mm.Location = New System.Drawing.Point(8, 165)
        Me.lblDistance_mm.Name = "lblDistance_mm"
        Me.lblDistance_mm.Size = New System.Drawing.Size(138, 21)
        Me.lblDistance_mm.TabIndex = 0
        Me.lblDistance_mm.Text = "Distance (mm)"
        Me.lblDistance_mm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPurlinBayPosition
        '
        Me.lblPurlinBayPosition.Location = New System.Drawing.Point(8, 103)
        Me.lblPurlinBayPosition.Name = "lblPurlinBayPosition"
        Me.lblPurlinBayPosition.Size = New System.Drawing.Size(138, 21)
        Me.lblPurlinBayPosition.TabIndex = 18
        Me.lblPurlinBayPosition.Text = "Purlin Bay Position"
        Me.lblPurlinBayPosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPurlinBayPosition
        '
        Me.cboPurlinBayPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPurlinBayPosition.Location = New System.Drawing.Point(147, 103)
        Me.cboPurlinBayPosition.Name = "cboPurlinBayPosition"
        Me.cboPurlinBayPosition.Size = New System.Drawing.Size(210, 21)
        Me.cboPurlinBayPosition.TabIndex = 19
        '
        'lblPurlinDistanceFrom
        '
        Me.lblPurlinDistanceFrom.Location = New System.Drawing.Point(8, 134)
        Me.lblPurlinDistanceFrom.Name = "lblPurlinDistanceFrom"
        Me.lblPurlinDistanceFrom.Size = New System.Drawing.Size(138, 21)
        Me.lblPurlinDistanceFrom.TabIndex = 20
        Me.lblPurlinDistanceFrom.Text = "Purlin Distance From"
        Me.lblPurlinDistanceFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboPurlinDistanceFrom
        '
        Me.cboPurlinDistanceFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPurlinDistanceFrom.Location = New System.Drawing.Point(147, 134)
        Me.cboPurlinDistanceFrom.Name = "cboPurlinDistanceFrom"
        Me.cboPurlinDistanceFrom.Size = New System.Drawing.Size(210, 21)
        Me.cboPurlinDistanceFrom.TabIndex = 21
        '
        'lblBaySpans
        '
        Me.lblBaySpans.Location = New System.Drawing.Point(8, 41)
        Me.lblBaySpans.Name = "lblBaySpans"
        Me.lblBaySpans.Size = New System.Drawing.Size(138, 21)
        Me.lblBaySpans.TabIndex = 14
        Me.lblBaySpans.Text = "Bays to Span"
        Me.lblBaySpans.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboBaySpans
        '
        Me.cboBaySpans.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBaySpans.Location = New System.Drawing.Point(147, 41)
        Me.cboBaySpans.Name = "cboBaySpans"
        Me.cboBaySpans.Size = New System.Drawing.Size(210, 21)
        Me.cboBaySpans.TabIndex = 15
        '
        'lblSystemType
        '
        Me.lblSystemType.Location = New System.Drawing.Point(8, 10)
        Me.lblSystemType.Name = "lblSystemType"
        Me.lblSystemType.Size = New System.Drawing.Size(138, 21)
        Me.lblSystemType.TabIndex = 12
        Me.lblSystemType.Text = "System Type"
        Me.lblSystemType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSystemType
        '
        Me.cboSystemType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSystemType.Location = New System.Drawing.Point(147, 10)
        Me.cboSystemType.Name = "cboSystemType"
        Me.cboSystemType.Size = New System.Drawing.Size(210, 21)
        Me.cboSystemType.TabIndex = 13
        '
        'lblStartBaySpanType
        '
        Me.lblStartBaySpanType.Location = New System.Drawing.Point(8, 72)
        Me.lblStartBaySpanType.Name = "lblStartBaySpanType"
        Me.lblStartBaySpanType.Size = New System.Drawing.Size(138, 21)
        Me.lblStartBaySpanType.TabIndex = 16
        Me.lblStartBaySpanType.Text = "Start Bay Span Type"
        Me.lblStartBaySpanType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboStartBaySpanType
        '
        Me.cboStartBaySpanType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStartBaySpanType.Location = New System.Drawing.Point(147, 72)
        Me.cboStartBaySpanType.Name = "cboStartBaySpanType"
        Me.cboStartBaySpanType.Size = New System.Drawing.Size(210, 21)
        Me.cboStartBaySpanType.TabIndex = 17
        '
        'chkRestrictSectionSelection
        '
        Me.chkRestrictSectionSelection.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRestrictSectionSelection.Location = New System.Drawing.Point(7, 286)
        Me.chkRestrictSectionSelection.Name = "chkRestrictSectionSelection"
        Me.chkRestrictSectionSelection.Size = New System.Drawing.Size(153, 21)
        Me.chkRestrictSectionSelection.TabIndex = 7
        Me.chkRestrictSectionSelection.Text = "Restrict Section Selection"
        '
        'lblSectionDepth
        '
        Me.lblSectionDepth.Location = New System.Drawing.Point(170, 286)
        Me.lblSectionDepth.Name = "lblSectionDepth"
        Me.lblSectionDepth.Size = New System.Drawing.Size(130, 21)
        Me.lblSectionDepth.TabIndex = 8
        Me.lblSectionDepth.Text = "Restrict to Section Depth"
        Me.lblSectionDepth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboSectionDepth
        '
        Me.cboSectionDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSectionDepth.Location = New System.Drawing.Point(300, 286)
        Me.cboSectionDepth.Name = "cboSectionDepth"
        Me.cboSectionDepth.Size = New System.Drawing.Size(57, 21)
        Me.cboSectionDepth.TabIndex = 9
        '
        'txtDeflectionLimit_Downward
        '
        Me.txtDeflectionLimit_Downward.CanBeNegative = False
        Me.txtDeflectionLimit_Downward.CausesValidation = False
        Me.txtDeflectionLimit_Downward.FormatString = "######0"
        Me.txtDeflectionLimit_Downward.FormatZeroASBlank = True
        Me.txtDeflectionLimit_Downward.Location = New System.Drawing.Point(147, 196)
        Me.txtDeflectionLimit_Downward.Max = 0
        Me.txtDeflectionLimit_Downward.MaxLength = 7
        Me.txtDeflectionLimit_Downward.Min = 0
        Me.txtDeflectionLimit_Downward.Name = "txtDeflectionLimit_Downward"
        Me.txtDeflectionLimit_Downward.Numeric = True
        Me.txtDeflectionLimit_Downward.Size = New System.Drawing.Size(210, 20)
        Me.txtDeflectionLimit_Downward.TabIndex = 3
        Me.txtDeflectionLimit_Downward.Tag = ""
        Me.txtDeflectionLimit_Downward.Text = ""
        '
        'lblDeflectionLimit_Downward
        '
        Me.lblDeflectionLimit_Downward.Location = New System.Drawing.Point(7, 196)
        Me.lblDeflectionLimit_Downward.Name = "lblDeflectionLimit_Downward"
        Me.lblDeflectionLimit_Downward.Size = New System.Drawing.Size(138, 21)
        Me.lblDeflectionLimit_Downward.TabIndex = 2
        Me.lblDeflectionLimit_Downward.Text = "Downward Deflection Limit"
        Me.lblDeflectionLimit_Downward.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkRafterStays
        '
        Me.chkRafterStays.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRafterStays.Location = New System.Drawing.Point(7, 255)
        Me.chkRafterStays.Name = "chkRafterStays"
        Me.chkRafterStays.Size = New System.Drawing.Size(153, 21)
        Me.chkRafterStays.TabIndex = 6
        Me.chkRafterStays.Text = "Apply Rafter Stays to Run"
        '
        'txtDeflectionLimit_Upward
        '
        Me.txtDeflectionLimit_Upward.CanBeNegative = False
        Me.txtDeflectionLimit_Upward.CausesValidation = False
        Me.txtDeflectionLimit_Upward.FormatString = "######0"
        Me.txtDeflectionLimit_Upward.FormatZeroASBlank = True
        Me.txtDeflectionLimit_Upward.Location = New System.Drawing.Point(147, 227)
        Me.txtDeflectionLimit_Upward.Max = 0
        Me.txtDeflectionLimit_Upward.MaxLength = 7
        Me.txtDeflectionLimit_Upward.Min = 0
        Me.txtDeflectionLimit_Upward.Name = "txtDeflectionLimit_Upward"
        Me.txtDeflectionLimit_Upward.Numeric = True
        Me.txtDeflectionLimit_Upward.Size = New System.Drawing.Size(210, 20)
        Me.txtDeflectionLimit_Upward.TabIndex = 5
        Me.txtDeflectionLimit_Upward.Tag = ""
        Me.txtDeflectionLimit_Upward.Text = ""
        '
        'lblDeflectionLimit_Upward
        '
        Me.lblDeflectionLimit_Upward.Location = New System.Drawing.Point(7, 227)
        Me.lblDeflectionLimit_Upward.Name = "lblDeflectionLimit_Upward"
        Me.lblDeflectionLimit_Upward.Size = New System.Drawing.Size(138, 21)
        Me.lblDeflectionLimit_Upward.TabIndex = 4
        Me.lblDeflectionLimit_Upward.Text = "Upward Deflection Limit"
        Me.lblDeflectionLimit_Upward.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AddPurlinRun
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(364, 348)
        Me.Controls.Add(Me.txtDeflectionLimit_Upward)
        Me.Controls.Add(Me.lblDeflectionLimit_Upward)
        Me.Controls.Add(Me.chkRafterStays)
        Me.Controls.Add(Me.txtDeflectionLimit_Downward)
        Me.Controls.Add(Me.txtDistance_mm)
        Me.Controls.Add(Me.lblDeflectionLimit_Downward)
        Me.Controls.Add(Me.lblSectionDepth)
        Me.Controls.Add(Me.cboSectionDepth)
        Me.Controls.Add(Me.chkRestrictSectionSelection)
        Me.Controls.Add(Me.lblStartBaySpanType)
        Me.Controls.Add(Me.cboStartBaySpanType)
        Me.Controls.Add(Me.lblSystemType)
        Me.Controls.Add(Me.cboSystemType)
        Me.Controls.Add(Me.lblBaySpans)
        Me.Controls.Add(Me.cboBaySpans)
        Me.Controls.Add(Me.lblPurlinDistanceFrom)
        Me.Controls.Add(Me.cboPurlinDistanceFrom)
        Me.Controls.Add(Me.lblPurlinBayPosition)
        Me.Controls.Add(Me.cboPurlinBayPosition)
        Me.Controls.Add(Me.lblDistance_mm)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddPurlinRun"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "[Add|Edit] Purlin Run(s) From Bay ?"
        Me.ResumeLayout(False)

    End Sub
End Class
