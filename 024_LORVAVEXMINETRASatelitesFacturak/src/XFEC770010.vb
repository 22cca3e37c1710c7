''' <summary>
''' Copies a DataTable into the lstDetalles list view, making one header per table column and one
''' item per row, then widens the first column.
''' </summary>
Public Class XFEC770010

    Private Sub XFEC770010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    Public Sub ListarDetalles(dt As DataTable)
        For Each col As DataColumn In dt.Columns
            Me.lstDetalles.Columns.Add(col.ColumnName, col.ColumnName)
        Next

        ' Agrega los datos
        For Each fila As DataRow In dt.Rows
            Dim item As New ListViewItem()
            item.Text = fila(0).ToString()
            ' Starts at 1 because field 0 is already the item text, so a 3-column table adds
            ' subitems from fields 1 and 2.
            For i As Integer = 1 To dt.Columns.Count - 1
                item.SubItems.Add(fila(i).ToString())
            Next
            Me.lstDetalles.Items.Add(item)
        Next
        ' The column count check ensures Columns(0) exists, so a table with no columns skips the
        ' width change.
        If Me.lstDetalles IsNot Nothing AndAlso dt.Columns.Count > 0 Then
            Me.lstDetalles.Columns(0).Width = 250
        End If

    End Sub
End Class
