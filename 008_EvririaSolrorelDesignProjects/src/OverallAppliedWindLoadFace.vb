Imports System
Imports System.Xml.Serialization
''' <summary>
''' Holds one roof face of one frame and owns that face's zone loads. The zone collection is
''' created in the constructor, and Calculate hands it the project, the frame number and this
''' face's Face value. Face has to be set before Calculate runs, because it tells the zones
''' which face to work out. The faces collection sets it in Add.
''' </summary>
Public Class OverallAppliedWindLoadFace
    Private _parent As Object = Nothing
    Private _face As Project.Faces
    Private _overallAppliedWindLoadZones As OverallAppliedWindLoadZones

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
    Public Property Face() As Project.Faces
        Get
            Face = _face
        End Get
        Set(ByVal Value As Project.Faces)
            _face = Value
        End Set
    End Property
    Public Property OverallAppliedWindLoadZones() As OverallAppliedWindLoadZones
        Get
            OverallAppliedWindLoadZones = _overallAppliedWindLoadZones
        End Get
        Set(ByVal Value As OverallAppliedWindLoadZones)
            _overallAppliedWindLoadZones = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' The zones get this face as their parent, and because they are created here Calculate
        ' finds them in place unless the setter has replaced them.
        _overallAppliedWindLoadZones = New OverallAppliedWindLoadZones(Me)
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Public Sub Calculate(ByVal parentProject As Project, ByVal frameNumber As Integer)
        ' Whatever _face holds is passed on as it stands, so a face that was never added
        ' through the collection is calculated with the enum's default value.
        _overallAppliedWindLoadZones.Calculate(parentProject, frameNumber, _face)
    End Sub


#End Region

#Region "Private Methods"


#End Region
End Class
