Imports System.ComponentModel
Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Links.Fastrak

''' <summary>
''' Base form that forwards to the docked dsu surface: it passes on the surface's events, exposes
''' its selection and tag searches, and leaves the view setup methods for derived forms to override.
''' </summary>
Public Class ViewFormBase

#Region "Events"
    Public Event StatusUpdate(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)

    Public Event SelectionChanging(ByVal sender As Object, ByVal e As SelectionChangingEventArgs)
    Public Event SelectionsChanged(ByVal sender As Object, ByVal e As SelectionsChangedEventArgs)
    Public Event HighlightChanged(ByVal sender As Object, ByVal e As HighlightChangedEventArgs)

    ''' <summary>
    ''' These three events take their arguments ByRef so that a listener's change to e flows back
    ''' through the matching dsu handler below.
    ''' </summary>
    Public Event ObjectMoving(ByVal sender As Object, ByRef e As ObjectMovingEventArgs)
    Public Event ObjectsMoved(ByVal sender As Object, ByRef e As ObjectsMovedEventArgs)
    Public Event MoveComplete(ByVal sender As Object, ByRef e As MoveCompleteEventArgs)

    ''' <summary>
    ''' Raised only from dsu's MouseDown, so clicks on the surface that fills the form reach
    ''' listeners of this event.
    ''' </summary>
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
#End Region

#Region "Public Methods/Properties"

    ''' <summary>
    ''' Gives callers the live dsu control, not a copy, so any setting they make changes the surface
    ''' on this form.
    ''' </summary>
    Public ReadOnly Property DesignView() As DesignView
        Get
            Return Me.dsu
        End Get
    End Property

    Public Property SurfaceVisible() As Boolean
        Get
            Return Me.dsu.SurfaceVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.dsu.SurfaceVisible = Value
        End Set
    End Property

    Public Property SelectedObjects() As GraphicObjects
        Get
            Return Me.dsu.SelectedObjects()
        End Get
        Set(ByVal Value As GraphicObjects)
            Me.dsu.SelectedObjects = Value
        End Set
    End Property

    Public Property SelectedObject() As GraphicObject
        Get
            Return Me.dsu.SelectedObject
        End Get
        Set(ByVal Value As GraphicObject)
            Me.dsu.SelectedObject() = Value
        End Set
    End Property

    Public Function FindAnyObjectWithTag(ByVal tag As Object) As GraphicObject
        Return Me.dsu.FindAnyObjectWithTag(tag)
    End Function

    Public Function FindVisibleObjectWithTag(ByVal tag As Object) As GraphicObject
        Return Me.dsu.FindVisibleObjectWithTag(tag)
    End Function

    Public Function FindAnyObjectsWithTags(ByVal tags() As Object) As GraphicObjects
        Return Me.dsu.FindAnyObjectsWithTags(tags)
    End Function

    Public Function FindVisibleObjectsWithTags(ByVal tags() As Object) As GraphicObjects
        Return Me.dsu.FindVisibleObjectsWithTags(tags)
    End Function

    ''' <summary>
    ''' Builds a new array holding the Tag of each selected object, in the order of
    ''' dsu.SelectedObjects.
    ''' </summary>
    Public Function SelectedTags() As Object()
        Dim cnt As Integer
        Dim i As Integer

        cnt = Me.dsu.SelectedObjects.Count
        ' With 3 objects selected this gives indices 0 to 2; with none, ReDim to -1 gives an empty
        ' array rather than Nothing.
        ReDim SelectedTags(cnt - 1)

        For i = 0 To cnt - 1
            SelectedTags(i) = Me.dsu.SelectedObjects(i).Tag
        Next i
    End Function

#End Region

#Region "Events From Child Objects"

    ''' <summary>
    ''' Each handler raises the matching event with sender and e unchanged, so listeners get the
    ''' same sender and arguments the surface raised.
    ''' </summary>
    Private Sub dsu_StatusUpdate(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.StatusUpdateEventArgs) Handles dsu.StatusUpdate
        RaiseEvent StatusUpdate(sender, e)
    End Sub
    Private Sub dsu_SelectionChanging(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.SelectionChangingEventArgs) Handles dsu.SelectionChanging
        RaiseEvent SelectionChanging(sender, e)
    End Sub
    Private Sub dsu_SelectionsChanged(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.SelectionsChangedEventArgs) Handles dsu.SelectionsChanged
        RaiseEvent SelectionsChanged(sender, e)
    End Sub
    Private Sub dsu_HighlightChanged(ByVal sender As Object, ByVal e As Evriria.Solrorel.Design.Controls.HighlightChangedEventArgs) Handles dsu.HighlightChanged
        RaiseEvent HighlightChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Because e is ByRef here and in the event, a listener that replaces e hands the new object
    ''' back to the surface's raise.
    ''' </summary>
    Private Sub dsu_ObjectMoving(ByVal sender As Object, ByRef e As Evriria.Solrorel.Design.Controls.ObjectMovingEventArgs) Handles dsu.ObjectMoving
        RaiseEvent ObjectMoving(sender, e)
    End Sub
    Private Sub dsu_ObjectsMoved(ByVal sender As Object, ByRef e As Evriria.Solrorel.Design.Controls.ObjectsMovedEventArgs) Handles dsu.ObjectsMoved
        RaiseEvent ObjectsMoved(sender, e)
    End Sub
    Private Sub dsu_MoveComplete(ByVal sender As Object, ByRef e As Evriria.Solrorel.Design.Controls.MoveCompleteEventArgs) Handles dsu.MoveComplete
        RaiseEvent MoveComplete(sender, e)
    End Sub

    Private Sub dsu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dsu.MouseDown
        RaiseEvent MouseDown(sender, e)
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Only stored and returned here; nothing else in this class reads the flag.
    ''' </summary>
    Private _isPrinting As Boolean = False
    Public Property IsPrinting() As Boolean
        Get
            Return Me._isPrinting
        End Get
        Set(ByVal value As Boolean)
            Me._isPrinting = value
        End Set
    End Property

#End Region

#Region "Overridables"

    ''' <summary>
    ''' These are empty in the base, so calling them on a plain ViewFormBase does nothing; derived
    ''' views supply the work.
    ''' </summary>
    Public Overridable Sub SetupView()
    End Sub
    Public Overridable Sub UpdateView()
    End Sub
    Public Overridable Sub SetupDesignView(ByVal portalTransfer As PortalTransfer, ByVal selectedObjects() As Object)
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' InitializeComponent has to run first because it creates dsu; the settings after it would
    ''' otherwise hit Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        With dsu   'make settings to base DesignView here
            .SurfaceVisible = False
            .Toolbar = DockStyle.None
            .ShowGrid = False
        End With

    End Sub

#End Region

End Class
