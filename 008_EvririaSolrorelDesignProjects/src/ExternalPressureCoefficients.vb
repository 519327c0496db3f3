Imports System.Xml.Serialization

''' <summary>
''' The roof external pressure coefficients of a project, laid out like the internal ones: one
''' entry per building frame, four faces per frame, and the zones of each face. Calculate needs
''' Parent to be the Project. OverrideCalculatedResults switches every zone between its calculated
''' and its overridden coefficients.
''' </summary>
Public Class ExternalPressureCoefficients

    Private _roofExternalPressureCoefficientFrames As ExternalPressureCoefficientFrames

    <XmlIgnore()> Public Property Parent As Object = Nothing
    Public Property OverrideCalculatedResults As Boolean = False
    Public Property RoofExternalPressureCoefficientFrames() As ExternalPressureCoefficientFrames
        Get
            Return _roofExternalPressureCoefficientFrames
        End Get
        Set(ByVal value As ExternalPressureCoefficientFrames)
            value.Parent = Me
            _roofExternalPressureCoefficientFrames = value
        End Set
    End Property

    Public Sub New()
        RoofExternalPressureCoefficientFrames = New ExternalPressureCoefficientFrames(Me)
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

    Public Sub Calculate()
        Dim parentProject As Project = CType(Parent, Project)
        _roofExternalPressureCoefficientFrames.Calculate(parentProject)
    End Sub

End Class

''' <summary>
''' One entry per building frame, numbered from 1 in order of adding.
''' </summary>
Public Class ExternalPressureCoefficientFrames
    Inherits CollectionBase

    <XmlIgnore()> Public Property Parent As Object = Nothing

    ''' <summary>
    ''' Reads and writes the flag held by the parent ExternalPressureCoefficients.
    ''' </summary>
    <XmlIgnore()> Public Property OverrideCalculatedResults As Boolean
        Get
            Return DirectCast(Parent, ExternalPressureCoefficients).OverrideCalculatedResults
        End Get
        Set(ByVal value As Boolean)
            DirectCast(Parent, ExternalPressureCoefficients).OverrideCalculatedResults = value
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ExternalPressureCoefficientFrame
        Get
            Return DirectCast(List(index), ExternalPressureCoefficientFrame)
        End Get
    End Property

    Public Function Add(ByVal value As ExternalPressureCoefficientFrame) As Integer
        value.Parent = Me
        Dim index As Integer = List.Add(value)
        value.FrameNumber = index + 1
        Return index
    End Function

    ''' <summary>
    ''' Keeps one entry per building frame, rebuilding the list when the frame count changed, and
    ''' recalculates each.
    ''' </summary>
    Public Sub Calculate(ByVal parentProject As Project)
        Dim buildingFrames As BuildingDimensionsFrames = parentProject.BuildingDimensions.BuildingDimensionsFrames
        If Count <> buildingFrames.Count Then
            Clear()
            For i As Integer = 1 To buildingFrames.Count
                Add(New ExternalPressureCoefficientFrame(Me))
            Next
        End If
        For Each frame As ExternalPressureCoefficientFrame In Me
            frame.Calculate(parentProject)
        Next
    End Sub

End Class

''' <summary>
''' The four roof faces of one frame.
''' </summary>
Public Class ExternalPressureCoefficientFrame

    Private _externalPressureCoefficientFaces As ExternalPressureCoefficientFaces

    <XmlIgnore()> Public Property Parent As Object = Nothing
    Public Property FrameNumber As Integer
    Public Property ExternalPressureCoefficientFaces() As ExternalPressureCoefficientFaces
        Get
            Return _externalPressureCoefficientFaces
        End Get
        Set(ByVal value As ExternalPressureCoefficientFaces)
            value.Parent = Me
            _externalPressureCoefficientFaces = value
        End Set
    End Property

    Public Sub New()
        ExternalPressureCoefficientFaces = New ExternalPressureCoefficientFaces(Me)
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

    Public Sub Calculate(ByVal parentProject As Project)
        _externalPressureCoefficientFaces.Calculate(parentProject, FrameNumber)
    End Sub

End Class

''' <summary>
''' Faces 1 to 4 of a frame, at indexes 0 to 3 (Project.Faces).
''' </summary>
Public Class ExternalPressureCoefficientFaces
    Inherits CollectionBase

    <XmlIgnore()> Public Property Parent As Object = Nothing

    Public Sub New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ExternalPressureCoefficientFace
        Get
            Return DirectCast(List(index), ExternalPressureCoefficientFace)
        End Get
    End Property

    Public Function Add(ByVal value As ExternalPressureCoefficientFace) As Integer
        value.Parent = Me
        Dim index As Integer = List.Add(value)
        value.Face = CType(index, Project.Faces)
        Return index
    End Function

    Public Sub Calculate(ByVal parentProject As Project, ByVal frameNumber As Integer)
        If Count = 0 Then
            For face As Project.Faces = Project.Faces.Face1 To Project.Faces.Face4
                Add(New ExternalPressureCoefficientFace(Me))
            Next
        End If
        For Each face As ExternalPressureCoefficientFace In Me
            face.ExternalPressureCoefficientZones.Calculate(parentProject, frameNumber, face.Face)
        Next
    End Sub

End Class

''' <summary>
''' The zones of one roof face for the wind normal to that face.
''' </summary>
Public Class ExternalPressureCoefficientFace

    Private _externalPressureCoefficientZones As ExternalPressureCoefficientZones

    <XmlIgnore()> Public Property Parent As Object = Nothing
    Public Property Face As Project.Faces
    Public Property ExternalPressureCoefficientZones() As ExternalPressureCoefficientZones
        Get
            Return _externalPressureCoefficientZones
        End Get
        Set(ByVal value As ExternalPressureCoefficientZones)
            value.Parent = Me
            _externalPressureCoefficientZones = value
        End Set
    End Property

    Public Sub New()
        ExternalPressureCoefficientZones = New ExternalPressureCoefficientZones(Me)
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        Me.Parent = parent
    End Sub

End Class
