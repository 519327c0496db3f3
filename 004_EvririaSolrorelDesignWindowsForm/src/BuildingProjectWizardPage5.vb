Imports System.Reflection
Imports System.IO
Imports System.Net
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Design.Controls

''' <summary>
''' Lets the user describe the building's site and writes each entry into the shared project's Site
''' object, while handlers for that Site's events copy its values back into the controls. A post
''' code is looked up by loading a map page into the embedded browser. When the page finishes
''' loading, its body text is parsed for coordinates, and calculateSiteId turns them into a grid
''' reference on the Site. Most inputs are disabled while a lookup is pending; editing the post code
''' or the browser finishing re-enables them. Finishing checks that a site exists or that loads are
''' overridden, then runs the wind-pressure calculations in sequence.
''' </summary>
Public Class BuildingProjectWizardPage5
    Inherits WizardPageFormBase

#Region " Private Declarations "
    Dim myStreamReader As StreamReader
    ''' <summary>
    ''' Assigned from Project.SharedInstance.Site when the page is shown. Until then it is Nothing,
    ''' so the combo and check box handlers test it before writing, because their change events can
    ''' fire earlier.
    ''' </summary>
    Private WithEvents prjSite As Site
    Dim bStartMonthEnabled As Boolean
    Dim bDurationEnabled As Boolean
#End Region

    Public Sub New()
        MyBase.New(5, 4, 6, "Building Project Wizard", "Site Details", "Enter the details of the building's site, or override the calculated wind loads")

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The start months in the order of Site.StartMonths, which the show handler selects by index.
        cmbStartMonth.Items.AddRange([Enum].GetNames(GetType(Site.StartMonths)))

    End Sub

#Region " Private Method "

    ''' <summary>
    ''' Replaces default tab order at the page's edges so focus moves to the host's buttons. The
    ''' page sits two levels below either a WizardContainer (Back/Next) or a PageContainer
    ''' (Cancel/OK). Returning True consumes the key; returning False leaves it to normal
    ''' processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab 'Tab pressed
                If chkOrientationUnknown.Focused Then
                    ' When orientation is unknown the angle box is disabled, so Tab goes straight
                    ' to the host's forward button instead of to the angle box.
                    If chkOrientationUnknown.Checked Then
                        If TypeOf Me.Parent.Parent Is WizardContainer Then
                            CType(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                        Else
                            CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
                        End If
                    Else
                        txtAngle.Focus()
                    End If
                    Return True
                ElseIf txtAngle.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnNext.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnOK.Focus()
                    End If
                    Return True
                End If
            Case Keys.Tab Or Keys.Shift Or Keys.Back 'Shift-Tab pressed
                ' Only the post code box, the first stop in the tab order, redirects backwards, to
                ' Back in a wizard or Cancel in a page container.
                If txtPostCode.Focused Then
                    If TypeOf Me.Parent.Parent Is WizardContainer Then
                        CType(Me.Parent.Parent, WizardContainer).btnBack.Focus()
                    Else
                        CType(Me.Parent.Parent, PageContainer).btnCancel.Focus()
                    End If
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Cancel and Back always proceed; nothing on the page blocks them.
    ''' </summary>
    Public Overrides Function CancelValidation() As Boolean
        Return True
    End Function

    Public Overrides Function BackValidation() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Next is offered only while chkOverride is checked. Dynamic pressures are computed before
    ''' leaving so the following page can show or override loads based on current site values.
    ''' </summary>
    Public Overrides Function NextValidation() As Boolean
        Project.SharedInstance.DynamicPressures.Calculate()
        Return True
    End Function

    ''' <summary>
    ''' Accumulates rather than replaces: the message is appended to errortxt and errorCount is
    ''' incremented, so several checks can share one message box. It fails only when the loads are
    ''' not overridden and the Site has no selected site.
    ''' </summary>
    Private Function ValidSite(ByRef errorCount As Integer, ByRef errortxt As String) As Boolean
        If chkOverride.Checked = False AndAlso Not Project.SharedInstance.Site.SiteSelected Then
            errortxt = String.Format("{0}A site must be selected or you must override the calculated wind loads{1}", errortxt, vbCrLf)
            errorCount += 1
            Return False
        End If

        Return True
    End Function

    Public Overrides Function FinishValidation() As Boolean
        Dim iError As Integer = 0
        Dim sErrorText As String = ""
        ' Set only when a check fails. Because iError is above zero only after a failure, the
        ' Focus call below never runs on Nothing.
        Dim cFocusControl As Control = Nothing

        If Not ValidSite(iError, sErrorText) Then
            If cFocusControl Is Nothing Then cFocusControl = txtGridRef
        End If

        If iError > 0 Then
            MsgBox(sErrorText, MsgBoxStyle.Critical, "Incorrect Inputs")
            cFocusControl.Focus()
            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        ' All four stages run under a wait cursor, with dynamic pressures first, as NextValidation
        ' also computes.
        Project.SharedInstance.DynamicPressures.Calculate()
        Project.SharedInstance.ExternalPressureCoefficients.Calculate()
        Project.SharedInstance.InternalPressureCoefficients.Calculate()
        Project.SharedInstance.OverallAppliedWindLoads.Calculate()

        ' The hosting form must be owned by a ProjectExplorer. Otherwise the cast fails or p is
        ' Nothing, and the next line throws.
        Dim p As ProjectExplorer = CType(Me.ParentForm.Owner, ProjectExplorer)
        ' With automatic design calculations on, the design is recalculated at once; otherwise it
        ' is only flagged dirty for a later run.
        If p.AutomaticDesignCalculations Then
            p.DesignCalculations()
        Else
            Project.SharedInstance.IsDesignDirty = True
        End If

        Cursor.Current = Cursors.Default

        Return True
    End Function

    ''' <summary>
    ''' OK in a page container performs the same validation and calculation as Finish in the wizard.
    ''' </summary>
    Public Overrides Function OkValidation() As Boolean
        Return FinishValidation()
    End Function

