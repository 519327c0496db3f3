Imports Evriria.Windows.Forms

''' <summary>
''' Base of every wizard page. A page is a borderless form that a WizardContainer or a
''' PageContainer places into its page panel (PageParent) and then announces through ShowWindow,
''' where the page reloads itself from the shared project. The container asks the page through the
''' Back, Next, Finish, Ok and Cancel validations whether it may move on; a page that raises
''' NextStateChanged tells a wizard whether its forward button means Next or Finish.
''' </summary>
Public Class WizardPageFormBase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised by the container each time the page is shown, after it sits in PageParent.
    ''' </summary>
    Public Event ShowWindow As EventHandler
    ''' <summary>
    ''' Raised by OnNextStateChanged; the wizard sets its forward button from e.NextState.
    ''' </summary>
    Public Event NextStateChanged(ByVal sender As Object, ByVal e As NextStateChangedEventArgs)

    ''' <summary>
    ''' The page's own number and the numbers of the pages its Back and Next buttons lead to. A
    ''' number that no page of the wizard carries means there is no page that way.
    ''' </summary>
    Private _pageNumber As Integer
    Private _backPageNumber As Integer
    Private _nextPageNumber As Integer
    ''' <summary>
    ''' The caption of the hosting window, for example "Building Project Wizard".
    ''' </summary>
    Private _pageTitle As String
    ''' <summary>
    ''' The heading and the line below it that the container shows above the page. A page may
    ''' change them, as the snow load case page does for its case number.
    ''' </summary>
    Protected _PageName As String
    Protected _PageDescription As String
    Private _pageParent As Panel

    Public Sub New(ByVal pageNumber As Integer, ByVal backPageNumber As Integer, ByVal nextPageNumber As Integer, _
                   ByVal pageTitle As String, ByVal pageName As String, ByVal pageDescription As String)
        MyBase.New()
        _pageNumber = pageNumber
        _backPageNumber = backPageNumber
        _nextPageNumber = nextPageNumber
        _pageTitle = pageTitle
        _PageName = pageName
        _PageDescription = pageDescription
    End Sub

#Region " Properties "

    Public ReadOnly Property PageNumber() As Integer
        Get
            Return _pageNumber
        End Get
    End Property

    Public ReadOnly Property BackPageNumber() As Integer
        Get
            Return _backPageNumber
        End Get
    End Property

    Public ReadOnly Property NextPageNumber() As Integer
        Get
            Return _nextPageNumber
        End Get
    End Property

    Public ReadOnly Property PageTitle() As String
        Get
            Return _pageTitle
        End Get
    End Property

    Public ReadOnly Property PageName() As String
        Get
            Return _PageName
        End Get
    End Property

    Public ReadOnly Property PageDescription() As String
        Get
            Return _PageDescription
        End Get
    End Property

    ''' <summary>
    ''' The container's panel that holds the page; Nothing while the page is not shown. The pages
    ''' walk from it to the container's "Footer" control.
    ''' </summary>
    Public ReadOnly Property PageParent() As Panel
        Get
            Return _pageParent
        End Get
    End Property

#End Region

#Region " Validations "

    ''' <summary>
    ''' Each returns True to let the container go that way; pages override those they check.
    ''' </summary>
    Public Overridable Function BackValidation() As Boolean
        Return True
    End Function

    Public Overridable Function NextValidation() As Boolean
        Return True
    End Function

    Public Overridable Function FinishValidation() As Boolean
        Return True
    End Function

    Public Overridable Function OkValidation() As Boolean
        Return True
    End Function

    Public Overridable Function CancelValidation() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Checks an enabled box's value against min and max, both inclusive; a disabled box passes.
    ''' A failure adds one to errorCount and a line "label Must Be Between min and max" to
    ''' errorText, so several checks can share one message box. A blank box reads as 0.
    ''' </summary>
    Protected Function ValidateTextBox(ByRef errorCount As Integer, ByRef errorText As String, ByVal lbl As Label, _
                                       ByVal txt As NumericTextBox, ByVal min As Double, ByVal max As Double) As Boolean
        If Not txt.Enabled OrElse (txt.Value >= min AndAlso txt.Value <= max) Then Return True

        errorText = String.Format("{0}{1} Must Be Between {2} and {3}{4}", errorText, lbl.Text, min, max, vbCrLf)
        errorCount += 1
        Return False
    End Function

    ''' <summary>
    ''' The same check for every row of one column of an enabled grid; columnName names the
    ''' column in the message, which reports the first failing row.
    ''' </summary>
    Protected Function ValidateDataGrid(ByRef errorCount As Integer, ByRef errorText As String, ByVal dg As DataGrid, _
                                        ByVal columnName As String, ByVal column As Integer, ByVal min As Double, ByVal max As Double) As Boolean
        If Not dg.Enabled OrElse dg.DataSource Is Nothing Then Return True

        For row As Integer = 0 To dg.BindingContext(dg.DataSource, dg.DataMember).Count - 1
            Dim value As Double = CDbl(dg(row, column))
            If value < min OrElse value > max Then
                errorText = String.Format("{0}{1} (Row {2}) Must Be Between {3} and {4}{5}", errorText, columnName, row + 1, min, max, vbCrLf)
                errorCount += 1
                Return False
            End If
        Next
        Return True
    End Function

#End Region

#Region " Container Support "

    Protected Overridable Sub OnNextStateChanged(ByVal e As NextStateChangedEventArgs)
        RaiseEvent NextStateChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Called by the containers: fills the panel with the page, raises ShowWindow and shows it.
    ''' The page loads itself before it is shown, so its grids are bound before they can take the
    ''' focus.
    ''' </summary>
    Friend Sub ShowInPanel(ByVal panel As Panel)
        _pageParent = panel
        TopLevel = False
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Dock = DockStyle.Fill
        panel.Controls.Add(Me)
        RaiseEvent ShowWindow(Me, EventArgs.Empty)
        Show()
    End Sub

    ''' <summary>
    ''' Called by the containers when the page is left or the container closes, so the page can be
    ''' shown again in another container.
    ''' </summary>
    Friend Sub RemoveFromPanel()
        If _pageParent Is Nothing Then Return
        Hide()
        _pageParent.Controls.Remove(Me)
        _pageParent = Nothing
    End Sub

#End Region

End Class
