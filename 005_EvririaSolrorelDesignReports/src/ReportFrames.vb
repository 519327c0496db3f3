Option Strict On
Option Explicit On 

Imports System.drawing.font
Imports System.Drawing.Printing
Imports System.ComponentModel

Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects
Imports Evriria.Solrorel.Sections
Imports Evriria.Reporting

#Region " Frames "

''' <summary>
''' A CollectionBase of ReportFrame items that gives every frame it creates the same three view
''' objects, so all frames draw their plan, along and across pictures through shared views.
''' </summary>
Public Class ReportFrames
    Inherits CollectionBase

    ''' <summary>
    ''' Late-bound view objects: code reaches their IsPrinting property and PopulateView method
    ''' only through CallByName, so any object with those members fits, and a missing member
    ''' shows up only at run time.
    ''' </summary>
    Dim _planView As Object
    Dim _alongView As Object
    Dim _acrossView As Object

    ''' <summary>
    ''' Only Add puts entries in the list, so every entry casts back to a ReportFrame.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As ReportFrame
        Get
            Return CType(List.Item(index), ReportFrame)
        End Get
    End Property

    ''' <summary>
    ''' The three views are only kept here; each later Add passes them on to the new frame.
    ''' </summary>
    Sub New(ByVal planView As Object, ByVal alongView As Object, ByVal acrossView As Object)
        _planView = planView
        _alongView = alongView
        _acrossView = acrossView
    End Sub

    ''' <summary>
    ''' Linear search by List.IndexOf. ReportFrame does not override Equals, so this finds the
    ''' same instance and returns -1 for a frame not in the list.
    ''' </summary>
    Public Function Indexof(ByVal rf As ReportFrame) As Integer
        Return List.IndexOf(rf)
    End Function

    ''' <summary>
    ''' Wraps the frame and gives the wrapper this collection as its parent, which IsLastFrame
    ''' needs to find its own position.
    ''' </summary>
    Public Sub Add(ByVal frame As BuildingDimensionsFrame)
        Dim rf As New ReportFrame(frame, _
                                  _planView, _
                                  _alongView, _
                                  _acrossView, _
                                  Me)

        List.Add(rf)
    End Sub
End Class

