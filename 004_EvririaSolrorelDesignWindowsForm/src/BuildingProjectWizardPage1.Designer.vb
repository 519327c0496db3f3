Option Strict On
Option Explicit On 

Partial Public Class BuildingProjectWizardPage1

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents grpProjectType As System.Windows.Forms.GroupBox
    Friend WithEvents rbNewProject As Evriria.Windows.Forms.RadioButtonEx
    Friend WithEvents rbExistingProject As Evriria.Windows.Forms.RadioButtonEx
    Friend WithEvents rbImport As Evriria.Windows.Forms.RadioButtonEx
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblJobNumber As System.Windows.Forms.Label
    Friend WithEvents txtJobNumber As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblProjectTitle As System.Windows.Forms.Label
    Friend WithEvents lblStructure As System.Windows.Forms.Label
    Friend WithEvents txtEngineer As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblEngineer As System.Windows.Forms.Label
    Friend WithEvents txtClient As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblClient As System.Windows.Forms.Label
    Friend WithEvents txtNotes As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents txtCreated As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblCreated As System.Windows.Forms.Label
    Friend WithEvents txtModified As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblModified As System.Windows.Forms.Label
    Friend WithEvents txtStructure As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents txtProjectTitle As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lvFiles As Evriria.Windows.Forms.ListViewEx
    Friend WithEvents txtFileLocation As Evriria.Windows.Forms.NumericTextBox
    Friend WithEvents lblFileLocation As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpProjectType = New System.Windows.Forms.GroupBox
        Me.rbExistingProject = New Evriria.Windows.Forms.RadioButtonEx
        Me.rbNewProject = New Evriria.Windows.Forms.RadioButtonEx
        Me.rbImport = New Evriria.Windows.Forms.RadioButtonEx
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtFileLocation = New Evriria.Windows.Forms.NumericTextBox
        Me.lblFileLocation = New System.Windows.Forms.Label
        Me.lvFiles = New Evriria.Windows.Forms.ListViewEx
        Me.txtModified = New Evriria.Windows.Forms.NumericTextBox
        Me.lblModified = New System.Windows.Forms.Label
        Me.txtCreated = New Evriria.Windows.Forms.NumericTextBox
        Me.lblCreated = New System.Windows.Forms.Label
        Me.txtNotes = New Evriria.Windows.Forms.NumericTextBox
        Me.lblNotes = New System.Windows.Forms.Label
        Me.txtClient = New Evriria.Windows.Forms.NumericTextBox
        Me.lblClient = New System.Windows.Forms.Label
        Me.txtEngineer = New Evriria.Windows.Forms.NumericTextBox
        Me.lblEngineer = New System.Windows.Forms.Label
        Me.txtStructure = New Evriria.Windows.Forms.NumericTextBox
        Me.lblStructure = New System.Windows.Forms.Label
        Me.txtProjectTitle = New Evriria.Windows.Forms.NumericTextBox
        Me.lblProjectTitle = New System.Windows.Forms.Label
        Me.txtJobNumber = New Evriria.Windows.Forms.NumericTextBox
        Me.lblJobNumber = New System.Windows.Forms.Label
        Me.grpProjectType.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpProjectType
        '
        Me.grpProjectType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProjectType.Controls.Add(Me.rbExistingProject)
        Me.grpProjectType.Controls.Add(Me.rbNewProject)
        Me.grpProjectType.Controls.Add(Me.rbImport)
        Me.grpProjectType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpProjectType.Location = New System.Drawing.Point(8, 8)
        Me.grpProjectType.Name = "grpProjectType"
        Me.grpProjectType.Size = New System.Drawing.Size(972, 48)
        Me.grpProjectType.TabIndex = 0
        Me.grpProjectType.TabStop = False
        Me.grpProjectType.Text = "Project Type"
        '
        'rbExistingProject
        '
        Me.rbExistingProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbExistingProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbExistingProject.Location = New System.Drawing.Point(128, 20)
        Me.rbExistingProject.Name = "rbExistingProject"
        Me.rbExistingProject.Size = New System.Drawing.Size(96, 20)
        Me.rbExistingProject.TabIndex = 1
        Me.rbExistingProject.Text = "Existing Project"
        '
        'rbNewProject
        '
        Me.rbNewProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbNewProject.Checked = True
        Me.rbNewProject.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbNewProject.Location = New System.Drawing.Point(8, 20)
        Me.rbNewProject.Name = "rbNewProject"
        Me.rbNewProject.Size = New System.Drawing.Size(88, 20)
        Me.rbNewProject.TabIndex = 0
        Me.rbNewProject.TabStop = True
        Me.rbNewProject.Text = "New Project"
        '
        'rbImport
        '
        Me.rbImport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rbImport.Location = New System.Drawing.Point(256, 20)
        Me.rbImport.Name = "rbImport"
        Me.rbImport.Size = New System.Drawing.Size(120, 20)
        Me.rbImport.TabIndex = 2
        Me.rbImport.Text = "Import From Fastrak"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtFileLocation)
        Me.GroupBox1.Controls.Add(Me.lblFileLocation)
        Me.GroupBox1.Controls.Add(Me.lvFiles)
        Me.GroupBox1.Controls.Add(Me.txtModified)
        Me.GroupBox1.Controls.Add(Me.lblModified)
        Me.GroupBox1.Controls.Add(Me.txtCreated)
        Me.GroupBox1.Controls.Add(Me.lblCreated)
        Me.GroupBox1.Controls.Add(Me.txtNotes)
        Me.GroupBox1.Controls.Add(Me.lblNotes)
        Me.GroupBox1.Controls.Add(Me.txtClient)
        Me.GroupBox1.Controls.Add(Me.lblClient)
        Me.GroupBox1.Controls.Add(Me.txtEngineer)
        Me.GroupBox1.Controls.Add(Me.lblEngineer)
        Me.GroupBox1.Controls.Add(Me.txtStructure)
        Me.GroupBox1.Controls.Add(Me.lblStructure)
        Me.GroupBox1.Controls.Add(Me.txtProjectTitle)
        Me.GroupBox1.Controls.Add(Me.lblProjectTitle)
        Me.GroupBox1.Controls.Add(Me.txtJobNumber)
        Me.GroupBox1.Controls.Add(Me.lblJobNumber)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(7, 61)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(974, 393)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Project Information"
        '
        'txtFileLocation
        '
        Me.txtFileLocation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileLocation.CanBeNegative = False
        Me.txtFileLocation.Enabled = False
        Me.txtFileLocation.FormatString = Nothing
        Me.txtFileLocation.FormatZeroASBlank = True
        Me.txtFileLocation.Location = New System.Drawing.Point(80, 237)
        Me.txtFileLocation.Max = 0
        Me.txtFileLocation.MaxLength = 255
        Me.txtFileLocation.Min = 0
        Me.txtFileLocation.Name = "txtFileLocation"
        Me.txtFileLocation.Numeric = False
        Me.txtFileLocation.Size = New System.Drawing.Size(886, 20)
        Me.txtFileLocation.TabIndex = 18
        '
        'lblFileLocation
        '
        Me.lblFileLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFileLocation.Location = New System.Drawing.Point(8, 237)
        Me.lblFileLocation.Name = "lblFileLocation"
        Me.lblFileLocation.Size = New System.Drawing.Size(72, 20)
        Me.lblFileLocation.TabIndex = 17
        Me.lblFileLocation.Text = "File Location"
        Me.lblFileLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lvFiles
        '
        Me.lvFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvFiles.AutoArrange = False
        Me.lvFiles.FullRowSelect = True
        Me.lvFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvFiles.HideSelection = False
        Me.lvFiles.Location = New System.Drawing.Point(8, 16)
        Me.lvFiles.MultiSelect = False
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.Size = New System.Drawing.Size(956, 214)
        Me.lvFiles.TabIndex = 0
        Me.lvFiles.UseCompatibleStateImageBehavior = False
        Me.lvFiles.View = System.Windows.Forms.View.Details
        '
        'txtModified
        '
        Me.txtModified.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtModified.CanBeNegative = False
        Me.txtModified.Enabled = False
        Me.txtModified.FormatString = Nothing
        Me.txtModified.FormatZeroASBlank = True
        Me.txtModified.Location = New System.Drawing.Point(838, 365)
        Me.txtModified.Max = 0
        Me.txtModified.Min = 0
        Me.txtModified.Name = "txtModified"
        Me.txtModified.Numeric = False
        Me.txtModified.Size = New System.Drawing.Size(128, 20)
        Me.txtModified.TabIndex = 16
        '
        'lblModified
        '
        Me.lblModified.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblModified.Location = New System.Drawing.Point(790, 365)
        Me.lblModified.Name = "lblModified"
        Me.lblModified.Size = New System.Drawing.Size(48, 20)
        Me.lblModified.TabIndex = 15
        Me.lblModified.Text = "Modified"
        Me.lblModified.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCreated
        '
        Me.txtCreated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCreated.CanBeNegative = False
        Me.txtCreated.Enabled = False
        Me.txtCreated.FormatString = Nothing
        Me.txtCreated.FormatZeroASBlank = True
        Me.txtCreated.Location = New System.Drawing.Point(654, 365)
        Me.txtCreated.Max = 0
        Me.txtCreated.Min = 0
        Me.txtCreated.Name = "txtCreated"
        Me.txtCreated.Numeric = False
        Me.txtCreated.Size = New System.Drawing.Size(128, 20)
        Me.txtCreated.TabIndex = 14
        '
        'lblCreated
        '
        Me.lblCreated.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCreated.Location = New System.Drawing.Point(606, 365)
        Me.lblCreated.Name = "lblCreated"
        Me.lblCreated.Size = New System.Drawing.Size(48, 20)
        Me.lblCreated.TabIndex = 13
        Me.lblCreated.Text = "Created"
        Me.lblCreated.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNotes
        '
        Me.txtNotes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNotes.CanBeNegative = False
        Me.txtNotes.FormatString = Nothing
        Me.txtNotes.FormatZeroASBlank = True
        Me.txtNotes.Location = New System.Drawing.Point(654, 300)
        Me.txtNotes.Max = 0
        Me.txtNotes.MaxLength = 1000
        Me.txtNotes.Min = 0
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Numeric = False
        Me.txtNotes.Size = New System.Drawing.Size(312, 53)
        Me.txtNotes.TabIndex = 12
        '
        'lblNotes
        '
        Me.lblNotes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNotes.Location = New System.Drawing.Point(606, 300)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(40, 20)
        Me.lblNotes.TabIndex = 11
        Me.lblNotes.Text = "Notes"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtClient
        '
        Me.txtClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClient.CanBeNegative = False
        Me.txtClient.FormatString = Nothing
        Me.txtClient.FormatZeroASBlank = True
        Me.txtClient.Location = New System.Drawing.Point(654, 268)
        Me.txtClient.Max = 0
        Me.txtClient.MaxLength = 255
        Me.txtClient.Min = 0
        Me.txtClient.Name = "txtClient"
        Me.txtClient.Numeric = False
        Me.txtClient.Size = New System.Drawing.Size(312, 20)
        Me.txtClient.TabIndex = 10
        '
        'lblClient
        '
        Me.lblClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblClient.Location = New System.Drawing.Point(606, 268)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(40, 20)
        Me.lblClient.TabIndex = 9
        Me.lblClient.Text = "Client"
        Me.lblClient.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtEngineer
        '
        Me.txtEngineer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEngineer.CanBeNegative = False
        Me.txtEngineer.FormatString = Nothing
        Me.txtEngineer.FormatZeroASBlank = True
        Me.txtEngineer.Location = New System.Drawing.Point(80, 365)
        Me.txtEngineer.Max = 0
        Me.txtEngineer.MaxLength = 255
        Me.txtEngineer.Min = 0
        Me.txtEngineer.Name = "txtEngineer"
        Me.txtEngineer.Numeric = False
        Me.txtEngineer.Size = New System.Drawing.Size(518, 20)
        Me.txtEngineer.TabIndex = 8
        '
        'lblEngineer
        '
        Me.lblEngineer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEngineer.Location = New System.Drawing.Point(8, 365)
        Me.lblEngineer.Name = "lblEngineer"
        Me.lblEngineer.Size = New System.Drawing.Size(72, 20)
        Me.lblEngineer.TabIndex = 7
        Me.lblEngineer.Text = "Engineer"
        Me.lblEngineer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStructure
        '
        Me.txtStructure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStructure.CanBeNegative = False
        Me.txtStructure.FormatString = Nothing
        Me.txtStructure.FormatZeroASBlank = True
        Me.txtStructure.Location = New System.Drawing.Point(80, 333)
        Me.txtStructure.Max = 0
        Me.txtStructure.MaxLength = 255
        Me.txtStructure.Min = 0
        Me.txtStructure.Name = "txtStructure"
        Me.txtStructure.Numeric = False
        Me.txtStructure.Size = New System.Drawing.Size(518, 20)
        Me.txtStructure.TabIndex = 6
        '
        'lblStructure
        '
        Me.lblStructure.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblStructure.Location = New System.Drawing.Point(8, 333)
        Me.lblStructure.Name = "lblStructure"
        Me.lblStructure.Size = New System.Drawing.Size(72, 20)
        Me.lblStructure.TabIndex = 5
        Me.lblStructure.Text = "Structure"
        Me.lblStructure.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtProjectTitle
        '
        Me.txtProjectTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProjectTitle.CanBeNegative = False
        Me.txtProjectTitle.FormatString = Nothing
        Me.txtProjectTitle.FormatZeroASBlank = True
        Me.txtProjectTitle.Location = New System.Drawing.Point(80, 300)
        Me.txtProjectTitle.Max = 0
        Me.txtProjectTitle.MaxLength = 255
        Me.txtProjectTitle.Min = 0
        Me.txtProjectTitle.Name = "txtProjectTitle"
        Me.txtProjectTitle.Numeric = False
        Me.txtProjectTitle.Size = New System.Drawing.Size(518, 20)
        Me.txtProjectTitle.TabIndex = 4
        '
        'lblProjectTitle
        '
        Me.lblProjectTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblProjectTitle.Location = New System.Drawing.Point(8, 300)
        Me.lblProjectTitle.Name = "lblProjectTitle"
        Me.lblProjectTitle.Size = New System.Drawing.Size(72, 20)
        Me.lblProjectTitle.TabIndex = 3
        Me.lblProjectTitle.Text = "Project Title"
        Me.lblProjectTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtJobNumber
        '
        Me.txtJobNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtJobNumber.CanBeNegative = False
        Me.txtJobNumber.FormatString = Nothing
        Me.txtJobNumber.FormatZeroASBlank = True
        Me.txtJobNumber.Location = New System.Drawing.Point(80, 268)
        Me.txtJobNumber.Max = 0
        Me.txtJobNumber.MaxLength = 255
        Me.txtJobNumber.Min = 0
        Me.txtJobNumber.Name = "txtJobNumber"
        Me.txtJobNumber.Numeric = False
        Me.txtJobNumber.Size = New System.Drawing.Size(518, 20)
        Me.txtJobNumber.TabIndex = 2
        '
        'lblJobNumber
        '
        Me.lblJobNumber.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblJobNumber.Location = New System.Drawing.Point(8, 268)
        Me.lblJobNumber.Name = "lblJobNumber"
        Me.lblJobNumber.Size = New System.Drawing.Size(72, 20)
        Me.lblJobNumber.TabIndex = 1
        Me.lblJobNumber.Text = "Job Number"
        Me.lblJobNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BuildingProjectWizardPage1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(988, 460)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpProjectType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(988, 460)
        Me.Name = "BuildingProjectWizardPage1"
        Me.Text = "BuildingProjectWizardPage1"
        Me.grpProjectType.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
