Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.IO
Imports Evriria.Reporting
Imports System.Reflection
''' <summary>
''' Abstract report built on PrintDocument. Derived reports draw their pages with the fonts and
''' header routines here, and supply Word output through the IReport members. PopulateWordTemplate
''' must be written by each subclass.
''' </summary>
Public MustInherit Class ReportBase
	Inherits Printing.PrintDocument
	Implements IReport

	''' <summary>
	''' Typeface for every font CreateFonts builds. It is an instance field, not a constant, so
	''' changing it affects only fonts created afterwards.
	''' </summary>
	Dim FONT_NAME As String = "Arial"
	''' <summary>
	''' Six address lines are drawn as a block starting at the horizontal centre of the page.
	''' PrintAddress measures each one to find the block's right edge.
	''' </summary>
	Const ADDRESS_LINE_1 As String = "Example Building Systems"
	Const ADDRESS_LINE_2 As String = "Anytown Business Park"
	Const ADDRESS_LINE_3 As String = "Somewhere County, AB1 2CD"
	Const ADDRESS_LINE_4 As String = "England"
	Const ADDRESS_LINE_5 As String = "Tel: (01632) 960000"
	Const ADDRESS_LINE_6 As String = "Fax: (01632) 960001"

	''' <summary>
	''' Labels for the project details block. PROJECT_LINE_7 is drawn only by the footer routine.
	''' </summary>
	Const PROJECT_LINE_1 As String = "Version:"
	Const PROJECT_LINE_2 As String = "Job Number:"
	Const PROJECT_LINE_3 As String = "Project Title:"
	Const PROJECT_LINE_4 As String = "File Name:"
	Const PROJECT_LINE_5 As String = "Created:"
	Const PROJECT_LINE_6 As String = "Modified:"
	Const PROJECT_LINE_7 As String = "Printed:"

	''' <summary>
	''' Path formats for templates and images: {0} is the startup folder and {1} the file name. The
	''' first is used when the folder already ends in a backslash and the second inserts one, so
	''' exactly one separator appears. The separator is the platform's: a backslash on Windows.
	''' </summary>
	Shared ReadOnly DOCUMENT_PATH As String = IO.Path.Combine("{0}Word Templates", "{1}")
	Shared ReadOnly DOCUMENT_PATH_1 As String = IO.Path.Combine("{0}", "Word Templates", "{1}")

	Dim _reportTitle As String
	Dim _PageTitle As String
	''' <summary>
	''' The project's job number, title, path and dates feed both the printed header and the Word
	''' bookmarks, so it must be set before either is used.
	''' </summary>
	Dim _prj As Projects.Project

	''' <summary>
	''' Template file name, used both as the file name under Word Templates and as the suffix of the
	''' embedded resource name.
	''' </summary>
	Dim _wordDocumentName As String

	''' <summary>
	''' Fonts are Nothing until CreateFonts runs. Every header and footer routine reads them, so
	''' CreateFonts must come before printing and DisposeFonts after it.
	''' </summary>
	Dim _F7 As Font
	Dim _F7B As Font
	Dim _F8 As Font
	Dim _F8B As Font
	Dim _F9 As Font
	Dim _F9B As Font
	Dim _F10 As Font
	Dim _F10B As Font
	Dim _F12B As Font


	Public Sub New()
	End Sub

	''' <summary>
	''' Each constructor chains to the one before it, so each level stores only its extra arguments.
	''' </summary>
	Public Sub New(ByVal prj As Projects.Project)
		MyClass.New()
		_prj = prj
	End Sub


	Public Sub New(ByVal prj As Projects.Project, ByVal reportTitle As String, ByVal pageTitle As String)
		MyClass.New(prj)
		_reportTitle = reportTitle
		_PageTitle = pageTitle
	End Sub

	Public Sub New(ByVal prj As Projects.Project, ByVal reportTitle As String, ByVal pageTitle As String, ByVal WordDocumentName As String)
		MyClass.New(prj, reportTitle, pageTitle)
		_wordDocumentName = WordDocumentName
	End Sub

	''' <summary>
	''' These accessors return the same instances held in the fields. DisposeFonts owns their
	''' disposal.
	''' </summary>
	Public ReadOnly Property F7() As Font
		Get
			Return _F7
		End Get
	End Property

	Public ReadOnly Property F7B() As Font
		Get
			Return _F7B
		End Get
	End Property
	Public ReadOnly Property F8() As Font
		Get
			Return _F8
		End Get
	End Property

	Public ReadOnly Property F8B() As Font
		Get
			Return _F8B
		End Get
	End Property

	Public ReadOnly Property F9() As Font
		Get
			Return _F9
		End Get
	End Property

	Public ReadOnly Property F9B() As Font
		Get
			Return _F9B
		End Get
	End Property

	Public ReadOnly Property F10() As Font
		Get
			Return _F10
		End Get
	End Property

	Public ReadOnly Property F10B() As Font
		Get
			Return _F10B
		End Get
	End Property

	Public ReadOnly Property F12B() As Font
		Get
			Return _F12B
		End Get
	End Property


	''' <summary>
	''' The project can be replaced after construction, and the next header or bookmark fill picks
	''' up the new value.
	''' </summary>
	Public Property Project() As Projects.Project
		Get
			Return _prj
		End Get
		Set(ByVal value As Projects.Project)
			_prj = value
		End Set
	End Property

	Public Property ReportTitle() As String
		Get
			Return _reportTitle
		End Get
		Set(ByVal value As String)
			_reportTitle = value
		End Set
	End Property

	Public Property PageTitle() As String
		Get
			Return _PageTitle
		End Get
		Set(ByVal value As String)
			_PageTitle = value
		End Set
	End Property

	''' <summary>
	''' Draws the header in four bands and returns, in PointOfOrigin, the point below it where the
	''' page body can begin. Fonts must already exist and Project must be set.
	''' </summary>
	<Description("This Function Prints The Header of the Document Using the PrintDocument Features")> _
	Public Sub PrintHeader(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PageNumber As Integer, ByRef PointOfOrigin As System.Drawing.PointF)

		Dim positionX As Single = 10
		Dim positionY As Single = 10
		Dim PointOfAddressEnd As PointF
		' The header starts 10 units in from the top-left corner of the page bounds, not the
		' margin bounds.
		Dim pointStart As New PointF(positionX, positionY)

		' PrintTopLine moves pointStart down one 8-point line. PrintAddress takes it by value, so
		' the address and logo start on the same row as the project details, which are drawn at X
		' 10 while the address starts at the page centre.
		PrintTopLine(e, pointStart, PageNumber)
		PrintAddress(e, pointStart, PointOfAddressEnd)
		' PointOfAddressEnd, filled by PrintAddress, sets the logo's height so that it matches the
		' address block.
		PrintLogo(e, pointStart, PointOfAddressEnd)

		PrintProjectDetails(e, pointStart)
		PrintReportTitle(e, pointStart)

		PointOfOrigin = pointStart

	End Sub


	''' <summary>
	''' Builds the nine regular and bold sizes in FONT_NAME; pair each call with DisposeFonts once
	''' printing is done.
	''' </summary>
	Public Sub CreateFonts()

		_F7 = New Font(FONT_NAME, 7, FontStyle.Regular)
		_F7B = New Font(FONT_NAME, 7, FontStyle.Bold)
		_F8 = New Font(FONT_NAME, 8, FontStyle.Regular)
		_F8B = New Font(FONT_NAME, 8, FontStyle.Bold)
		_F9 = New Font(FONT_NAME, 9, FontStyle.Regular)
		_F9B = New Font(FONT_NAME, 9, FontStyle.Bold)
		_F10 = New Font(FONT_NAME, 10, FontStyle.Regular)
		_F10B = New Font(FONT_NAME, 10, FontStyle.Bold)
		_F12B = New Font(FONT_NAME, 12, FontStyle.Bold)

	End Sub

	''' <summary>
	''' Disposes every font field directly, so CreateFonts must have run first.
	''' </summary>
	Public Sub DisposeFonts()

		_F7.Dispose()
		_F7B.Dispose()
		_F8.Dispose()
		_F8B.Dispose()
		_F9.Dispose()
		_F9B.Dispose()
		_F10.Dispose()
		_F10B.Dispose()
		_F12B.Dispose()

	End Sub

#Region "Word Template Functions"
	''' <summary>
	''' Fills the Word header bookmarks, through the ReportOutput passed in, with the same values
	''' the printed header shows. Project must be set.
	''' </summary>
	Protected Sub PopulateWordTemplateHeader(ByVal sender As ReportOutput)

		With sender


			' NB: PopulateBookMark(sender, bookmarkname, bookmarkValue[, PlaceinMiddle])
			.PopulateBookMark("PageTitle", _PageTitle, False)
			' The version comes from the running application, matching the Version line of the
			' printed header.
			.PopulateBookMark("Version", Application.ProductVersion, False)
			.PopulateBookMark("JobNumber", _prj.JobNumber, False)
			.PopulateBookMark("ProjectTitle", _prj.Title, False)
			' Only the file name part of the project path goes into the document; for example,
			' C:\Jobs\A.prj becomes A.prj.
			.PopulateBookMark("FileLocation", System.IO.Path.GetFileName(_prj.ProjectPath), False)
			.PopulateBookMark("Created", _prj.Created.ToString, False)
			.PopulateBookMark("Modified", _prj.LastModified.ToString, False)

			' ReportTitle is the only bookmark filled without the explicit False argument, so it
			' takes the method's default for the middle-placement flag.
			.PopulateBookMark("ReportTitle", _reportTitle)


		End With

	End Sub


	''' <summary>
	''' Example: startup folder C:\App gives C:\App\Word Templates\logo.bmp, and C:\App\ gives the
	''' same result through the other format.
	''' </summary>
	Protected Function GetImagePath(ByVal ImageName As String) As String

		'' this function gets the full path for the image
		If Right(Application.StartupPath, 1) = "\" Then
			Return String.Format(DOCUMENT_PATH, Application.StartupPath, ImageName)
		Else
			Return String.Format(DOCUMENT_PATH_1, Application.StartupPath, ImageName)
		End If

	End Function


	''' <summary>
	''' Copies an embedded resource into the Word Templates folder and returns its path on disk.
	''' </summary>
	Protected Function GetImage(ByVal ImageName As String) As String

		Try

			Dim imagePath As String

			If Right(Application.StartupPath, 1) = "\" Then
				imagePath = String.Format(DOCUMENT_PATH, Application.StartupPath, ImageName)
			Else
				imagePath = String.Format(DOCUMENT_PATH_1, Application.StartupPath, ImageName)
			End If


			' GetResource looks the resource up under the namespace prefix. If it is absent, the
			' stream is Nothing, the next line throws, and the Catch returns Nothing.
			Dim resource As IO.Stream = GetResource(ImageName)
			Dim buff As Byte() = Array.CreateInstance(GetType(Byte), resource.Length)
			resource.Read(buff, 0, CInt(resource.Length))
			resource.Close()

			' Creates the Word Templates folder on first use so that the FileStream below can be
			' opened.
			If Not IO.Directory.Exists(IO.Path.GetDirectoryName(imagePath)) Then
				IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(imagePath))
			End If

			' An existing file is left as it is and its path returned, so a file already on disk
			' takes precedence over the embedded copy.
			If Not File.Exists(imagePath) Then
				Dim fs As New IO.FileStream(imagePath, FileMode.Create)
				Dim bs As New BinaryWriter(fs)
				bs.Write(buff)
				bs.Close()
				fs.Close()
			End If

			Return imagePath

		Catch ex As Exception
			' Every failure, from a missing resource to a write error, shows up only as a Nothing
			' path.
			Return Nothing
		End Try

	End Function

	'----------------------------------------------------------------------------------------------------
	' this temp files create are cutting and Nameplates and getting them imported in the word document
	' their are situations where the cutting files are just over writing each other so all have the 
	' same content. to avoid this we will create a temp directory in the application and deleted the file
	' once finished with it.
	'----------------------------------------------------------------------------------------------------
	Protected Function DeleteImage(ByVal ImageName As String) As Boolean

		Try

			Dim imagePath As String

			If Right(Application.StartupPath, 1) = "\" Then
				imagePath = String.Format(DOCUMENT_PATH, Application.StartupPath, ImageName)
			Else
				imagePath = String.Format(DOCUMENT_PATH_1, Application.StartupPath, ImageName)
			End If

			' Deletion is skipped when the file is absent. The method therefore returns True both
			' when it removed the file and when there was nothing to remove, and returns False
			' only on an exception.
			If File.Exists(imagePath) Then File.Delete(imagePath)

			Return True

		Catch ex As Exception
			Return False
		End Try

	End Function

