Option Strict On
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports System.Drawing

Imports Evriria.Windows.Forms

''' <summary>
''' Label column that colours cells by row position, except that a cell reading exactly D always
''' gets one fixed colour.
''' </summary>
Public Class DataGridDuoZoneLabelColumn
    Inherits DataGridLabelColumn

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
        ByVal bounds As System.Drawing.Rectangle, _
        ByVal source As System.Windows.Forms.CurrencyManager, _
         ByVal rowNum As Integer, _
         ByVal backBrush As System.Drawing.Brush, _
         ByVal foreBrush As System.Drawing.Brush, _
        ByVal alignToRight As Boolean)


        ' Set on every paint because BackColor is shared by every cell of the column.
        UseBackColor = True

        ' D is checked before the row. Row 2 holding D gets (192,255,255), while row 2 holding
        ' anything else gets (192,255,192). The D colour does not appear in the row list below.
        If GetColumnValueAtRow(source, rowNum).ToString = "D" Then
            BackColor = Color.FromArgb(255, 192, 255, 255)
        Else
            ' Rows 0 to 8 each have their own colour and row 9 onwards is Gray, so a cell's colour
            ' follows where its row sits, not its label.
            Select Case rowNum
                Case 0
                    BackColor = Color.FromArgb(255, 255, 192, 192)
                Case 1
                    BackColor = Color.FromArgb(255, 255, 255, 192)
                Case 2
                    BackColor = Color.FromArgb(255, 192, 255, 192)
                Case 3
                    BackColor = Color.FromArgb(255, 192, 192, 255)
                Case 4
                    BackColor = Color.FromArgb(255, 255, 192, 255)
                Case 5
                    BackColor = Color.FromArgb(255, 255, 64, 64)
                Case 6
                    BackColor = Color.FromArgb(255, 255, 255, 64)
                Case 7
                    BackColor = Color.FromArgb(255, 64, 255, 64)
                Case 8
                    BackColor = Color.FromArgb(255, 64, 255, 255)
                Case Else
                    BackColor = Color.Gray 'Back Colour
            End Select
        End If


        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)


    End Sub
End Class
