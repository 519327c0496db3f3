Imports System
Imports System.Xml.Serialization
''' <summary>
''' Holds the wind loads of one frame, through its four faces. FrameNumber stays 0 until the
''' frames collection adds the frame and sets it from the frame's position, starting at 1.
''' Calculate passes the project and this number down to the faces, which pass it on to their
''' zones.
''' </summary>
Public Class OverallAppliedWindLoadFrame
    Private _parent As Object = Nothing
    ''' <summary>
    ''' An Integer set to Nothing is 0; the constructor sets 0 again, and only Add in the frames
    ''' collection gives a real, one-based number.
    ''' </summary>
    Private _frameNumber As Integer = Nothing
    Private _overallAppliedWindLoadFaces As OverallAppliedWindLoadFaces = Nothing

#Region "Public Properties and Methods"
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property
    Public Property FrameNumber() As Integer
        Get
            FrameNumber = _frameNumber
        End Get
        Set(ByVal Value As Integer)
            _frameNumber = Value
        End Set
    End Property
    Public Property OverallAppliedWindLoadFaces() As OverallAppliedWindLoadFaces
        Get
            OverallAppliedWindLoadFaces = _overallAppliedWindLoadFaces
        End Get
        Set(ByVal Value As OverallAppliedWindLoadFaces)
            _overallAppliedWindLoadFaces = Value
        End Set
    End Property
    Public Sub New()
        MyBase.New()
        _frameNumber = 0
        ' The faces collection is created here with this frame as its parent, so Calculate
        ' finds it in place.
        _overallAppliedWindLoadFaces = New OverallAppliedWindLoadFaces(Me)
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public Sub Calculate(ByVal parentProject As Project)
        _overallAppliedWindLoadFaces.Calculate(parentProject, _frameNumber)
    End Sub

#End Region

#Region "Private Methods"
#End Region


End Class
