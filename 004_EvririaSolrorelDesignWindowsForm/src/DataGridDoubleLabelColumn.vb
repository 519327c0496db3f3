Option Strict On
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
''' <summary>
''' Read-only column that draws a cell's text, rounding numeric text to RoundingPlaces decimals,
''' with optional column-wide back and fore colours.
''' </summary>
Public Class DataGridDoubleLabelColumn
    Inherits DataGridColumnStyle

    ''' <summary>
    ''' Fill colour, applied only when _useBackColor is True. It is Gray by default.
    ''' </summary>
    Private _BackColor As Color = Color.Gray
    Private _useBackColor As Boolean = False
    Private _useForeColor As Boolean = False
    ''' <summary>
    ''' Text colour, applied only when _useForeColor is True.
    ''' </summary>
    Private _ForeColor As Color = Color.Black
    Private _AutoScale As Boolean = False
    ''' <summary>
    ''' Decimal places for numeric cells, 0 by default. Math.Round accepts only 0 to 15, so a value
    ''' outside that range makes painting a numeric cell throw.
    ''' </summary>
    Private _RoundingPlaces As Integer

    Public Property RoundingPlaces() As Integer
        Get
            Return _RoundingPlaces
        End Get
        Set(ByVal value As Integer)
            _RoundingPlaces = value
        End Set
    End Property

    Public Property AutoScale() As Boolean
        Get
            Return Me._AutoScale
        End Get
        Set(ByVal value As Boolean)
            Me._AutoScale = value
        End Set
    End Property

    Public Property [BackColor]() As Color
        Get
            Return Me._BackColor
        End Get
        Set(ByVal value As Color)
            Me._BackColor = value
        End Set
    End Property

    Public Property UseBackColor() As Boolean
        Get
            Return Me._useBackColor
        End Get
        Set(ByVal value As Boolean)
            Me._useBackColor = value
        End Set
    End Property

    Public Property UseForeColor() As Boolean
        Get
            Return Me._useForeColor
        End Get
        Set(ByVal value As Boolean)
            Me._useForeColor = value
        End Set
    End Property

    Public Property [ForeColor]() As Color
        Get
            Return Me._ForeColor
        End Get
        Set(ByVal value As Color)
            Me._ForeColor = value
        End Set
    End Property

    ' Abort any edits.
    Protected Overrides Sub Abort(ByVal rowNum As Integer)
    End Sub

    ' No editing, always return False.
    Protected Overrides Function Commit( _
    ByVal dataSource As System.Windows.Forms.CurrencyManager, _
    ByVal rowNum As Integer) As Boolean
        Return False
    End Function

    ' No editing, start or initiate anything.
    Protected Overrides Sub Edit( _
    ByVal source As CurrencyManager, _
    ByVal rowNum As Integer, ByVal bounds As Rectangle, _
    ByVal [readOnly] As Boolean, ByVal instantText As String, _
    ByVal cellIsVisible As Boolean)
    End Sub

    ' Set the default height of the row header to 8 pixels 
    ' higher than the font height.
    Protected Overrides Function GetMinimumHeight() As Integer
        Return FontHeight + 8
    End Function

    ' Set the preferred cell's height to 8 pixels 
    ' higher than the font height.
    Protected Overrides Function _
      GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) _
      As Integer
        Return FontHeight + 8
    End Function

    ' Set the perferred size of these cells.
    Protected Overrides Function _
       GetPreferredSize(ByVal g As Graphics, ByVal value As Object) _
       As Size
        ' Width is fixed at 100 pixels whatever the value. Height matches GetPreferredHeight.
        Return New Size(100, FontHeight + 8)
    End Function

    ' Render the cells.
    Protected Overrides Sub Paint( _
        ByVal g As System.Drawing.Graphics, _
        ByVal bounds As System.Drawing.Rectangle, _
        ByVal source As System.Windows.Forms.CurrencyManager, _
        ByVal rowNum As Integer)

        ' Delegates with alignToRight False. The final Paint takes its alignment from the
        ' Alignment property.
        Paint(g, bounds, source, rowNum, False)

    End Sub

    ' Render the cell with input data.
    Protected Overrides Sub Paint( _
        ByVal g As System.Drawing.Graphics, _
        ByVal bounds As System.Drawing.Rectangle, _
        ByVal source As System.Windows.Forms.CurrencyManager, _
        ByVal rowNum As Integer, _
        ByVal alignToRight As Boolean)

        ' Passes Brushes.Red as the back brush and a BackColor brush as the fore brush. With both
        ' Use flags False, the cell is filled red and its text is drawn in BackColor.
        Using foreBrushNew As New System.Drawing.SolidBrush(_BackColor)
            Paint(g, bounds, source, rowNum, Brushes.Red, foreBrushNew, alignToRight)
        End Using

    End Sub

    ' Render the cell with input data, back color and fore 
    ' color brushes.
    Protected Overrides Sub Paint( _
        ByVal g As System.Drawing.Graphics, _
        ByVal bounds As System.Drawing.Rectangle, _
        ByVal source As System.Windows.Forms.CurrencyManager, _
        ByVal rowNum As Integer, _
        ByVal backBrush As Brush, _
        ByVal foreBrush As Brush, _
        ByVal alignToRight As Boolean)


        ' The value is converted to text first. Only text that IsNumeric accepts is reformatted;
        ' anything else is drawn as it stands.
        Dim cellValue As String = Convert.ToString( _
            Me.GetColumnValueAtRow(source, rowNum))

        If IsNumeric(cellValue) Then
            ' Builds a custom format with one 0 per rounding place. RoundingPlaces 2 gives
            ' {0:#######0.00}, so 1234.5 shows as 1234.50. The 0 before the point keeps a leading
            ' zero, and integer parts longer than eight digits still print in full.
            Dim formatString As String = "{0:#######0."

            For dp As Integer = 1 To _RoundingPlaces
                formatString = String.Format("{0}{1}", formatString, "0")
            Next

            formatString += "}"

            ' Math.Round defaults to half-to-even, so with RoundingPlaces 1 the value 0.25 becomes
            ' 0.2, not 0.3. The format only pads the result.
            cellValue = String.Format(formatString, _
                Math.Round(CDbl(cellValue), _RoundingPlaces))

        End If

        Dim cellRect As Rectangle = bounds
        ' Measured with the grid's font. The width is used only to place right-aligned text.
        Dim sz As SizeF = g.MeasureString(cellValue, DataGridTableStyle.DataGrid.Font)

        ' The caller's brush is used as given and left for the caller to dispose. The brush made
        ' from BackColor is owned here and disposed straight after the fill.
        If Not _useBackColor Then
            g.FillRectangle(backBrush, cellRect)
        Else
            Dim backBrushNew As New SolidBrush(_BackColor)
            g.FillRectangle(backBrushNew, cellRect)
            backBrushNew.Dispose()
        End If

        ' Moves the text area down 2 pixels and shrinks it by 2, giving the text a top margin
        ' while the bottom edge stays put.
        cellRect.Offset(0, 2)
        cellRect.Height -= 2
        Dim obrush As Brush

        ' A brush is created only when UseForeColor is True. The disposal at the end checks the
        ' same flag so that the caller's foreBrush is never disposed here.
        If Not _useForeColor Then
            obrush = foreBrush
        Else
            obrush = New SolidBrush(_ForeColor)
        End If

        ' Draw the text using the same function as the TextBox control, 
        ' except with ellipsis turned off. Turn off text wrapping using
        ' the NoClip flag so this behaves like the TextBox control.
        If Me.Alignment = HorizontalAlignment.Right Then

            ' The string is right aligned.  Compute its width if it should
            ' be clipped.
            Dim clipRect As RectangleF = RectangleF.FromLTRB(cellRect.X + cellRect.Width - sz.Width, _
                CSng(cellRect.Y), CSng(cellRect.Right), CSng(cellRect.Bottom))

            Dim fullRect As RectangleF = RectangleF.FromLTRB(cellRect.X, cellRect.Y, cellRect.Right, _
                cellRect.Bottom)

            ' Check to see whether the clip rectangle is less than the full string width.  
            ' If so, then the string has to be truncated. (don't display if you 
            ' don't have enough room for more than one character)
            Dim ranges() As Region
            ranges = g.MeasureCharacterRanges(cellValue, DataGridTableStyle.DataGrid.Font, clipRect, New StringFormat(StringFormatFlags.NoWrap))

            ' Tests whether the text is wider than the cell. For a cell at X 10 with width 100,
            ' text 80 wide gives a clip rectangle from 30 and is drawn there flush right. Text 120
            ' wide starts at -10 and is instead drawn in the full cell from its left edge.
            If clipRect.X < fullRect.X Then
                ' It has to be truncated.  For a right aligned cell, truncate it from the beginning of the string
                ' in a case where there isn't enough room to display the entire string.
                Using sf As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.FitBlackBox)
                    g.DrawString(cellValue, DataGridTableStyle.DataGrid.Font, obrush, fullRect, sf)
                End Using
            Else
                ' It fits, so draw it normally.  Use the clip rect so it's aligned in the standard way.
                Using sf As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.FitBlackBox)
                    g.DrawString(cellValue, DataGridTableStyle.DataGrid.Font, obrush, clipRect, sf)
                End Using
            End If
        Else
            ' draw the string rendered left to right using the clipping rectangle.
            g.DrawString(cellValue, DataGridTableStyle.DataGrid.Font, obrush, _
                RectangleF.FromLTRB(cellRect.X, cellRect.Y, cellRect.Right, cellRect.Bottom))

        End If

        ' Disposes only the brush created above.
        If _useForeColor Then
            obrush.Dispose()
        End If

    End Sub

End Class