#End Region


#Region "Header Report Information"

	''' <summary>
	''' Draws the first header row, then moves the caller's origin down one 8-point line: page title
	''' centred, date and time on the right, page number on the left.
	''' </summary>
	Private Sub PrintTopLine(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointofOrigin As System.Drawing.PointF, ByVal PageNumber As Integer)

		Dim textHeight As Single = _F8.Height
		' Create A Graphics Object To Draw With
		With e.Graphics

			Dim X_Value As Single

			' Get The Amount Of X Space The String Takes Up
			Dim Center As Single = .MeasureString(_PageTitle, _F8).Width / 2

			' Centres on the full page width; for example, an 850-wide page and a 100-wide title
			' put the title at X 375.
			X_Value = (e.PageBounds.Width / 2) - Center

			' Print ReportDescription To Centre Of Page
			.DrawString(_PageTitle, _F8, Brushes.Black, X_Value, PointofOrigin.Y)

			' Print Date To Right Of Page
			Dim dateString As String = String.Format("{0} {1}", Now.ToLongDateString, Now.ToLongTimeString)
			Center = .MeasureString(dateString, _F8).Width
			' The date ends 50 units in from the page's right edge, the same inset the logo uses.
			.DrawString(dateString, _F8, Brushes.Black, e.PageBounds.Right - (Center + 50), PointofOrigin.Y)

			' The page number is drawn at the origin point itself, sharing the row's Y.
			.DrawString(String.Format("Page {0}", PageNumber), _F8, Brushes.Black, PointofOrigin)

		End With

		PointofOrigin.Y = PointofOrigin.Y + textHeight

	End Sub

	''' <summary>
	''' Draws the six address lines downward from the page centre. It reports, in PointOfAddressEnd,
	''' the block's right edge and the top of its last line. The origin is taken by value and is not
	''' moved.
	''' </summary>
	Private Sub PrintAddress(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PointofOrigin As System.Drawing.PointF, ByRef PointOfAddressEnd As System.Drawing.PointF)

		Dim x As Single, y As Single, maxWidth As Single
		Dim MaxWidth_Temp As Single

		With e.Graphics

			x = e.PageBounds.Width / 2
			y = PointofOrigin.Y

			' Finds the widest line; adding the centre X then turns that width into an absolute
			' right edge.
			maxWidth = 0
			MaxWidth_Temp = .MeasureString(ADDRESS_LINE_1, F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(ADDRESS_LINE_2, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(ADDRESS_LINE_3, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(ADDRESS_LINE_4, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(ADDRESS_LINE_5, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(ADDRESS_LINE_6, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp

			maxWidth = maxWidth + x

			.DrawString(ADDRESS_LINE_1, _F10, Brushes.Black, x, y)
			y = y + F10.Height
			.DrawString(ADDRESS_LINE_2, _F10, Brushes.Black, x, y)
			y = y + F10.Height
			.DrawString(ADDRESS_LINE_3, _F10, Brushes.Black, x, y)
			y = y + F10.Height
			.DrawString(ADDRESS_LINE_4, _F10, Brushes.Black, x, y)
			y = y + F10.Height
			.DrawString(ADDRESS_LINE_5, _F10, Brushes.Black, x, y)
			y = y + F10.Height
			.DrawString(ADDRESS_LINE_6, _F10, Brushes.Black, x, y)

		End With

		PointOfAddressEnd.X = maxWidth
		' y is the top of the sixth line, not its bottom, so the end point lies five line heights
		' below the start.
		PointOfAddressEnd.Y = y

	End Sub

	''' <summary>
	''' Scales the embedded logo to the address block's height and right-aligns it 50 units in from
	''' the page's right edge.
	''' </summary>
	Private Sub PrintLogo(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal PointOfOrigin As PointF, ByVal PointOfAddressEnd As PointF)

		With e.Graphics

			Dim pic As Bitmap = CType(GetResourceAsImage("BasicLogo.bmp"), Bitmap)
			Dim imageHeight As Single = PointOfAddressEnd.Y - PointOfOrigin.Y
			' The width keeps the bitmap's aspect ratio; for example, a 200 by 100 bitmap given an
			' 80-unit height becomes 160 wide.
			Dim imageWidth As Single = CSng(pic.Width / pic.Height) * imageHeight

			Dim rect As New RectangleF((e.PageBounds.Width - 50) - imageWidth, PointOfOrigin.Y, imageWidth, imageHeight)

			.DrawImage(pic, rect)

			' A new bitmap is loaded on every call, so it is disposed as soon as it is drawn.
			pic.Dispose()

		End With

	End Sub

	''' <summary>
	''' Draws the details block as a label column and a value column, then moves the origin to just
	''' below the sixth row.
	''' </summary>
	Private Sub PrintProjectDetails(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointOfOrigin As System.Drawing.PointF)

		Dim y As Single

		With e.Graphics

			y = PointOfOrigin.Y
			' The value column starts at the origin X plus the widest label, plus 5.
			' With origin 10 and a widest label of 80, values start at 95.
			Dim maxWidth As Single = 0
			Dim x As Single = e.PageBounds.Width / 2
			Dim MaxWidth_Temp As Single

			MaxWidth_Temp = .MeasureString(PROJECT_LINE_1, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(PROJECT_LINE_2, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(PROJECT_LINE_3, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(PROJECT_LINE_4, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(PROJECT_LINE_5, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp
			MaxWidth_Temp = .MeasureString(PROJECT_LINE_6, _F10).Width
			If MaxWidth_Temp > maxWidth Then maxWidth = MaxWidth_Temp

			maxWidth = maxWidth + PointOfOrigin.X + 5

			.DrawString(PROJECT_LINE_1, _F10, Brushes.Black, PointOfOrigin.X, y)
			.DrawString(Application.ProductVersion, _F10, Brushes.Black, maxWidth, y)

			y = y + F10.Height
			.DrawString(PROJECT_LINE_2, _F10, Brushes.Black, PointOfOrigin.X, y)
			.DrawString(_prj.JobNumber, _F10, Brushes.Black, maxWidth, y)

			y = y + F10.Height
			.DrawString(PROJECT_LINE_3, _F10, Brushes.Black, PointOfOrigin.X, y)
			.DrawString(_prj.Title, _F10, Brushes.Black, maxWidth, y)

			y = y + F10.Height
			.DrawString(PROJECT_LINE_4, _F10, Brushes.Black, PointOfOrigin.X, y)
			' The file name is boxed between the value column and 5 units before the page centre,
			' so a long name is cut off instead of running into the address block.
			Dim rectName As New RectangleF(maxWidth, y, (x - maxWidth) - 5, F10.Height)
			.DrawString(System.IO.Path.GetFileName(_prj.ProjectPath), _F10, Brushes.Black, rectName)

			y = y + _F10.Height
			.DrawString(PROJECT_LINE_5, _F10, Brushes.Black, PointOfOrigin.X, y)
			.DrawString(_prj.Created.ToString, _F10, Brushes.Black, maxWidth, y)

			y = y + _F10.Height
			.DrawString(PROJECT_LINE_6, _F10, Brushes.Black, PointOfOrigin.X, y)
			.DrawString(_prj.LastModified.ToString, _F10, Brushes.Black, maxWidth, y)

			' Adds the sixth row's height so the returned Y lies below the block.
			y = y + _F10.Height

		End With

		PointOfOrigin.Y = y

	End Sub

	''' <summary>
	''' Draws the report title in white on a dark blue bar one 10-point line high, ten units below
	''' the details.
	''' </summary>
	Private Sub PrintReportTitle(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef PointOfOrigin As System.Drawing.PointF)

		Dim x As Single
		Dim y As Single

		With e.Graphics

			' Print Title Out - Draw Blue BackGround
			' Add Small Gap Between Logo and address and logo and Title NOTE: Gap between Address and Title is within other function
			y = PointOfOrigin.Y + 10
			x = PointOfOrigin.X

			' Rectangle takes integers, so the Single coordinates are converted. The bar starts at
			' the origin X and is PageBounds.Width less 50 wide.
			Dim report As New Rectangle(PointOfOrigin.X, y, e.PageBounds.Width - 50, _F10.Height)
			.FillRectangle(Brushes.DarkBlue, report)

			' Get Size Of Title String For Text Allignment
			Dim titleSize As Single = .MeasureString(_reportTitle, _F10).Width

			' Centres within the span from X 0 to the bar's right edge; for example, a bar from 10
			' to 810 and a 100-wide title give X 355.
			x = ((report.X + report.Width) - titleSize) / 2

			.DrawString(_reportTitle, _F10, Brushes.White, x, y)

			' Advancing two line heights leaves one blank line between the bar and the page body.
			PointOfOrigin.Y = y + (_F10.Height * 2)

		End With

	End Sub

#End Region


	''' <summary>
	''' Returns Nothing when the name is Nothing, because the function then ends without a Return.
	''' </summary>
	Private Function GetResourceAsImage(ByVal ResourceName As String) As Image

		If ResourceName Is Nothing = False Then
			Using resource As IO.Stream = GetResource(ResourceName), source As New Bitmap(resource)
				Return New Bitmap(source)
			End Using
		End If

	End Function

	''' <summary>
	''' Searches the manifest resources for an exact, case-sensitive match on the namespace prefix
	''' plus the name. Returns a new stream on a match, or Nothing when none matches.
	''' </summary>
	Public Function GetResource(ByVal ResourceName As String) As IO.Stream

		Dim names As String() = Assembly.GetExecutingAssembly.GetManifestResourceNames

		For i As Integer = 0 To names.Length - 1

			If names(i) = "Evriria.Solrorel.Design.Reports." & ResourceName Then Return Assembly.GetExecutingAssembly.GetManifestResourceStream(names(i))

		Next

		Return Nothing

	End Function

	Public Function GetWordDestinationLocation(ByRef cancel As Boolean) As String Implements Evriria.Reporting.IReport.GetWordDestinationLocation

	End Function

	' GetWordTemplateData
	Public Function GetWordTemplateData(ByRef cancel As Boolean) As Byte() Implements IReport.GetWordTemplateData

		' Template bytes come from the file under Word Templates when it exists, otherwise from
		' the embedded resource of the same name. Nothing is returned when neither is found or
		' reading fails.
		Dim resource As IO.Stream
		Dim names As String()
		Dim empty As Boolean = False
		Dim path As String = GetWordTemplatePath(empty)

		names = Assembly.GetExecutingAssembly.GetManifestResourceNames

		Try

			' A file on disk overrides the built-in copy, so a template can be replaced without
			' rebuilding the assembly.
			If File.Exists(path) Then

				resource = File.OpenRead(path)
				Dim buff As Byte() = Array.CreateInstance(GetType(Byte), resource.Length)
				resource.Read(buff, 0, CInt(resource.Length))
				resource.Close()

				Return buff

			Else

				For i As Integer = 0 To names.Length - 1

					' Matches exactly against the namespace prefix followed by the template name.
					If names(i) = String.Format("Evriria.Solrorel.Design.Reports.{0}", _wordDocumentName) Then

						resource = Assembly.GetExecutingAssembly.GetManifestResourceStream(names(i))
						Dim buff As Byte() = Array.CreateInstance(GetType(Byte), resource.Length)
						resource.Read(buff, 0, CInt(resource.Length))
						resource.Close()
						Return buff

					End If

				Next

			End If

		Catch ex As Exception

			Return Nothing

		End Try

	End Function

	''' <summary>
	''' Uses the same separator rule as GetImagePath, applied to the template name. The cancel flag
	''' is left untouched.
	''' </summary>
	Public Function GetWordTemplatePath(ByRef cancel As Boolean) As String Implements IReport.GetWordTemplatePath
		If Right(Application.StartupPath, 1) = "\" Then
			Return String.Format(DOCUMENT_PATH, Application.StartupPath, _wordDocumentName)
		Else
			Return String.Format(DOCUMENT_PATH_1, Application.StartupPath, _wordDocumentName)
		End If
	End Function


	Public MustOverride Sub PopulateWordTemplate(ByVal sender As Object) Implements IReport.PopulateWordTemplate

	''' <summary>
	''' Derived reports can override this to return False; the base always returns True.
	''' </summary>
	Public Overridable ReadOnly Property ShowReport() As Boolean Implements IReport.ShowReport
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' The page's printable area, in the portrait shape PageSettings gives it. Mono leaves
	''' PageSettings.PrintableArea empty, and there the whole paper stands for it.
	''' </summary>
	Protected Shared Function PrintableArea(ByVal e As System.Drawing.Printing.PrintPageEventArgs) As RectangleF
		If Not e.PageSettings.PrintableArea.IsEmpty Then Return e.PageSettings.PrintableArea
		Return New RectangleF(0, 0, e.PageSettings.PaperSize.Width, e.PageSettings.PaperSize.Height)
	End Function

#Region "Footer Report Information"
	''' <summary>
	''' Draws the project details as a footer in the bottom-left corner of the area and returns,
	''' in PointOfOrigin, the top of the footer block, where the page body above it must end.
	''' Fonts must already exist and Project must be set.
	''' </summary>
	Public Sub PrintFooter(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal rectArea As RectangleF, ByRef PointOfOrigin As System.Drawing.PointF)

		PointOfOrigin = New PointF(rectArea.Left + 10, rectArea.Bottom - 10)
		PrintFooterDetails(e, PointOfOrigin)

	End Sub

	''' <summary>
	''' Draws the project details upward from a bottom point. Each row first moves Y up one line, so
	''' Printed ends lowest and Job Number highest, and the caller's origin ends at the top of the
	''' block.
	''' </summary>
	Private Sub PrintFooterDetails(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef pointofOrigin As System.Drawing.PointF)

		Dim MaxWidth As Single
		Dim LabelBounds As New List(Of SizeF)

		Dim FooterRectangleX As SizeF = e.Graphics.MeasureString(PROJECT_LINE_7, _F10)
		LabelBounds.Add(FooterRectangleX)
		LabelBounds.Add(e.Graphics.MeasureString(PROJECT_LINE_6, _F10))
		LabelBounds.Add(e.Graphics.MeasureString(PROJECT_LINE_5, _F10))
		LabelBounds.Add(e.Graphics.MeasureString(PROJECT_LINE_4, _F10))
		LabelBounds.Add(e.Graphics.MeasureString(PROJECT_LINE_3, _F10))
		LabelBounds.Add(e.Graphics.MeasureString(PROJECT_LINE_2, _F10))

		MaxWidth = 0
		For Each item As SizeF In LabelBounds
			If item.Width > MaxWidth Then MaxWidth = item.Width
		Next

		' Unlike the header, this value column is offset from the origin: widest label plus origin
		' X plus 5.
		MaxWidth += pointofOrigin.X + 5

		' print the real prject title etc from top of space

		pointofOrigin.Y = pointofOrigin.Y - FooterRectangleX.Height
		' The height measured for the Printed label serves as the row height for every footer
		' line.
		e.Graphics.DrawString(PROJECT_LINE_7, _F10, Brushes.Black, pointofOrigin)
		' Printed shows the current date and time in the default format of Date.ToString.
		e.Graphics.DrawString(Date.Now.ToString, _F10, Brushes.Black, MaxWidth, pointofOrigin.Y)

		pointofOrigin.Y = pointofOrigin.Y - FooterRectangleX.Height
		e.Graphics.DrawString(PROJECT_LINE_6, _F10, Brushes.Black, pointofOrigin)
		e.Graphics.DrawString(_prj.LastModified.ToString, _F10, Brushes.Black, MaxWidth, pointofOrigin.Y)

		pointofOrigin.Y = pointofOrigin.Y - FooterRectangleX.Height
		e.Graphics.DrawString(PROJECT_LINE_5, _F10, Brushes.Black, pointofOrigin)
		e.Graphics.DrawString(_prj.Created.ToString, _F10, Brushes.Black, MaxWidth, pointofOrigin.Y)

		pointofOrigin.Y = pointofOrigin.Y - FooterRectangleX.Height
		e.Graphics.DrawString(PROJECT_LINE_4, _F10, Brushes.Black, pointofOrigin)
		e.Graphics.DrawString(System.IO.Path.GetFileName(_prj.ProjectPath), _F10, Brushes.Black, MaxWidth, pointofOrigin.Y)

		pointofOrigin.Y = pointofOrigin.Y - FooterRectangleX.Height
		e.Graphics.DrawString(PROJECT_LINE_3, _F10, Brushes.Black, pointofOrigin)
		e.Graphics.DrawString(_prj.Title, _F10, Brushes.Black, MaxWidth, pointofOrigin.Y)

		pointofOrigin.Y = pointofOrigin.Y - FooterRectangleX.Height
		e.Graphics.DrawString(PROJECT_LINE_2, _F10, Brushes.Black, pointofOrigin)
		e.Graphics.DrawString(_prj.JobNumber, _F10, Brushes.Black, MaxWidth, pointofOrigin.Y)

	End Sub

#End Region


End Class
