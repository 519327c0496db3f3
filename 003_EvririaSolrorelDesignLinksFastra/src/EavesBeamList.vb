Imports System.Xml

''' <summary>
''' The eaves beam section of a transfer: one MemberBeamList per supporting member plus a change
''' control, read from and written to one EavesBeamList element in the same way as RailList.
''' </summary>
Public Class EavesBeamList
    Inherits System.Collections.CollectionBase

    Private _parent As PortalTransfer
    Private _changeControl As New ChangeControl

    Public Property Parent() As PortalTransfer
        Get
            Return _parent
        End Get
        Set(ByVal Value As PortalTransfer)
            _parent = Value
        End Set
    End Property

    Public Property ChangeControl() As ChangeControl
        Get
            Return _changeControl
        End Get
        Set(ByVal Value As ChangeControl)
            _changeControl = Value
        End Set
    End Property

    ''' <summary>
    ''' Children are matched by name in any order; each MemberBeamList element becomes a new
    ''' entry, linked to this list before it reads itself.
    ''' </summary>
    Friend Sub Import(ByVal parent As PortalTransfer, ByVal sourceNodes As XmlNodeList)
        _parent = parent
        For Each sourceNode As XmlNode In sourceNodes
            Select Case sourceNode.Name
                Case "ChangeControl"
                    _changeControl.Import(sourceNode.Attributes)
                Case "MemberBeamList"
                    Dim memberList As New MemberBeamList()
                    memberList.Parent = Me
                    memberList.Import(sourceNode.Attributes, sourceNode.ChildNodes)
                    Add(memberList)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' An empty list writes nothing, not even the change control.
    ''' </summary>
    Public Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        If Count > 0 Then
            With xmlTextWriter
                .WriteStartElement("EavesBeamList")
                _changeControl.Export(xmlTextWriter)
                For Each memberList As MemberBeamList In Me
                    memberList.Export(xmlTextWriter)
                Next
                .WriteEndElement()
            End With
        End If
    End Sub

    ''' <summary>
    ''' The extents fold those of the member lists; an empty list gives Double.MaxValue for the
    ''' minimums and Double.MinValue for the maximums.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Dim result As Double = Double.MaxValue
            For Each memberList As MemberBeamList In Me
                result = Math.Min(result, memberList.MinimumXCoordinate_mm)
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Dim result As Double = Double.MaxValue
            For Each memberList As MemberBeamList In Me
                result = Math.Min(result, memberList.MinimumYCoordinate_mm)
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Dim result As Double = Double.MaxValue
            For Each memberList As MemberBeamList In Me
                result = Math.Min(result, memberList.MinimumZCoordinate_mm)
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Dim result As Double = Double.MinValue
            For Each memberList As MemberBeamList In Me
                result = Math.Max(result, memberList.MaximumXCoordinate_mm)
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Dim result As Double = Double.MinValue
            For Each memberList As MemberBeamList In Me
                result = Math.Max(result, memberList.MaximumYCoordinate_mm)
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Dim result As Double = Double.MinValue
            For Each memberList As MemberBeamList In Me
                result = Math.Max(result, memberList.MaximumZCoordinate_mm)
            Next
            Return result
        End Get
    End Property

    Public Function Add(ByVal value As MemberBeamList) As Integer
        Return List.Add(value)
    End Function

End Class
