Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports Evriria.Solrorel.Design.Controls
Imports Evriria.Solrorel.Design.Projects

''' <summary>
''' Prints the building dimensions report page by page through the PrintDocument events of the base
''' report, and separately fills the same values into a Word template. Printing keeps state across
''' pages in iLineCounter and bImagePrinted, which BeginPrint and EndPrint reset so every print run
''' starts again from the first row with the picture.
''' </summary>
Public Class BuildingReport
    Inherits ReportBase

#Region "Constants"

    ''' <summary>
    ''' Labels for the roof block of the printed report, drawn in pairs into a left and a right
    ''' column; not every label is used for every roof type.
    ''' </summary>
    Private Const BUILDING_DETAILS_HEADER_1 As String = "Roof Type:"
    Private Const BUILDING_DETAILS_HEADER_2 As String = "Face 1 & 3 Length:"
    Private Const BUILDING_DETAILS_HEADER_3 As String = "Face 2 & 4 Length:"
    Private Const BUILDING_DETAILS_HEADER_4 As String = "Apex Height:"
    Private Const BUILDING_DETAILS_HEADER_5 As String = "Diagonal Dimension:"
    Private Const BUILDING_DETAILS_HEADER_6 As String = "Number of Frames:"
    Private Const BUILDING_DETAILS_HEADER_7 As String = "Roof Pitch:"
    Private Const BUILDING_DETAILS_HEADER_8 As String = "Roof Pitch Face 1:"
    Private Const BUILDING_DETAILS_HEADER_9 As String = "Roof Pitch Face 3:"
    Private Const BUILDING_DETAILS_HEADER_10 As String = "Roof Pitches:"
    Private Const BUILDING_DETAILS_HEADER_11 As String = "Parapet Height:"
    Private Const BUILDING_DETAILS_HEADER_12 As String = "Eaves Radius:"
    Private Const BUILDING_DETAILS_HEADER_13 As String = "Mansard Slope:"
    Private Const BUILDING_DETAILS_HEADER_14 As String = "Sheeting Dimension:"
    Private Const BUILDING_DETAILS_HEADER_15 As String = "Cladding Thickness:"
    Private Const BUILDING_DETAILS_HEADER_16 As String = "Roof Rafter Section:"

    ''' <summary>
    ''' Labels for the wall block, printed after the roof block and a two-line gap, each with a
    ''' fixed left or right column place.
    ''' </summary>
    Private Const BUILDING_DETAILS_HEADER_17 As String = "Type of Structure:"
    Private Const BUILDING_DETAILS_HEADER_18a As String = "Outer Wall Column:"
    Private Const BUILDING_DETAILS_HEADER_18b As String = "Inner Wall Column:"
    Private Const BUILDING_DETAILS_HEADER_19 As String = "Wall Height:"
    Private Const BUILDING_DETAILS_HEADER_20 As String = "Gable Height:"
    Private Const BUILDING_DETAILS_HEADER_21 As String = "Face 1 Sheeting Dimension:"
    Private Const BUILDING_DETAILS_HEADER_22 As String = "Face 1 Cladding Thickness:"
    Private Const BUILDING_DETAILS_HEADER_23 As String = "Face 2 Sheeting Dimension:"
    Private Const BUILDING_DETAILS_HEADER_24 As String = "Face 2 Cladding Thickness:"
    Private Const BUILDING_DETAILS_HEADER_25 As String = "Face 3 Sheeting Dimension:"
    Private Const BUILDING_DETAILS_HEADER_26 As String = "Face 3 Cladding Thickness:"
    Private Const BUILDING_DETAILS_HEADER_27 As String = "Face 4 Sheeting Dimension:"
    Private Const BUILDING_DETAILS_HEADER_28 As String = "Face 4 Cladding Thickness:"
    Private Const BUILDING_DETAILS_HEADER_29 As String = "Internal Volume Of Building:"

    ''' <summary>
    ''' Section numbers in the Word template: sections 2 to 7 hold the rows for one roof type each,
    ''' 8 is the common roof footer and 9 the footer used by Hipped, MonoSharp and ModHipped roofs.
    ''' PopulateWordTemplate removes the sections that do not apply.
    ''' </summary>
    Private Const BUILDING_DETAILS_SECTION_DUO As Integer = 2
    Private Const BUILDING_DETAILS_SECTION_EAVES As Integer = 3
    Private Const BUILDING_DETAILS_SECTION_MANSARD As Integer = 4
    Private Const BUILDING_DETAILS_SECTION_PARAPET As Integer = 5
    Private Const BUILDING_DETAILS_SECTION_HIPPED As Integer = 6
    Private Const BUILDING_DETAILS_SECTION_MONO_SHARP As Integer = 7
    Private Const BUILDING_DETAILS_SECTION_FOOTER As Integer = 8
    Private Const BUILDING_DETAILS_SECTION_MSH_FOOTER As Integer = 9

#End Region

#Region "Constructor"

    ''' <summary>
    ''' With no project, PrintPage skips the header, picture and rows and only creates and disposes
    ''' the fonts.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' Hands the project, the two title strings and the Word template file name BuildingReport.dot
    ''' to ReportBase.
    ''' </summary>
    Public Sub New(ByVal prj As Project)
        MyBase.New(prj, _
                   "Multibeam Design Software - Building Dimensions Report", _
                   "Multibeam Design Software - Whole Roof Design", _
                   "BuildingReport.dot")
    End Sub

