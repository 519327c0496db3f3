Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Holds an ordered list of project headers, most recent first, where adding an existing path moves
''' that entry to the top instead of duplicating it. Headers are persisted as XML, and loading
''' merges them into the current list through the same add rule. Full projects are read from disk on
''' request by position.
''' </summary>
Public Class Projects
    Inherits CollectionBase

    Public Default ReadOnly Property Item(ByVal index As Integer) As ProjectHeader
        Get
            Return CType(Me.List(index), ProjectHeader)
        End Get
    End Property

    Public Function Add(ByVal value As ProjectHeader) As Int32

        For Each p As ProjectHeader In Me
            ' Entries match on path alone; the loop exits right after removing, so at most one
            ' match goes.
            If p.ProjectPath = value.ProjectPath Then
                List.Remove(p)
                Exit For
            End If
        Next

        ' The return is always 0, the new top position.
        List.Insert(0, value)
        Return 0
    End Function

    Public ReadOnly Property ProjectPath(ByVal index As Integer) As String
        Get
            Dim ph As ProjectHeader = Me(index)
            Return ph.ProjectPath
        End Get
    End Property

    Public ReadOnly Property ProjectItem(ByVal index As Integer) As Project
        Get
            Dim projPath As String = Me(index).ProjectPath
            ' Reads the project from disk on every access.
            Return Project.Load(projPath)
        End Get
    End Property

    Public Sub Load(ByVal projectsPath As String)
        If File.Exists(projectsPath) Then
            Dim fs As New FileStream(projectsPath, FileMode.Open, FileAccess.Read, FileShare.Read)

            Dim x As New XmlSerializer(GetType(Projects))
            Dim newProjs As Projects
            Try
                newProjs = x.Deserialize(fs)
            Finally
                fs.Close()
            End Try

            ' Each insert goes to the top, so saved order A, B, C loads as C, B, A.
            For Each newProj As ProjectHeader In newProjs
                Me.Add(newProj)
            Next
        End If
    End Sub

    Public Sub Save(ByVal projectsPath As String)
        Dim fsOut As New FileStream(projectsPath, FileMode.Create, FileAccess.Write, FileShare.None)
        Dim x As New XmlSerializer(GetType(Projects))

        x.Serialize(fsOut, Me)
        fsOut.Close()
    End Sub

End Class
