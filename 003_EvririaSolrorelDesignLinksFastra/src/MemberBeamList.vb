Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Groups the eaves beams that hang off one parent member, identified by id. It resolves that
''' id to the actual rafter, hip raker or jack rafter in the frame geometry.
''' </summary>
Public Class MemberBeamList

#Region "Members"
    Private _parent As EavesBeamList
    ''' <summary>
    ''' Typed as Object because it can hold any of three member kinds. It is Nothing until the
    ''' id setter finds a match.
    ''' </summary>
    Private _parentMember As Object
    Private _parentMemberId As String
    Private _eavesBeams As EavesBeams
#End Region

#Region "Public Properties"

    Public Property Parent() As EavesBeamList
        Get
            Return _parent
        End Get
        Set(ByVal Value As EavesBeamList)
            _parent = Value
        End Set
    End Property

    Public ReadOnly Property ParentMember() As Object
        Get
            Return _parentMember
        End Get
    End Property

    Public Property ParentMemberId() As String
        Get
            Return _parentMemberId
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and an empty string as equal, so setting an
            ' empty id when none is stored also exits here without a lookup.
            If Value = _parentMemberId Then Exit Property

            _parentMemberId = Value

            ' Reaches the frame geometry through the owning list's parent, so Parent and its
            ' own Parent must both be set before a new id is assigned; otherwise this line
            ' throws.
            Dim currentFrameGeometry As FrameGeometry = _parent.Parent.FrameGeometry

            ' Cleared first, so an id that matches nothing leaves no link to a previously
            ' found member.
            _parentMember = Nothing
            ' Searches rafters, then hip rakers, then jack rafters, and the first match wins.
            ' For an id that matches no rafter but does match a hip raker, ParentMember
            ' becomes that hip raker and jack rafters are not searched.
            For Each currentRafter As Rafter In currentFrameGeometry.RafterList
                If currentRafter.MemberId = _parentMemberId Then
                    _parentMember = currentRafter
                    Exit For
                End If
            Next

            If _parentMember Is Nothing Then
                For Each currentHipRaker As HipRaker In currentFrameGeometry.HipRakerList
                    If currentHipRaker.MemberId = _parentMemberId Then
                        _parentMember = currentHipRaker
                        Exit For
                    End If
                Next
            End If

            If _parentMember Is Nothing Then
                For Each currentJackRafter As JackRafter In currentFrameGeometry.JackRafterList
                    If currentJackRafter.MemberId = _parentMemberId Then
                        _parentMember = currentJackRafter
                        Exit For
                    End If
                Next
            End If

        End Set

    End Property

    ''' <summary>
    ''' The setter stores the collection as given without setting its Parent, unlike the
    ''' constructor.
    ''' </summary>
    Public Property EavesBeams() As EavesBeams
        Get
            Return _eavesBeams
        End Get
        Set(ByVal Value As EavesBeams)
            _eavesBeams = Value
        End Set
    End Property

#End Region

#Region "Public Constructors"

    ''' <summary>
    ''' Creates the beam collection and points it back at this group, so beams imported later
    ''' can reach it.
    ''' </summary>
    Public Sub New()
        _eavesBeams = New EavesBeams
        _eavesBeams.Parent = Me
    End Sub



#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Reads ParentId straight into the field, which skips the property setter, so importing
    ''' does not resolve ParentMember. It then passes all the child nodes to the beam
    ''' collection, which picks out the beam elements.
    ''' </summary>
    Friend Sub Import(ByVal sourceAttributes As System.Xml.XmlAttributeCollection, ByVal sourceNodes As System.Xml.XmlNodeList)

        For Each sourceAttribute As System.Xml.XmlAttribute In sourceAttributes
            With sourceAttribute
                Select Case .Name
                    Case "ParentId"
                        _parentMemberId = .InnerText


                End Select
            End With
        Next


        _eavesBeams.Import(sourceNodes)


    End Sub

    Public Sub Export(ByVal xmlTextWriter As System.Xml.XmlTextWriter)
        With xmlTextWriter
            ' Writes one MemberBeamList element carrying ParentId, with the beams as its
            ' children, which is the shape Import reads back.
            .WriteStartElement("MemberBeamList")

            .WriteAttributeString("ParentId", _parentMemberId)

            _eavesBeams.Export(xmlTextWriter)

            .WriteEndElement()
        End With
    End Sub

    ''' <summary>
    ''' Each extent comes from the beams alone, so a group with no beams reports Double.MaxValue
    ''' for the minimums and Double.MinValue for the maximums.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get
            Return Me._eavesBeams.MinimumXCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get
            Return Me._eavesBeams.MinimumYCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get
            Return Me._eavesBeams.MinimumZCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get
            Return Me._eavesBeams.MaximumXCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get
            Return Me._eavesBeams.MaximumYCoordinate_mm
        End Get
    End Property

    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get
            Return Me._eavesBeams.MaximumZCoordinate_mm
        End Get
    End Property


#End Region



End Class
