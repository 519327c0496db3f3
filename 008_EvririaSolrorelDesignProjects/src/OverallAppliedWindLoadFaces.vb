Imports System
Imports System.Xml.Serialization
Imports System.Collections
''' <summary>
''' Holds the four roof faces of one load frame. Calculate throws away the old faces and builds
''' four new ones in order, and each face is numbered by Add before its own Calculate runs.
''' Later readers index the faces by position 0 to 3.
''' </summary>
Public Class OverallAppliedWindLoadFaces
    Inherits CollectionBase
    Private _parent As Object = Nothing

    ' Collection Class Specific Code
#Region "Class properties and methods"
    <XmlIgnore()> _
    Public Property Parent() As Object
        Get
            Parent = _parent
        End Get
        Set(ByVal Value As Object)
            _parent = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal parent As Object)
        Me.New()
        _parent = parent
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As OverallAppliedWindLoadFace
        Get
            Return DirectCast(List.Item(index), OverallAppliedWindLoadFace)
        End Get
    End Property

    Public Function Add(ByVal value As OverallAppliedWindLoadFace) As Integer
        value.Parent = Me
        Dim index As Integer = List.Add(value)
        ' The Face value comes from the list position: the face at position n gets
        ' Project.Faces value n, so the enum values have to line up with positions 0 to 3.
        value.Face = CType(index, Project.Faces)
        Return index
    End Function

    Public Sub Calculate(ByVal parentProject As Project, ByVal frameNumber As Integer)
        ' Clearing first stops repeated calls from piling up faces, and it makes the
        ' positions, and so the Face values, start again at 0.
        Me.Clear()
        For f As Project.Faces = Project.Faces.Face1 To Project.Faces.Face4
            ' This ensures that faces are numbered 1 through 4
            Dim face As New OverallAppliedWindLoadFace(Me)
            ' Add comes before Calculate because Add sets the Face value that the zones need.
            Me.Add(face)
            face.Calculate(parentProject, frameNumber)
        Next
    End Sub


#End Region
End Class
