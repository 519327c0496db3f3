Imports System.Xml
''' <summary>
''' Holds the whole frame-geometry section: one change-control record plus eight lists of grid lines
''' and members. It is imported from and exported to a FrameGeometry element, and its overall
''' extents are folded from every list.
''' </summary>
Public Class FrameGeometry

    ''' <summary>
    ''' Set by Import to the PortalTransfer that read this geometry. It stays Nothing until Import
    ''' runs or the setter is used.
    ''' </summary>
    Private _parent As PortalTransfer

    ''' <summary>
    ''' Every list is created here, so Import can fill them and the extent properties can query each
    ''' one even when the file had no matching element.
    ''' </summary>
    Private _changeControl As New ChangeControl
    Private _gridLineList As New GridLineList
    Private _columnList As New ColumnList
    Private _rafterList As New RafterList
    Private _gablePostList As New GablePostList
    Private _parapetList As New ParapetList
    Private _canopyList As New CanopyList
    Private _hipRakerList As New HipRakerList
    Private _jackRafterList As New JackRafterList

    ''' <summary>
    ''' All state is prepared by the field initialisers above.
    ''' </summary>
    Public Sub New()

        ' Nothing at present

    End Sub

    Public Property Parent() As PortalTransfer
        Get
            Return _parent
        End Get
        Set(ByVal value As PortalTransfer)
            _parent = value
        End Set
    End Property

    ''' <summary>
    ''' These setters replace a whole object. The extent properties, Import and Export use whichever
    ''' object is current when they run.
    ''' </summary>
    Public Property ChangeControl() As ChangeControl
        Get
            Return _changeControl
        End Get
        Set(ByVal value As ChangeControl)
            _changeControl = value
        End Set
    End Property

    Public Property GridLineList() As GridLineList
        Get
            Return _gridLineList
        End Get
        Set(ByVal value As GridLineList)
            _gridLineList = value
        End Set
    End Property

    Public Property ColumnList() As ColumnList
        Get
            Return _columnList
        End Get
        Set(ByVal value As ColumnList)
            _columnList = value
        End Set
    End Property

    Public Property RafterList() As RafterList
        Get
            Return _rafterList
        End Get
        Set(ByVal value As RafterList)
            _rafterList = value
        End Set
    End Property

    Public Property GablePostList() As GablePostList
        Get
            Return _gablePostList
        End Get
        Set(ByVal value As GablePostList)
            _gablePostList = value
        End Set
    End Property

    Public Property ParapetList() As ParapetList
        Get
            Return _parapetList
        End Get
        Set(ByVal value As ParapetList)
            _parapetList = value
        End Set
    End Property

    Public Property CanopyList() As CanopyList
        Get
            Return _canopyList
        End Get
        Set(ByVal value As CanopyList)
            _canopyList = value
        End Set
    End Property

    Public Property HipRakerList() As HipRakerList
        Get
            Return _hipRakerList
        End Get
        Set(ByVal value As HipRakerList)
            _hipRakerList = value
        End Set
    End Property

    Public Property JackRafterList() As JackRafterList
        Get
            Return _jackRafterList
        End Get
        Set(ByVal value As JackRafterList)
            _jackRafterList = value
        End Set
    End Property

