''' <summary>
''' The licence check, which the window's first activation runs: with the licence component's
''' stand-in no licence is found, so the start refuses, says so and closes. The registration form,
''' which that refusal never lets open, asks for every field and an e-mail address with an @
''' before it goes to the web; its Register button's handler is called as the button would.
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub TheStartRefusesWithoutALicenceSaysSoAndCloses()
        If Not InOwnProcess(GetType(LicenceTests)) Then Return
        Dim explorer As New ProjectExplorer()
        Dim windowHandle As IntPtr = explorer.Handle
        Dim message As String = Nothing
        WhenShown(Of Form)(Sub(box)
                               message = CStr(Field(box, "msgbox_text"))
                               box.Close()
                           End Sub, "MessageBoxForm")
        GetType(ProjectExplorer).GetMethod("ProjectExplorer_Activated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(explorer, New Object() {explorer, EventArgs.Empty})
        Assert.StartsWith("Licence problem - Please contact Solrorel!", message)
        Assert.True(explorer.IsDisposed)
    End Sub

    <Fact>
    Public Sub RegistrationAsksForEveryFieldAndAnEmailAddress()
        If Not InOwnProcess(GetType(LicenceTests)) Then Return
        Dim registration As New LicenceForm()
        Dim errors As ErrorProvider = CType(Field(registration, "ErrorProvider1"), ErrorProvider)
        Dim register As Reflection.MethodInfo = GetType(LicenceForm).GetMethod("RegisterButton_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim fields() As String = {"CompanyNameTextBox", "CompanyAddressTextBox", "CompanyTelephoneTextBox", "CompanyFaxTextBox", "ContactNameTextBox", "ContactEmailTextBox", "ContactPositionTextBox"}
        For Each name As String In fields
            register.Invoke(registration, New Object() {Field(registration, "RegisterButton"), EventArgs.Empty})
            Assert.Equal(If(name = "ContactEmailTextBox", "Invalid Email Address", "Required Field"), errors.GetError(CType(Field(registration, name), Control)))
            CType(Field(registration, name), Control).Text = If(name = "ContactEmailTextBox", "sales.example.com", "Test")
            If name = "ContactEmailTextBox" Then
                register.Invoke(registration, New Object() {Field(registration, "RegisterButton"), EventArgs.Empty})
                Assert.Equal("Invalid Email Address", errors.GetError(CType(Field(registration, name), Control)))
                CType(Field(registration, name), Control).Text = "sales@example.com"
            End If
        Next
        Assert.Equal(DialogResult.None, registration.DialogResult)
    End Sub

End Class
