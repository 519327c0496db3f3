Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Reporting
Imports System.Drawing.Printing

''' <summary>
''' Do not Base new Reports on this ! This is an abomination !
''' This is an example of how NOT to write code.
''' </summary>
''' <remarks></remarks>
Public Class WindLoadReports
    Inherits ReportBase

    ''' <summary>
    ''' Stage of the combined print job: 1 is pressures, 2 external coefficients, 3 internal
    ''' coefficients and 4 overall applied loads. The value 0, before BeginPrint, matches no
    ''' stage.
    ''' </summary>
    Dim _page As Integer = 0
    ''' <summary>
    ''' Each flag is True while its sub-report is partway through its pages. The next page then
    ''' continues the same instance instead of creating a new one.
    ''' </summary>
    Dim _doEC As Boolean = False
    Dim _doIC As Boolean = False
    Dim _doOA As Boolean = False

    ''' <summary>
    ''' Sub-report instances kept across PrintPage calls. Each is set to Nothing once its stage
    ''' finishes.
    ''' </summary>
    Dim ec As ExternalWindPressureCoEfficientsReport
    Dim ic As InternalWindPressureCoEfficientsReport
    Dim oa As OverallAppliedWindLoadsReport

    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(ByVal prj As Project)

        MyBase.New(prj, "Multibeam Design Software - Wind Reports", "Multibeam Design Software - Whole Roof Design", "DynamicWindPressuresReport.dot")

    End Sub

    ''' <summary>
    ''' Fills the sender's document through a DynamicWindPressuresReport by making it the
    ''' sender's Report for that call. It then runs the external, internal and overall reports
    ''' one after another through a separate ReportOutput, and finally points the sender back at
    ''' this report.
    ''' </summary>
    Overrides Sub PopulateWordTemplate(ByVal sender As Object)

        'populate part one of word template
        Dim wpd As New DynamicWindPressuresReport(Me.Project)
        DirectCast(sender, ReportOutput).Report = wpd
        wpd.PopulateWordTemplate(sender)
        wpd = Nothing


        'append external coefficients
        Dim ro As New ReportOutput
        ec = New ExternalWindPressureCoEfficientsReport(Me.Project)
        ro.Report = ec
        ro.ToWord()
        ec = Nothing

        ic = New InternalWindPressureCoEfficientsReport(Me.Project)
        ro.Report = ic
        ro.ToWord()
        ic = Nothing

        'append overall applied loads
        oa = New OverallAppliedWindLoadsReport(Me.Project)
        ro.Report = oa
        ro.ToWord()
        oa = Nothing

        'remove excess data
        DirectCast(sender, ReportOutput).Report = Me

    End Sub


    Private Sub WindLoadReports_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage

        ' Each call prints one page of the current stage. Every stage except the last forces
        ' HasMorePages to True when it finishes, so the next stage gets the following page.
        ' Stage 1 is always a single page.
        Select Case _page
            Case 1
                Dim wpd As DynamicWindPressuresReport

                wpd = New DynamicWindPressuresReport(Me.Project)
                wpd.PrintReport(sender, e)
                _page += 1
                e.HasMorePages = True
            Case 2
                ' On the first page of the stage, this creates the sub-report, points it at
                ' frame 0, face 1 and creates its fonts, because its own BeginPrint handler
                ' never runs here.
                If Not _doEC Then
                    ec = New ExternalWindPressureCoEfficientsReport(Me.Project)
                    ec.CurrentFrameNumber = 0
                    ec.CurrentFaceNumber = 1
                    ec.BeginReport()
                End If

                ec.PrintReport(sender, e)

                ' HasMorePages, as set by the sub-report, decides whether this stage goes on.
                ' When it ends, the fonts are released, the flag is cleared and the stage
                ' advances.
                If e.HasMorePages Then
                    _doEC = True
                Else
                    _doEC = False
                    e.HasMorePages = True
                    ec.EndReport()
                    ec = Nothing
                    _page += 1
                End If

            Case 3

                If Not _doIC Then
                    ic = New InternalWindPressureCoEfficientsReport(Me.Project)
                    ic.CurrentFrameNumber = 0
                    ic.CurrentFaceNumber = 1
                    ic.BeginReport()
                End If

                ic.PrintReport(sender, e)

                If e.HasMorePages Then
                    _doIC = True
                Else
                    _doIC = False
                    e.HasMorePages = True
                    ic.EndReport()
                    ic = Nothing
                    _page += 1
                End If


            Case 4

                If Not _doOA Then
                    oa = New OverallAppliedWindLoadsReport(Me.Project)
                    oa.CurrentFrameNumber = 0
                    oa.CurrentFaceNumber = 1
                    oa.BeginReport()
                End If

                oa.PrintReport(sender, e)

                ' This stage follows the overall report's own paging; with 2 frames it spans 8
                ' pages.
                If e.HasMorePages Then
                    _doOA = True
                Else
                    _doOA = False
                    ' The last stage ends the whole print job.
                    e.HasMorePages = False
                    oa.EndReport()
                    oa = Nothing
                    _page += 1
                End If


        End Select

    End Sub

    Private Sub WindLoadReports_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        CreateFonts()
        ' Starts at stage 1, so the first page prints the pressures report.
        _page = 1
    End Sub

    Private Sub WindLoadReports_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint
        DisposeFonts()
    End Sub

End Class
