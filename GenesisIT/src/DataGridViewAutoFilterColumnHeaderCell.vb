Namespace ComponentModel

    ''' <summary>
    ''' Column header cell that takes the place of a column's own header cell, carrying over its
    ''' caption, tool tip, context menu, tag and style.
    ''' </summary>
    Public Class DataGridViewAutoFilterColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        Public Sub New(ByVal oldHeaderCell As DataGridViewColumnHeaderCell)
            Me.ContextMenuStrip = oldHeaderCell.ContextMenuStrip
            Me.ErrorText = oldHeaderCell.ErrorText
            Me.Tag = oldHeaderCell.Tag
            Me.ToolTipText = oldHeaderCell.ToolTipText
            Me.Value = oldHeaderCell.Value
            Me.ValueType = oldHeaderCell.ValueType
            If oldHeaderCell.HasStyle Then Me.Style = oldHeaderCell.Style
        End Sub

    End Class

End Namespace
