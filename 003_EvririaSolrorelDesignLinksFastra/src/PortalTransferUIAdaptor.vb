Imports Microsoft.VisualBasic
Imports System
Imports System.Xml.Serialization

Imports Evriria.Solrorel.Sections

#Region "PortalTransferUIAdaptor"
''' <summary>
''' Presents a PortalTransfer in a property grid as a set of read-only counts. There is one
''' count for each list of frame members, and one total each for restraints, purlins, rails and
''' eaves beams. Each property reads the wrapped transfer at the moment it is asked, so the
''' numbers follow later changes without any refresh step. The TypeConverter attribute hands
''' property listing to PortalTransferUISort, which fixes the order the counts appear in, and
''' each DisplayName attribute supplies the label text.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(PortalTransferUISort))>
Public Class PortalTransferUIAdaptor

    Private _portalTransfer As PortalTransfer


#Region "Constructor"

    Public Sub New(portalTransfer As PortalTransfer)
        MyBase.New()
        ' Nothing in this class changes the transfer; every property below only reads through
        ' this field.
        _portalTransfer = portalTransfer
    End Sub

#End Region

#Region "GridLineCount"

    <DisplayName("Grid Line Count")>
    Public ReadOnly Property GridLineCount As Integer
        Get
            ' Each member count is the Count of one FrameGeometry list, so an empty list shows
            ' 0.
            Return _portalTransfer.FrameGeometry.GridLineList.Count
        End Get
    End Property

#End Region

#Region "ColumnCount"

    <DisplayName("Column Count")>
    Public ReadOnly Property ColumnCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.ColumnList.Count
        End Get
    End Property

#End Region

#Region "RafterCount"

    <DisplayName("Rafter Count")>
    Public ReadOnly Property RafterCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.RafterList.Count
        End Get
    End Property

#End Region

#Region "GablePostCount"

    <DisplayName("Gable Post Count")>
    Public ReadOnly Property GablePostCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.GablePostList.Count
        End Get
    End Property

#End Region

#Region "ParapetCount"

    <DisplayName("Parapet Count")>
    Public ReadOnly Property ParapetCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.ParapetList.Count
        End Get
    End Property

#End Region

#Region "CanopyCount"

    <DisplayName("Canopy Count")>
    Public ReadOnly Property CanopyCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.CanopyList.Count
        End Get
    End Property

#End Region

#Region "HipRakerCount"

    <DisplayName("Hip Raker Count")>
    Public ReadOnly Property HipRakerCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.HipRakerList.Count
        End Get
    End Property

#End Region

#Region "JackRafterCount"

    <DisplayName("Jack Rafter Count")>
    Public ReadOnly Property JackRafterCount As Integer
        Get
            Return _portalTransfer.FrameGeometry.JackRafterList.Count
        End Get
    End Property

#End Region

#Region "RestraintCount"

    <DisplayName("Restraint Count")>
    Public ReadOnly Property RestraintCount As Integer
        Get

            ' The counter starts at Integer's default of 0. An empty RestraintList, or member
            ' groups with no restraints, therefore return 0.
            Dim count As Integer

            ' Restraints are grouped per member, so the total sums across the groups: groups
            ' holding 3 and 2 restraints give 5.
            For Each memberRestraints As MemberRestraintList In _portalTransfer.RestraintList
                For Each restraintItem As Restraint In memberRestraints.Restraints
                    count += 1
                Next
            Next

            Return count

        End Get
    End Property

#End Region

#Region "PurlinCount"

    <DisplayName("Purlin Count")>
    Public ReadOnly Property PurlinCount As Integer
        Get

            Dim count As Integer

            ' This uses the same summing as RestraintCount, over the per-member purlin groups.
            For Each memberPurlins As MemberPurlinList In _portalTransfer.PurlinList
                For Each purlinItem As Purlin In memberPurlins.Purlins
                    count += 1
                Next
            Next

            Return count

        End Get
    End Property

#End Region

#Region "RailCount"

    <DisplayName("Rail Count")>
    Public ReadOnly Property RailCount As Integer
        Get

            Dim count As Integer

            ' The same summing runs over the per-member rail groups.
            For Each memberRails As MemberRailList In _portalTransfer.RailList
                For Each railItem As Rail In memberRails.Rails
                    count += 1
                Next
            Next

            Return count

        End Get
    End Property

#End Region

#Region "EavesBeamCount"

    <DisplayName("EavesBeam Count")>
    Public ReadOnly Property EavesBeamCount As Integer
        Get

            Dim count As Integer

            ' The same summing runs over the per-member eaves beam groups.
            For Each memberBeams As MemberBeamList In _portalTransfer.EavesBeamList
                For Each beamItem As EavesBeam In memberBeams.EavesBeams
                    count += 1
                Next
            Next

            Return count

        End Get
    End Property

#End Region

End Class
#End Region

#Region "PortalTransferUISort"
''' <summary>
''' Orders the adaptor's properties in the grid. The strings must match the property names
''' exactly. PropertyDescriptorCollection.Sort places the listed names first, in this order, and
''' any unlisted or misspelled property falls after them alphabetically.
''' </summary>
Friend Class PortalTransferUISort
    Inherits BaseSorter

    Public Sub New()

        Me.SortOrder = New String() {"GridLineCount",
                                     "ColumnCount",
                                     "RafterCount",
                                     "GablePostCount",
                                     "ParapetCount",
                                     "CanopyCount",
                                     "HipRakerCount",
                                     "JackRafterCount",
                                     "RestraintCount",
                                     "PurlinCount",
                                     "RailCount",
                                     "EavesBeamCount"}

    End Sub

End Class
#End Region
