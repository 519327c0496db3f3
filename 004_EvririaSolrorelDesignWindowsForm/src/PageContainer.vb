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
        Dim header As New Panel()
        Dim footer As New Panel()
        Dim footerLabel As New Label()
        Dim buttons As New Panel()
        lblPageName = New Label()
        lblPageDescription = New Label()
        pnlPage = New Panel()
        btnOK = New Button()
        btnCancel = New Button()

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

        btnOK.Name = "btnOK"
        btnOK.Text = "&OK"
        btnOK.SetBounds(776, 8, 100, 24)
        btnCancel.Name = "btnCancel"
        btnCancel.Text = "&Cancel"
        btnCancel.SetBounds(880, 8, 100, 24)
        buttons.Controls.AddRange(New Control() {btnOK, btnCancel})
        buttons.Dock = DockStyle.Bottom
        buttons.Height = 40

        Controls.AddRange(New Control() {pnlPage, header, footer, buttons})
        ClientSize = New Size(988, 588)
        Font = New Font("Tahoma", 8.25!)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
    End Sub

End Class
