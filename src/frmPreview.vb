''' <summary>
''' Read-only grid preview form whose Close button dismisses it, with database nulls shown as a
''' dash.
''' </summary>
Public Class frmPreview

    Private Sub frmPreview_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub grdPreview_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles grdPreview.CellFormatting
        ' A negative row index means a header cell, which is left unformatted.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        'Replace NULL value with "-"
        If IsDBNull(e.Value) Then
            ' Only the displayed text changes; the bound null value stays in the data.
            e.Value = "-"
        End If
    End Sub
End Class
