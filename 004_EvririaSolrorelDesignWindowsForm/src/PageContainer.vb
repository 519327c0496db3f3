''' <summary>
''' Shows one wizard page on its own, with the same heading and footer line as the wizard, to edit
''' one topic of the project. OK closes with OK once the page's OkValidation approves (the page
''' writes itself into the project there); Cancel closes with Cancel once CancelValidation does.
''' </summary>
Public Class PageContainer
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Private lblPageName As Label
    Private lblPageDescription As Label
    Private pnlPage As Panel

    Private _page As WizardPageFormBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The page is taken out of the container when it closes, so it can be shown again elsewhere.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As IWin32Window, ByVal page As WizardPageFormBase) As DialogResult
        _page = page
        Try
            Return MyBase.ShowDialog(owner)
        Finally
            _page.RemoveFromPanel()
        End Try
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Text = _page.PageTitle
        _page.ShowInPanel(pnlPage)
        lblPageName.Text = _page.PageName
        lblPageDescription.Text = _page.PageDescription
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If _page.OkValidation() Then DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If _page.CancelValidation() Then DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Laid out as the wizard, with OK and Cancel in place of its buttons.
    ''' </summary>
    Private Sub InitializeComponent()
        btnOK = New Button()
        btnCancel = New Button()
        btnOK.Name = "btnOK"
        btnOK.Text = "&OK"
        btnOK.SetBounds(776, 8, 100, 24)
        btnCancel.Name = "btnCancel"
        btnCancel.Text = "&Cancel"
        btnCancel.SetBounds(880, 8, 100, 24)
        WizardContainer.LayOut(Me, lblPageName, lblPageDescription, pnlPage, btnOK, btnCancel)
    End Sub

End Class
