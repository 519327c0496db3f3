Option Strict On
Option Explicit On 

Imports System
Imports System.Windows.Forms
Imports System.Drawing

Imports Evriria.Windows.Forms

Public Class DataGridZoneLabelColumn
    Inherits DataGridLabelColumn

    Protected Overrides Sub Paint(ByVal g As System.Drawing.Graphics, _
        ByVal bounds As System.Drawing.Rectangle, _
        ByVal source As System.Windows.Forms.CurrencyManager, _
         ByVal rowNum As Integer, _
         ByVal backBrush As System.Drawing.Brush, _
         ByVal foreBrush As System.Drawing.Brush, _
        ByVal alignToRight As Boolean)

        ' BackColor and UseBackColor belong to the whole column, not to one cell, so both are set
        ' again on every paint before the base class draws. The last cell painted leaves its
        ' colour on the column.
        UseBackColor = True

        ' The label is matched on its exact text. AU and AL share A's colour.
        Select Case GetColumnValueAtRow(source, rowNum).ToString()

            Case "A", "AU", "AL"
                BackColor = Color.FromArgb(255, 255, 192, 192)
            Case "B"
                BackColor = Color.FromArgb(255, 255, 255, 192)
            Case "C"
                BackColor = Color.FromArgb(255, 192, 255, 192)
            Case "D"
                BackColor = Color.FromArgb(255, 192, 255, 255)
            Case "E"
                BackColor = Color.FromArgb(255, 192, 192, 255)
            Case "F"
                BackColor = Color.FromArgb(255, 255, 192, 255)
            Case "G"
                BackColor = Color.FromArgb(255, 255, 64, 64)
            Case "H"
                BackColor = Color.FromArgb(255, 255, 255, 64)
            Case "I"
                BackColor = Color.FromArgb(255, 64, 255, 64)
            Case "J"
                BackColor = Color.FromArgb(255, 64, 255, 255)
            ' Any other text, including an empty cell or a label with surrounding spaces, is
            ' painted Gray.
            Case Else
                BackColor = Color.Gray 'Back Colour
        End Select

        ' The base Paint is called only after BackColor is chosen, so the colour picked above is
        ' in place when it draws.
        MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)


    End Sub
End Class