''' <summary>
''' Printing state for one frame: its heading and plan drawing, plus the along and across bays
''' that belong to it. Print draws the frame part once, and the bays are kept in two ReportBays
''' collections.
''' </summary>
Public Class ReportFrame

#Region " Private Declarations "

    ''' <summary>
    ''' Set once the heading and plan drawing are on a page. A second Print call sees it and
    ''' only clears HasMorePages.
    ''' </summary>
    Private _printed As Boolean = False
    Private _frame As BuildingDimensionsFrame

    ''' <summary>
    ''' Separate along and across groups, each with its own title and its own view object.
    ''' </summary>
    Private _baysAlong As ReportBays
    Private _baysAcross As ReportBays

    ''' <summary>
    ''' Draws the frame's plan. The along and across views go only to the bay collections.
    ''' </summary>
    Private _planView As Object

    Private _alongView As Object
    Private _acrossView As Object

    ''' <summary>
    ''' Filled only by SetupBitmap, so it stays Nothing until that has run.
    ''' </summary>
    Private _bmpFrame As Bitmap

    ''' <summary>
    ''' Back reference used by IsLastFrame.
    ''' </summary>
    Private _parent As ReportFrames

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Leaves every field unset. Print and IsLastFrame need the fields that the other
    ''' constructor sets.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Builds both bay collections from the frame up front, so the bay lists are fixed here and
    ''' bays added to the frame later are not reported.
    ''' </summary>
    Sub New(ByVal frame As BuildingDimensionsFrame, ByVal planView As Object, ByVal alongView As Object, ByVal acrossView As Object, ByVal parent As ReportFrames)
        _frame = frame
        _planView = planView
        _parent = parent

        ' True marks the along group, which PrintTitle turns into "Bays Along Building". The
        ' along view goes only to this group.
        _baysAlong = New ReportBays(True, alongView, _frame)
        _baysAcross = New ReportBays(False, acrossView, _frame)

        ' Bays are added in the order the frame's collection enumerates them, and that becomes
        ' their print order.
        Dim alongBay As Bay
        For Each alongBay In _frame.BuildingBays.AlongTheBuildingBays
            _baysAlong.Add(alongBay)
        Next

        Dim b As Bay
        For Each b In _frame.BuildingBays.AcrossTheBuildingBays
            _baysAcross.Add(b)
        Next
    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property Frame() As BuildingDimensionsFrame
        Get
            Return _frame
        End Get
    End Property

    ''' <summary>
    ''' Compares this frame's position with the last index. In a list of three, only the item at
    ''' index 2 returns True.
    ''' </summary>
    Public ReadOnly Property IsLastFrame() As Boolean
        Get
            If _parent.Indexof(Me) = _parent.Count - 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property BaysAlong() As ReportBays
        Get
            Return _baysAlong
        End Get
    End Property

    Public ReadOnly Property BaysAcross() As ReportBays
        Get
            Return _baysAcross
        End Get
    End Property

    ''' <summary>
    ''' Tells whether Print has already drawn the heading and plan for this frame.
    ''' </summary>
    Public ReadOnly Property Printed() As Boolean
        Get
            Return _printed
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' The first call draws the heading and plan and sets HasMorePages to True; any later call
    ''' draws nothing and sets it to False. PointOfOrigin is ByRef, so the caller gets the Y
    ''' below the drawing plus padding. With F12B height 20 and Y starting at 100, the heading
    ''' goes at 100 and the drawing starts at 140; a view height of 600 hands back 140 + 600 +
    ''' 40 = 780.
    ''' </summary>
    Public Sub Print(ByRef e As Printing.PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal rectArea As RectangleF, ByVal F12B As Font)
        If Not _printed Then
            ' Set before anything is drawn, so after this call another PrintPage pass follows.
            e.HasMorePages = True

            ' Goes through the type's TypeConverter instead of ToString, so any converter
            ' attached to the roof type decides the text shown.
            Dim tc As TypeConverter = TypeDescriptor.GetConverter(_frame.RoofType)
            Dim RoofType As String = tc.ConvertTo(_frame.RoofType, GetType(String)).ToString()

            ' Length and width are printed as stored, with no rounding format.
            e.Graphics.DrawString(String.Format("Frame : {0}   Roof Type : {1}  Frame Length : {2} mm   Frame Width : {3} mm", _
                                           _frame.FrameNumber, _
                                           RoofType, _
                                           _frame.Length_mm, _
                                           _frame.Width_mm), _
                                           F12B, Brushes.Black, PointOfOrigin)

            'Add some padding
            PointOfOrigin.Y = PointOfOrigin.Y + (F12B.Height * 2)

            'print the frame
            PrintViewToGraphics(e, PointOfOrigin, rectArea, F12B)

            'Add some padding
            PointOfOrigin.Y = PointOfOrigin.Y + (F12B.Height * 2)

            ' Set only after the drawing, so an exception partway through leaves the frame
            ' unprinted.
            _printed = True
        Else
            ' On the second call, False ends the print job unless later code on the same page
            ' sets it again.
            e.HasMorePages = False
        End If
    End Sub

    ''' <summary>
    ''' Fills a fresh DesignView through the plan view object, sizes it to the remaining area
    ''' and draws it with its top-left corner at PointOfOrigin.
    ''' </summary>
    Public Sub PrintViewToGraphics(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal rectArea As RectangleF, ByVal F12B As Font)
        Dim planView As New DesignView
        ' IsPrinting is switched on only around PopulateView and then off again, so the shared
        ' view object is left in its normal state for later use.
        CallByName(_planView, "IsPrinting", CallType.Set, True)
        CallByName(_planView, "PopulateView", CallType.Method, planView, _frame)
        CallByName(_planView, "IsPrinting", CallType.Set, False)

        ' The view's width comes from the area's height, and its height from the area's width.
        planView.Width = CInt(rectArea.Height)
        ' Reserves five heading-font heights below the drawing. A width of 1100, F12B height
        ' 20 and Y 240 give 1100 - 100 - 240 = 760.
        planView.Height = CInt(rectArea.Width - (F12B.Height * 5) - PointOfOrigin.Y)

        ' Fits the drawing into the size just set, so the size has to be assigned first.
        planView.ZoomAll()

        'Save the current matrix and reset
        Dim g As Graphics = e.Graphics
        ' The container saves the transform, and EndContainer restores it, so the translation
        ' does not shift text drawn later on the page.
        Dim gContainer As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer

        'Translate the origin
        g.TranslateTransform(PointOfOrigin.X, PointOfOrigin.Y)

        ' calculates the new origin
        PointOfOrigin.Y = PointOfOrigin.Y + planView.Height

        ' Draws in translated coordinates, so the view's own origin lands at the old
        ' PointOfOrigin even though Y has already been advanced.
        planView.DrawToGraphics(g)

        g.EndContainer(gContainer)

        planView.Dispose()
    End Sub

    ''' <summary>
    ''' Renders the plan into _bmpFrame instead of onto the page. The view is sized to the page
    ''' width less a 50-unit margin, and to the page height less five heading-font heights and
    ''' the Y already used.
    ''' </summary>
    Public Sub SetupBitmap(ByRef e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal F12B As Font)
        Dim view As New DesignView
        ' Unlike PrintViewToGraphics, IsPrinting is not set around this call.
        CallByName(_planView, "PopulateView", CallType.Method, view, _frame)

        view.Width = e.PageBounds.Width - 50
        view.Height = CInt(e.PageBounds.Height - (F12B.Height * 5) - PointOfOrigin.Y)

        view.ZoomAll()

        ' The exported image is kept in the field and outlives the view.
        _bmpFrame = CType(view.ExportAsImage(), Bitmap)

        ' The view is disposed once the bitmap has been taken from it.
        CType(view, IDisposable).Dispose()
        view = Nothing
    End Sub

    Private Function MinHeightRequired(ByVal F12B As Font) As Integer
        Dim ht As Integer

        'Add a title
        ht = F12B.Height * 4
        'Height of the frame
        ht += _bmpFrame.Height

        Return ht
    End Function

#End Region

End Class

#End Region

#Region " Bays "

''' <summary>
''' Holds the along or the across bays of one frame and prints their group title once.
''' </summary>
Public Class ReportBays
    Inherits CollectionBase