#End Region

#Region "Fields"

    ''' <summary>
    ''' One-based index of the next two-column row still to be printed. It survives from one
    ''' PrintPage call to the next, so rows already drawn on earlier pages are recognised and
    ''' skipped; PrintBuildingLine increments it each time a drawn item ends a row.
    ''' </summary>
    Dim iLineCounter As Integer = 0

#End Region

#Region "Printing Handlers"

    ''' <summary>
    ''' Handles the BeginPrint event.
    ''' </summary>
    Private Sub BuildingReport_BeginPrint(ByVal sender As System.Object, _
                  ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint

        ' Reset at the start of every print run so a document printed again, for example after a
        ' preview, starts at row 1 and draws the roof picture again.
        iLineCounter = 1
        bImagePrinted = False

    End Sub

    ''' <summary>
    ''' Handles the EndPrint event.
    ''' </summary>
    Private Sub BuildingReport_EndPrint(ByVal sender As System.Object, _
    ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.EndPrint

        ' Cleared again after the run so no row count or picture flag carries over into the next
        ' use of the document.
        iLineCounter = 1
        bImagePrinted = False

    End Sub

    ''' <summary>
    ''' Handles the PrintPage event.
    ''' </summary>
    Private Sub BuildingReport_PrintPage(ByVal sender As System.Object, _
    ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage

        ' Every page starts its layout at 10,10; PrintRoofImage and PrintBuildingDetails take this
        ' point by reference and move its Y down as they draw.
        Dim PointOfOrigin As New PointF(10, 10)

        ' Fonts such as F10 are created for each page and disposed at the end of this handler, so
        ' they do not outlive the call.
        CreateFonts()

        If Not Me.Project Is Nothing Then

            ' The header is drawn on every page.
            PrintHeader(sender, e, 1, PointOfOrigin)

            ' The roof picture appears only on the first page; later pages start the detail rows
            ' straight under the header.
            If Not bImagePrinted Then

                bImagePrinted = PrintRoofImage(e, PointOfOrigin)

            End If

            ' Draws the rows that fit and sets e.HasMorePages, which makes the print system call
            ' this handler again for the remaining rows.
            PrintBuildingDetails(e, PointOfOrigin)

        End If

        DisposeFonts()

    End Sub

#End Region

#Region "Populate Word Template"

    ''' <summary>
    ''' Populate the report with data.
    ''' </summary>
    Public Overrides Sub PopulateWordTemplate(ByVal sender As Object)

        ' Works only when sender is a ReportOutput; any other sender leaves the template
        ' untouched.
        If TypeOf (sender) Is Evriria.Reporting.ReportOutput Then
            'Variable declarations and initiations
            Dim g As Evriria.Reporting.ReportOutput = sender
            Dim bd As Evriria.Solrorel.Design.Projects.BuildingDimensions

            Me.PopulateWordTemplateHeader(CType(sender, Evriria.Reporting.ReportOutput))

            ' The image name is the roof type's enum name plus .png, for example Duo.png, the same
            ' name PrintRoofImage builds.
            Dim sImageLocation As String = String.Format("{0}.png", Me.Project.BuildingDimensions.RoofType.ToString())

            If sImageLocation.Length > 0 Then
                Dim sImage As String

                sImage = Me.GetImage(sImageLocation)

                ' The picture is placed at the BuildingImage bookmark with a size of 200 by 100.
                g.PopulateBookMarkWithImage("BuildingImage", sImage, New System.Drawing.SizeF(200, 100), False)
                sImageLocation = String.Format("{0}.png", sImageLocation)
            End If

            'Populate common bookmarks
            g.PopulateBookMark("RoofType", Me.GetRoofTypeText, False)
            bd = Me.Project.BuildingDimensions
            ' Lengths and heights are written as their plain values with a mm suffix, with no
            ' rounding format applied.
            g.PopulateBookMark("NumberOfFrames", bd.NumberOfFrames.ToString, False)
            g.PopulateBookMark("Face1and3Length", String.Format("{0} mm", bd.LengthOfFaces1And3_mm), False)
            g.PopulateBookMark("Face2and4Length", String.Format("{0} mm", bd.LengthOfFaces2And4_mm), False)
            g.PopulateBookMark("ApexHeight", String.Format("{0} mm", bd.ApexHeight_mm), False)
            g.PopulateBookMark("DiagonalDimension", String.Format("{0} mm", bd.RoofDiagonalDimension_a_mm), False)
            ' Keeps one of the two footer sections: Duo, Eaves, Mansard and Parapet fill the
            ' sheeting, cladding and rafter bookmarks of section 8 and drop section 9; Hipped,
            ' MonoSharp and ModHipped fill the cladding and rafter bookmarks of section 9, which
            ' has no sheeting bookmark, and drop section 8. A roof type not listed here removes
            ' neither.
            Select Case Me.Project.BuildingDimensions.RoofType

                Case BuildingDimensions.RoofTypes.DuoPitched, _
                      BuildingDimensions.RoofTypes.FlatWithCurvedEaves, _
                      BuildingDimensions.RoofTypes.Mansard, _
                      BuildingDimensions.RoofTypes.FlatWithParapets

                    g.PopulateBookMark("FooterSheetingDimension", String.Format("{0} mm", bd.RoofSheetingDimension_mm), False)
                    g.PopulateBookMark("FooterCladdingThickness", String.Format("{0} mm", bd.RoofCladdingThickness_mm), False)
                    g.PopulateBookMark("FooterRoofRafterSection", String.Format("{0}", bd.RoofRafterSectionName), False)
                    g.RemoveTextFromSection(BUILDING_DETAILS_SECTION_MSH_FOOTER)

                Case BuildingDimensions.RoofTypes.Hipped, _
                      BuildingDimensions.RoofTypes.MonoPitched, _
                      BuildingDimensions.RoofTypes.FlatWithSharpEaves

                    g.PopulateBookMark("MSHCladdingThickness", String.Format("{0} mm", bd.RoofCladdingThickness_mm), False)
                    g.PopulateBookMark("MSHRoofRafterSection", String.Format("{0}", bd.RoofRafterSectionName), False)
                    g.RemoveTextFromSection(BUILDING_DETAILS_SECTION_FOOTER)

            End Select

            ' Keeps exactly one of sections 2 to 7 and removes the others, matching the section
            ' constants: Duo keeps 2, Eaves 3, Mansard 4, Parapet 5, Hipped 6, and MonoSharp and
            ' ModHipped share 7. Hipped, MonoSharp and ModHipped put their sheeting dimension here
            ' because their footer has none.
            Select Case Me.Project.BuildingDimensions.RoofType

                Case BuildingDimensions.RoofTypes.DuoPitched

                    ' Pitches print with three decimals and at least one integer digit, so 5.5
                    ' becomes 5.500º and 0.25 becomes 0.250º.
                    g.PopulateBookMark("Face1RoofPitch", String.Format("{0:#0.000}º", bd.Face1RoofPitch_degrees), False)
                    g.PopulateBookMark("Face3RoofPitch", String.Format("{0:#0.000}º", bd.Face3RoofPitch_degrees), False)
                    g.RemoveTextFromSection(7)
                    g.RemoveTextFromSection(6)
                    g.RemoveTextFromSection(5)
                    g.RemoveTextFromSection(4)
                    g.RemoveTextFromSection(3)

                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves

                    g.PopulateBookMark("EavesRoofPitch", String.Format("{0:#0.000}º", bd.RoofPitch_degrees), False)
                    g.PopulateBookMark("EavesRadius", String.Format("{0} mm", bd.EavesRadius_mm), False)
                    g.RemoveTextFromSection(7)
                    g.RemoveTextFromSection(6)
                    g.RemoveTextFromSection(5)
                    g.RemoveTextFromSection(4)
                    g.RemoveTextFromSection(2)

                Case BuildingDimensions.RoofTypes.Mansard

                    g.PopulateBookMark("MansardRoofPitch", String.Format("{0:#0.000}º", bd.RoofPitch_degrees), False)
                    g.PopulateBookMark("MansardSlope", String.Format("{0:#0.000}º", bd.MansardSlope_degrees), False)
                    g.RemoveTextFromSection(7)
                    g.RemoveTextFromSection(6)
                    g.RemoveTextFromSection(5)
                    g.RemoveTextFromSection(3)
                    g.RemoveTextFromSection(2)

                Case BuildingDimensions.RoofTypes.FlatWithParapets

                    g.PopulateBookMark("ParapetRoofPitch", String.Format("{0:#0.000}º", bd.RoofPitch_degrees), False)
                    g.PopulateBookMark("ParaetHeight", String.Format("{0} mm", bd.ParapetHeight_mm), False)
                    g.RemoveTextFromSection(7)
                    g.RemoveTextFromSection(6)
                    g.RemoveTextFromSection(4)
                    g.RemoveTextFromSection(3)
                    g.RemoveTextFromSection(2)

                Case BuildingDimensions.RoofTypes.Hipped

                    g.PopulateBookMark("HippedRoofPitch", String.Format("{0:#0.000}º", bd.HippedRoofPitch_degrees), False)
                    g.PopulateBookMark("HippedSheetingDimension", String.Format("{0} mm", bd.RoofSheetingDimension_mm), False)
                    g.RemoveTextFromSection(7)
                    g.RemoveTextFromSection(5)
                    g.RemoveTextFromSection(4)
                    g.RemoveTextFromSection(3)
                    g.RemoveTextFromSection(2)

                Case BuildingDimensions.RoofTypes.MonoPitched, BuildingDimensions.RoofTypes.FlatWithSharpEaves

                    g.PopulateBookMark("MonoSharpRoofPitch", String.Format("{0:#0.000}º", bd.RoofPitch_degrees), False)
                    g.PopulateBookMark("MonoSharpSheetingDimension", String.Format("{0} mm", bd.RoofSheetingDimension_mm), False)
                    g.RemoveTextFromSection(6)
                    g.RemoveTextFromSection(5)
                    g.RemoveTextFromSection(4)
                    g.RemoveTextFromSection(3)
                    g.RemoveTextFromSection(2)

            End Select

            ' The wall rows are the same for all roof types and need no section removal.
            g.PopulateBookMark("TypeOfStructure", String.Format("{0}", bd.TypeOfStructure), False)
            g.PopulateBookMark("OuterWallColumnSection", String.Format("{0}", bd.OuterWallColumnSection), False)
            g.PopulateBookMark("InnerWallColumnSection", String.Format("{0}", bd.InnerWallColumnSection), False)
            g.PopulateBookMark("WallHeight", String.Format("{0} mm", bd.WallHeight_mm), False)
            g.PopulateBookMark("GableHeight", String.Format("{0} mm", bd.GableHeight_mm), False)
            g.PopulateBookMark("Face1SheetingDimension", String.Format("{0} mm", bd.WallFace1SheetingDimension_mm), False)
            g.PopulateBookMark("Face1CladdingThickness", String.Format("{0} mm", bd.WallFace1CladdingThickness_mm), False)
            g.PopulateBookMark("Face2SheetingDimension", String.Format("{0} mm", bd.WallFace2SheetingDimension_mm), False)
            g.PopulateBookMark("Face2CladdingThickness", String.Format("{0} mm", bd.WallFace2CladdingThickness_mm), False)
            g.PopulateBookMark("Face3SheetingDimension", String.Format("{0} mm", bd.WallFace3SheetingDimension_mm), False)
            g.PopulateBookMark("Face3CladdingThickness", String.Format("{0} mm", bd.WallFace3CladdingThickness_mm), False)
            g.PopulateBookMark("Face4SheetingDimension", String.Format("{0} mm", bd.WallFace4SheetingDimension_mm), False)
            g.PopulateBookMark("Face4CladdingThickness", String.Format("{0} mm", bd.WallFace4CladdingThickness_mm), False)
            ' The volume prints with three decimals, so 1234.5 becomes 1234.500 m³.
            g.PopulateBookMark("InternalVolume", String.Format("{0:########0.000} m³", bd.InternalVolumeOfBuilding_m3), False)

            'Release pointers
            g = Nothing

        End If

    End Sub

#End Region

#Region "Private Printing Methods"
    ''' <summary>
    ''' Boolean value used to determined whether we need to print an image (only required to be printed once)
    ''' </summary>
    ''' <remarks></remarks>
    Dim bImagePrinted As Boolean = False

    ''' <summary>
    ''' Prints the roof type image
    ''' </summary>
    Private Function PrintRoofImage(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF) As Boolean

        Dim bitRoofTypeImage As Bitmap
        ' Uses the same roof-type-name file as the Word template, for example Mansard.png, read as
        ' a resource stream.
        Dim strRoofTypeImage As String = String.Format("{0}.png", Me.Project.BuildingDimensions.RoofType.ToString())

        ' Create image.
        Dim stmRoofTypeImage As System.IO.Stream = Me.GetResource(strRoofTypeImage)
        Dim imgLoaded As Image = Bitmap.FromStream(stmRoofTypeImage)

        ' Rescales the picture to a fixed 369 by 298 pixels so every roof type picture has the
        ' same size.
        bitRoofTypeImage = New Bitmap(imgLoaded, 369, 298)
        imgLoaded.Dispose()
        stmRoofTypeImage.Dispose()

        ' Draw image to screen.
        e.Graphics.DrawImage(bitRoofTypeImage, PointOfOrigin.X, PointOfOrigin.Y)

        ' Moves the origin below the picture with a 20-unit gap, 298 + 20 = 318 in total, so the
        ' detail rows start under it.
        PointOfOrigin.Y += bitRoofTypeImage.Height + 20
        bitRoofTypeImage.Dispose()

        ' Always returns True; PrintPage stores this in bImagePrinted so the picture is not drawn
        ' again on later pages.
        Return True

    End Function

    ''' <summary>
    ''' Lays out the detail rows in two columns. Each page starts LineNumber at 1 and calls
    ''' PrintBuildingLine for every item; Alignment and NextLine are shared variables that
    ''' PrintBuildingLine flips, so consecutive roof items alternate left then right, with a right
    ''' item ending the row. Ignore becomes True once the page is full and then suppresses drawing
    ''' for every remaining item.
    ''' </summary>
    Private Sub PrintBuildingDetails(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF)

        ' Variable declarations and initiations.
        Dim LineNumber As Integer = 1
        Dim Alignment As New HorizontalAlignment
        Alignment = HorizontalAlignment.Left
        Dim NextLine As Boolean = False
        Dim Ignore As Boolean = False

        With Me.Project.BuildingDimensions

            ' The six common items fill rows 1 to 3: roof type and frame count, the two face
            ' lengths, then apex height and diagonal.
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_1, GetRoofTypeText(), Alignment, F10, NextLine, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_6, .NumberOfFrames.ToString(), Alignment, F10, NextLine, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_2, String.Format("{0} mm", .LengthOfFaces1And3_mm), Alignment, F10, NextLine, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_3, String.Format("{0} mm", .LengthOfFaces2And4_mm), Alignment, F10, NextLine, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_4, String.Format("{0} mm", .ApexHeight_mm), Alignment, F10, NextLine, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_5, String.Format("{0} mm", .RoofDiagonalDimension_a_mm), Alignment, F10, NextLine, Ignore, LineNumber)

            ' Duo adds two pitch items and every other type one; that count decides which column
            ' later roof items fall into.
            Select Case Me.Project.BuildingDimensions.RoofType
                Case BuildingDimensions.RoofTypes.DuoPitched
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_8, String.Format("{0:#0.000}º", .Face1RoofPitch_degrees), Alignment, F10, NextLine, Ignore, LineNumber)
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_9, String.Format("{0:#0.000}º", .Face3RoofPitch_degrees), Alignment, F10, NextLine, Ignore, LineNumber)
                Case BuildingDimensions.RoofTypes.Hipped
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_10, String.Format("{0:#0.000}º", .HippedRoofPitch_degrees), Alignment, F10, NextLine, Ignore, LineNumber)
                Case Else
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_7, String.Format("{0:#0.000}º", .RoofPitch_degrees), Alignment, F10, NextLine, Ignore, LineNumber)
            End Select

            ' Parapet, Eaves and Mansard add one more item; other roof types add none.
            Select Case Me.Project.BuildingDimensions.RoofType
                Case BuildingDimensions.RoofTypes.FlatWithParapets
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_11, String.Format("{0} mm", .ParapetHeight_mm), Alignment, F10, NextLine, Ignore, LineNumber)
                Case BuildingDimensions.RoofTypes.FlatWithCurvedEaves
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_12, String.Format("{0} mm", .EavesRadius_mm), Alignment, F10, NextLine, Ignore, LineNumber)
                Case BuildingDimensions.RoofTypes.Mansard
                    PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_13, String.Format("{0:#0.000}º", .MansardSlope_degrees), Alignment, F10, NextLine, Ignore, LineNumber)
            End Select

            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_14, String.Format("{0} mm", .RoofSheetingDimension_mm), Alignment, F10, NextLine, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_15, String.Format("{0} mm", .RoofCladdingThickness_mm), Alignment, F10, NextLine, Ignore, LineNumber)
            ' NextLine is passed as True here, so this item always ends its row wherever it falls.
            ' Its column comes from the count so far: Duo, Eaves, Parapet and Mansard reach it
            ' after ten items and print it on the left; Hipped, MonoSharp and ModHipped reach it
            ' after nine and print it on the right.
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_16, String.Format("{0}", .RoofRafterSectionName), Alignment, F10, True, Ignore, LineNumber)
            ' Adds a two-line gap between the roof block and the wall block; this runs on every
            ' page, whether or not the roof rows were drawn there.
            NewLine(PointOfOrigin, 2)
            ' From here the column and row ending are passed as literals, so each wall item has a
            ' fixed place and the flips inside PrintBuildingLine do not carry over to the next
            ' call; the inner wall column sits alone in the right column of its own row, and the
            ' volume sits alone on the left.
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_17, String.Format("{0}", .TypeOfStructure), HorizontalAlignment.Left, F10, False, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_18a, String.Format("{0}", .OuterWallColumnSection), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_18b, String.Format("{0}", .InnerWallColumnSection), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_19, String.Format("{0} mm", .WallHeight_mm), HorizontalAlignment.Left, F10, False, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_20, String.Format("{0} mm", .GableHeight_mm), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_21, String.Format("{0} mm", .WallFace1SheetingDimension_mm), HorizontalAlignment.Left, F10, False, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_22, String.Format("{0} mm", .WallFace1CladdingThickness_mm), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_23, String.Format("{0} mm", .WallFace2SheetingDimension_mm), HorizontalAlignment.Left, F10, False, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_24, String.Format("{0} mm", .WallFace2CladdingThickness_mm), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_25, String.Format("{0} mm", .WallFace3SheetingDimension_mm), HorizontalAlignment.Left, F10, False, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_26, String.Format("{0} mm", .WallFace3CladdingThickness_mm), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_27, String.Format("{0} mm", .WallFace4SheetingDimension_mm), HorizontalAlignment.Left, F10, False, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_28, String.Format("{0} mm", .WallFace4CladdingThickness_mm), HorizontalAlignment.Center, F10, True, Ignore, LineNumber)
            PrintBuildingLine(e, PointOfOrigin, BUILDING_DETAILS_HEADER_29, String.Format("{0:########0.000} m³", .InternalVolumeOfBuilding_m3), HorizontalAlignment.Left, F10, True, Ignore, LineNumber)

        End With

        ' Specify next page command.
        If Ignore Then
            ' Some rows were left undrawn, so the print system calls PrintPage again; iLineCounter
            ' already points at the first of them.
            e.HasMorePages = True
        Else
            ' All rows fit, which ends the print run.
            e.HasMorePages = False
        End If

    End Sub

    ''' <summary>
    ''' Draws an item only when the page is not yet full and its row number equals iLineCounter, the
    ''' next undrawn row; otherwise it only moves the counters on as if it had drawn it. Left items
    ''' draw at the origin's X, right items from the page's horizontal midpoint.
    ''' </summary>
    Private Function PrintBuildingLine(ByVal e As PrintPageEventArgs, ByRef PointOfOrigin As PointF, ByVal Title As String, ByVal Value As String, ByRef alignment As HorizontalAlignment, ByVal f10 As System.Drawing.Font, ByRef NextLine As Boolean, ByRef Ignore As Boolean, ByRef LineNumber As Integer) As Boolean

        If Not Ignore Then
            If LineNumber = iLineCounter Then
                Dim g As Graphics = e.Graphics
                Dim y As Single
                ' Right-column titles start at half the page width; for an 850-unit-wide page that
                ' is 425.
                Dim x As Single = e.PageBounds.Width / 2
                Dim ValueY As Single
                ' Left values line up at the measured width of the Face 4 sheeting label plus the
                ' origin X and 20 units, so all left values form one column; right values use the
                ' width of a longer label measured from the midpoint.
                Dim ValueX As Single = g.MeasureString(BUILDING_DETAILS_HEADER_27, f10).Width + PointOfOrigin.X + 20
                Dim ValueXRight As Single = g.MeasureString("Face 4 Sheeting Dimension (mm):", f10).Width + x + 20
                y = PointOfOrigin.Y
                ValueY = y
                With Me.Project.SnowLoadCases
                    If alignment = HorizontalAlignment.Left Then
                        g.DrawString(Title, f10, Brushes.Black, PointOfOrigin.X, y)
                        g.DrawString(Value, f10, Brushes.Black, ValueX, ValueY)
                    End If
                    If alignment = HorizontalAlignment.Center Then
                        g.DrawString(Title, f10, Brushes.Black, x, PointOfOrigin.Y)
                        g.DrawString(Value, f10, Brushes.Black, ValueXRight, ValueY)
                    End If
                End With

                ' A row-ending item moves down two font heights and advances both the page-local
                ' LineNumber and the run-wide iLineCounter, keeping them equal for the next row.
                ' With a 16-unit font the row pitch is 32.
                If NextLine Then
                    PointOfOrigin.Y += (f10.Height * 2)
                    iLineCounter += 1
                    LineNumber += 1

                    ' The page counts as full once Y reaches 50 units above the page bottom, 1050
                    ' on an 1100-unit page; the remaining items on this page are then skipped and
                    ' a new page is requested.
                    If PointOfOrigin.Y >= e.PageBounds.Height - 50 Then
                        Ignore = True
                    End If

                End If

                ' Flips the column for the next call: after a left item the next one goes right
                ' and ends the row, after a right item the next one starts a new row on the left.
                ' These changes persist only when the caller passes variables.
                If alignment = HorizontalAlignment.Left Then
                    alignment = HorizontalAlignment.Center
                    NextLine = True
                ElseIf alignment = HorizontalAlignment.Center Then
                    alignment = HorizontalAlignment.Left
                    NextLine = False
                End If

            Else
                ' Row already printed on an earlier page: nothing is drawn, but the same column
                ' flip runs and LineNumber moves on after any row-ending item, so it catches up
                ' with iLineCounter. For example, if page 1 ended after row 5, page 2 skips items
                ' until LineNumber reaches 6.
                If alignment = HorizontalAlignment.Left Then
                    If NextLine Then LineNumber += 1
                    alignment = HorizontalAlignment.Center
                    NextLine = True
                ElseIf alignment = HorizontalAlignment.Center Then
                    alignment = HorizontalAlignment.Left
                    NextLine = False
                    LineNumber += 1
                End If
            End If
        Else
            ' Page already full: drawing stops for the rest of this page, with the same counter
            ' steps so LineNumber keeps counting rows.
            If alignment = HorizontalAlignment.Left Then
                alignment = HorizontalAlignment.Center
                NextLine = True
            ElseIf alignment = HorizontalAlignment.Center Then
                alignment = HorizontalAlignment.Left
                NextLine = False
                LineNumber += 1
            End If
        End If

    End Function

    Private Sub NewLine(ByRef PointOfOrigin As PointF, ByVal LineCount As Integer)

        ' Moves the origin down by LineCount heights of the F10 font; with 2 this is the same
        ' distance as one printed row.
        PointOfOrigin.Y += f10.Height * LineCount

    End Sub

    Private Function GetRoofTypeText() As String

        Dim fndty As System.ComponentModel.TypeConverter
        ' Uses the type converter registered for the RoofType value; for an enum with no custom
        ' converter this gives its member name, such as Hipped.
        fndty = System.ComponentModel.TypeDescriptor.GetConverter(Me.Project.BuildingDimensions.RoofType)

        Return fndty.ConvertTo(Project.BuildingDimensions.RoofType, GetType(System.String))


    End Function

#End Region


End Class
