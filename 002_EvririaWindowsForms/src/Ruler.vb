#Region "Assembly Information"
Imports System.ComponentModel

Imports System
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design.Serialization
Imports System.Windows.Forms
#End Region

''' <summary>
''' Draws a ruler scale into an off-screen bitmap on every paint, copies it onto the control, then
''' draws a line that follows the mouse straight onto the screen graphics. Nearly every property
''' setter stores a field and calls Invalidate when AutoRedraw is on, so OnPaint and DrawControl
''' read all state fresh each time. DrawControl turns units into drawing length as ZoomLevel × scale
''' size. It asks MeasureIncrement and GetIncrementStep how many units apart numbered marks must be,
''' then walks the units, taking every mark, number and tracker coordinate from the Get…Point
''' helpers. Scrolling only moves the _x/_y origin that those helpers add to each position, while
''' mouse tracking relies on an application-wide message filter that raises TrackerMove.
''' </summary>
Public Class Ruler
    Implements IMessageFilter
#Region "Private Members"

    '---------------------------------------------------------------------------
    'PROGRAMMER CONSTANTS
    '---------------------------------------------------------------------------
    Const SCALE_SIZE_POINTS As Single = 1
    ''' <summary>
    ''' Length in drawing units of one ruler unit at zoom 1 for each built-in ScaleMode. The
    ''' ScaleMode and ScaleSize setters copy one of these into _scaleSize, and every position along
    ''' the axis is then the origin plus value × ZoomLevel × _scaleSize.
    ''' </summary>
    Const SCALE_SIZE_PIXELS As Single = 0.75
    Const SCALE_SIZE_CENTIMETRES As Single = 38
    Const SCALE_SIZE_INCHES As Single = 96
    ''' <summary>
    ''' Shared lower bound: minor marks are skipped when their spacing falls below it, and
    ''' MeasureIncrement adds it as padding to the number size when deciding how far apart numbered
    ''' marks must be.
    ''' </summary>
    Const MIN_INCREMENT_LENGTH As Single = 1.5


    '---------------------------------------------------------------------------
    'GENERAL PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _autoRedraw As Boolean = True
    ''' <summary>
    ''' Last value on the scale. The painting area is MaxValue unit lengths long, and a fractional
    ''' part (such as 10.5) produces a partial run of minor marks after the final numbered mark.
    ''' </summary>
    Private _maxValue As Single = 10
    ''' <summary>
    ''' Current length of one ruler unit before zoom; the ScaleMode and ScaleSize setters keep it in
    ''' step with _scaleMode.
    ''' </summary>
    Private _scaleSize As Single = SCALE_SIZE_CENTIMETRES
    Private _scaleMode As ScaleMode = ScaleMode.ScaleModeCentimetres
    ''' <summary>
    ''' Multiplier applied to _scaleSize wherever a unit length is needed; 2 with centimetres gives
    ''' 76 drawing units per unit.
    ''' </summary>
    Private _zoomLevel As Single = 1


    '---------------------------------------------------------------------------
    'MAJOR INCREMENT PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _majorIncrementStep As Integer = 1
    ''' <summary>
    ''' Length of a major mark across the ruler (height on a horizontal ruler, width on a vertical
    ''' one). The minor, middle and tracker sizes below are used the same way.
    ''' </summary>
    Private _majorIncrementSize As Single = 20
    Private _majorIncrementColor As Color = Color.Black
    Private _majorIncrementPosition As IncrementPosition = IncrementPosition.IncrementPositionTopOrLeft


    '---------------------------------------------------------------------------
    'MINOR INCREMENT PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _maxMinorIncrements As Single = 10
    ''' <summary>
    ''' Minor mark length across the ruler. _maxMinorIncrements above sets how many parts each major
    ''' step is split into, giving marks 1 to n−1 between majors.
    ''' </summary>
    Private _minorIncrementSize As Single = 10
    Private _minorIncrementColor As Color = Color.Red
    Private _minorIncrementPosition As IncrementPosition = IncrementPosition.IncrementPositionTopOrLeft


    '---------------------------------------------------------------------------
    'MIDDLE INCREMENT PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _middleIncrementSize As Single = 15
    Private _middleIncrementColor As Color = Color.Blue
    Private _middleIncrementPosition As IncrementPosition = IncrementPosition.IncrementPositionMiddle


    '---------------------------------------------------------------------------
    'NUMBER PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _numberFont As New System.Drawing.Font("Arial", 9, FontStyle.Regular)
    Private _numberOrientation As NumberOrientation = NumberOrientation.NumberOrientationHorizontal
    Private _numberColor As Color = Color.White
    Private _numbersVisible As Boolean = True
    Private _numberPosition As NumberPosition = NumberPosition.NumberPositionTopLeft


    '---------------------------------------------------------------------------
    'RULER PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _rulerOrientation As RulerOrientation = RulerOrientation.RulerOrientationHorizontal

    ''' <summary>
    ''' Gates drawing of the tracker line. The message filter that raises TrackerMove is registered
    ''' or removed only by the MouseTracking setter, not by this initial value.
    ''' </summary>
    Private _mouseTracking As Boolean = True

    ''' <summary>
    ''' _nonPaintingAreaColor1 first clears the whole bitmap. Together with _nonPaintingAreaColor2
    ''' it then forms the gradient over the regions before unit 0 and after MaxValue.
    ''' </summary>
    Private _nonPaintingAreaColor1 As Color = System.Drawing.Color.FromKnownColor(KnownColor.ControlDark)
    Private _nonPaintingAreaColor2 As Color = Color.Firebrick
    Private _nonPaintingColorOrientation As LinearGradientMode = LinearGradientMode.Horizontal


    '---------------------------------------------------------------------------
    'TRACKER PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _trackerColor As Color = Color.Green
    Private _trackerPosition As TrackerPosition
    ''' <summary>
    ''' Length of the tracker line across the ruler, used by GetTrackerStartPoint and
    ''' GetTrackerEndPoint.
    ''' </summary>
    Private _trackerSize As Single = 20
    Private _trackerNumbers As Boolean = False


    '---------------------------------------------------------------------------
    'SCROLLING PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _x As Single = 0
    ''' <summary>
    ''' _x and _y are the scroll origin in drawing units. Unit 0 of the scale sits at _x on a
    ''' horizontal ruler or at _y on a vertical one, so negative values move the start off the
    ''' control.
    ''' </summary>
    Private _y As Single = 0


    '---------------------------------------------------------------------------
    'PAINTING PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _bitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' The tracking line is drawn only when this and _mouseTracking are both True and the control
    ''' is not in design mode.
    ''' </summary>
    Private _drawLine As Boolean = True
    ''' <summary>
    ''' When False, each number gets a box filled with the background gradient behind it.
    ''' DrawMajorIncrementFirst also reads this flag to choose whether marks go before or after
    ''' numbers.
    ''' </summary>
    Private _transparentNumbers As Boolean = False


    '---------------------------------------------------------------------------
    'BACKCOLOR PROPERTIES AND VARIABLES
    '---------------------------------------------------------------------------
    Private _backColor1 As Color = Color.DarkBlue
    ''' <summary>
    ''' End colour of the painting-area gradient; the start colour is _backColor1, exposed through
    ''' the shadowed BackColor property.
    ''' </summary>
    Private _backColor2 As Color = Color.WhiteSmoke
    Private _backColorOrientation As LinearGradientMode = LinearGradientMode.Horizontal

#End Region


    ''' <summary>
    ''' Builds the designer container, then switches the control to fully owner-drawn,
    ''' double-buffered painting.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '---------------------------------------------------------------------------
        'This call is required by the Windows Form Designer.
        '---------------------------------------------------------------------------
        InitializeComponent()


        '---------------------------------------------------------------------------
        'Add any initialization after the InitializeComponent() call.
        '---------------------------------------------------------------------------
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' With AllPaintingInWmPaint and UserPaint, background and content are both painted in
        ' OnPaint. DoubleBuffer composes the bitmap copy and the tracker line off-screen before
        ' they appear.
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        ' Resizing invalidates the whole control. This is needed because DrawControl sizes its
        ' bitmap, and every position across the axis, from Width and Height.
        SetStyle(ControlStyles.ResizeRedraw, True)

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Direction of the painting-area gradient that runs from BackColor to BackColor2.
    ''' </summary>
    <Category("Appearance")> _
    Public Property BackColorOrientation() As LinearGradientMode
        Get
            Return Me._backColorOrientation
        End Get

        Set(ByVal Value As LinearGradientMode)
            Me._backColorOrientation = Value
            ' Pattern used by nearly every setter: store the value, then repaint only if
            ' AutoRedraw is on. With AutoRedraw off, a change shows at the next paint from any
            ' other cause.
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("Appearance")> _
    Public Shadows Property BackColor() As Color
        Get
            Return Me._backColor1
        End Get

        Set(ByVal Value As Color)
            ' The base BackColor is kept equal to _backColor1, which is the start colour of the
            ' painting-area gradient.
            MyBase.BackColor = Value
            Me._backColor1 = Value
            If AutoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Appearance")> _
    Public Property BackColor2() As Color
        Get
            Return Me._backColor2
        End Get

        Set(ByVal Value As Color)
            Me._backColor2 = Value
            If AutoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Appearance")> _
    Public Property NonPaintingAreaColor1() As Color
        Get
            Return Me._nonPaintingAreaColor1
        End Get

        Set(ByVal Value As Color)
            Me._nonPaintingAreaColor1 = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Appearance")> _
    Public Property NonPaintingAreaColor2() As Color
        Get
            Return Me._nonPaintingAreaColor2
        End Get

        Set(ByVal Value As Color)
            Me._nonPaintingAreaColor2 = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("Appearance")> _
    Public Property NonPaintingColorOrientation() As LinearGradientMode
        Get
            Return Me._nonPaintingColorOrientation
        End Get

        Set(ByVal Value As LinearGradientMode)
            Me._nonPaintingColorOrientation = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("General")> _
    Public Property AutoRedraw() As Boolean
        Get
            Return _autoRedraw
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the other setters this does not repaint, so turning AutoRedraw back on shows
            ' earlier changes only at the next Invalidate or paint.
            _autoRedraw = Value

        End Set
    End Property

    <Category("General")> _
    Public Property MaxValue() As Single
        Get
            Return Me._maxValue
        End Get

        Set(ByVal Value As Single)
            ' Changes the painting-area length (unit length × MaxValue + 1) and the text that
            ' MeasureIncrement measures, so the spacing of numbered marks can change as well.
            Me._maxValue = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' RefreshProperties.All makes a property grid re-read every property after a change, which
    ''' matters here because ScaleSize and ScaleMode overwrite each other's state.
    ''' </summary>
    <Category("General"), RefreshProperties(RefreshProperties.All)> _
    Public Property ScaleSize() As Single
        Get
            Return Me._scaleSize
        End Get
        Set(ByVal Value As Single)
            ' Only ScaleModeCustom accepts the incoming value. Every other mode overrides it with
            ' that mode's constant, so setting ScaleSize = 10 in centimetres leaves it at 38.
            Select Case _scaleMode
                Case ScaleMode.ScaleModeCentimetres
                    Me._scaleSize = SCALE_SIZE_CENTIMETRES
                Case ScaleMode.ScaleModeInches
                    Me._scaleSize = SCALE_SIZE_INCHES
                Case ScaleMode.ScaleModePixels
                    Me._scaleSize = SCALE_SIZE_PIXELS
                Case ScaleMode.ScaleModePoints
                    Me._scaleSize = SCALE_SIZE_POINTS
                Case ScaleMode.ScaleModeCustom
                    Me._scaleSize = Value
            End Select

            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("General"), RefreshProperties(RefreshProperties.All)> _
    Public Property ScaleMode() As ScaleMode
        Get
            Return Me._scaleMode
        End Get

        Set(ByVal Value As ScaleMode)
            ' Changing the mode always resets _scaleSize. Switching to custom starts at 50, after
            ' which ScaleSize can be set freely.
            Me._scaleMode = Value
            Select Case _scaleMode
                Case ScaleMode.ScaleModeCentimetres
                    Me._scaleSize = SCALE_SIZE_CENTIMETRES
                Case ScaleMode.ScaleModeInches
                    Me._scaleSize = SCALE_SIZE_INCHES
                Case ScaleMode.ScaleModePixels
                    Me._scaleSize = SCALE_SIZE_PIXELS
                Case ScaleMode.ScaleModePoints
                    Me._scaleSize = SCALE_SIZE_POINTS
                Case ScaleMode.ScaleModeCustom
                    Me._scaleSize = 50
            End Select


            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("General")> _
    Public Property ZoomLevel() As Single
        Get
            Return Me._zoomLevel
        End Get

        Set(ByVal Value As Single)
            ' A zoom of 0 makes every unit length 0, so GetIncrementStep finds no step and only
            ' the background is drawn.
            Me._zoomLevel = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("General")> _
    Public Property RulerOrientation() As RulerOrientation
        Get
            Return Me._rulerOrientation
        End Get

        Set(ByVal Value As RulerOrientation)
            Me._rulerOrientation = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("General")> _
    Public Property MouseTracking() As Boolean
        Get
            Return Me._mouseTracking
        End Get

        Set(ByVal Value As Boolean)
            Me._mouseTracking = Value
            ' Application.AddMessageFilter routes every message of the application's message loop
            ' through PreFilterMessage, not only this control's messages; removing the filter
            ' stops TrackerMove from firing.
            If _mouseTracking Then
                Application.AddMessageFilter(Me)
            Else
                Application.RemoveMessageFilter(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' X and Y expose the scroll origin; they change only through Scroll, ScrollToPoint and
    ''' ScrolToValue.
    ''' </summary>
    <Category("General")> _
    Public ReadOnly Property X() As Single
        Get
            Return Me._x
        End Get
    End Property

    <Category("General")> _
    Public ReadOnly Property Y() As Single
        Get
            Return Me._y
        End Get
    End Property

    <Category("MajorIncrement")> _
    Public Property MajorIncrementStep() As Integer
        Get
            Return Me._majorIncrementStep
        End Get

        Set(ByVal Value As Integer)
            ' Numbers and major marks appear on units divisible by this step, and
            ' DrawMinorIncrements multiplies its spacing by it so minor marks span the whole step.
            ' A value of 0 makes the Integer Mod tests in DrawControl throw DivideByZeroException.
            Me._majorIncrementStep = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MajorIncrement")> _
    Public Property MajorIncrementSize() As Single
        Get
            Return Me._majorIncrementSize
        End Get

        Set(ByVal Value As Single)
            Me._majorIncrementSize = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MajorIncrement")> _
    Public Property MajorIncrementColor() As Color
        Get
            Return Me._majorIncrementColor
        End Get

        Set(ByVal Value As Color)
            Me._majorIncrementColor = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MajorIncrement")> _
    Public Property MajorIncrementPosition() As IncrementPosition
        Get
            Return Me._majorIncrementPosition
        End Get

        Set(ByVal Value As IncrementPosition)
            Me._majorIncrementPosition = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("MinorIncrement")> _
    Public Property MaxMinorIncrements() As Single
        Get
            Return Me._maxMinorIncrements
        End Get

        Set(ByVal Value As Single)
            ' Number of parts each major step is split into. An even count puts a middle mark
            ' halfway; an odd count draws only minor marks.
            Me._maxMinorIncrements = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MinorIncrement")> _
    Public Property MinorIncrementSize() As Single
        Get
            Return Me._minorIncrementSize
        End Get

        Set(ByVal Value As Single)
            Me._minorIncrementSize = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MinorIncrement")> _
    Public Property MinorIncrementColor() As Color
        Get
            Return Me._minorIncrementColor
        End Get

        Set(ByVal Value As Color)
            Me._minorIncrementColor = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MinorIncrement")> _
    Public Property MinorIncrementPosition() As IncrementPosition
        Get
            Return Me._minorIncrementPosition
        End Get

        Set(ByVal Value As IncrementPosition)
            Me._minorIncrementPosition = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("MinorIncrement")> _
    Public Property MiddleIncrementSize() As Single
        Get
            Return Me._middleIncrementSize
        End Get

        Set(ByVal Value As Single)
            Me._middleIncrementSize = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MinorIncrement")> _
    Public Property MiddleIncrementColor() As Color
        Get
            Return Me._middleIncrementColor
        End Get

        Set(ByVal Value As Color)
            Me._middleIncrementColor = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("MinorIncrement")> _
    Public Property MiddleIncrementPosition() As IncrementPosition
        Get
            Return Me._middleIncrementPosition
        End Get

        Set(ByVal Value As IncrementPosition)
            Me._middleIncrementPosition = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Number")> _
    Public Property NumberFont() As System.Drawing.Font
        Get
            Return Me._numberFont
        End Get

        Set(ByVal Value As System.Drawing.Font)
            Me._numberFont = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Number")> _
    Public Property NumberOrientation() As NumberOrientation
        Get
            Return Me._numberOrientation
        End Get

        Set(ByVal Value As NumberOrientation)
            Me._numberOrientation = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("Number")> _
    Public Property NumberColor() As Color
        Get
            Return Me._numberColor
        End Get

        Set(ByVal Value As Color)
            Me._numberColor = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Number")> _
    Public Property NumberVisible() As Boolean
        Get
            Return Me._numbersVisible
        End Get

        Set(ByVal Value As Boolean)
            ' Hiding numbers also shrinks MeasureIncrement's result to MIN_INCREMENT_LENGTH, so
            ' numbered marks can sit closer together.
            Me._numbersVisible = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("Number")> _
    Public Property NumberPosition() As NumberPosition
        Get
            Return Me._numberPosition
        End Get

        Set(ByVal Value As NumberPosition)
            Me._numberPosition = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Number")> _
    Public Property TransparentNumbers() As Boolean
        Get
            Return Me._transparentNumbers
        End Get

        Set(ByVal Value As Boolean)
            Me._transparentNumbers = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property


    <Category("Tracker")> _
    Public Property TrackerColor() As Color
        Get
            Return Me._trackerColor
        End Get

        Set(ByVal Value As Color)
            Me._trackerColor = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Tracker")> _
    Public Property TrackerPosition() As TrackerPosition
        Get
            Return Me._trackerPosition
        End Get

        Set(ByVal Value As TrackerPosition)
            Me._trackerPosition = Value
            If _autoRedraw Then Invalidate()
        End Set
    End Property

    <Category("Tracker")> _
    Public Property TrackerSize() As Single
        Get
            Return Me._trackerSize
        End Get

        Set(ByVal Value As Single)
            ' TrackerSize and TrackerNumbers do not invalidate; the new value appears the next
            ' time the control paints.
            Me._trackerSize = Value
        End Set
    End Property

    <Category("Tracker")> _
    Public Property TrackerNumbers() As Boolean
        Get
            Return Me._trackerNumbers
        End Get

        Set(ByVal Value As Boolean)
            Me._trackerNumbers = Value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Moves the origin by exactly one drawing unit, whatever the zoom. Right decreases _x,
    ''' shifting the scale left so higher values come into view, and Left does the reverse; Down and
    ''' Up work the same way on _y.
    ''' </summary>
    Public Sub Scroll(ByVal direction As ScrollDirection)
        Select Case direction
            Case ScrollDirection.ScrollDirectionDown
                Me._y = Me._y - 1
            Case ScrollDirection.ScrollDirectionLeft
                Me._x = Me._x + 1
            Case ScrollDirection.ScrollDirectionRight
                Me._x = Me._x - 1
            Case ScrollDirection.ScrollDirectionUp
                Me._y = Me._y + 1
        End Select
        If Me._autoRedraw Then Invalidate()
    End Sub


    ''' <summary>
    ''' Sets both offsets at once in drawing units, not ruler units; each ruler uses only the offset
    ''' along its own axis.
    ''' </summary>
    Public Sub ScrollToPoint(ByVal x As Single, ByVal y As Single)
        Me._x = x
        Me._y = y
        If _autoRedraw Then Invalidate()
    End Sub


    ''' <summary>
    ''' Searches for the offset that puts a given ruler value at the control's leading edge. It
    ''' steps 0.1 drawing units at a time towards −value until offset ÷ (ZoomLevel × scale size),
    ''' rounded to two places, equals −value rounded to two places. Example: value 2 at 38 per unit stops near −76, so unit 2
    ''' lands at 0. The loop ends only when such a match is found.
    ''' </summary>
    Public Sub ScrolToValue(ByVal value As Single)
        Dim canExit As Boolean = False
        Dim incValue As Single = 0
        ' value − value × 2 is simply −value, the sign an offset needs to bring that value back to
        ' zero.
        value = value - value * 2
        Dim targetValue As Double = Math.Round(CDbl(value), 2)
        Do
            If value > 0 Then incValue = incValue + 0.1 Else incValue = incValue - 0.1
            Dim valueLength As Single = _zoomLevel * _scaleSize
            If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
                ' Rounding to two decimals is what lets the 0.1 steps match despite float drift:
                ' about −76.0 ÷ 38 rounds to −2.00. For value 0 the first step, −0.1, already
                ' rounds to 0, leaving an offset of −0.1.
                If Math.Round(CDbl(incValue / valueLength), 2) = targetValue Then
                    _x = incValue
                    canExit = True
                    If _autoRedraw Then
                        Invalidate()
                    End If
                End If
            ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
                If Math.Round(CDbl(incValue / valueLength), 2) = targetValue Then
                    _y = incValue
                    canExit = True
                    If _autoRedraw Then
                        Invalidate()
                    End If
                End If
            End If
        Loop While (canExit = False)
    End Sub

    ''' <summary>
    ''' Raised from PreFilterMessage through OnTrackerMove whenever a message arrives while the
    ''' cursor is over the control.
    ''' </summary>
    Public Event TrackerMove(ByVal sender As Object, ByVal e As TrackerEventArgs)

#End Region

#Region "Painting"

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)

        Dim paintGraphics As Graphics = pe.Graphics
        ' Antialiasing applies to pe.Graphics, so it affects the bitmap copy and the tracker line.
        ' The bitmap's own Graphics in DrawControl keeps its default mode.
        paintGraphics.SmoothingMode = SmoothingMode.AntiAlias

        DrawControl(pe.Graphics)

    End Sub

    ''' <summary>
    ''' Overridable raiser, so a derived class can act on tracker moves in addition to, or instead
    ''' of, event handlers.
    ''' </summary>
    Protected Overridable Sub OnTrackerMove(ByVal e As TrackerEventArgs)
        RaiseEvent TrackerMove(Me, e)
    End Sub

    ''' <summary>
    ''' Renders the whole ruler into a new bitmap the size of the control, copies it to
    ''' targetGraphics, then draws the tracker line straight onto targetGraphics so the line never
    ''' lands in the bitmap. The order of steps matters: background and painting gradient first,
    ''' then marks and numbers unit by unit, then the non-painting areas on top, which hides
    ''' anything overhanging either end of the scale.
    ''' </summary>
    Private Sub DrawControl(ByVal targetGraphics As Graphics)
        Dim currentScaleSize As Single
        Dim g As Graphics = Nothing

        'create the "drawing board"
        If _bitmap IsNot Nothing Then _bitmap.Dispose()
        _bitmap = New Bitmap(Me.Width, Me.Height)
        ' A new bitmap is created on every paint so its size always matches the current Width and
        ' Height.
        g = Graphics.FromImage(_bitmap)

        Dim majorIncrementLength As PointF ' the end point of the major increment
        Dim majorIncrementEnd As PointF 'the start point of the major increment

        'Get the length of the current increment
        Dim minMajorIncrementLength As Single = Me.MeasureIncrement(g)

        'Unit conversions
        currentScaleSize = _zoomLevel * _scaleSize

        Dim incrementStep As Integer
        ' Number of units between numbered positions. In centimetres at zoom 1 each unit is 38
        ' long, so a measured minimum of 18.5 gives a step of 1, while pixel mode (0.75 per unit)
        ' gives 25. A result of 0 means the marks block below is skipped.
        incrementStep = GetIncrementStep(minMajorIncrementLength, currentScaleSize)

        'draw the main background
        g.Clear(_nonPaintingAreaColor1)

        'Paints the backcolor of the painting area with a linear gradient
        Dim upperLinearGradientBackColorBrush As LinearGradientBrush ' paints the painting area
        Dim lowerNonPaintingAreaR As RectangleF ' defines the area after the painting area
        Dim upperNonPaintingAreaR As RectangleF ' defines the area before the painting area (increment x < 0)

        Dim paintingAreaR As RectangleF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            ' The +1 leaves room for the last mark's one-pixel line. Example: _x = 20 at 38 per
            ' unit with MaxValue 10 gives a painting area from 20 to 401.
            paintingAreaR = New RectangleF(_x, 0, currentScaleSize * _maxValue + 1, Me.Height)

            upperLinearGradientBackColorBrush = New LinearGradientBrush(paintingAreaR, _backColor1, _backColor2, _backColorOrientation)
            ' Continuing the example on a 500-wide control, the lower area runs from 401 to 500
            ' and the upper one from 0 to 20. A negative _x makes the upper width negative.
            lowerNonPaintingAreaR = New RectangleF(paintingAreaR.Right, 0, ClientRectangle.Width - paintingAreaR.Right, ClientRectangle.Height)
            upperNonPaintingAreaR = New RectangleF(0, 0, paintingAreaR.X, ClientRectangle.Height)
            g.FillRectangle(upperLinearGradientBackColorBrush, paintingAreaR)
        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            ' Same layout turned on its side: the painting area starts at _y and spans the full
            ' width.
            paintingAreaR = New RectangleF(0, _y, Me.Width, currentScaleSize * _maxValue + 1)
            upperLinearGradientBackColorBrush = New LinearGradientBrush(paintingAreaR, _backColor1, _backColor2, _backColorOrientation)

            lowerNonPaintingAreaR = New RectangleF(0, paintingAreaR.Bottom, ClientRectangle.Width, ClientRectangle.Height - paintingAreaR.Bottom)
            upperNonPaintingAreaR = New RectangleF(0, 0, ClientRectangle.Width, paintingAreaR.Y)

            g.FillRectangle(upperLinearGradientBackColorBrush, paintingAreaR)
        End If

        Dim nonPaintingAreaBrush1 As Brush
        Dim nonPaintingAreaBrush2 As Brush

        ' A gradient brush needs a rectangle with positive width and height, so an empty or
        ' negative area falls back to a solid brush.
        If lowerNonPaintingAreaR.Width > 0 AndAlso lowerNonPaintingAreaR.Height > 0 Then
            nonPaintingAreaBrush1 = New LinearGradientBrush(lowerNonPaintingAreaR, _nonPaintingAreaColor1, _nonPaintingAreaColor2, _nonPaintingColorOrientation)
        Else
            nonPaintingAreaBrush1 = New SolidBrush(_nonPaintingAreaColor1)
        End If

        If upperNonPaintingAreaR.Width > 0 AndAlso upperNonPaintingAreaR.Height > 0 Then
            nonPaintingAreaBrush2 = New LinearGradientBrush(upperNonPaintingAreaR, _nonPaintingAreaColor1, _nonPaintingAreaColor2, _nonPaintingColorOrientation)
        Else
            nonPaintingAreaBrush2 = New SolidBrush(_nonPaintingAreaColor1)
        End If

        Dim majorPen As New Pen(_majorIncrementColor, 1)
        Dim numberBrush As SolidBrush

        'check if increment is to big to be drawn
        If incrementStep <> 0 Then


            'Creates the number brush according to the number color
            numberBrush = New SolidBrush(_numberColor)

            'What should be drawn first: major increment or number? 
            Dim DrawMajorIncrementFirstB As Boolean = DrawMajorIncrementFirst(g)

            Dim counter As Integer

            ' Visits 0, step, 2·step … up to the integer part of MaxValue. With a step of 1 every
            ' unit is visited, which is the only case in which minor marks are drawn.
            For counter = 0 To Int(Me._maxValue) Step incrementStep
                'GETTING THE MAJOR INCREMENT LOCATIONS
                If counter Mod _majorIncrementStep = 0 Then
                    ' Endpoints are recomputed only on major units, so later counters keep the
                    ' last major's points. DrawMinorIncrements measures its marks from that start
                    ' point.
                    majorIncrementEnd = GetMajorIncrementStartPoint(counter, currentScaleSize)
                    majorIncrementLength = GetMajorIncrementEndPoint(counter, currentScaleSize)
                End If

                'DRAWING THE MINOR INCREMENTS
                If incrementStep = 1 AndAlso counter <> Me.MaxValue Then
                    ' Skipped on the final unit when MaxValue is whole, because nothing follows
                    ' it. With MaxValue 10.5, counter 10 still passes and draws the partial run.
                    DrawMinorIncrements(g, counter, minMajorIncrementLength, currentScaleSize, majorIncrementEnd, majorIncrementLength)
                End If

                ' DRAWING THE MAJOR INCREMENTS AND NUMBERS
                If counter Mod _majorIncrementStep = 0 Then

                    ' When True the mark goes down first, so an opaque number box covers it where
                    ' they overlap. Otherwise the mark is drawn after the number and stays on top.
                    If DrawMajorIncrementFirstB Then
                        g.DrawLine(majorPen, majorIncrementEnd, majorIncrementLength)
                    End If

                    'draw the number
                    If _numbersVisible AndAlso counter Mod _majorIncrementStep = 0 Then

                        'get the point
                        Dim numberPoint As PointF = GetNumberPoint(g, counter, currentScaleSize)

                        ' A number whose anchor falls outside the painting area is skipped, except
                        ' 0, whose left- or top-aligned anchor lies before the origin. Whatever
                        ' spills past the ends is then painted over by the non-painting fills
                        ' below.
                        If paintingAreaR.Contains(numberPoint) Or counter = 0 Then
                            DrawNumber(g, counter, currentScaleSize, numberBrush, numberPoint, upperLinearGradientBackColorBrush)
                        End If

                    End If

                    If (counter Mod _majorIncrementStep = 0) AndAlso (Not DrawMajorIncrementFirstB) Then
                        g.DrawLine(majorPen, majorIncrementEnd, majorIncrementLength)
                    End If
                End If
            Next

            ' Filling the non-painting areas after the loop cuts off marks, numbers and number
            ' boxes that spill past either end of the scale. These fills run only when marks were
            ' drawn; otherwise those areas keep the plain clear colour.
            If Not nonPaintingAreaBrush1 Is Nothing Then
                g.FillRectangle(nonPaintingAreaBrush1, lowerNonPaintingAreaR)
                nonPaintingAreaBrush1.Dispose()
            End If

            If Not nonPaintingAreaBrush2 Is Nothing Then
                g.FillRectangle(nonPaintingAreaBrush2, upperNonPaintingAreaR)
                nonPaintingAreaBrush2.Dispose()
            End If

            numberBrush.Dispose()
            majorPen.Dispose()
        Else
            nonPaintingAreaBrush1.Dispose()
            nonPaintingAreaBrush2.Dispose()
            majorPen.Dispose()
        End If
        upperLinearGradientBackColorBrush.Dispose()
        g.Dispose()

        g = targetGraphics ' ' draw onto the control (=pe.Graphics)
        ' Draws the bitmap into ClientRectangle; both come from the control's size, so the copy is
        ' normally 1:1.
        g.DrawImage(_bitmap, ClientRectangle) ' draw on the control

        ' The tracker is drawn last on the screen graphics, so moving it only needs a repaint. It
        ' never appears in the designer.
        If Not Me.DesignMode AndAlso _mouseTracking AndAlso _drawLine Then DrawTrackingLine(g)
    End Sub

    ''' <summary>
    ''' Draws one number at the point from GetNumberPoint. Unless numbers are transparent, it first
    ''' covers the number's measured box with the painting-area gradient brush; because that brush
    ''' spans the whole painting area, the box blends into the background while hiding marks beneath
    ''' it.
    ''' </summary>
    Private Sub DrawNumber(ByVal g As Graphics, ByVal increment As Integer, ByVal currentScaleSize As Single, ByVal numberBrush As Brush, ByVal numberPoint As PointF, ByVal backColorBrush As LinearGradientBrush)
        'Painting the numbers
        Dim numberTextBackRectangle As RectangleF = GetNumberRectangle(g, increment, numberPoint)

        Dim numero As String
        numero = increment.ToString()

        If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
            'draw the number
            If Not _transparentNumbers Then
                g.FillRectangle(backColorBrush, numberTextBackRectangle)
            End If
            g.DrawString(numero, Me._numberFont, numberBrush, numberPoint)
        ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
            'draw the number
            'WE PAINT THE NUMBERS
            If Not _transparentNumbers Then g.FillRectangle(backColorBrush, numberTextBackRectangle)

            ' DirectionVertical rotates the text so its measured width runs along the Y axis. That
            ' is why the rectangle and point helpers swap width and height for this orientation.
            Using verticalFormat As New StringFormat(StringFormatFlags.DirectionVertical)
                g.DrawString(numero, _numberFont, numberBrush, numberPoint, verticalFormat)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Draws the marks between one major unit and the next, spaced from the major mark's start
    ''' point. The middle mark uses its own pen, size and position.
    ''' </summary>
    Private Sub DrawMinorIncrements(ByVal g As Graphics, ByVal increment As Integer, ByVal minMajorIncrementLength As Single, ByVal currentScaleSize As Single, ByVal incrementLineStartPoint As PointF, ByVal incrementLineEndPoint As PointF)
        Dim endPoint As PointF
        Dim startPoint As PointF
        Dim minorCounter As Integer
        Dim minMinorIncrementLength As Single

        ' The spacing spreads the parts over one full major step: 38 per unit ÷ 10 parts × step 1
        ' = 3.8, or 7.6 with a major step of 2.
        minMinorIncrementLength = currentScaleSize / _maxMinorIncrements * Me.MajorIncrementStep

        ' Only an even count gets a middle mark. For an odd count minorCounter stays 0, which the
        ' loops below, starting at 1, never reach. With 10 parts the middle is mark 5.
        If _maxMinorIncrements Mod 2 = 0 Then
            minorCounter = _maxMinorIncrements / 2
        End If

        ' In centimetres at zoom 1, 10 parts give 3.8 and are drawn; 30 parts give about 1.27, so
        ' no minor or middle marks appear.
        If minMinorIncrementLength >= MIN_INCREMENT_LENGTH Then

            Dim minorPen As New Pen(_minorIncrementColor, 1)
            Dim middlePen As New Pen(_middleIncrementColor, 1)

            ' At the final major unit only the fraction of MaxValue gets marks. Example: MaxValue
            ' 10.5 arrives here with increment 10; 10.5 Mod 1 is 0.5, and marks 1 to 5 are drawn,
            ' mark 5 as the middle one. The ×10 counts the fraction in tenths of a unit.
            If increment = CInt(_maxValue) Then
                'this is a hack to draw minor increments from the last
                'major increment (see maxValue is not a multiple of
                'majorIncrementSize)

                If Me._maxValue Mod 1 > 0 Then
                    Dim minorCounterId As Integer

                    For minorCounterId = 1 To (MaxValue Mod 1) * 10
                        If minorCounterId = minorCounter Then
                            startPoint = GetMiddleIncrementStartPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                            endPoint = GetMiddleIncrementEndPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                            g.DrawLine(middlePen, startPoint, endPoint)
                        Else
                            startPoint = GetMinorIncrementStartPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                            endPoint = GetMinorIncrementEndPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                            g.DrawLine(minorPen, startPoint, endPoint)
                        End If
                    Next
                End If
            ElseIf increment Mod _majorIncrementStep = 0 Then
                Dim minorCounterId As Integer

                ' Marks run from 1 to n−1 only, because mark n would fall on the next major mark.
                For minorCounterId = 1 To _maxMinorIncrements - 1
                    If minorCounterId = minorCounter Then
                        startPoint = GetMiddleIncrementStartPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                        endPoint = GetMiddleIncrementEndPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                        g.DrawLine(middlePen, startPoint, endPoint)
                    Else
                        startPoint = GetMinorIncrementStartPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                        endPoint = GetMinorIncrementEndPoint(minorCounterId, incrementLineStartPoint, increment, minMinorIncrementLength)
                        g.DrawLine(minorPen, startPoint, endPoint)
                    End If
                Next
            End If

            middlePen.Dispose()
            minorPen.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws the tracker line at the current cursor position, and optionally its value in ruler
    ''' units. It does so only while the cursor lies between the scale's start and end along the
    ''' ruler's axis.
    ''' </summary>
    Private Sub DrawTrackingLine(ByVal g As Graphics)

        'Get the mouse position
        Dim mousePoint As System.Drawing.Point

        ' Reads the live cursor position rather than a stored one, so the line shows where the
        ' mouse is at paint time.
        mousePoint = Me.PointToClient(Control.MousePosition)
        'Unit conversions
        Dim currentScaleSize As Single
        currentScaleSize = _zoomLevel * _scaleSize

        Dim trackerMiddlePoint As New PointF(0, 0)
        Dim trackerEndPoint As New PointF(0, 0)

        trackerMiddlePoint = GetTrackerStartPoint(g)
        trackerEndPoint = GetTrackerEndPoint(g)

        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Dim maxPosition As Single = _x + currentScaleSize * _maxValue

            ' Example: _x = 20, 38 per unit and MaxValue 10 accept cursor X from 20 to 400.
            If mousePoint.X <= maxPosition And mousePoint.X >= _x Then
                'Then draw the tracking line

                Dim mouseLocation As String

                If Me._trackerNumbers Then
                    ' Turns the cursor position into a ruler value: with _x = 0, (95 − 0) ÷ 38
                    ' rounds to 2.5. The text is drawn at the tracker's start point.
                    mouseLocation = Math.Round(CDbl((-Me._x + mousePoint.X) / currentScaleSize), 2).ToString

                    Using trackerBrush As New SolidBrush(_trackerColor)
                        g.DrawString(mouseLocation, _numberFont, trackerBrush, trackerMiddlePoint.X, trackerMiddlePoint.Y)
                    End Using
                End If

                Using trackerPen As New Pen(_trackerColor)
                    g.DrawLine(trackerPen, trackerMiddlePoint, trackerEndPoint)
                End Using
            End If
        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Dim maxPosition As Single = Me._y + currentScaleSize * Me._maxValue

            If mousePoint.Y <= maxPosition And mousePoint.Y >= Me._y Then
                'Then draw the tracking line

                Dim mouseLocation As String
                If Me._trackerNumbers Then
                    mouseLocation = Math.Round(CDbl((-Me._y + mousePoint.Y) / currentScaleSize), 2).ToString

                    Using trackerBrush As New SolidBrush(_trackerColor)
                        g.DrawString(mouseLocation.Trim, _numberFont, trackerBrush, trackerMiddlePoint.X, trackerMiddlePoint.Y)
                    End Using
                End If

                Using trackerPen As New Pen(_trackerColor)
                    g.DrawLine(trackerPen, trackerMiddlePoint, trackerEndPoint)
                End Using
            End If
        End If

    End Sub

#End Region

#Region "Measuring"

    ''' <summary>
    ''' For horizontal numbers and MaxValue 10 this measures the text "10"; MaxValue 10.5 measures
    ''' "10.5". Vertical numbers are rotated, so their extent along the ruler is the font height.
    ''' </summary>
    Private Function MeasureIncrement(ByVal g As Graphics) As Single
        ' this functions take the element that is largest, takes it length and
        ' adds to the minimum increment length; this value is returned.
        ' If the larget element is not visible then the minimum is returned.
        If Me._numbersVisible Then

            If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                Return MIN_INCREMENT_LENGTH + g.MeasureString(_maxValue.ToString, _numberFont).Width
            Else
                Return MIN_INCREMENT_LENGTH + _numberFont.Height
            End If
        Else
            Return MIN_INCREMENT_LENGTH
        End If
    End Function

#End Region

#Region "Getting Points"

    ''' <summary>
    ''' Returns the smallest whole number of units whose length exceeds the space a number needs,
    ''' that is counter × unit length &gt; minMajorIncrementLength. Counter 0 never qualifies,
    ''' because the minimum is at least 1.5. If no counter up to CInt(MaxValue) qualifies, the loop
    ''' falls through and returns 0, which DrawControl treats as drawing no marks.
    ''' </summary>
    Private Function GetIncrementStep(ByVal minMajorIncrementLength As Single, ByVal currentScaleSize As Single) As Integer

        Dim Counter As Integer
        Dim f As Single

        For Counter = 0 To CInt(_maxValue)

            f = Counter * currentScaleSize

            If f > minMajorIncrementLength Then
                Return Counter
            End If

        Next

    End Function

    ''' <summary>
    ''' Along the axis a major mark sits at origin + value × unit length; across the axis its span
    ''' depends on the position setting. Example on a 30-high horizontal ruler with size 20:
    ''' top/left spans 0–20, middle 5–25 and bottom/right 10–30. If no case matches, the default
    ''' PointF (0, 0) is returned.
    ''' </summary>
    Private Function GetMajorIncrementStartPoint(ByVal increment As Integer, ByVal currentScaleSize As Single) As PointF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _majorIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me._x + increment * currentScaleSize, Me.Height - _majorIncrementSize)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF(Me._x + increment * currentScaleSize, (Me.Height - _majorIncrementSize) / 2)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(Me._x + increment * currentScaleSize, 0)
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _majorIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me.Width - _majorIncrementSize, _y + increment * currentScaleSize)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF((Me.Width - _majorIncrementSize) / 2, Me._y + increment * currentScaleSize)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(0, Me._y + increment * currentScaleSize)

            End Select
        End If
    End Function

    ''' <summary>
    ''' Gives the other end of the same mark. It must follow the same position rules as
    ''' GetMajorIncrementStartPoint so the line stays perpendicular to the axis.
    ''' </summary>
    Private Function GetMajorIncrementEndPoint(ByVal increment As Integer, ByVal currentScaleSize As Single) As PointF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _majorIncrementPosition

                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me._x + increment * currentScaleSize, Me.Height)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF(Me._x + increment * currentScaleSize, (Me.Height - _majorIncrementSize) / 2 + _majorIncrementSize)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(Me._x + increment * currentScaleSize, _majorIncrementSize)
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _majorIncrementPosition

                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me.Width, Me._y + increment * currentScaleSize)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF((Me.Width - _majorIncrementSize) / 2 + _majorIncrementSize, Me._y + increment * currentScaleSize)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(_majorIncrementSize, Me._y + increment * currentScaleSize)

            End Select
        End If
    End Function

    ''' <summary>
    ''' Computes the top-left anchor of a number's text. Along the axis, left/top placement ends the
    ''' text at the mark, right/bottom placement starts it at or just past the mark, and centre
    ''' placement straddles it. Across the axis the text is pinned to an edge or centred, using the
    ''' measured text.
    ''' </summary>
    Private Function GetNumberPoint(ByVal g As Graphics, ByVal increment As Integer, ByVal currentScaleSize As Single) As PointF

        Dim numberX As Single
        Dim numberY As Single

        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then

            Select Case _numberPosition

                Case NumberPosition.NumberPositionTopRight, NumberPosition.NumberPositionMiddleRight, NumberPosition.NumberPositionBottomRight
                    ' Example: _x = 0, unit 3 and 38 per unit put the text at 115, one unit right
                    ' of the mark at 114.
                    numberX = _x + increment * currentScaleSize + 1

                Case NumberPosition.NumberPositionTopLeft, NumberPosition.NumberPositionMiddleLeft, NumberPosition.NumberPositionBottomLeft
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        ' Shifts left by the text width so the number ends at the mark. A vertical
                        ' number's extent along X is its measured height instead.
                        numberX = _x + increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Width
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberX = _x + increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Height
                    End If

                Case NumberPosition.NumberPositionTopCentre, NumberPosition.NumberPositionMiddleCentre, NumberPosition.NumberPositionBottomCentre
                    numberX = _x + increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Width / 2

            End Select

            Select Case _numberPosition

                Case NumberPosition.NumberPositionTopLeft, NumberPosition.NumberPositionTopCentre, NumberPosition.NumberPositionTopRight
                    numberY = 0

                Case NumberPosition.NumberPositionMiddleLeft, NumberPosition.NumberPositionMiddleCentre, NumberPosition.NumberPositionMiddleRight
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        ' Centres the text line in the ruler's height: a 30-high ruler with a
                        ' 14-high font gives 8.
                        numberY = (Me.Height - _numberFont.Height) / 2
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberY = (Me.Height - g.MeasureString(increment.ToString, _numberFont).Width) / 2
                    End If

                Case NumberPosition.NumberPositionBottomLeft, NumberPosition.NumberPositionBottomCentre, NumberPosition.NumberPositionBottomRight
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        numberY = Me.Height - _numberFont.Height
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberY = Me.Height - g.MeasureString(increment.ToString, _numberFont).Width
                    End If
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then

            Select Case _numberPosition

                Case NumberPosition.NumberPositionTopLeft, NumberPosition.NumberPositionTopCentre, NumberPosition.NumberPositionTopRight
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        ' On a vertical ruler, top placement lifts the text by its height (or by
                        ' its width when rotated) so it ends at the mark.
                        numberY = _y + (increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Height)
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberY = _y + increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Width
                    End If

                Case NumberPosition.NumberPositionMiddleLeft, NumberPosition.NumberPositionMiddleCentre, NumberPosition.NumberPositionMiddleRight
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        numberY = _y + (increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Height / 2)
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberY = _y + increment * currentScaleSize - g.MeasureString(increment.ToString, _numberFont).Width / 2
                    End If

                Case NumberPosition.NumberPositionBottomLeft, NumberPosition.NumberPositionBottomCentre, NumberPosition.NumberPositionBottomRight
                    ' Bottom placement starts the text exactly at the mark.
                    numberY = _y + increment * currentScaleSize
            End Select

            Select Case _numberPosition

                Case NumberPosition.NumberPositionTopLeft, NumberPosition.NumberPositionMiddleLeft, NumberPosition.NumberPositionBottomLeft
                    ' Left placement pins numbers to the control's left edge; centre and right
                    ' placement use the measured extent to centre or right-align them.
                    numberX = 0

                Case NumberPosition.NumberPositionTopCentre, NumberPosition.NumberPositionMiddleCentre, NumberPosition.NumberPositionBottomCentre
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        numberX = (Me.Width - g.MeasureString(increment.ToString, _numberFont).Width) / 2
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberX = (Me.Width - g.MeasureString(increment.ToString, _numberFont).Height) / 2
                    End If

                Case NumberPosition.NumberPositionTopRight, NumberPosition.NumberPositionMiddleRight, NumberPosition.NumberPositionBottomRight
                    If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
                        numberX = Me.Width - g.MeasureString(increment.ToString, _numberFont).Width
                    ElseIf _numberOrientation = NumberOrientation.NumberOrientationVertical Then
                        numberX = Me.Width - g.MeasureString(increment.ToString, _numberFont).Height
                    End If
            End Select
        End If

        Return New PointF(numberX, numberY)

    End Function

    ''' <summary>
    ''' Builds the background box for a number, used by DrawNumber; for vertical text the width and
    ''' height are swapped to match the rotated string.
    ''' </summary>
    Private Function GetNumberRectangle(ByVal g As Graphics, ByVal increment As Integer, ByVal numberpoint As PointF) As RectangleF

        If _numberOrientation = NumberOrientation.NumberOrientationHorizontal Then
            Return New RectangleF(numberpoint.X, numberpoint.Y, g.MeasureString(increment.ToString, _numberFont).Width, g.MeasureString(increment.ToString, _numberFont).Height)
        Else
            Return New RectangleF(numberpoint.X, numberpoint.Y, g.MeasureString(increment.ToString, _numberFont).Height, g.MeasureString(increment.ToString, _numberFont).Width)
        End If
    End Function

    ''' <summary>
    ''' The start point is offset along the axis from the major mark's start by index × spacing. Its
    ''' span across the axis is set by the minor position and size.
    ''' </summary>
    Private Function GetMinorIncrementStartPoint(ByVal minorIncrement As Integer, ByVal incrementLineStartPoint As PointF, ByVal majorIncrement As Integer, ByVal minMinorIncrementLength As Single) As PointF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _minorIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(incrementLineStartPoint.X + minorIncrement * minMinorIncrementLength, Me.Height - _minorIncrementSize)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF(incrementLineStartPoint.X + minorIncrement * minMinorIncrementLength, (Me.Height - _minorIncrementSize) / 2)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(incrementLineStartPoint.X + minorIncrement * minMinorIncrementLength, 0)
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _minorIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me.Width - _minorIncrementSize, incrementLineStartPoint.Y + minorIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF((Me.Width - _minorIncrementSize) / 2, incrementLineStartPoint.Y + minorIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(0, incrementLineStartPoint.Y + minorIncrement * minMinorIncrementLength)

            End Select
        End If
    End Function

    ''' <summary>
    ''' Gives the other end of the minor mark, following the same position rule as
    ''' GetMinorIncrementStartPoint.
    ''' </summary>
    Private Function GetMinorIncrementEndPoint(ByVal minorIncrement As Integer, ByVal incrementLineStartPoint As PointF, ByVal majorIncrement As Integer, ByVal minMinorIncrementLength As Single) As PointF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _minorIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(incrementLineStartPoint.X + minorIncrement * minMinorIncrementLength, Me.Height)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF(incrementLineStartPoint.X + minorIncrement * minMinorIncrementLength, (Me.Height - _minorIncrementSize) / 2 + _minorIncrementSize)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(incrementLineStartPoint.X + minorIncrement * minMinorIncrementLength, _minorIncrementSize)
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _minorIncrementPosition

                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me.Width, incrementLineStartPoint.Y + minorIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF((Me.Width - _minorIncrementSize) / 2 + _minorIncrementSize, incrementLineStartPoint.Y + minorIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(_minorIncrementSize, incrementLineStartPoint.Y + minorIncrement * minMinorIncrementLength)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Uses the same layout as the minor helpers but with the middle size and position, so a middle
    ''' mark keeps the same spacing yet can be longer or placed differently.
    ''' </summary>
    Private Function GetMiddleIncrementStartPoint(ByVal middleIncrement As Integer, ByVal incrementLineStartPoint As PointF, ByVal majorIncrement As Integer, ByVal minMinorIncrementLength As Single) As PointF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _middleIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(incrementLineStartPoint.X + middleIncrement * minMinorIncrementLength, Me.Height - _middleIncrementSize)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF(incrementLineStartPoint.X + middleIncrement * minMinorIncrementLength, (Me.Height - _middleIncrementSize) / 2)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(incrementLineStartPoint.X + middleIncrement * minMinorIncrementLength, 0)
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _middleIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me.Width - _middleIncrementSize, incrementLineStartPoint.Y + middleIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF((Me.Width - _middleIncrementSize) / 2, incrementLineStartPoint.Y + middleIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(0, incrementLineStartPoint.Y + middleIncrement * minMinorIncrementLength)
            End Select
        End If
    End Function

    Private Function GetMiddleIncrementEndPoint(ByVal middleIncrement As Integer, ByVal incrementLineStartPoint As PointF, ByVal majorIncrement As Integer, ByVal minMinorIncrementLength As Single) As PointF
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _middleIncrementPosition

                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(incrementLineStartPoint.X + middleIncrement * minMinorIncrementLength, Me.Height)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF(incrementLineStartPoint.X + middleIncrement * minMinorIncrementLength, (Me.Height - _middleIncrementSize) / 2 + _middleIncrementSize)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(incrementLineStartPoint.X + middleIncrement * minMinorIncrementLength, _middleIncrementSize)
            End Select

        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _middleIncrementPosition
                Case IncrementPosition.IncrementPositionBottomOrRight
                    Return New PointF(Me.Width, incrementLineStartPoint.Y + middleIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionMiddle
                    Return New PointF((Me.Width - _middleIncrementSize) / 2 + _middleIncrementSize, incrementLineStartPoint.Y + middleIncrement * minMinorIncrementLength)

                Case IncrementPosition.IncrementPositionTopOrLeft
                    Return New PointF(_middleIncrementSize, incrementLineStartPoint.Y + middleIncrement * minMinorIncrementLength)

            End Select
        End If
    End Function

    ''' <summary>
    ''' Starts the tracker line at the cursor's coordinate along the axis. Across the axis the line
    ''' spans _trackerSize from the top/left, centred, or ending at the far edge; on a 30-high ruler
    ''' with size 20, the centred line runs from 5 to 25.
    ''' </summary>
    Private Function GetTrackerStartPoint(ByVal g As Graphics) As PointF
        Dim mousePoint As System.Drawing.Point = Me.PointToClient(Control.MousePosition)
        If Me.RulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _trackerPosition
                Case TrackerPosition.TrackerPositionTopOrLeft
                    Return New PointF(mousePoint.X, 0)
                Case TrackerPosition.TrackerPositionMiddle
                    Return New PointF(mousePoint.X, (Me.Height - _trackerSize) / 2)

                Case TrackerPosition.TrackerPositionRightOrBottom
                    Return New PointF(mousePoint.X, Me.Height - _trackerSize)
            End Select
        ElseIf Me.RulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _trackerPosition
                Case TrackerPosition.TrackerPositionTopOrLeft
                    Return New PointF(0, mousePoint.Y)
                Case TrackerPosition.TrackerPositionMiddle
                    Return New PointF((Me.Width - _trackerSize) / 2, mousePoint.Y)
                Case TrackerPosition.TrackerPositionRightOrBottom
                    Return New PointF(Me.Width - _trackerSize, mousePoint.Y)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Gives the far end of the tracker line, following the same position rules as
    ''' GetTrackerStartPoint.
    ''' </summary>
    Private Function GetTrackerEndPoint(ByVal g As Graphics) As PointF
        Dim mousePoint As System.Drawing.Point = Me.PointToClient(Control.MousePosition)
        If Me.RulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            Select Case _trackerPosition
                Case TrackerPosition.TrackerPositionTopOrLeft
                    Return New PointF(mousePoint.X, _trackerSize)
                Case TrackerPosition.TrackerPositionMiddle
                    Return New PointF(mousePoint.X, (Me.Height - _trackerSize) / 2 + _trackerSize)
                Case TrackerPosition.TrackerPositionRightOrBottom
                    Return New PointF(mousePoint.X, Me.Height)
            End Select
        ElseIf Me.RulerOrientation = RulerOrientation.RulerOrientationVertical Then
            Select Case _trackerPosition
                Case TrackerPosition.TrackerPositionTopOrLeft
                    Return New PointF(_trackerSize, mousePoint.Y)

                Case TrackerPosition.TrackerPositionMiddle
                    Return New PointF((Me.Width - _trackerSize) / 2 + _trackerSize, mousePoint.Y)

                Case TrackerPosition.TrackerPositionRightOrBottom
                    Return New PointF(Me.Width, mousePoint.Y)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Chooses the drawing order of marks and numbers. It returns True only where an opaque number
    ''' box straddles its mark (centre placements horizontally, middle placements vertically), so
    ''' the mark goes first and the box covers it. Every other case falls through to False, which
    ''' draws the mark over the number.
    ''' </summary>
    Private Function DrawMajorIncrementFirst(ByVal g As Graphics) As Boolean
        If _rulerOrientation = RulerOrientation.RulerOrientationHorizontal Then
            'If visible then
            If Not _transparentNumbers Then
                Select Case _numberPosition
                    Case NumberPosition.NumberPositionTopCentre, NumberPosition.NumberPositionMiddleCentre, NumberPosition.NumberPositionBottomCentre
                        Return True
                End Select
            End If
        ElseIf _rulerOrientation = RulerOrientation.RulerOrientationVertical Then
            'If visible then

            If Not _transparentNumbers Then
                Select Case _numberPosition
                    Case NumberPosition.NumberPositionMiddleLeft, NumberPosition.NumberPositionMiddleCentre, NumberPosition.NumberPositionMiddleRight
                        Return True
                End Select
            End If
        End If
    End Function

#End Region

#Region " Message Filter "
    ''' <summary>
    ''' Windows message identifiers compared in PreFilterMessage.
    ''' </summary>
    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_NCMOUSELEAVE As Integer = &H2A2
    Private Const WM_MOUSEHOVER As Integer = &H2A1
    Private Const WM_MOUSELEAVE As Integer = &H2A3

    ''' <summary>
    ''' Runs for each message of the application's message loop while the filter is registered. It
    ''' raises TrackerMove for any message that is not a leave message while the cursor is inside
    ''' the control, so messages other than mouse moves can trigger it too. With no Return the
    ''' result is False, so every message still reaches its window. The method does not repaint by
    ''' itself.
    ''' </summary>
    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        Dim mousePosOnClient As System.Drawing.Point = Me.PointToClient(Control.MousePosition)
        ' The bounds test uses the live cursor in client coordinates: 0 ≤ X < Width and 0 ≤ Y <
        ' Height.
        If (m.Msg <> WM_NCMOUSELEAVE) AndAlso (m.Msg <> WM_NCMOUSELEAVE) AndAlso (m.Msg <> WM_MOUSELEAVE) _
         AndAlso (mousePosOnClient.X >= 0) AndAlso (mousePosOnClient.Y >= 0) AndAlso (mousePosOnClient.X < Me.Width) AndAlso _
         (mousePosOnClient.Y < Me.Height) Then

            OnTrackerMove(New TrackerEventArgs(If(_rulerOrientation = RulerOrientation.RulerOrientationHorizontal, mousePosOnClient.X, mousePosOnClient.Y)))
        End If
    End Function
#End Region

End Class
