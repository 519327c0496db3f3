<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LicenceForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents LicenceKeyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LicenceCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyAddressTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyTelephoneTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CompanyFaxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContactNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContactEmailTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ContactPositionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RegisterButton = New System.Windows.Forms.Button
        Me.LicenceKeyTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LicenceCodeTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CompanyNameTextBox = New System.Windows.Forms.TextBox
        Me.CompanyAddressTextBox = New System.Windows.Forms.TextBox
        Me.CompanyTelephoneTextBox = New System.Windows.Forms.TextBox
        Me.CompanyFaxTextBox = New System.Windows.Forms.TextBox
        Me.ContactNameTextBox = New System.Windows.Forms.TextBox
        Me.ContactEmailTextBox = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Label20 = New System.Windows.Forms.Label
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider
        Me.ContactPositionTextBox = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'RegisterButton
        '
        Me.RegisterButton.Location = New System.Drawing.Point(468, 258)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(88, 24)
        Me.RegisterButton.TabIndex = 33
        Me.RegisterButton.Text = "Register"
        '
        'LicenceKeyTextBox
        '
        Me.LicenceKeyTextBox.Enabled = False
        Me.LicenceKeyTextBox.Location = New System.Drawing.Point(380, 36)
        Me.LicenceKeyTextBox.Name = "LicenceKeyTextBox"
        Me.LicenceKeyTextBox.TabIndex = 16
        Me.LicenceKeyTextBox.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(302, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Licence Key :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(296, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Licence Code :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LicenceCodeTextBox
        '
        Me.LicenceCodeTextBox.Enabled = False
        Me.LicenceCodeTextBox.Location = New System.Drawing.Point(380, 62)
        Me.LicenceCodeTextBox.Name = "LicenceCodeTextBox"
        Me.LicenceCodeTextBox.TabIndex = 18
        Me.LicenceCodeTextBox.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Company Name :"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Company Address :"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(30, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Telephone :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(30, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Fax :"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 206)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Contact Name :"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 232)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 16)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "Contact Email :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CompanyNameTextBox
        '
        Me.CompanyNameTextBox.Location = New System.Drawing.Point(108, 36)
        Me.CompanyNameTextBox.Name = "CompanyNameTextBox"
        Me.CompanyNameTextBox.Size = New System.Drawing.Size(164, 20)
        Me.CompanyNameTextBox.TabIndex = 2
        Me.CompanyNameTextBox.Text = ""
        '
        'CompanyAddressTextBox
        '
        Me.CompanyAddressTextBox.Location = New System.Drawing.Point(108, 62)
        Me.CompanyAddressTextBox.Multiline = True
        Me.CompanyAddressTextBox.Name = "CompanyAddressTextBox"
        Me.CompanyAddressTextBox.Size = New System.Drawing.Size(164, 72)
        Me.CompanyAddressTextBox.TabIndex = 4
        Me.CompanyAddressTextBox.Text = ""
        '
        'CompanyTelephoneTextBox
        '
        Me.CompanyTelephoneTextBox.Location = New System.Drawing.Point(108, 146)
        Me.CompanyTelephoneTextBox.Name = "CompanyTelephoneTextBox"
        Me.CompanyTelephoneTextBox.Size = New System.Drawing.Size(164, 20)
        Me.CompanyTelephoneTextBox.TabIndex = 6
        Me.CompanyTelephoneTextBox.Text = ""
        '
        'CompanyFaxTextBox
        '
        Me.CompanyFaxTextBox.Location = New System.Drawing.Point(108, 172)
        Me.CompanyFaxTextBox.Name = "CompanyFaxTextBox"
        Me.CompanyFaxTextBox.Size = New System.Drawing.Size(164, 20)
        Me.CompanyFaxTextBox.TabIndex = 8
        Me.CompanyFaxTextBox.Text = ""
        '
        'ContactNameTextBox
        '
        Me.ContactNameTextBox.Location = New System.Drawing.Point(108, 204)
        Me.ContactNameTextBox.Name = "ContactNameTextBox"
        Me.ContactNameTextBox.Size = New System.Drawing.Size(164, 20)
        Me.ContactNameTextBox.TabIndex = 10
        Me.ContactNameTextBox.Text = ""
        '
        'ContactEmailTextBox
        '
        Me.ContactEmailTextBox.Location = New System.Drawing.Point(108, 230)
        Me.ContactEmailTextBox.Name = "ContactEmailTextBox"
        Me.ContactEmailTextBox.Size = New System.Drawing.Size(164, 20)
        Me.ContactEmailTextBox.TabIndex = 12
        Me.ContactEmailTextBox.Text = ""
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(314, 92)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(66, 16)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Contact Us :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(380, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 16)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Example Park"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(380, 124)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(89, 16)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Sampletown"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(380, 140)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 16)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Exampleshire"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(380, 156)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 16)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "EX1 1AA"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(380, 176)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(110, 16)
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "+44 (0) 1632 960000"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(350, 194)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(30, 16)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Fax :"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(340, 212)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 16)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Email :"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(328, 232)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(52, 16)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Website :"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(380, 194)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(109, 16)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "+44 (0) 1632 960001"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(316, 176)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(64, 16)
        Me.Label19.TabIndex = 25
        Me.Label19.Text = "Telephone :"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(380, 212)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(154, 18)
        Me.LinkLabel1.TabIndex = 30
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "info@structural-software.example"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(380, 232)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(178, 18)
        Me.LinkLabel2.TabIndex = 32
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "http://www.structural-software.example"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(380, 92)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(131, 16)
        Me.Label20.TabIndex = 20
        Me.Label20.Text = "Example Structures Co"
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(6, 8)
        Me.HeaderLabel.Name = "HeaderLabel"
        Me.HeaderLabel.Size = New System.Drawing.Size(492, 16)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Please Enter Your Details Below"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ContactPositionTextBox
        '
        Me.ContactPositionTextBox.Location = New System.Drawing.Point(108, 256)
        Me.ContactPositionTextBox.Name = "ContactPositionTextBox"
        Me.ContactPositionTextBox.Size = New System.Drawing.Size(164, 20)
        Me.ContactPositionTextBox.TabIndex = 14
        Me.ContactPositionTextBox.Text = ""
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(6, 260)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(102, 16)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "Contact Position :"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LicenceForm
        '
        Me.AcceptButton = Me.RegisterButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(564, 288)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.ContactPositionTextBox)
        Me.Controls.Add(Me.ContactEmailTextBox)
        Me.Controls.Add(Me.ContactNameTextBox)
        Me.Controls.Add(Me.CompanyFaxTextBox)
        Me.Controls.Add(Me.CompanyTelephoneTextBox)
        Me.Controls.Add(Me.CompanyAddressTextBox)
        Me.Controls.Add(Me.CompanyNameTextBox)
        Me.Controls.Add(Me.LicenceCodeTextBox)
        Me.Controls.Add(Me.LicenceKeyTextBox)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RegisterButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenceForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Licence Registration"
        Me.ResumeLayout(False)

    End Sub

End Class
