Imports System.Drawing.Drawing2D


''' <summary>
''' This is the base class from which element shape objects are based.
''' </summary>
Public MustInherit Class ShapeGraphic
    Inherits GraphicObject


    ' Fields
    Protected _defaultDrawPen As Pen = New Pen(Color.Black, -1)
    ''' <summary>
    ''' Translucent blue outline (alpha 150 of 255), returned by CurrentDrawPen while _selected is
    ''' True.
    ''' </summary>
    Protected _selectedDrawPen As Pen = New Pen(Color.FromArgb(150, 0, 0, 255), -1)
    ''' <summary>
    ''' Left as Nothing, so an unselected shape is drawn as an outline only unless a default brush
    ''' is assigned.
    ''' </summary>
    Protected _defaultFillBrush As Brush
    Protected _selectedFillBrush As Brush = New SolidBrush(Color.FromArgb(150, 0, 0, 255))
    ''' <summary>
    ''' A much fainter blue (alpha 40), used only by FillAndDrawPath while _highlighted is True.
    ''' </summary>
    Protected _highlightedFillBrush As Brush = New SolidBrush(Color.FromArgb(40, 0, 0, 255))


    ' Properties
    ''' <summary>
    ''' The shapes default drawing pen.
    ''' </summary>
    Public Overridable Property DefaultDrawPen() As Pen
        Get
            Return _defaultDrawPen
        End Get
        Set(ByVal Value As Pen)
            _defaultDrawPen = Value

        End Set
    End Property
    ''' <summary>
    ''' The shapes drawing pen when selected.
    '''</summary>
    Public Overridable Property SelectedDrawPen() As Pen
        Get
            Return _selectedDrawPen
        End Get
        Set(ByVal Value As Pen)
            _selectedDrawPen = Value
        End Set
    End Property

    ''' <summary>
    ''' The shapes fill brush.
    ''' </summary>
    Public Overridable Property DefaultFillBrush() As Brush
        Get
            Return _defaultFillBrush
        End Get
        Set(ByVal Value As Brush)
            _defaultFillBrush = Value

        End Set
    End Property

    Public Overridable Property SelectedFillBrush() As Brush
        Get
            Return _selectedFillBrush
        End Get
        Set(ByVal Value As Brush)
            _selectedFillBrush = Value
        End Set
    End Property

    ''' <summary>
    ''' The shapes fill brush when highlighted.
    ''' </summary>
    Public Overridable Property HighlightedFillBrush() As Brush
        Get
            Return _highlightedFillBrush
        End Get
        Set(ByVal Value As Brush)
            _highlightedFillBrush = Value
        End Set
    End Property


    ' Constructors
    Public Sub New()
        MyBase.New()
    End Sub


    'Methods:
    ''' <summary>
    ''' Determines the current fill brush.
    ''' Before returning the current default, if neither the default fill 
    ''' or selected fill brush are defined then a null
    ''' reference is returned.
    ''' </summary>
    Public Function CurrentFillBrush() As Brush
        ' Starts as Nothing and takes the default brush if one is set. When the shape is selected
        ' and a selected brush exists, that brush replaces it. A selected shape with no selected
        ' brush keeps the default fill, and an unselected shape with no default returns Nothing,
        ' which the drawing methods treat as no fill.
        Dim currentBrush As Brush
        If Not (_defaultFillBrush Is Nothing) Then
            ' Default fill brush available.
            currentBrush = _defaultFillBrush
        End If
        If _selected = True Then
            ' If the graphic is selected and a selected fill brush is available
            ' use that.
            If Not (_selectedFillBrush Is Nothing) Then
                currentBrush = _selectedFillBrush
            End If
        End If
        Return currentBrush
    End Function

    ''' <summary>
    ''' The default draw pen if the graphic is not
    ''' selected. If the graphic is selected and the selected
    ''' draw pen has been defined then that pen is returned.
    ''' </summary>
    ''' <returns>A Drawing.Pen object.</returns>
    Public Function CurrentDrawPen() As Pen
        Dim currentPen As Pen
        ' Default
        currentPen = _defaultDrawPen
        ' A selected shape whose selected pen is Nothing keeps the default pen. Both pens may be
        ' Nothing, in which case the callers skip the outline.
        If _selected = True Then
            ' If the graphic is selected and a selected draw pen is available
            ' use that.
            If Not (_selectedDrawPen Is Nothing) Then
                currentPen = _selectedDrawPen
            End If
        End If
        Return currentPen
    End Function

    ''' <summary>
    ''' Fills the path with the highlighted fill brush if highlighted,
    ''' else with the selected fill brush or the default
    ''' fill brush (if defined) and the path passed to the method is used to draw an outline using 
    ''' the current draw pen.
    ''' </summary>
    Public Overridable Sub FillAndDrawPath(ByVal g As System.Drawing.Graphics, ByVal path As System.Drawing.Drawing2D.GraphicsPath)
        ' Highlighting takes precedence over selection: the path is only filled with the highlight
        ' brush, and no outline is drawn. The brush is passed without a Nothing check, and
        ' Graphics.FillPath rejects a null brush, so a highlighted shape needs a highlight brush
        ' set.
        If _highlighted Then
            ' Highlighted so use the highlighted fill brush.
            Dim highlightBrush As Brush
            highlightBrush = _highlightedFillBrush
            g.FillPath(highlightBrush, path)

        Else
            ' When not highlighted, the shape is filled first and then outlined, so the stroke
            ' lies on top of the fill.
            Dim currentbrush As Brush = CurrentFillBrush()
            If Not (currentbrush Is Nothing) Then

                g.FillPath(currentbrush, path)
            End If
            Dim drawPen As Pen = CurrentDrawPen()
            If Not (drawPen Is Nothing) Then

                g.DrawPath(drawPen, path)
            End If
        End If

    End Sub


End Class