#Region "Coordinates"

    ''' <summary>
    ''' Starts at Double.MaxValue and keeps the smaller value from each source in turn. A list that
    ''' reports Double.MaxValue when empty, as ColumnList does, leaves the running minimum
    ''' untouched. If nothing contributes, the result stays Double.MaxValue.
    ''' </summary>
    Public ReadOnly Property MinimumXCoordinate_mm() As Double
        Get

            minimumXCoordinate_mm = Double.MaxValue

            ' Grid lines add only to the X extent, through their distance along the building. For
            ' example, grid lines starting at 0 and columns whose lowest x is -150 give a minimum
            ' X of -150.
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _gridLineList.MinimumDistanceAlongBuilding_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _columnList.MinimumXCoordinate_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _rafterList.MinimumXCoordinate_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _gablePostList.MinimumXCoordinate_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _parapetList.MinimumXCoordinate_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _canopyList.MinimumXCoordinate_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _hipRakerList.MinimumXCoordinate_mm)
            minimumXCoordinate_mm = Math.Min(minimumXCoordinate_mm, _jackRafterList.MinimumXCoordinate_mm)

            Return (minimumXCoordinate_mm)

        End Get

    End Property

    ''' <summary>
    ''' Uses the same fold as the X minimum but without grid lines. A file with grid lines and no
    ''' members therefore gives Double.MaxValue here while the X minimum is finite.
    ''' </summary>
    Public ReadOnly Property MinimumYCoordinate_mm() As Double
        Get

            minimumYCoordinate_mm = Double.MaxValue

            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _columnList.MinimumYCoordinate_mm)
            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _rafterList.MinimumYCoordinate_mm)
            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _gablePostList.MinimumYCoordinate_mm)
            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _parapetList.MinimumYCoordinate_mm)
            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _canopyList.MinimumYCoordinate_mm)
            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _hipRakerList.MinimumYCoordinate_mm)
            minimumYCoordinate_mm = Math.Min(minimumYCoordinate_mm, _jackRafterList.MinimumYCoordinate_mm)

            Return (minimumYCoordinate_mm)

        End Get

    End Property

    ''' <summary>
    ''' Z comes from the members alone, with the same fold and the same empty result as Y.
    ''' </summary>
    Public ReadOnly Property MinimumZCoordinate_mm() As Double
        Get

            minimumZCoordinate_mm = Double.MaxValue

            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _columnList.MinimumZCoordinate_mm)
            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _rafterList.MinimumZCoordinate_mm)
            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _gablePostList.MinimumZCoordinate_mm)
            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _parapetList.MinimumZCoordinate_mm)
            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _canopyList.MinimumZCoordinate_mm)
            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _hipRakerList.MinimumZCoordinate_mm)
            minimumZCoordinate_mm = Math.Min(minimumZCoordinate_mm, _jackRafterList.MinimumZCoordinate_mm)

            Return (minimumZCoordinate_mm)

        End Get

    End Property

    ''' <summary>
    ''' Mirrors the minimum: starts at Double.MinValue and keeps the larger value. With no
    ''' contributions the result stays Double.MinValue, so a minimum above the maximum marks empty
    ''' geometry.
    ''' </summary>
    Public ReadOnly Property MaximumXCoordinate_mm() As Double
        Get

            maximumXCoordinate_mm = Double.MinValue

            ' For example, grid lines ending at 30000 and a column reaching x 30150 give a maximum
            ' X of 30150.
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _gridLineList.MaximumDistanceAlongBuilding_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _columnList.MaximumXCoordinate_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _rafterList.MaximumXCoordinate_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _gablePostList.MaximumXCoordinate_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _parapetList.MaximumXCoordinate_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _canopyList.MaximumXCoordinate_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _hipRakerList.MaximumXCoordinate_mm)
            maximumXCoordinate_mm = Math.Max(maximumXCoordinate_mm, _jackRafterList.MaximumXCoordinate_mm)

            Return (maximumXCoordinate_mm)

        End Get

    End Property

    ''' <summary>
    ''' Same as the X maximum but without grid lines, so members alone decide it.
    ''' </summary>
    Public ReadOnly Property MaximumYCoordinate_mm() As Double
        Get

            maximumYCoordinate_mm = Double.MinValue

            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _columnList.MaximumYCoordinate_mm)
            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _rafterList.MaximumYCoordinate_mm)
            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _gablePostList.MaximumYCoordinate_mm)
            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _parapetList.MaximumYCoordinate_mm)
            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _canopyList.MaximumYCoordinate_mm)
            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _hipRakerList.MaximumYCoordinate_mm)
            maximumYCoordinate_mm = Math.Max(maximumYCoordinate_mm, _jackRafterList.MaximumYCoordinate_mm)

            Return (maximumYCoordinate_mm)

        End Get

    End Property

    ''' <summary>
    ''' Z comes from members only; with none present the result is Double.MinValue.
    ''' </summary>
    Public ReadOnly Property MaximumZCoordinate_mm() As Double
        Get

            maximumZCoordinate_mm = Double.MinValue

            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _columnList.MaximumZCoordinate_mm)
            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _rafterList.MaximumZCoordinate_mm)
            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _gablePostList.MaximumZCoordinate_mm)
            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _parapetList.MaximumZCoordinate_mm)
            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _canopyList.MaximumZCoordinate_mm)
            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _hipRakerList.MaximumZCoordinate_mm)
            maximumZCoordinate_mm = Math.Max(maximumZCoordinate_mm, _jackRafterList.MaximumZCoordinate_mm)

            Return (maximumZCoordinate_mm)

        End Get

    End Property

#End Region ' Coordinates

    ''' <summary>
    ''' Stores the parent first, then hands each child element, by exact name, to the matching
    ''' object. Element order in the file does not matter and unknown names are ignored.
    ''' ColumnList.Import adds one column per ColumnList element, so each column appears as its own
    ''' ColumnList element. Importing twice into the same geometry adds to the existing columns
    ''' instead of replacing them.
    ''' </summary>
    Friend Sub Import(ByVal parent As PortalTransfer, ByVal sourceNodes As XmlNodeList)

        Me._parent = parent

        Dim sourceNode As XmlNode
        For Each sourceNode In sourceNodes
            With sourceNode
                Select Case (.Name)
                    Case "ChangeControl"
                        ' Only the attributes are passed on; child nodes of ChangeControl are not
                        ' read here.
                        _changeControl.Import(.Attributes)
                    Case "GridLineList"
                        ' Lists receive both the element's attributes and its children, because
                        ' member data such as coordinates sits in child elements.
                        _gridLineList.Import(.Attributes, .ChildNodes)
                    Case "ColumnList"
                        _columnList.Import(.Attributes, .ChildNodes)
                    Case "RafterList"
                        _rafterList.Import(.Attributes, .ChildNodes)
                    Case "GablePostList"
                        _gablePostList.Import(.Attributes, .ChildNodes)
                    Case "ParapetList"
                        _parapetList.Import(.Attributes, .ChildNodes)
                    Case "CanopyList"
                        _canopyList.Import(.Attributes, .ChildNodes)
                    Case "HipRakerList"
                        _hipRakerList.Import(.Attributes, .ChildNodes)
                    Case "JackRafterList"
                        _jackRafterList.Import(.Attributes, .ChildNodes)
                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Writes one FrameGeometry element whose children follow this fixed sequence: change control,
    ''' grid lines, columns, rafters, gable posts, parapets, canopies, hip rakers, jack rafters.
    ''' Import here does not depend on that sequence.
    ''' </summary>
    Friend Sub Export(ByVal xmlTextWriter As XmlTextWriter)
        With xmlTextWriter

            .WriteStartElement("FrameGeometry")

            _changeControl.Export(xmlTextWriter)
            _gridLineList.Export(xmlTextWriter)
            _columnList.Export(xmlTextWriter)
            _rafterList.Export(xmlTextWriter)
            _gablePostList.Export(xmlTextWriter)
            _parapetList.Export(xmlTextWriter)
            _canopyList.Export(xmlTextWriter)
            _hipRakerList.Export(xmlTextWriter)
            _jackRafterList.Export(xmlTextWriter)

            ' Closes FrameGeometry, so each Export call above must leave the writer at the same
            ' nesting depth it found, as Column.Export does.
            .WriteEndElement()

        End With

    End Sub
End Class