#Region " Private Declarations "

    ''' <summary>
    ''' Only chooses the title text.
    ''' </summary>
    Private _isAlongBay As Boolean = False
    ''' <summary>
    ''' Set when the title is drawn. Once it is True, PrintTitle returns at once.
    ''' </summary>
    Private _TitlePrinted As Boolean = False

    ''' <summary>
    ''' View object and frame handed to every ReportBay created by Add.
    ''' </summary>
    Private _view As Object
    Private _frame As BuildingDimensionsFrame

#End Region

    Default Public ReadOnly Property Item(ByVal index As Integer) As ReportBay
        Get
            Return CType(List.Item(index), ReportBay)
        End Get
    End Property

#Region " Constructors "

    Sub New()

    End Sub

    Sub New(ByVal isAlongBay As Boolean, ByVal view As Object, ByVal frame As BuildingDimensionsFrame)
        '...assign the orientation
        _isAlongBay = isAlongBay

        _view = view
        _frame = frame
    End Sub

#End Region

    Public Function Indexof(ByVal rb As ReportBay) As Integer
        Return List.IndexOf(rb)
    End Function

    ''' <summary>
    ''' Each bay shares the group's view and frame and gets this collection as the parent for
    ''' IsLastBay.
    ''' </summary>
    Public Sub Add(ByVal bay As Bay)
        Dim rb As New ReportBay(bay, _view, _frame, Me)

        List.Add(rb)
    End Sub

    ''' <summary>
    ''' Draws "Bays Along Building" or "Bays Across Building" and moves Y down two title-font
    ''' heights. An empty group draws nothing and stays unprinted, so later calls keep returning
    ''' without output.
    ''' </summary>
    Public Sub PrintTitle(ByRef e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal F10B As Font)
        If _TitlePrinted Then

            Return
        End If

        If Not _TitlePrinted Then
            Dim sText As String

            If _isAlongBay Then
                sText = "Bays Along Building"
            Else
                sText = "Bays Across Building"
            End If

            If List.Count > 0 Then
                e.Graphics.DrawString(sText, F10B, Brushes.Black, PointOfOrigin)

                'Add padding
                PointOfOrigin.Y = PointOfOrigin.Y + (F10B.Height * 2)

                _TitlePrinted = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two title-font heights, the same amount that PrintTitle moves Y. F10B height 16 gives
    ''' 32.
    ''' </summary>
    Public Function MinHeightRequired(ByVal F10B As Font) As Integer
        Dim ht As Integer

        'Height of the bay title
        ht = F10B.Height * 2

        Return ht
    End Function
End Class

''' <summary>
''' Printing state for one bay: its heading, a drawing from the group's view, and the table of
''' its purlins in run-number order.
''' </summary>
Public Class ReportBay

