''' <summary>
''' Shows a row of wizard pages one at a time in its page panel, under a heading with the page's
''' name and description and above the footer line the pages write their warnings to. Back and
''' Next follow the page numbers each page gives (its back and next page), each after the page's
''' own validation approves; a page may turn Next into Finish through NextStateChanged. Finish
''' closes with OK and Cancel with Cancel, each after the page's validation.
''' </summary>
Public Class WizardContainer
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnBack As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents btnCancel As Button
    Private lblPageName As Label
    Private lblPageDescription As Label
    Private pnlPage As Panel

    Private _pages() As WizardPageFormBase
    ''' <summary>
    ''' The page on show; Nothing before the dialog is loaded.
    ''' </summary>
    Private _page As WizardPageFormBase
    Private _nextState As NextState

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shows the wizard from the first page of the array. The pages are taken out of the wizard
    ''' when it closes, so they can be shown again elsewhere.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal pages() As WizardPageFormBase) As DialogResult
        _pages = pages
        Try
            Return MyBase.ShowDialog(owner)
        Finally
            If _page IsNot Nothing Then LeavePage()
        End Try
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ShowPage(_pages(0))
    End Sub

    ''' <summary>
    ''' The page with the given number, or Nothing when the wizard holds none.
    ''' </summary>
    Private Function FindPage(ByVal pageNumber As Integer) As WizardPageFormBase
        For Each page As WizardPageFormBase In _pages
            If page.PageNumber = pageNumber Then Return page
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Every page starts with Next; its ShowWindow handler may ask for Finish.
    ''' </summary>
    Private Sub ShowPage(ByVal page As WizardPageFormBase)
        If _page IsNot Nothing Then LeavePage()
        _page = page
        Text = page.PageTitle
        btnBack.Enabled = FindPage(page.BackPageNumber) IsNot Nothing
        SetNextState(NextState.NextButton)
        AddHandler page.NextStateChanged, AddressOf Page_NextStateChanged
        page.ShowInPanel(pnlPage)
        lblPageName.Text = page.PageName
        lblPageDescription.Text = page.PageDescription
    End Sub

    Private Sub LeavePage()
        RemoveHandler _page.NextStateChanged, AddressOf Page_NextStateChanged
        _page.RemoveFromPanel()
        _page = Nothing
    End Sub

    Private Sub SetNextState(ByVal state As NextState)
        _nextState = state
        If state = NextState.FinishButton Then btnNext.Text = "&Finish" Else btnNext.Text = "&Next >"
    End Sub

    Private Sub Page_NextStateChanged(ByVal sender As Object, ByVal e As NextStateChangedEventArgs)
        SetNextState(e.NextState)
    End Sub

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        Dim backPage As WizardPageFormBase = FindPage(_page.BackPageNumber)
        If backPage IsNot Nothing AndAlso _page.BackValidation() Then ShowPage(backPage)
    End Sub

    ''' <summary>
    ''' Next on a page with no next page finishes the wizard, as Finish does.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        If _nextState = NextState.FinishButton Then
            If _page.FinishValidation() Then DialogResult = DialogResult.OK
        ElseIf _page.NextValidation() Then
            Dim nextPage As WizardPageFormBase = FindPage(_page.NextPageNumber)
            If nextPage Is Nothing Then DialogResult = DialogResult.OK Else ShowPage(nextPage)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If _page.CancelValidation() Then DialogResult = DialogResult.Cancel
    End Sub

    Private Sub InitializeComponent()
        btnBack = New Button()
        btnNext = New Button()
        btnCancel = New Button()
        btnBack.Name = "btnBack"
        btnBack.Text = "< &Back"
        btnBack.SetBounds(656, 8, 100, 24)
        btnNext.Name = "btnNext"
        btnNext.SetBounds(760, 8, 100, 24)
        btnCancel.Name = "btnCancel"
        btnCancel.Text = "&Cancel"
        btnCancel.SetBounds(880, 8, 100, 24)
        LayOut(Me, lblPageName, lblPageDescription, pnlPage, btnBack, btnNext, btnCancel)
    End Sub

    ''' <summary>
    ''' Heading on top, the page panel filling the middle, then the footer line and the buttons.
    ''' The page panel and the control named "Footer" are direct children of the form, where the
    ''' pages look for them. The page container is laid out the same way with its own buttons.
    ''' </summary>
    Friend Shared Sub LayOut(ByVal form As Form, ByRef lblPageName As Label, ByRef lblPageDescription As Label, ByRef pnlPage As Panel, ByVal ParamArray buttonsInRow() As Button)
        Dim header As New Panel()
        Dim footer As New Panel()
        Dim footerLabel As New Label()
        Dim buttons As New Panel()
        lblPageName = New Label()
        lblPageDescription = New Label()
        pnlPage = New Panel()

        lblPageName.Font = New Font("Tahoma", 9.75!, FontStyle.Bold)
        lblPageName.SetBounds(8, 6, 960, 20)
        lblPageDescription.SetBounds(24, 28, 944, 20)
        header.Controls.AddRange(New Control() {lblPageName, lblPageDescription})
        header.Dock = DockStyle.Top
        header.Height = 56
        header.BackColor = SystemColors.Window

        pnlPage.Name = "pnlPage"
        pnlPage.Dock = DockStyle.Fill

        footerLabel.Name = "FooterLabel"
        footerLabel.Dock = DockStyle.Fill
        footerLabel.ForeColor = Color.DarkRed
        footer.Name = "Footer"
        footer.Controls.Add(footerLabel)
        footer.Dock = DockStyle.Bottom
        footer.Height = 32

        buttons.Controls.AddRange(buttonsInRow)
        buttons.Dock = DockStyle.Bottom
        buttons.Height = 40

        With form
            .Controls.AddRange(New Control() {pnlPage, header, footer, buttons})
            .ClientSize = New Size(988, 588)
            .Font = New Font("Tahoma", 8.25!)
            .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            .MaximizeBox = False
            .MinimizeBox = False
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.CenterParent
        End With
    End Sub

End Class
