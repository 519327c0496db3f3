''' <summary>
''' What a DesignSurface.StatusUpdate reports.
''' </summary>
Public Enum StatusUpdateType
    MouseMove
    ObjectRotated
    PositionChanged
    SelectionChanged
    SurfaceZoomChanged
End Enum

''' <summary>
''' Direction of a change of DesignSurface.Zoom.
''' </summary>
Public Enum ZoomType
    ZoomIn
    ZoomOut
End Enum

''' <summary>
''' A status message from the surface: what happened, to which graphic, at which point in drawing
''' units, and the angle or zoom level it concerns.
''' </summary>
Public Class StatusUpdateEventArgs
    Inherits EventArgs

    Private ReadOnly _type As StatusUpdateType
    Private ReadOnly _selectedObject As GraphicObject
    Private ReadOnly _message As String
    Private ReadOnly _coordinates As Point
    Private ReadOnly _value As Single

    Public Sub New(ByVal type As StatusUpdateType, ByVal selectedObject As GraphicObject, ByVal message As String, ByVal coordinates As Point, ByVal value As Single)
        _type = type
        _selectedObject = selectedObject
        _message = message
        _coordinates = coordinates
        _value = value
    End Sub

    Public ReadOnly Property Type() As StatusUpdateType
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property SelectedObject() As GraphicObject
        Get
            Return _selectedObject
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Public ReadOnly Property Coordinates() As Point
        Get
            Return _coordinates
        End Get
    End Property

    ''' <summary>
    ''' The rotation in degrees for ObjectRotated, the zoom level for SurfaceZoomChanged, else 0.
    ''' </summary>
    Public ReadOnly Property Value() As Single
        Get
            Return _value
        End Get
    End Property
End Class

''' <summary>
''' Raised for each graphic about to join or leave the selection; Nothing when the selection is
''' about to be emptied.
''' </summary>
Public Class SelectionChangingEventArgs
    Inherits EventArgs

    Private ReadOnly _selectedObject As GraphicObject

    Public Sub New(ByVal selectedObject As GraphicObject)
        _selectedObject = selectedObject
    End Sub

    Public ReadOnly Property SelectedObject() As GraphicObject
        Get
            Return _selectedObject
        End Get
    End Property
End Class

''' <summary>
''' Base of the events that carry the surface's selection (the live collection, not a copy).
''' </summary>
Public MustInherit Class SelectedObjectsEventArgs
    Inherits EventArgs

    Private ReadOnly _selectedObjects As GraphicObjects

    Protected Sub New(ByVal selectedObjects As GraphicObjects)
        _selectedObjects = selectedObjects
    End Sub

    Public ReadOnly Property SelectedObjects() As GraphicObjects
        Get
            Return _selectedObjects
        End Get
    End Property
End Class

Public Class SelectionsChangedEventArgs
    Inherits SelectedObjectsEventArgs

    Public Sub New(ByVal selectedObjects As GraphicObjects)
        MyBase.New(selectedObjects)
    End Sub
End Class

''' <summary>
''' Raised after each step of a move with the graphics moved.
''' </summary>
Public Class ObjectsMovedEventArgs
    Inherits SelectedObjectsEventArgs

    Public Sub New(ByVal selectedObjects As GraphicObjects)
        MyBase.New(selectedObjects)
    End Sub
End Class

''' <summary>
''' Raised once when a mouse drag that moved graphics ends.
''' </summary>
Public Class MoveCompleteEventArgs
    Inherits SelectedObjectsEventArgs

    Public Sub New(ByVal selectedObjects As GraphicObjects)
        MyBase.New(selectedObjects)
    End Sub
End Class

''' <summary>
''' Raised before a graphic is moved. DragPoint is where its Position is about to go; a handler
''' may change it, for example to snap the graphic, or set it back to the graphic's Position to
''' refuse the move.
''' </summary>
Public Class ObjectMovingEventArgs
    Inherits EventArgs

    Private ReadOnly _selectedObject As GraphicObject
    Private _dragPoint As Point

    Public Sub New(ByVal selectedObject As GraphicObject, ByVal dragPoint As Point)
        _selectedObject = selectedObject
        _dragPoint = dragPoint
    End Sub

    Public ReadOnly Property SelectedObject() As GraphicObject
        Get
            Return _selectedObject
        End Get
    End Property

    Public Property DragPoint() As Point
        Get
            Return _dragPoint
        End Get
        Set(ByVal value As Point)
            _dragPoint = value
        End Set
    End Property
End Class

''' <summary>
''' Raised when the graphic under the mouse changes; Nothing when the mouse has left every
''' graphic.
''' </summary>
Public Class HighlightChangedEventArgs
    Inherits EventArgs

    Private ReadOnly _highlightedObject As GraphicObject

    Public Sub New(ByVal highlightedObject As GraphicObject)
        _highlightedObject = highlightedObject
    End Sub

    Public ReadOnly Property HighlightedObject() As GraphicObject
        Get
            Return _highlightedObject
        End Get
    End Property
End Class

Public Class ZoomingEventArgs
    Inherits EventArgs

    Private ReadOnly _zoomType As ZoomType
    Private ReadOnly _zoomLevel As Single

    Public Sub New(ByVal zoomType As ZoomType, ByVal zoomLevel As Single)
        _zoomType = zoomType
        _zoomLevel = zoomLevel
    End Sub

    Public ReadOnly Property ZoomType() As ZoomType
        Get
            Return _zoomType
        End Get
    End Property

    Public ReadOnly Property ZoomLevel() As Single
        Get
            Return _zoomLevel
        End Get
    End Property
End Class

Public Class ModeChangedEventArgs
    Inherits EventArgs

    Private ReadOnly _mode As DesignSurface.SelectionMode

    Public Sub New(ByVal mode As DesignSurface.SelectionMode)
        _mode = mode
    End Sub

    Public ReadOnly Property Mode() As DesignSurface.SelectionMode
        Get
            Return _mode
        End Get
    End Property
End Class
