' Row and column header cells for a DataGridView, each overriding Paint to pass every argument to
' the base cell except the paint parts, which it replaces with one fixed set.
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Public Class dgvRowHeaderCell
        Inherits DataGridViewRowHeaderCell

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            ' Not on the flags value sets every bit except ContentBackground, so the base draws
            ' all other parts whatever paintParts the grid asked for.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
        End Sub
    End Class

    Public Class dgvColumnHeaderCell
        Inherits DataGridViewColumnHeaderCell

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            ' Uses the same fixed mask as the row header cell, so both header kinds skip only the
            ' content background.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, Not DataGridViewPaintParts.ContentBackground)
        End Sub
    End Class
End Class
