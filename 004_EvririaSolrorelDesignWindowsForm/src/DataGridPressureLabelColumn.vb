Option Strict On
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
''' <summary>
''' Read-only column that shows numeric cells as pressures with three decimals and a kN/m² suffix,
''' with optional column-wide back and fore colours.
''' </summary>
Public Class DataGridPressureLabelColumn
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
        ' Width is fixed at 100 pixels regardless of the value. Height matches GetPreferredHeight.
        Return New Size(100, FontHeight + 8)
    End Function

    ' Render the cells.
    Protected Overrides Sub Paint( _
        ByVal g As System.Drawing.Graphics, _
        ByVal bounds As System.Drawing.Rectangle, _
        ByVal source As System.Windows.Forms.CurrencyManager, _
        ByVal rowNum As Integer)

        ' Delegates with alignToRight False. The final Paint takes its alignment from the
        ' Alignment property instead.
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


        ' The value is converted to text first. The unit is added only to text IsNumeric accepts,
        ' so non-numeric entries are drawn unchanged and without kN/m².
        Dim cellValue As String = Convert.ToString( _
            Me.GetColumnValueAtRow(source, rowNum))

        If IsNumeric(cellValue) Then
            ' Rounds half-to-even to three places, then pads to three. For example, 12.3456
            ' becomes 12.346 kN/m² and 2 becomes 2.000 kN/m².
            cellValue = String.Format("{0:#######0.000} kN/m²", Math.Round(CDbl(cellValue), 3))
        End If

        Dim cellRect As Rectangle = bounds


        ' The caller's brush is used as given and not disposed here. The BackColor brush is owned
        ' here and disposed right after the fill.
        If Not _useBackColor Then
            g.FillRectangle(backBrush, cellRect)
        Else
            Dim newBackBrush As New SolidBrush(_BackColor)
            g.FillRectangle(newBackBrush, cellRect)
            newBackBrush.Dispose()
        End If

        ' Moves the text area down 2 pixels and shrinks it by 2, so the text gets a top margin
        ' while the bottom edge stays put.
        cellRect.Offset(0, 2)
        cellRect.Height -= 2
        Dim obrush As Brush

        ' A brush is created only when UseForeColor is True, which is why the disposal at the end
        ' checks the same flag.
        If Not _useForeColor Then
            obrush = foreBrush
        Else
            obrush = New SolidBrush(_ForeColor)
        End If

        ' Measured after the unit is appended, so the width used for right alignment includes the
        ' kN/m² suffix.
        Dim sz As SizeF = g.MeasureString(cellValue, DataGridTableStyle.DataGrid.Font)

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

            ' A clip rectangle starting left of the cell means the text is wider than the cell. At
            ' X 10 with width 100, text 120 wide starts at -10 and is drawn in the full cell from
            ' its left edge. Text 80 wide starts at 30 and sits flush right.
            Using drawFormat As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.FitBlackBox)
            If clipRect.X < fullRect.X Then
                ' It has to be truncated.  For a right aligned cell, truncate it from the beginning of the string
                ' in a case where there isn't enough room to display the entire string.
                g.DrawString(cellValue, DataGridTableStyle.DataGrid.Font, obrush, fullRect, drawFormat)
            Else
                ' It fits, so draw it normally.  Use the clip rect so it's aligned in the standard way.
                g.DrawString(cellValue, DataGridTableStyle.DataGrid.Font, obrush, clipRect, drawFormat)
            End If
            End Using
        Else
            ' draw the string rendered left to right using the clipping rectangle.
            g.DrawString(cellValue, DataGridTableStyle.DataGrid.Font, obrush, _
                RectangleF.FromLTRB(cellRect.X, cellRect.Y, cellRect.Right, cellRect.Bottom))

        End If

        ' Disposes only the brush created above; foreBrush belongs to the caller.
        If _useForeColor Then
            obrush.Dispose()
        End If

    End Sub

End Class
