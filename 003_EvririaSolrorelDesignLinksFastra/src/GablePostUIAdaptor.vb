Imports System.ComponentModel


''' <summary>
''' Presents one GablePost read-only under display captions. The TypeConverter attribute ties it to
''' GablePostUISort, which supplies the order in which its properties are listed.
''' </summary>
<TypeConverter(GetType(GablePostUISort))> _
Public Class GablePostUIAdaptor
    ''' <summary>
    ''' Every property reads straight through this reference, so it must not be Nothing. The values
    ''' shown are whatever the post holds at the moment of reading; the adaptor keeps no copy of its
    ''' own.
    ''' </summary>
    Private _gablePost As GablePost

    '* ------------------------------------------------------------------------------
    Public Sub New(ByVal gablePost As GablePost)
        _gablePost = gablePost
    End Sub

    '* ------------------------------------------------------------------------------
    <DisplayName("Member ID")> _
    Public ReadOnly Property MemberId() As String
        Get
            Return _gablePost.MemberId
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Section Name")> _
    Public ReadOnly Property SectionName() As String
        Get
            Return _gablePost.SectionName
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Post Orientation (Degrees)")> _
    Public ReadOnly Property ColumnOrientation_Degrees() As Short
        Get
            ' Shown under the caption Post Orientation although it reads the post's
            ' ColumnOrientation_Degrees, a whole number of degrees held as a Short.
            Return _gablePost.ColumnOrientation_Degrees
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Start Coordinates (mm)")> _
    Public ReadOnly Property StartCoordinates_mm() As Coordinates
        Get
            Return _gablePost.StartCoordinates_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("End Coordinates (mm)")> _
    Public ReadOnly Property EndCoordinates_mm() As Coordinates
        Get
            Return _gablePost.EndCoordinates_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Split Level (mm)")> _
    Public ReadOnly Property SplitLevel_mm() As Double
        Get
            Return _gablePost.SplitLevel_mm
        End Get
    End Property

    '* ------------------------------------------------------------------------------
    <DisplayName("Split Side")> _
    Public ReadOnly Property SplitSide() As GablePost.SplitSideTypes
        Get
            Return _gablePost.SplitSide
        End Get
    End Property
End Class


'------------------------------------------------------------------------------- ----
'* ----------------------------------------------------------------------------- -----
Friend Class GablePostUISort
    Inherits BaseSorter

    Public Sub New()
        ' Each entry repeats a property name of GablePostUIAdaptor as a string, so renaming a
        ' property there means editing the matching string here. All seven properties appear, in
        ' the order listed.
        SortOrder = New String() {"MemberId", "SectionName", "ColumnOrientation_Degrees", _
         "StartCoordinates_mm", "EndCoordinates_mm", "SplitLevel_mm", "SplitSide"}
    End Sub
End Class
