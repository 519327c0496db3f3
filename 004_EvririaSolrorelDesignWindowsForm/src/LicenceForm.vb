Imports Microsoft.Win32
Imports System.Management
Imports System.Text
Imports System.IO
Imports Evriria.Configuration.ApplicationSettings

''' <summary>
''' Licence registration dialog. The key shown to the user comes from machine identifiers. A stored
''' or entered code must equal the code that SolrorelReg.clsGenCodes derives from that key before
''' the dialog reports OK. Registration can first try a code fetched from a web service and then
''' fall back to a code the user types in.
''' </summary>
Public Class LicenceForm

    Private Declare Function GetVolumeInformationA Lib "kernel32" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As System.Text.StringBuilder, ByRef nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As System.Text.StringBuilder, ByRef nFileSystemNameSize As Integer) As Integer

    Private _licenceKey As String
    Private _webLicenceCode As String
    ''' <summary>
    ''' Per-user settings file that the licence code is exported to, built as the startup folder
    ''' plus the process name plus ".exe.config." plus the Windows user name. Separate Windows
    ''' accounts therefore export to separate files.
    ''' </summary>
    Private _userSettingsPath As String = Application.StartupPath & "\" & Process.GetCurrentProcess.ProcessName & ".exe.config." & Environment.UserName

#Region "Properties"

    ''' <summary>
    ''' Set in LicenceForm_Load and read by RegisterButton_Click. A click therefore relies on the
    ''' Load handler having already filled it.
    ''' </summary>
    Public Property LicenceKey() As String
        Get
            Return _licenceKey
        End Get
        Set(ByVal Value As String)
            _licenceKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last code returned by GetWebLicenceCode. It is empty when the request or the parse
    ''' failed.
    ''' </summary>
    Public Property WebLicenceCode() As String
        Get
            Return _webLicenceCode
        End Get
        Set(ByVal Value As String)
            _webLicenceCode = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' The key is built from the Windows product ID followed by the processor IDs. Only the digits
    ''' of that combined text affect the result. The key is shown so the user can quote it when
    ''' asking for a code by hand.
    ''' </summary>
    Private Sub LicenceForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Get the LicenceKey using the Windows ProductID & the Processor ID
        LicenceKey = GetLicenceKey(GetWindowsProductID() & GetProcessorID())
        LicenceKeyTextBox.Text = LicenceKey
    End Sub

    ''' <summary>
    ''' Recomputes the key from the hardware rather than using the LicenceKey property. This lets it
    ''' run before the form is loaded, which is when ShowDialog calls it.
    ''' </summary>
    Private Function IsAlreadyLicenced() As Boolean
        Log("IsAlreadyLicenced [A]")
        ' Get the LicenceKey using the Windows ProductID & the Processor ID
        Dim LicenceKey As String = GetLicenceKey(GetWindowsProductID() & GetProcessorID())

        Log("IsAlreadyLicenced [B] [" & LicenceKey & "]")

        ' Generate the Licence Code from this LicenceKey
        Dim objLicenceCode As New SolrorelReg.clsGenCodes
        Log("IsAlreadyLicenced [C]")

        ' The same constant 3838 is passed at every GetLicenceCode call. A stored code only
        ' matches if the generator input stays identical to the one used in RegisterButton_Click.
        Dim LicenceCode As String = objLicenceCode.GetLicenceCode(3838, LicenceKey)

        Log("IsAlreadyLicenced [D]")

        ' Is there a Licence Code stored in the ApplicationSettings ?
        Dim StoredLicenceCode As String = SharedInstance("LicenceCode", "").Value

        Log("IsAlreadyLicenced [E] [" & (StoredLicenceCode = LicenceCode).ToString & "]")

        Return StoredLicenceCode = LicenceCode
    End Function

    ''' <summary>
    ''' Declared with Overloads, so it hides Form.ShowDialog rather than overriding it. The licence
    ''' check only runs when the call is made through a LicenceForm-typed variable.
    ''' </summary>
    Public Overloads Function ShowDialog() As DialogResult
        If IsAlreadyLicenced() Then
            ' We are already licenced so just return as if the Licence Registration was successful
            Return DialogResult.OK
        End If
        ' No Licence so show the licence registration form
        Return MyBase.ShowDialog()
    End Function

    Public Overloads Function ShowDialog(ByVal owner As IWin32Window) As DialogResult
        If IsAlreadyLicenced() Then
            ' We are already licenced so just return as if the Licence Registration was successful
            Return DialogResult.OK
        End If
        ' No Licence so show the licence registration form
        Return MyBase.ShowDialog(owner)
    End Function

    ''' <summary>
    ''' Escape closes the form. The function never assigns a return value, so it yields False for
    ''' every key.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Escape
                Me.Close()
        End Select

    End Function

    ''' <summary>
    ''' Uses a two-pass flow keyed on whether LicenceCodeTextBox is empty. The first pass asks the
    ''' web service for a code. After any failure the text box is enabled, and the next click checks
    ''' the code the user typed against the locally generated one.
    ''' </summary>
    Private Sub RegisterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click

        Log("RegisterButton_Click [A]")

        If IsEntryValid() = True Then
            Log("RegisterButton_Click [B]")
            ' An empty box means no manual code has been entered yet, so the web route is tried
            ' first.
            If LicenceCodeTextBox.Text = "" Then
                Log("RegisterButton_Click [C]")
                ' It is the first time through so just get the web Licence Code    
                WebLicenceCode = GetWebLicenceCode(LicenceKey)
                Log("RegisterButton_Click [D]")

                ' If we have an WebLicenceCode then check it against the locally generated Licence Code
                If WebLicenceCode <> "" And WebLicenceCode <> "INVALID_EMAIL" Then
                    Log("RegisterButton_Click [E]")
                    ' Generate the Licence Code from this LicenceKey
                    Dim objLicenceCode As New SolrorelReg.clsGenCodes
                    Log("RegisterButton_Click [F]")

                    Dim LicenceCode As String = objLicenceCode.GetLicenceCode(3838, LicenceKey)

                    Log("RegisterButton_Click [G]")

                    ' The web code is only accepted if it equals the local code. A reply for a
                    ' different key or program is therefore rejected.
                    If WebLicenceCode = LicenceCode Then
                        Log("RegisterButton_Click [H]")
                        Log("RegisterButton_Click [I]")
                        ' The setting is assigned before Export so that the exported file contains
                        ' the new code.
                        SharedInstance("LicenceCode").Value = WebLicenceCode
                        Log("RegisterButton_Click [J]")
                        SharedInstance.Export(_userSettingsPath)
                        Log("RegisterButton_Click [K]")
                        ' Setting DialogResult on a modal form closes it. This OK is what the
                        ' caller of ShowDialog receives.
                        DialogResult = System.Windows.Forms.DialogResult.OK
                        Log("RegisterButton_Click [L]")
                    Else
                        Log("RegisterButton_Click [M]")
                        ErrorProvider1.SetError(LicenceCodeTextBox, "Licence Code Error. Please Try Again Or Contact Solrorel")
                        Log("RegisterButton_Click [N]")
                        ' Enabling the box lets the user type a code. Once it holds text, the next
                        ' click takes the manual branch below instead of calling the web service
                        ' again.
                        LicenceCodeTextBox.Enabled = True
                        Log("RegisterButton_Click [O]")
                        HeaderLabel.Text = "Please Enter Your Details Below And Contact Solrorel For A Licence Code"
                        Log("RegisterButton_Click [P]")
                    End If
                Else
                    Log("RegisterButton_Click [Q]")
                    ErrorProvider1.SetError(LicenceCodeTextBox, "Licence Code Error. Please Try Again Or Contact Solrorel")
                    Log("RegisterButton_Click [R]")
                    LicenceCodeTextBox.Enabled = True
                    Log("RegisterButton_Click [S]")
                    HeaderLabel.Text = "Please Enter Your Details Below And Contact Solrorel For A Licence Code"
                    Log("RegisterButton_Click [T]")
                End If
            Else
                Log("RegisterButton_Click [U]")
                ' Licence Code is in the TextBox so we have been through once and it failed to match locally and Web
                ' Generate the Licence Code from this LicenceKey
                Dim objLicenceCode As New SolrorelReg.clsGenCodes
                Log("RegisterButton_Click [V]")

                Dim LicenceCode As String = objLicenceCode.GetLicenceCode(3838, LicenceKey)

                Log("RegisterButton_Click [W]")

                ' This is an exact, case-sensitive string comparison against the generated code.
                ' Any surrounding spaces typed by the user make it fail.
                If LicenceCodeTextBox.Text = LicenceCode Then
                    Log("RegisterButton_Click [X]")

                    SharedInstance("LicenceCode").Value = LicenceCodeTextBox.Text
                    Log("RegisterButton_Click [Y]")
                    SharedInstance.Export(_userSettingsPath)
                    Log("RegisterButton_Click [Z]")
                    DialogResult = System.Windows.Forms.DialogResult.OK
                    Log("RegisterButton_Click [1]")
                Else
                    Log("RegisterButton_Click [2]")
                    ErrorProvider1.SetError(LicenceCodeTextBox, "Licence Code Error. Please Try Again Or Contact Solrorel for a Valid Licence Code")
                    Log("RegisterButton_Click [3]")
                    LicenceCodeTextBox.Enabled = True
                    Log("RegisterButton_Click [4]")
                    HeaderLabel.Text = "Please Enter Your Details Below And Contact Solrorel For A Licence Code"
                    Log("RegisterButton_Click [5]")
                End If
                Log("RegisterButton_Click [6]")
            End If
            Log("RegisterButton_Click [7]")
        End If
        Log("RegisterButton_Click [8]")
    End Sub

    ''' <summary>
    ''' Sends the key and the company and contact details as query parameters. It then cuts the code
    ''' out of the HTML reply by locating three markers in sequence. For example, a reply containing
    ''' "Licence Code &lt;/font&gt;&lt;/strong&gt;&lt;td&gt;&lt;font face=""Verdana, Arial,
    ''' Helvetica, sans-serif""&gt;ABC123&lt;/font&gt;" yields "ABC123". Any exception, including a
    ''' bad Substring range, returns "".
    ''' </summary>
    Public Function GetWebLicenceCode(ByVal licenceKey As String) As String

        ' Get Variables from Form
        Dim CompanyName As String = CompanyNameTextBox.Text
        Dim CompanyAddress As String = CompanyAddressTextBox.Text
        Dim CompanyTelephone As String = CompanyTelephoneTextBox.Text
        Dim CompanyFax As String = CompanyFaxTextBox.Text
        Dim ContactName As String = ContactNameTextBox.Text
        Dim ContactEmail As String = ContactEmailTextBox.Text
        Dim ContactPosition As String = ContactPositionTextBox.Text

        Log("GetWebLicenceCode [A]")

        Dim strUrl As String
        Dim client As New System.Net.WebClient()
        Log("GetWebLicenceCode [B]")

        Dim LCStartPos As Integer
        Dim LCEndPos As Integer
        Dim LCOffset As Integer
        Dim LCSearchString As String
        Dim objStreamReader As IO.StreamReader
        Dim objStreamContents As String
        Dim LicenceCode As String
        Dim Err As Exception

        ' Each value is passed through Uri.EscapeDataString, so characters such as "&" or spaces
        ' in the company details cannot break the query string. A Nothing key is sent as empty.
        strUrl = "http://www.structural-software.example/software_authorisation/authorise.asp?prog_id=3&key=" & Uri.EscapeDataString(If(licenceKey, "")) & "&coname=" & Uri.EscapeDataString(CompanyName) & "&coadd1=" & Uri.EscapeDataString(CompanyAddress) & "&tel=" & Uri.EscapeDataString(CompanyTelephone) & "&fax=" & Uri.EscapeDataString(CompanyFax) & "&contact=" & Uri.EscapeDataString(ContactName) & "&email=" & Uri.EscapeDataString(ContactEmail)
        Log("GetWebLicenceCode [C] [" & strUrl & "]")

        Try
            Log("GetWebLicenceCode [D]")
            ' Read the text from the web site
            objStreamReader = New IO.StreamReader(client.OpenRead(strUrl))
            Log("GetWebLicenceCode [E]")
            objStreamContents = objStreamReader.ReadToEnd()
            Log("GetWebLicenceCode [F]")

            'Close the reader
            objStreamReader.Close()
            Log("GetWebLicenceCode [G]")

            ' Look for the unique text reply indicating the start of the Licence Code position
            Log("GetWebLicenceCode [H]")
            LCSearchString = "Licence Code </font></strong>"
            Log("GetWebLicenceCode [I]")
            ' The position just past the label marker is where the search for the value's font tag
            ' starts. Starting there skips earlier font tags in the page.
            LCStartPos = objStreamContents.IndexOf(LCSearchString) + LCSearchString.Length
            Log("GetWebLicenceCode [J]")
            LCSearchString = "<font face=""Verdana, Arial, Helvetica, sans-serif"">"
            Log("GetWebLicenceCode [K]")
            ' LCOffset points at the first character of the code, immediately after the opening
            ' font tag.
            LCOffset = objStreamContents.IndexOf(LCSearchString, LCStartPos) + LCSearchString.Length
            Log("GetWebLicenceCode [L]")
            LCSearchString = "</font>"
            Log("GetWebLicenceCode [M]")
            ' The search for the closing tag starts at LCOffset, so it finds the tag that ends the
            ' code itself.
            LCEndPos = (objStreamContents.IndexOf(LCSearchString, LCOffset))
            Log("GetWebLicenceCode [N] [" & LCEndPos.ToString & "]")

            ' Pluck out the Licence Code
            LicenceCode = objStreamContents.Substring(LCOffset, LCEndPos - LCOffset)
            Log("GetWebLicenceCode [O]")

            Return LicenceCode

        Catch Err
            Log("GetWebLicenceCode [P] [" & Err.Message & "]")
            Log("GetWebLicenceCode [Q] [" & Err.Source & "]")
            Log("GetWebLicenceCode [R] [" & Err.StackTrace & "]")

            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Clears every error mark first so that marks from an earlier click do not linger. It then
    ''' checks the fields in form order and stops at the first failure, so at most one field is
    ''' flagged per click.
    ''' </summary>
    Private Function IsEntryValid() As Boolean

        ErrorProvider1.SetError(CompanyNameTextBox, "")
        ErrorProvider1.SetError(CompanyAddressTextBox, "")
        ErrorProvider1.SetError(CompanyTelephoneTextBox, "")
        ErrorProvider1.SetError(CompanyFaxTextBox, "")
        ErrorProvider1.SetError(ContactNameTextBox, "")
        ErrorProvider1.SetError(ContactEmailTextBox, "")
        ErrorProvider1.SetError(ContactPositionTextBox, "")

        If CompanyNameTextBox.Text = "" Then
            ErrorProvider1.SetError(CompanyNameTextBox, "Required Field")
            Return False
        End If

        If CompanyAddressTextBox.Text = "" Then
            ErrorProvider1.SetError(CompanyAddressTextBox, "Required Field")
            Return False
        End If

        If CompanyTelephoneTextBox.Text = "" Then
            ErrorProvider1.SetError(CompanyTelephoneTextBox, "Required Field")
            Return False
        End If

        If CompanyFaxTextBox.Text = "" Then
            ErrorProvider1.SetError(CompanyFaxTextBox, "Required Field")
            Return False
        End If

        If ContactNameTextBox.Text = "" Then
            ErrorProvider1.SetError(ContactNameTextBox, "Required Field")
            Return False
        End If

        ' The only email check is that the text is non-empty and contains "@".
        If ContactEmailTextBox.Text = "" OrElse InStr(ContactEmailTextBox.Text, "@") = 0 Then
            ErrorProvider1.SetError(ContactEmailTextBox, "Invalid Email Address")
            Return False
        End If

        If ContactPositionTextBox.Text = "" Then
            ErrorProvider1.SetError(ContactPositionTextBox, "Required Field")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Collects digits from sourceKey into groups of eight and adds each group to a running total.
    ''' After each full group, total Mod 26 picks a letter. The final total is padded to nine digits
    ''' and split into three triplets. Example: "12345678abc9" gives a first group of 12345678.
    ''' 12345678 Mod 26 = 20, and 65 + 20 = 85 gives "U". The leftover "9" makes the total 12345687,
    ''' so the result is "U-012-345-687".
    ''' </summary>
    Public Function GetLicenceKey(ByVal sourceKey As String) As String


        ' These log lines query the registry and WMI again, independently of sourceKey.
        ' GetWindowsLicenseInfo is only written to the log here and does not feed the key.
        Log("GetLicenceKey [A] [" & GetWindowsProductID() & "]")
        Log("GetLicenceKey [B-1] [" & GetProcessorID() & "]")
        Log("GetLicenceKey [B-2] [" & GetWindowsLicenseInfo() & "]")
        Log("GetLicenceKey [B-3] [" & GetWindowsProductID() & GetWindowsLicenseInfo() & "]")
        Log("GetLicenceKey [C] [" & sourceKey & "]")

        Dim ctr As Integer = 0
        Dim val As String = ""
        ' "Z" is used when no full group of eight digits occurs. It also stays whenever every full
        ' group lands on a skipped letter.
        Dim chrLast As Char = "Z"

        ' Add up the digits of the source key in groups of eight
        '   and derive the leading character as an alpha from the running total Mod 26
        Log("GetLicenceKey [D]")
        For Each ch As Char In sourceKey.ToCharArray
            ' Non-digits are skipped without resetting val. Digits separated by letters, as in hex
            ' processor IDs, still join the same group.
            If Char.IsNumber(ch) Then
                val &= ch
            End If
            If val.Length = 8 Then
                ' We now have a contiguous group of eight numerics
                ctr += CType(val, Integer)
                ' Calculate the leading character alpha, skipping O and I
                Dim theChar As Integer = Asc("A") + (ctr Mod 26)
                ' When the total lands on O (remainder 14) or I (remainder 8), the previous letter
                ' is kept rather than replaced.
                If theChar <> Asc("O") AndAlso theChar <> Asc("I") Then
                    chrLast = Chr(theChar)
                End If
                Log("GetLicenceKey [E] [" & ctr.ToString & "]")
                Log("GetLicenceKey [F] [" & theChar.ToString & "]")
                Log("GetLicenceKey [G] [" & CStr(chrLast) & "]")
                val = ""
            End If
        Next

        Log("GetLicenceKey [H]")
        ' A trailing partial group of fewer than eight digits is added to the total. It does not
        ' change the leading letter.
        If val.Length <> 0 Then
            ctr += CType(val, Integer)
        End If

        Log("GetLicenceKey [I] [" & ctr.ToString & "]")

        ' PadLeft(9) guarantees the three Substring calls have nine characters to work on.
        val = ctr.ToString.PadLeft(9, "0")
        Log("GetLicenceKey [J] [" & val & "]")
        Log("GetLicenceKey [K] [" & String.Format("{0}-{1}-{2}-{3}", chrLast, val.Substring(0, 3), val.Substring(3, 3), val.Substring(6, 3)) & "]")

        Return String.Format("{0}-{1}-{2}-{3}", chrLast, val.Substring(0, 3), val.Substring(3, 3), val.Substring(6, 3))

    End Function

    ''' <summary>
    ''' Reads ProductID from HKLM\Software\Microsoft\Windows NT\CurrentVersion. If that value is
    ''' absent, it falls back to the computer name, which contributes no digits if the name has
    ''' none.
    ''' </summary>
    Private Function GetWindowsProductID() As String


        Log("GetWindowsProductID [A]")
        ' Get the Windows Product ID from the Registry
        Dim objRegImage As Object
        Dim rKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion")
        Log(String.Format("GetWindowsProductID [B] [{0}]", rKey.Name))
        objRegImage = rKey.GetValue("ProductID")
        Log("GetWindowsProductID [C]")
        Dim lngProductID As String = ""

        If objRegImage Is Nothing Then
            Log("GetWindowsProductID [D]")
            lngProductID = My.Computer.Name
        Else
            Log("GetWindowsProductID [E]")
            lngProductID = objRegImage.ToString
        End If
        Log(String.Format("GetWindowsProductID [F] [{0}]", lngProductID))

        rKey.Close()
        Log("GetWindowsProductID [G]")

        Return lngProductID
    End Function

    ''' <summary>
    ''' Reads LicenseInfo, or DigitalProductId if LicenseInfo is absent. Each byte is appended as
    ''' its decimal text with no separator, so bytes {1, 23} give "123". It returns "" when neither
    ''' value exists.
    ''' </summary>
    Private Function GetWindowsLicenseInfo() As String

        ' Get the Windows licence information from the Registry
        Dim objRegImage As Object
        Dim rKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion")
        objRegImage = rKey.GetValue("LicenseInfo")
        Dim bLicenseInfo() As Byte
        If objRegImage Is Nothing Then
            objRegImage = rKey.GetValue("DigitalProductId")
            If Not objRegImage Is Nothing Then
                bLicenseInfo = CType(objRegImage, Byte())
            End If
        Else
            bLicenseInfo = CType(objRegImage, Byte())
        End If
        rKey.Close()


        Dim strWindowsLicenseInfo As String = ""
        If bLicenseInfo IsNot Nothing Then
            For Each b As Byte In bLicenseInfo
                strWindowsLicenseInfo &= b.ToString()
            Next
        End If
        Return strWindowsLicenseInfo

    End Function

    ''' <summary>
    ''' Concatenates the ProcessorId of every Win32_Processor instance returned by WMI, in
    ''' enumeration order. A machine with several processors yields a longer string and therefore a
    ''' different key.
    ''' </summary>
    Private Function GetProcessorID() As String


        Dim SearchProcessor As New ManagementObjectSearcher("Select * from Win32_Processor")
        Dim objectMOC As ManagementObjectCollection = SearchProcessor.Get()
        Dim ResultsProcessor As String = ""
        For Each objectMO As ManagementObject In objectMOC
            ResultsProcessor &= objectMO.Item("ProcessorID").ToString
        Next

        Return ResultsProcessor

    End Function

    ''' <summary>
    ''' Opens, appends one timestamped line to, and closes a per-user daily log in the entry
    ''' assembly's folder on every call. The file name combines the user name and the date in
    ''' yyyy-MM-dd form.
    ''' </summary>
    Private Sub Log(ByVal logText As String)

        Dim objStreamWriter As IO.StreamWriter = New IO.StreamWriter(ApplicationStartupPath() & "\" & Environment.UserName & " " & Now.ToString("yyyy-MM-dd") & ".log", True)
        objStreamWriter.WriteLine(Now.ToString & " : " & logText)
        objStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Uses the entry assembly's folder for the log file, while _userSettingsPath uses
    ''' Application.StartupPath.
    ''' </summary>
    Private Function ApplicationStartupPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)
    End Function

End Class