#End Region

    ''' <summary>
    ''' Probes the map site with a synchronous request, which blocks until the server answers or the
    ''' request fails. Any exception, whether DNS, timeout or HTTP error, disables post code entry.
    ''' Success re-enables it.
    ''' </summary>
    Private Sub CheckInternetConnection()
        Try

            ' Create a request to the map site's home page
            Dim request As WebRequest = WebRequest.Create(New Uri("http://www.streetmap.co.uk"))

            ' Get the response from the server and close the connection
            Dim response As WebResponse = request.GetResponse()
            response.Close()
            request.Abort()

            ' Success! We're connected!
            lblPostCode.Enabled = True
            txtPostCode.Enabled = True

        Catch ex As Exception
            ' We failed to make a connection
            lblPostCode.Enabled = False
            txtPostCode.Enabled = False

        End Try
    End Sub

    ''' <summary>
    ''' The post code is inserted into the lookup URL as typed. Navigation is asynchronous, and the
    ''' result is handled in WebBrowser2_DocumentCompleted.
    ''' </summary>
    Private Sub LoadStreetMap()
        Dim sURL As String = String.Format("http://www.streetmap.co.uk/streetmap.dll?postcode2map?{0}", txtPostCode.Text)
        WebBrowser2.Navigate(sURL)
    End Sub

    ''' <summary>
    ''' Builds a grid reference from the page text and stores it on the Site. xValue and yValue hold
    ''' the leading four characters of each coordinate; iReturn and jReturn are the text positions
    ''' where each coordinate starts. The function always returns True once it reaches the end.
    ''' </summary>
    Private Function calculateSiteId(ByVal htmlDoc As String, ByVal xValue As Integer, ByVal yValue As Integer, ByVal iReturn As Integer, ByVal jReturn As Integer) As Boolean
        ' Only cells whose indices are multiples of 100 from 0 to 400 hold a letter. The lookup
        ' below expects nx and ny to land on one of them.
        Dim grid(400, 400) As String

        grid(0, 0) = "V"
        grid(100, 0) = "W"
        grid(200, 0) = "X"
        grid(300, 0) = "Y"
        grid(400, 0) = "Z"

        grid(0, 100) = "Q"
        grid(100, 100) = "R"
        grid(200, 100) = "S"
        grid(300, 100) = "T"
        grid(400, 100) = "U"

        grid(0, 200) = "L"
        grid(100, 200) = "M"
        grid(200, 200) = "N"
        grid(300, 200) = "O"
        grid(400, 200) = "P"

        grid(0, 300) = "F"
        grid(100, 300) = "G"
        grid(200, 300) = "H"
        grid(300, 300) = "J"
        grid(400, 300) = "K"

        grid(0, 400) = "A"
        grid(100, 400) = "B"
        grid(200, 400) = "C"
        grid(300, 400) = "D"
        grid(400, 400) = "E"

        ' Re-reads each coordinate up to its E or N suffix and keeps characters 1 to 3 of the
        ' six-wide padded text. Example: "412345" gives x = 123, while the caller passed xValue =
        ' 4123.
        Dim xNE As Integer = InStr(iReturn, htmlDoc, "E")
        Dim xStr As String = Mid(htmlDoc, iReturn, xNE - iReturn)
        Dim x As Integer = xStr.PadLeft(6).Substring(1, 3)

        Dim yNE As Integer = InStr(jReturn, htmlDoc, "N")
        Dim yStr As String = Mid(htmlDoc, jReturn, yNE - jReturn)
        Dim y As Integer = yStr.PadLeft(6).Substring(1, 3)

        ' Continuing the example: 4123 + 10000 − 123 = 14000, then /10 gives 1400. For a y text
        ' "234567": 2345 + 5000 − 345 = 7000, then /10 gives 700.
        xValue += 10000
        yValue += 5000

        xValue = xValue - x
        yValue = yValue - y
        xValue = xValue / 10
        yValue = yValue / 10

        'use x & y to calc the identifier
        Dim intResultxValue As Integer = xValue
        Dim intResultyValue As Integer = yValue
        Dim m_intSmallGridRowNumber As String
        ' Clamps each value to a corner: x is set to 1000 or 1500, and y to 500 or 1000. Example:
        ' x 1400 becomes 1000, and y 700 becomes 500 because it is below 1000. These three checks
        ' choose the first letter; with x 1000 and y 500 it is "S".
        If xValue > 1000 And xValue < 1500 Then
            xValue = 1000
        End If

        If xValue > 1500 Then
            xValue = 1500
        End If

        If yValue < 1000 Then
            yValue = 500
        End If
        If yValue < 500 Then
            yValue = 500
        End If

        If yValue > 1000 Then
            yValue = 1000
        End If

        If xValue = 1000 And yValue = 500 Then
            m_intSmallGridRowNumber = "S"
        End If

        If xValue = 1000 And yValue = 1000 Then
            m_intSmallGridRowNumber = "N"
        End If

        If xValue = 1500 And yValue = 500 Then
            m_intSmallGridRowNumber = "T"
        End If

        ' The remainders index the letter table. In the example, nx = 1400 − 1000 = 400 and ny =
        ' 700 − 500 = 200, so pf is grid(400, 200).
        Dim nx As Integer = intResultxValue - xValue
        Dim ny As Integer = intResultyValue - yValue

        Dim pf As String = grid(nx, ny)

        ' RunSiteWizard is held True only while GridReference is assigned, the same bracket
        ' txtGridRef_LostFocus uses. The example yields "SP123345".
        prjSite.RunSiteWizard = True
        prjSite.GridReference = String.Format("{0}{1}{2}{3}", m_intSmallGridRowNumber.ToString, pf.ToString, x.ToString("000"), y.ToString("000"))
        prjSite.RunSiteWizard = False

        Return True


    End Function

    ''' <summary>
    ''' Loads the page from the shared Site each time it is shown. prjSite is assigned first, so the
    ''' change handlers that fire while the combos and check box are filled write the same values
    ''' straight back to the Site instead of being skipped.
    ''' </summary>
    Private Sub BuildingProjectWizardPage4_ShowWindow(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ShowWindow

        prjSite = Project.SharedInstance.Site

        With prjSite
            txtPostCode.Text = .Postcode
            txtGridRef.Text = .GridReference
            txtSiteAlt.Text = .SiteAltitude_m.ToString
            txtBasicWindSpeed.Text = .BasicWindSpeed_Vb_ms.ToString
            txtAnnualRisk.Text = .AnnualRisk.ToString
            txtProbabilityFactor.Text = .ProbabilityFactor_Sp.ToString
            btnEditSite.Enabled = .SiteSelected
            cmbAltFactor.SelectedIndex = .AltitudeFactorBasedUpon
            cmbBuildingLifeTime.SelectedIndex = .BuildingLifeTime
            cmbDuration.SelectedIndex = .Duration
            cmbStartMonth.SelectedIndex = .StartMonth
            grpSeasonalFactors.Text = "Seasonal Factor: " & prjSite.SeasonalFactor_Ss
            chkOrientationUnknown.Checked = prjSite.BuildingOrientationUnknown
            txtAngle.Text = .OrientationAngle_degrees.ToString

        End With


        txtGridRef.Enabled = True
        txtPostCode.Focus()
        ' A stored post code reloads its map at once, so the browser shows the saved site.
        If txtPostCode.TextLength > 0 Then LoadStreetMap()

        ' Sets the host's forward button to Next when loads are overridden (there are pages to
        ' view) and to Finish otherwise, matching chkOverride_CheckedChanged.
        If chkOverride.Checked Then
            OnNextStateChanged(New NextStateChangedEventArgs(NextState.NextButton))
        Else
            OnNextStateChanged(New NextStateChangedEventArgs(NextState.FinishButton))
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears any post code before the Site chooses a site, so the map stops showing the old
    ''' location.
    ''' </summary>
    Private Sub btnSelectSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectSite.Click
        ClearPostCode()
        prjSite.SelectSite()
    End Sub

    ''' <summary>
    ''' Does nothing for an empty or unchanged post code. Otherwise it disables every other input
    ''' and shows a wait cursor until the lookup finishes. Assigning prjSite.Postcode last lets the
    ''' PostCodeChanged handler below start the map load. The inputs come back through
    ''' txtPostCode_TextChanged or WebBrowser2_DocumentCompleted.
    ''' </summary>
    Private Sub txtPostCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPostCode.LostFocus

        If txtPostCode.TextLength > 0 Then
            If txtPostCode.Text = prjSite.Postcode Then
                Exit Sub
            End If

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            txtGridRef.Enabled = False
            cmbAltFactor.Enabled = False
            txtAnnualRisk.Enabled = False
            txtBasicWindSpeed.Enabled = False
            txtSiteAlt.Enabled = False
            lblGridRef.Enabled = False
            lblAltFactor.Enabled = False
            lblAnnualRisk.Enabled = False
            lblBasicWindSpeed.Enabled = False
            lblSiteAlt.Enabled = False
            lblBuildingLifeTime.Enabled = False
            cmbBuildingLifeTime.Enabled = False

            lblDuration.Enabled = False
            cmbDuration.Enabled = False
            cmbStartMonth.Enabled = False
            lblStartMonth.Enabled = False

            chkOrientationUnknown.Enabled = False
            chkOverride.Enabled = False
            txtAngle.Enabled = False
            lblAngle.Enabled = False
            btnEditSite.Enabled = False
            btnSelectSite.Enabled = False
            btnSelectIrishSite.Enabled = False
            btnEnterSite.Enabled = False

            prjSite.Postcode = txtPostCode.Text
        End If
    End Sub

    ''' <summary>
    ''' The combo index is cast directly to the enum, so item order must match the order of
    ''' BuildingLifeTimeTypes. The same holds for the start month and duration combos.
    ''' </summary>
    Private Sub cmbBuildingLifeTime_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbBuildingLifeTime.SelectedIndexChanged
        If prjSite Is Nothing = False Then
            prjSite.BuildingLifeTime = CType(cmbBuildingLifeTime.SelectedIndex, Site.BuildingLifeTimeTypes)
        End If
    End Sub

    Private Sub cmbStartMonth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbStartMonth.SelectedIndexChanged
        If prjSite Is Nothing = False Then
            prjSite.StartMonth = CType(cmbStartMonth.SelectedIndex, Site.StartMonths)
        End If
    End Sub

    Private Sub cmbDuration_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDuration.SelectedIndexChanged
        If prjSite Is Nothing = False Then
            prjSite.Duration = CType(cmbDuration.SelectedIndex, Site.Durations)
        End If
    End Sub

    Private Sub chkOrientationUnknown_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOrientationUnknown.CheckedChanged
        If prjSite Is Nothing = False Then
            prjSite.BuildingOrientationUnknown = chkOrientationUnknown.Checked
        End If
    End Sub

    ''' <summary>
    ''' Swaps the map for the orientation view while the angle is being edited, and draws the image
    ''' for the current angle straight away.
    ''' </summary>
    Private Sub txtAngle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAngle.GotFocus
        WebBrowser2.Visible = False
        DesignView1.Visible = True
        DesignView1.BringToFront()
        txtAngle_TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Restores the map and stores the angle on the Site as a Double.
    ''' </summary>
    Private Sub txtAngle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAngle.LostFocus
        DesignView1.Visible = False
        WebBrowser2.Visible = True
        WebBrowser2.BringToFront()
        If prjSite Is Nothing = False AndAlso txtAngle.TextLength > 0 Then
            prjSite.OrientationAngle_degrees = CType(txtAngle.Text, Double)
        End If
    End Sub

    ''' <summary>
    ''' Picks one image per 10-degree band. Value is rounded by CInt before matching, so 47 and 47.6
    ''' give "40.bmp", and 9.5 rounds to 10 and gives "10.bmp". Both 0 and 360 show "zero.bmp". Any
    ''' value outside 0 to 360 matches no case and leaves the previous image in place.
    ''' </summary>
    Private Sub txtAngle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAngle.TextChanged
        If txtAngle.TextLength > 0 Then
            Select Case CInt(txtAngle.Value)
                Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 360
                    ShowImage("zero.bmp")
                Case 10, 11, 12, 13, 14, 15, 16, 17, 18, 19
                    ShowImage("10.bmp")
                Case 20, 21, 22, 23, 24, 25, 26, 27, 28, 29
                    ShowImage("20.bmp")
                Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                    ShowImage("30.bmp")
                Case 40, 41, 42, 43, 44, 45, 46, 47, 48, 49
                    ShowImage("40.bmp")
                Case 50, 51, 52, 53, 54, 55, 56, 57, 58, 59
                    ShowImage("50.bmp")
                Case 60, 61, 62, 63, 64, 65, 66, 67, 68, 69
                    ShowImage("60.bmp")
                Case 70, 71, 72, 73, 74, 75, 76, 77, 78, 79
                    ShowImage("70.bmp")
                Case 80, 81, 82, 83, 84, 85, 86, 87, 88, 89
                    ShowImage("80.bmp")
                Case 90, 91, 92, 93, 94, 95, 96, 97, 98, 99
                    ShowImage("90.bmp")
                Case 100, 101, 102, 103, 104, 105, 106, 107, 108, 109
                    ShowImage("100.bmp")
                Case 110, 111, 112, 113, 114, 115, 116, 117, 118, 119
                    ShowImage("110.bmp")
                Case 120, 121, 122, 123, 124, 125, 126, 127, 128, 129
                    ShowImage("120.bmp")
                Case 130, 131, 132, 133, 134, 135, 136, 137, 138, 139
                    ShowImage("130.bmp")
                Case 140, 141, 142, 143, 144, 145, 146, 147, 148, 149
                    ShowImage("140.bmp")
                Case 150, 151, 152, 153, 154, 155, 156, 157, 158, 159
                    ShowImage("150.bmp")
                Case 160, 161, 162, 163, 164, 165, 166, 167, 168, 169
                    ShowImage("160.bmp")
                Case 170, 171, 172, 173, 174, 175, 176, 177, 178, 179
                    ShowImage("170.bmp")
                Case 180, 181, 182, 183, 184, 185, 186, 187, 188, 189
                    ShowImage("180.bmp")
                Case 190, 191, 192, 193, 194, 195, 196, 197, 198, 199
                    ShowImage("190.bmp")
                Case 200, 201, 202, 203, 204, 205, 206, 207, 208, 209
                    ShowImage("200.bmp")
                Case 210, 211, 212, 213, 214, 215, 216, 217, 218, 219
                    ShowImage("210.bmp")
                Case 220, 221, 222, 223, 224, 225, 226, 227, 228, 229
                    ShowImage("220.bmp")
                Case 230, 231, 232, 233, 234, 235, 236, 237, 238, 239
                    ShowImage("230.bmp")
                Case 240, 241, 242, 243, 244, 245, 246, 247, 248, 249
                    ShowImage("240.bmp")
                Case 250, 251, 252, 253, 254, 255, 256, 257, 258, 259
                    ShowImage("250.bmp")
                Case 260, 261, 262, 263, 264, 265, 266, 267, 268, 269
                    ShowImage("260.bmp")
                Case 270, 271, 272, 273, 274, 275, 276, 277, 278, 279
                    ShowImage("270.bmp")
                Case 280, 281, 282, 283, 284, 285, 286, 287, 288, 289
                    ShowImage("280.bmp")
                Case 290, 291, 292, 293, 294, 295, 296, 297, 298, 299
                    ShowImage("290.bmp")
                Case 300, 301, 302, 303, 304, 305, 306, 307, 308, 309
                    ShowImage("300.bmp")
                Case 310, 311, 312, 313, 314, 315, 316, 317, 318, 319
                    ShowImage("310.bmp")
                Case 320, 321, 322, 323, 324, 325, 326, 327, 328, 329
                    ShowImage("320.bmp")
                Case 330, 331, 332, 333, 334, 335, 336, 337, 338, 339
                    ShowImage("330.bmp")
                Case 340, 341, 342, 343, 344, 345, 346, 347, 348, 349
                    ShowImage("340.bmp")
                Case 350, 351, 352, 353, 354, 355, 356, 357, 358, 359
                    ShowImage("350.bmp")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Written on every focus loss, even when the box is blank. Annual risk, below, skips empty
    ''' text instead.
    ''' </summary>
    Private Sub txtBasicWindSpeed_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBasicWindSpeed.LostFocus
        prjSite.BasicWindSpeed_Vb_ms = txtBasicWindSpeed.Value
    End Sub

    Private Sub txtSiteAlt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSiteAlt.LostFocus
        prjSite.SiteAltitude_m = txtSiteAlt.Value
    End Sub

    Private Sub txtAnnualRisk_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnnualRisk.LostFocus
        If txtAnnualRisk.TextLength > 0 Then
            prjSite.AnnualRisk = txtAnnualRisk.Value
        End If
    End Sub

    Private Sub btnEditSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditSite.Click
        ' An edit of the same site raises no grid reference events, so the boxes are refreshed here.
        If prjSite.EditSite() Then prjSite_AfterGridReferenceChanged(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Only a non-empty, changed reference is applied. The post code is cleared first, which also
    ''' blanks the map. The Site's grid-reference events then refresh the text boxes.
    ''' </summary>
    Private Sub txtGridRef_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGridRef.LostFocus
        If txtGridRef.TextLength = 0 OrElse txtGridRef.Text = prjSite.GridReference Then
            Exit Sub
        Else
            ClearPostCode()

            prjSite.RunSiteWizard = True
            prjSite.GridReference = txtGridRef.Text
            prjSite.RunSiteWizard = False

        End If
    End Sub

    Private Sub cmbAltFactor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAltFactor.SelectedIndexChanged

        ' Index 1 ("Topography") disables the altitude entry; index 0 ("Altitude") enables it.
        If cmbAltFactor.SelectedIndex = 1 Then
            txtSiteAlt.Enabled = False
            lblSiteAlt.Enabled = False
        Else
            txtSiteAlt.Enabled = True
            lblSiteAlt.Enabled = True
        End If
        If prjSite Is Nothing = False Then
            prjSite.AltitudeFactorBasedUpon = CType(cmbAltFactor.SelectedIndex, Site.AltitudeFactorBasedUponTypes)
        End If
    End Sub

    Private Sub chkOverride_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverride.CheckedChanged
        If chkOverride.Checked Then
            OnNextStateChanged(New NextStateChangedEventArgs(NextState.NextButton))
        Else
            OnNextStateChanged(New NextStateChangedEventArgs(NextState.FinishButton))
        End If
    End Sub

    ''' <summary>
    ''' Handles BeforeGridReferenceChanged, so the box shows the new reference, including one
    ''' computed by calculateSiteId.
    ''' </summary>
    Private Sub prjSite_GridReferenceChanged(ByVal sender As Object, ByVal e As Projects.GridReferenceChangedEventArgs) Handles prjSite.BeforeGridReferenceChanged
        txtGridRef.Text = e.GridReference
    End Sub

    ''' <summary>
    ''' After the change, copies the Site's current wind speed, altitude and annual risk into their
    ''' boxes.
    ''' </summary>
    Private Sub prjSite_AfterGridReferenceChanged(ByVal sender As Object, ByVal e As Projects.GridReferenceChangedEventArgs) Handles prjSite.AfterGridReferenceChanged
        txtBasicWindSpeed.Text = prjSite.BasicWindSpeed_Vb_ms.ToString
        txtSiteAlt.Text = prjSite.SiteAltitude_m.ToString
        txtAnnualRisk.Text = prjSite.AnnualRisk.ToString
    End Sub

    Private Sub prjSite_BuildingOrientationUnknownChanged(ByVal sender As Object, ByVal e As Projects.BuildingOrientationUnknownChangedEventArgs) Handles prjSite.BuildingOrientationUnknownChanged
        txtAngle.Enabled = Not e.BuildingOrientationUnknown
        lblAngle.Enabled = Not e.BuildingOrientationUnknown
    End Sub

    Private Sub prjSite_SiteSelectedChanged(ByVal sender As Object, ByVal e As Projects.SiteSelectedChangedEventArgs) Handles prjSite.SiteSelectedChanged
        btnEditSite.Enabled = e.SiteSelected
    End Sub
    Private Sub prjSite_PostCodeChanged(ByVal sender As Object, ByVal e As Projects.PostCodeChangedEventArgs) Handles prjSite.PostCodeChanged
        If txtPostCode.TextLength > 0 Then LoadStreetMap()
    End Sub

    Private Sub prjSite_AnnualRiskChanged(ByVal sender As Object, ByVal e As Projects.AnnualRiskChangedEventArgs) Handles prjSite.AnnualRiskChanged
        ' The probability factor is computed from the risk carried by the event, not re-read from
        ' the text box.
        txtProbabilityFactor.Text = prjSite.ProbabilityFactor_Sp(e.AnnualRisk).ToString
    End Sub

    ''' <summary>
    ''' Also called directly by the re-enable code with an argument built from the combo. Duration
    ''' is editable only for Temporary buildings. The caption shows the Site's seasonal factor after
    ''' every change.
    ''' </summary>
    Private Sub prjSite_BuildingLifetimeChanged(ByVal sender As Object, ByVal e As Projects.BuildingLifetimeChangedEventArgs) Handles prjSite.BuildingLifetimeChanged
        cmbBuildingLifeTime.SelectedIndex = prjSite.BuildingLifeTime
        cmbDuration.SelectedIndex = prjSite.Duration
        If e.BuildingLifetime = Projects.Site.BuildingLifeTimeTypes.Temporary Then
            cmbDuration.Enabled = True
            lblDuration.Enabled = True
        Else
            cmbDuration.Enabled = False
            lblDuration.Enabled = False
        End If

        grpSeasonalFactors.Text = "Seasonal Factor: " & prjSite.SeasonalFactor_Ss
    End Sub

    Private Sub prjSite_DurationChanged(ByVal sender As Object, ByVal e As Projects.DurationChangedEventArgs) Handles prjSite.DurationChanged
        cmbDuration.SelectedIndex = prjSite.Duration
        ' All Year disables Start Month and resets it to index 0. Winter and Summer disable it and
        ' clear the selection (-1). Any shorter period enables it and shows the Site's start
        ' month. Each assignment raises cmbStartMonth's SelectedIndexChanged, which writes the
        ' index back to the Site.
        Select Case e.Duration
            Case Projects.Site.Durations.AllYear
                lblStartMonth.Enabled = False
                cmbStartMonth.Enabled = False
                cmbStartMonth.SelectedIndex = 0
            Case Projects.Site.Durations.Winter, Projects.Site.Durations.Summer
                cmbStartMonth.Enabled = False
                lblStartMonth.Enabled = False
                cmbStartMonth.SelectedIndex = -1
            Case Else
                cmbStartMonth.Enabled = True
                lblStartMonth.Enabled = True
                cmbStartMonth.SelectedIndex = prjSite.StartMonth
        End Select
        grpSeasonalFactors.Text = "Seasonal Factor: " & prjSite.SeasonalFactor_Ss
    End Sub

    Private Sub prjSite_StartMonthChanged(ByVal sender As Object, ByVal e As Projects.StartMonthChangedEventArgs) Handles prjSite.StartMonthChanged
        cmbStartMonth.SelectedIndex = prjSite.StartMonth
        grpSeasonalFactors.Text = "Seasonal Factor: " & prjSite.SeasonalFactor_Ss
    End Sub

    ''' <summary>
    ''' Replaces the view's only drawing object with the named bitmap, fits the surface to the
    ''' image's bounds and zooms to show all of it. A name of Nothing just empties the view.
    ''' </summary>
    Private Sub ShowImage(ByVal ResourceName As String)
        If ResourceName Is Nothing = False Then
            Dim ig As New ImageGraphic(GetResource(ResourceName))

            DesignView1.DrawingObjects.Clear()
            DesignView1.SurfaceBounds = New Rectangle(ig.Position, ig.Size)
            DesignView1.DrawingObjects.Add(ig)
            DesignView1.ZoomAll()
            DesignView1.Invalidate()
        Else
            DesignView1.DrawingObjects.Clear()
            DesignView1.ZoomAll()
            DesignView1.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Scans the embedded resource names for an exact match that includes the namespace prefix. It
    ''' returns Nothing when no resource matches.
    ''' </summary>
    Function GetResource(ByVal ResourceName As String) As Stream
        Dim resourceNames As String() = Assembly.GetExecutingAssembly().GetManifestResourceNames()
        Dim i As Integer

        For i = 0 To resourceNames.Length - 1
            If resourceNames(i) = "Evriria.Solrorel.Design.Windows.Forms." & ResourceName Then
                Return Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceNames(i))
            End If
        Next i
        Return Nothing
    End Function
    ''' <summary>
    ''' Any post code edit undoes the lock set in txtPostCode_LostFocus. It calls the Site event
    ''' handlers directly, with arguments built from the current controls, so the dependent rules
    ''' are reapplied: duration and start month enabling, the angle box, and Edit Site.
    ''' </summary>
    Private Sub txtPostCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPostCode.TextChanged
        txtGridRef.Enabled = True
        cmbAltFactor.Enabled = True
        txtAnnualRisk.Enabled = True
        txtBasicWindSpeed.Enabled = True
        txtSiteAlt.Enabled = True
        lblGridRef.Enabled = True
        lblAltFactor.Enabled = True
        lblAnnualRisk.Enabled = True
        lblBasicWindSpeed.Enabled = True
        lblSiteAlt.Enabled = True

        lblBuildingLifeTime.Enabled = True
        cmbBuildingLifeTime.Enabled = True

        prjSite_BuildingLifetimeChanged(Me, New BuildingLifetimeChangedEventArgs(CType(cmbBuildingLifeTime.SelectedIndex, Site.BuildingLifeTimeTypes)))
        prjSite_DurationChanged(Me, New DurationChangedEventArgs(CType(cmbDuration.SelectedIndex, Site.Durations)))

        chkOrientationUnknown.Enabled = True
        chkOverride.Enabled = True
        prjSite_BuildingOrientationUnknownChanged(Me, New BuildingOrientationUnknownChangedEventArgs(chkOrientationUnknown.Checked))

        btnSelectSite.Enabled = True
        btnSelectIrishSite.Enabled = True
        btnEnterSite.Enabled = True
        prjSite_SiteSelectedChanged(Me, New SiteSelectedChangedEventArgs(prjSite.SiteSelected))

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The box is cleared before the Site's post code. If the Site raises PostCodeChanged, its
    ''' handler therefore sees an empty box and loads no map. The browser is then blanked
    ''' explicitly.
    ''' </summary>
    Private Sub ClearPostCode()
        If txtPostCode.Text.Length = 0 Then
            Exit Sub
        End If
        txtPostCode.Text = ""
        prjSite.Postcode = ""
        WebBrowser2.Navigate("about:blank")
    End Sub

    ''' <summary>
    ''' Appends one time-stamped line to a per-user, per-day file in the startup folder, opening and
    ''' closing the file on each call.
    ''' </summary>
    Private Sub Log(ByVal logText As String)
        Dim log As StreamWriter = New StreamWriter(Application.StartupPath & "\" & Environment.UserName & " " & Now.ToString("yyyy-MM-dd") & ".log", True)
        log.WriteLine(Now.ToString & " : " & logText)
        log.Close()
    End Sub

    Private Sub WebBrowser2_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser2.DocumentCompleted
        Dim url As String = WebBrowser2.Document.Url.ToString
        Dim bSiteResult As Boolean

        ' A page without the map host or without x= and y= in its URL has no coordinates. Controls
        ' are re-enabled only when that page is the lookup for the current post code. Other pages,
        ' such as the blank page from ClearPostCode, change nothing.
        If InStr(url, "www.streetmap.co.uk") = 0 OrElse InStr(url, "x=") = 0 OrElse InStr(url, "y=") = 0 Then
            'no grid
            If InStr(url, String.Format("http://www.streetmap.co.uk/streetmap.dll?postcode2map?{0}", txtPostCode.Text)) <> 0 Then
                txtGridRef.Enabled = True
                cmbAltFactor.Enabled = True
                txtAnnualRisk.Enabled = True
                txtBasicWindSpeed.Enabled = True
                txtSiteAlt.Enabled = True
                lblGridRef.Enabled = True
                lblAltFactor.Enabled = True
                lblAnnualRisk.Enabled = True
                lblBasicWindSpeed.Enabled = True
                lblSiteAlt.Enabled = True

                lblBuildingLifeTime.Enabled = True
                cmbBuildingLifeTime.Enabled = True

                prjSite_BuildingLifetimeChanged(Me, New BuildingLifetimeChangedEventArgs(CType(cmbBuildingLifeTime.SelectedIndex, Site.BuildingLifeTimeTypes)))
                prjSite_DurationChanged(Me, New DurationChangedEventArgs(CType(cmbDuration.SelectedIndex, Site.Durations)))

                chkOrientationUnknown.Enabled = True
                chkOverride.Enabled = True
                prjSite_BuildingOrientationUnknownChanged(Me, New BuildingOrientationUnknownChangedEventArgs(chkOrientationUnknown.Checked))

                btnSelectSite.Enabled = True
                btnSelectIrishSite.Enabled = True
                btnEnterSite.Enabled = True
                prjSite_SiteSelectedChanged(Me, New SiteSelectedChangedEventArgs(prjSite.SiteSelected))

                Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If

            Exit Sub
        Else

            WebBrowser2.Document.Window.ScrollTo(0, 400)

            ' Parses the visible text after the marker "is at ". The x text runs to the first
            ' comma and the y text from after that comma to the next space. Each is padded to six
            ' characters and cut to its first four. Example: "412345E" gives "4123", and a
            ' five-character "12345" gives " 123", which still passes IsNumeric.
            Dim strResult1 As String = WebBrowser2.Document.Body.InnerText

            Dim Index As Integer
            Dim strXValue As String = ""
            Index = InStr(1, strResult1, "is at ")
            Dim ixValue As Integer = 0
            If Index > 0 Then
                Index = Index + Len("is at ")
                ixValue = InStr(Index, strResult1, ",")
            End If
            If ixValue > 0 Then
                strXValue = Mid(strResult1, Index, ixValue - Index)
                strXValue = strXValue.PadLeft(6).Substring(0, 4)
            End If

            Dim strYValue As String = ""
            Dim iyValue As Integer = 0
            Dim lArrayPointer As Integer = 0
            If ixValue > 0 Then
                iyValue = InStr(Index, strResult1, ",")
                iyValue = iyValue + Len(",")
                lArrayPointer = InStr(iyValue, strResult1, " ")
            End If
            If lArrayPointer > 0 Then
                strYValue = Mid(strResult1, iyValue, lArrayPointer - iyValue)
                strYValue = strYValue.PadLeft(6).Substring(0, 4)
            End If

            bSiteResult = False

            'calculate site

            If IsNumeric(strYValue) AndAlso IsNumeric(strXValue) AndAlso Index > 0 AndAlso iyValue > 0 Then
                ' Only numeric parts reach calculateSiteId, so the CInt conversions here cannot
                ' fail on text.
                bSiteResult = calculateSiteId(strResult1, CInt(strXValue), CInt(strYValue), Index, iyValue)
            End If

            ' Whatever the parse result, every input is re-enabled and the dependent rules are
            ' reapplied, as in txtPostCode_TextChanged.
            txtGridRef.Enabled = True
            cmbAltFactor.Enabled = True
            txtAnnualRisk.Enabled = True
            txtBasicWindSpeed.Enabled = True
            txtSiteAlt.Enabled = True
            lblGridRef.Enabled = True
            lblAltFactor.Enabled = True
            lblAnnualRisk.Enabled = True
            lblBasicWindSpeed.Enabled = True
            lblSiteAlt.Enabled = True

            lblBuildingLifeTime.Enabled = True
            cmbBuildingLifeTime.Enabled = True

            prjSite_BuildingLifetimeChanged(Me, New BuildingLifetimeChangedEventArgs(CType(cmbBuildingLifeTime.SelectedIndex, Site.BuildingLifeTimeTypes)))
            prjSite_DurationChanged(Me, New DurationChangedEventArgs(CType(cmbDuration.SelectedIndex, Site.Durations)))

            chkOrientationUnknown.Enabled = True
            chkOverride.Enabled = True
            prjSite_BuildingOrientationUnknownChanged(Me, New BuildingOrientationUnknownChangedEventArgs(chkOrientationUnknown.Checked))

            btnSelectSite.Enabled = True
            btnSelectIrishSite.Enabled = True
            btnEnterSite.Enabled = True
            prjSite_SiteSelectedChanged(Me, New SiteSelectedChangedEventArgs(prjSite.SiteSelected))

            If bSiteResult Then
                ' DoEvents runs queued window messages before focus moves to the grid reference
                ' box filled by calculateSiteId.
                Application.DoEvents()
                txtGridRef.Focus()
            End If
            Cursor.Current = System.Windows.Forms.Cursors.Default
        End If


    End Sub

    Private Sub btnEnterSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnterSite.Click
        prjSite.EnterSite()
    End Sub

    ''' <summary>
    ''' Differs from the GB button only in passing False to SelectSite.
    ''' </summary>
    Private Sub btnSelectIrishSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectIrishSite.Click
        ClearPostCode()
        prjSite.SelectSite(False)
    End Sub

End Class