#Region " Private Declarations "

    Private _bay As Bay
    Private _view As Object
    Private _frame As BuildingDimensionsFrame

    ''' <summary>
    ''' Created with the bay, so BayPurlins is never Nothing, even after the parameterless
    ''' constructor.
    ''' </summary>
    Private _purlins As New ReportPurlins
    ''' <summary>
    ''' Set after Print finishes, so a later Print returns at once.
    ''' </summary>
    Private _printed As Boolean

    ''' <summary>
    ''' Filled only by SetupBitmap. MinHeightRequired reads it and fails while it is still
    ''' Nothing.
    ''' </summary>
    Private _bmpBay As Bitmap

    Private _parent As ReportBays

#End Region

#Region " Constructors "

    Sub New()

    End Sub

    ''' <summary>
    ''' Purlins are copied in once here, sorted by PurlinRunNumber ascending. Runs 3, 1, 2 in
    ''' the bay become table rows 1, 2, 3.
    ''' </summary>
    Sub New(ByVal bay As Bay, ByVal view As Object, ByVal frame As BuildingDimensionsFrame, ByVal parent As ReportBays)
        _view = view
        _frame = frame
        _bay = bay
        _parent = parent

        Dim sc As New SortedCollectionBase(_bay.BayPurlins)
        sc.ApplySort("PurlinRunNumber", System.ComponentModel.ListSortDirection.Ascending)

        Dim purlin As BayPurlin
        For Each purlin In sc
            _purlins.Add(purlin)
        Next

    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property Bay() As Bay
        Get
            Return _bay
        End Get
    End Property

    Public ReadOnly Property BayPurlins() As ReportPurlins
        Get
            Return _purlins
        End Get
    End Property

    ''' <summary>
    ''' True only for the bay at the last index of its group.
    ''' </summary>
    Public ReadOnly Property IsLastBay() As Boolean
        Get
            If _parent.Indexof(Me) = _parent.Count - 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Follows the same steps as ReportFrame.PrintViewToGraphics, but PopulateView also gets
    ''' the bay, and the height reserves no font space: the view fills from Y to the area's
    ''' width. An area width of 1100 and Y 300 give a height of 800.
    ''' </summary>
    Public Sub PrintToGraphics(ByVal e As PrintPageEventArgs, ByVal rectArea As RectangleF, ByRef PointOfOrigin As PointF, ByVal F10B As Font)
        Dim CurrentView As New DesignView
        CallByName(_view, "IsPrinting", CallType.Set, True)
        CallByName(_view, "PopulateView", CallType.Method, CurrentView, _frame, _bay)
        CallByName(_view, "IsPrinting", CallType.Set, False)

        CurrentView.Width = CInt(rectArea.Height)
        CurrentView.Height = CInt(rectArea.Width - PointOfOrigin.Y)

        CurrentView.ZoomAll()

        ' draw the bay
        'Save the current matrix and reset
        Dim g As Graphics = e.Graphics
        Dim gContainer As System.Drawing.Drawing2D.GraphicsContainer = g.BeginContainer

        ' Set inside the container, so the smoothing mode is restored together with the
        ' transform at EndContainer.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        'Translate the origin
        g.TranslateTransform(PointOfOrigin.X, PointOfOrigin.Y)

        ' calculates the new origin
        PointOfOrigin.Y = PointOfOrigin.Y + CurrentView.Height

        CurrentView.DrawToGraphics(g)

        ' restore the matrix
        g.EndContainer(gContainer)

        CurrentView.Dispose()

    End Sub

    ''' <summary>
    ''' Renders the bay into _bmpBay, sized to the page width less 50 and to the page height
    ''' less two title-font heights and the Y already used. MinHeightRequired needs this to have
    ''' run first.
    ''' </summary>
    Public Sub SetupBitmap(ByRef e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal F10B As Font)
        Dim bayView As New DesignView
        CallByName(_view, "PopulateView", CallType.Method, bayView, _frame, _bay)

        bayView.Width = e.PageBounds.Width - 50
        bayView.Height = CInt(e.PageBounds.Height - (F10B.Height * 2) - PointOfOrigin.Y)

        bayView.ZoomAll()

        _bmpBay = CType(bayView.ExportAsImage(), Bitmap)

        CType(bayView, IDisposable).Dispose()
        bayView = Nothing
    End Sub

    ''' <summary>
    ''' Draws the bay heading and drawing once and moves PointOfOrigin below them, with two
    ''' title-font heights of padding on each side. The purlin table is not drawn here.
    ''' </summary>
    Public Sub Print(ByRef e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal F10B As Font, ByVal rectArea As RectangleF, ByVal F7B As Font, ByVal F7 As Font)
        If _printed Then
            Return
        End If

        ' ReportPurlin.Print sets HasMorePages after the last row. A bay with no rows never
        ' reaches that code, so the flag is set here instead.
        If _purlins.Count = 0 Then
            e.HasMorePages = True
        End If

        ' {2:#0.000} keeps three decimals and at least one integer digit, so 5 prints as
        ' 5.000° and 0.25 as 0.250°.
        e.Graphics.DrawString(String.Format("Bay : {0}   Bay Size : {1} mm   Left Slope : {2:#0.000}°   Right Slope : {3:#0.000}°", _
                                    _bay.BayNumber, _
                                    _bay.BaySize_mm, _
                                    _bay.LeftSlope_degrees, _
                                    _bay.RightSlope_degrees), _
                F10B, Brushes.Black, PointOfOrigin)

        'Add some padding
        PointOfOrigin.Y = PointOfOrigin.Y + (F10B.Height * 2)

        'print the bay
        PrintToGraphics(e, rectArea, PointOfOrigin, F10B)

        'Add some padding
        PointOfOrigin.Y = PointOfOrigin.Y + (F10B.Height * 2)

        _printed = True
    End Sub

    ''' <summary>
    ''' Adds the purlin table minimum, the bitmap height and four title-font heights, which are
    ''' the two above and the two below the drawing in Print. A table of 34, a bitmap of 600 and
    ''' F10B height 16 give 34 + 600 + 64 = 698. SetupBitmap must have run first.
    ''' </summary>
    Public Function MinHeightRequired(ByVal F10B As Font, ByVal F7B As Font, ByVal F7 As Font) As Integer
        Dim ht As Integer

        'Height of the purlin table
        ht = _purlins.MinHeightRequired(F7B, F7)

        'Height of the bitmap image
        ht = ht + _bmpBay.Height

        'Height of the bay title
        ht = ht + (F10B.Height * 4)

        Return ht
    End Function

#End Region

End Class

#End Region

#Region " Purlins "

''' <summary>
''' The rows of one bay's purlin table. PrintTitle draws the heading row and sets the column
''' positions that every ReportPurlin.Print reads.
''' </summary>
Public Class ReportPurlins
    Inherits CollectionBase

    ''' <summary>
    ''' Heading texts. Their measured widths fix the column spacing.
    ''' </summary>
    Private Const PURLIN_TITLE_1 As String = "Purlin"
    Private Const PURLIN_TITLE_2 As String = "System"
    Private Const PURLIN_TITLE_3 As String = "Span Type"
    Private Const PURLIN_TITLE_4 As String = "Location"
    Private Const PURLIN_TITLE_5 As String = "Position"
    Private Const PURLIN_TITLE_6 As String = "Distance From"
    Private Const PURLIN_TITLE_7 As String = "Distance"
    Private Const PURLIN_TITLE_8 As String = "Section"
    Private Const PURLIN_TITLE_9 As String = "Weight"
    Private Const PURLIN_TITLE_10 As String = "Restraint"
    Private Const PURLIN_TITLE_11 As String = "No of Restraints A"
    Private Const PURLIN_TITLE_12 As String = "No of Restraints B"
    Private Const PURLIN_TITLE_13 As String = "Down App/Cap"
    Private Const PURLIN_TITLE_14 As String = "Upward App/Cap"
    Private Const PURLIN_TITLE_15 As String = "Down Deflect."
    Private Const PURLIN_TITLE_16 As String = "Upward Deflect."

    Friend Const PURLIN_SPACING As Integer = 5

    ''' <summary>
    ''' Set when the heading is drawn. ReportPurlin.Print clears it when a page breaks
    ''' mid-table, so the heading repeats on the next page.
    ''' </summary>
    Private _titlePrinted As Boolean = False

    ''' <summary>
    ''' Shared fields hold one set of column positions for all tables, overwritten each time any
    ''' table draws its heading. Rows drawn before any heading has been drawn use the default of
    ''' zero.
    ''' </summary>
    Friend Shared title1X As Single
    Friend Shared title2X As Single
    Friend Shared title3X As Single
    Friend Shared title4X As Single
    Friend Shared title5X As Single
    Friend Shared title6X As Single
    Friend Shared title7X As Single
    Friend Shared title8X As Single
    Friend Shared title9X As Single
    Friend Shared title10X As Single
    Friend Shared title11X As Single
    Friend Shared title12X As Single
    Friend Shared title13X As Single
    Friend Shared title14X As Single
    Friend Shared title15X As Single
    Friend Shared title16X As Single
    ''' <summary>
    ''' Has no heading of its own. It marks where the last column ends and is the right edge for
    ''' the upward deflection values.
    ''' </summary>
    Friend Shared title17X As Single

#Region " Constructors "

    Public Sub New()
    End Sub

#End Region


    Default Public ReadOnly Property Item(ByVal index As Integer) As ReportPurlin
        Get
            Return CType(List.Item(index), ReportPurlin)
        End Get
    End Property

    ''' <summary>
    ''' Public setter, so ReportPurlin.Print can force or suppress the heading on the next page.
    ''' </summary>
    Public Property TitlePrinted() As Boolean
        Get
            Return _titlePrinted
        End Get
        Set(ByVal Value As Boolean)
            _titlePrinted = Value
        End Set
    End Property

    Public Function IndexOf(ByVal rp As ReportPurlin) As Integer
        Return List.IndexOf(rp)
    End Function

    Public Sub Add(ByVal purlin As BayPurlin)
        Dim rp As New ReportPurlin(purlin, Me)

        List.Add(rp)
    End Sub

    ''' <summary>
    ''' Space for the heading plus one row: one bold-font height and two regular heights,
    ''' matching the 2 * F7 advance per row. F7B 12 and F7 11 give 12 + 22 = 34. An empty table
    ''' needs 0.
    ''' </summary>
    Friend Function MinHeightRequired(ByVal F7B As Font, ByVal F7 As Font) As Integer
        If List.Count = 0 Then Return 0

        Dim ht As Integer

        'Height of the table heading
        ht = ht + F7B.Height

        'Height of the table
        ht = ht + F7.Height * 2

        Return ht
    End Function

    ''' <summary>
    ''' Draws the heading only while it is not yet drawn and there are rows.
    ''' </summary>
    Public Sub PrintTitle(ByRef e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal F7B As Font, ByVal F7 As Font)

        If Not _titlePrinted AndAlso List.Count > 0 Then
            ' If the heading and one row would pass 50 units above the page bottom, nothing is
            ' drawn. HasMorePages is requested and _titlePrinted stays False, so the next call
            ' tries again on the new page.
            If PointOfOrigin.Y + MinHeightRequired(F7B, F7) > e.PageBounds.Height - 50 Then

                e.HasMorePages = True
                Return
            End If


            ' Columns start at the current X. Each next column is the previous X plus the
            ' measured width of the previous heading plus a gap.
            title1X = PointOfOrigin.X

            e.Graphics.DrawString(PURLIN_TITLE_1, _
                                  F7B, _
                                  Brushes.Black, _
                                  title1X, _
                                  PointOfOrigin.Y)

            ' If title1X is 40 and "Purlin" measures 30, title2X = 40 + 30 + 5 = 75.
            title2X = (title1X + e.Graphics.MeasureString(PURLIN_TITLE_1, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_2, _
                                  F7B, _
                                  Brushes.Black, _
                                  title2X, _
                                  PointOfOrigin.Y)


            title3X = (title2X + e.Graphics.MeasureString(PURLIN_TITLE_2, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_3, _
                                  F7B, _
                                  Brushes.Black, _
                                  title3X, _
                                  PointOfOrigin.Y)


            title4X = (title3X + e.Graphics.MeasureString(PURLIN_TITLE_3, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_4, _
                                  F7B, _
                                  Brushes.Black, _
                                  title4X, _
                                  PointOfOrigin.Y)


            title5X = (title4X + e.Graphics.MeasureString(PURLIN_TITLE_4, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_5, _
                                  F7B, _
                                  Brushes.Black, _
                                  title5X, _
                                  PointOfOrigin.Y)


            title6X = (title5X + e.Graphics.MeasureString(PURLIN_TITLE_5, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_6, _
                                  F7B, _
                                  Brushes.Black, _
                                  title6X, _
                                  PointOfOrigin.Y)


            ' A wider gap of 15 follows "Distance From".
            title7X = (title6X + e.Graphics.MeasureString(PURLIN_TITLE_6, F7B).Width + 15)

            e.Graphics.DrawString(PURLIN_TITLE_7, _
                                  F7B, _
                                  Brushes.Black, _
                                  title7X, _
                                  PointOfOrigin.Y)


            title8X = (title7X + e.Graphics.MeasureString(PURLIN_TITLE_7, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_8, _
                                  F7B, _
                                  Brushes.Black, _
                                  title8X, _
                                  PointOfOrigin.Y)

            ' A gap of 40 after "Section" leaves room for section names, which are drawn
            ' left-aligned from title8X.
            title9X = (title8X + e.Graphics.MeasureString(PURLIN_TITLE_8, F7B).Width + 40)

            e.Graphics.DrawString(PURLIN_TITLE_9, _
                                  F7B, _
                                  Brushes.Black, _
                                  title9X, _
                                  PointOfOrigin.Y)

            title10X = (title9X + e.Graphics.MeasureString(PURLIN_TITLE_9, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_10, _
                                  F7B, _
                                  Brushes.Black, _
                                  title10X, _
                                  PointOfOrigin.Y)

            ' A gap of 15 follows "Restraint".
            title11X = (title10X + e.Graphics.MeasureString(PURLIN_TITLE_10, F7B).Width + 15)

            e.Graphics.DrawString(PURLIN_TITLE_11, _
                                  F7B, _
                                  Brushes.Black, _
                                  title11X, _
                                  PointOfOrigin.Y)

            title12X = (title11X + e.Graphics.MeasureString(PURLIN_TITLE_11, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_12, _
                                  F7B, _
                                  Brushes.Black, _
                                  title12X, _
                                  PointOfOrigin.Y)


            title13X = (title12X + e.Graphics.MeasureString(PURLIN_TITLE_12, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_13, _
                                  F7B, _
                                  Brushes.Black, _
                                  title13X, _
                                  PointOfOrigin.Y)

            title14X = (title13X + e.Graphics.MeasureString(PURLIN_TITLE_13, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_14, _
                                  F7B, _
                                  Brushes.Black, _
                                  title14X, _
                                  PointOfOrigin.Y)


            title15X = (title14X + e.Graphics.MeasureString(PURLIN_TITLE_14, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_15, _
                                  F7B, _
                                  Brushes.Black, _
                                  title15X, _
                                  PointOfOrigin.Y)


            title16X = (title15X + e.Graphics.MeasureString(PURLIN_TITLE_15, F7B).Width + 5)

            e.Graphics.DrawString(PURLIN_TITLE_16, _
                                  F7B, _
                                  Brushes.Black, _
                                  title16X, _
                                  PointOfOrigin.Y)

            ' Only computed, not drawn. It gives the right edge of the "Upward Deflect."
            ' column.
            title17X = (title16X + e.Graphics.MeasureString(PURLIN_TITLE_16, F7B).Width + 5)


            ' Only one bold-font height, so the first row sits directly below the heading.
            PointOfOrigin.Y = PointOfOrigin.Y + (F7B.Height)
            _titlePrinted = True
        End If

    End Sub

End Class

''' <summary>
''' One table row. Print writes the purlin's values at the shared column positions set by
''' ReportPurlins.PrintTitle.
''' </summary>
Public Class ReportPurlin

#Region " Private Declarations "

    Private _purlin As BayPurlin
    ''' <summary>
    ''' Set once the row is drawn. A row pushed to the next page stays False and is drawn on the
    ''' next call.
    ''' </summary>
    Private _printed As Boolean = False
    Private _parent As ReportPurlins

#End Region

#Region " Constructors "

    Sub New()

    End Sub

    Sub New(ByVal purlin As BayPurlin, ByVal parent As ReportPurlins)
        _purlin = purlin
        _parent = parent
    End Sub

#End Region

#Region " Public Properties "

    Public ReadOnly Property PurlinRunNumber() As Integer
        Get
            Return _purlin.PurlinRunNumber
        End Get
    End Property

    Public ReadOnly Property IsLastPurlin() As Boolean
        Get
            If _parent.IndexOf(Me) = _parent.Count - 1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property Printed() As Boolean
        Get
            Return _printed
        End Get
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' One regular-font line. Print itself moves Y by two lines per row.
    ''' </summary>
    Public Function HeightRequired(ByVal F7 As Font) As Integer
        Return F7.Height
    End Function


    ''' <summary>
    ''' Draws the row at PointOfOrigin.Y and moves Y down two regular-font heights, handling
    ''' page breaks itself.
    ''' </summary>
    Public Sub Print(ByRef e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal F7 As Font)
        If Not _printed Then

            ' Checks only the row's top against 50 units above the page bottom. A row starting
            ' below that waits for the next page with _printed still False.
            If PointOfOrigin.Y > e.PageBounds.Height - 50 Then
                e.HasMorePages = True
                Return
            End If

            ' Far alignment with an X of the next column's start minus 5 right-aligns a value
            ' so it ends 5 units before that column. It is used for the run number, distance,
            ' weight and the four ratios.
            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Far

            ' The run number sits right-aligned under "Purlin" and ends just before the System
            ' column.
            e.Graphics.DrawString(String.Format("{0}", _
                                  _purlin.PurlinRunNumber), _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title2X - 5, _
                                  PointOfOrigin.Y, sf)

            Dim sSystem As String = String.Empty

            ' Enum values map to short codes. A value not listed leaves the cell blank,
            ' because there is no Case Else; the next three columns work the same way.
            Select Case _purlin.SystemType
                Case BayPurlin.SystemTypes.DoubleSpanSleeved
                    sSystem = "DS"
                Case BayPurlin.SystemTypes.HeavyEndBayDoubleSpanLengths
                    sSystem = "HEBD"
                Case BayPurlin.SystemTypes.HeavyEndBaySingleSpanLengths
                    sSystem = "HEBS"
                Case BayPurlin.SystemTypes.SingleSpanLengths
                    sSystem = "S"
                Case BayPurlin.SystemTypes.SingleSpanSleeved
                    sSystem = "SS"
            End Select

            e.Graphics.DrawString(sSystem, _
                                   F7, _
                                   Brushes.Black, _
                                   ReportPurlins.title2X, _
                                   PointOfOrigin.Y)

            Dim sSpanType As String = String.Empty

            Select Case _purlin.SpanType
                Case BayPurlin.SpanTypes.DoubleSpan
                    sSpanType = "Double"
                Case BayPurlin.SpanTypes.SingleSpan
                    sSpanType = "Single"
            End Select

            e.Graphics.DrawString(sSpanType, _
                                   F7, _
                                   Brushes.Black, _
                                   ReportPurlins.title3X, _
                                   PointOfOrigin.Y)

            Dim sLocation As String = String.Empty

            Select Case _purlin.BayLocation
                Case BayPurlin.BayLocations.ExternalBay
                    sLocation = "E Bay"
                Case BayPurlin.BayLocations.InternalBay
                    sLocation = "I Bay"
            End Select

            e.Graphics.DrawString(sLocation, _
                                   F7, _
                                   Brushes.Black, _
                                   ReportPurlins.title4X, _
                                   PointOfOrigin.Y)

            Dim sPosition As String = String.Empty

            Select Case _purlin.BayPosition
                Case BayPurlin.BayPositions.LeftHand
                    sPosition = "Left"
                Case BayPurlin.BayPositions.RightHand
                    sPosition = "Right"
            End Select

            e.Graphics.DrawString(sPosition, _
                                   F7, _
                                   Brushes.Black, _
                                   ReportPurlins.title5X, _
                                   PointOfOrigin.Y)


            ' Uses the enum's TypeConverter, as the frame heading does for the roof type.
            Dim tc As TypeConverter = TypeDescriptor.GetConverter(_purlin.DistanceFromType)

            e.Graphics.DrawString(tc.ConvertTo(_purlin.DistanceFromType, GetType(String)).ToString(), _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title6X, _
                                  PointOfOrigin.Y)

            ' CInt rounds to a whole millimetre with halves going to the even number, so
            ' 1234.5 prints as 1234 mm and 1235.5 as 1236 mm. The value ends before the
            ' Section column, so it sits under "Distance".
            e.Graphics.DrawString(String.Format("{0} mm", CInt(_purlin.DistanceFrom_mm)), _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title8X - 5, _
                                  PointOfOrigin.Y, sf)

            ' Section names are left-aligned from title8X and use the 40-unit gap that follows
            ' that heading.
            e.Graphics.DrawString(_purlin.SelectedSectionName, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title8X, _
                                  PointOfOrigin.Y)

            ' Right-aligned under "Weight", ending before the Restraint column.
            e.Graphics.DrawString(_purlin.FormattedSectionWeight_kgm, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title10X - 5, _
                                  PointOfOrigin.Y, sf)

            e.Graphics.DrawString(_purlin.RestraintType, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title10X, _
                                  PointOfOrigin.Y)

            e.Graphics.DrawString(_purlin.SelectedNumberOfRestraintsAText, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title11X, _
                                  PointOfOrigin.Y)

            e.Graphics.DrawString(_purlin.SelectedNumberOfRestraintsBText, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title12X, _
                                  PointOfOrigin.Y)

            ' Each ratio ends before the following column, so the downward capacity ratio sits
            ' under "Down App/Cap", and so on along the row.
            e.Graphics.DrawString(_purlin.FormattedAppliedCapacity_Downward_Ratio, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title14X - 5, _
                                  PointOfOrigin.Y, sf)

            e.Graphics.DrawString(_purlin.FormattedAppliedCapacity_Upward_Ratio, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title15X - 5, _
                                  PointOfOrigin.Y, sf)

            e.Graphics.DrawString(_purlin.FormattedDeflection_Downward_Ratio, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title16X - 5, _
                                  PointOfOrigin.Y, sf)

            ' title17X, computed in PrintTitle, is the right edge of the last column.
            e.Graphics.DrawString(_purlin.FormattedDeflection_Upward_Ratio, _
                                  F7, _
                                  Brushes.Black, _
                                  ReportPurlins.title17X - 5, _
                                  PointOfOrigin.Y, sf)

            ' Marked before the page check, so a break after this row never prints it again.
            _printed = True

            ' Two regular-font heights per row: the row itself plus a blank line.
            PointOfOrigin.Y = PointOfOrigin.Y + (F7.Height * 2)

            If PointOfOrigin.Y > e.PageBounds.Height - 50 Then
                e.HasMorePages = True
                'If this happens to be the last one
                'printed on a page, make sure we
                'know to re-print on the next page
                'the title section
                If _parent.IndexOf(Me) = _parent.Count - 1 Then
                    ' For the last row no rows remain, so marking the heading as printed keeps
                    ' a lone heading off the next page.
                    _parent.TitlePrinted = True
                Else
                    _parent.TitlePrinted = False
                End If
            End If

            ' The last row always requests another page, so another PrintPage pass follows
            ' once the table is finished.
            If _parent.IndexOf(Me) = _parent.Count - 1 Then
                e.HasMorePages = True
            End If

        End If

    End Sub

#End Region

End Class

#End Region
