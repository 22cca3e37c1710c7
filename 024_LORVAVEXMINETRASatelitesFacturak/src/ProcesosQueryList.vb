''' <summary>
''' "Actualización de Tablas": lists the update processes of My.Resources.ProcesosQueryFacturak (the XML of a
''' DataSet, one row a process, its SQL in column Query) and runs the chosen one on the system database.
''' </summary>
Public Class ProcesosQueryList
    Inherits Form

    Private ReadOnly ProcesosGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
    Private WithEvents EjecutarButton As New Button With {.Text = "Ejecutar", .Dock = DockStyle.Bottom}

    Public Sub New()
        Name = "ProcesosQueryList"
        Text = "Actualización de Tablas"
        Controls.Add(ProcesosGrid)
        Controls.Add(EjecutarButton)
        Dim ds As New DataSet
        If My.Resources.ProcesosQueryFacturak <> "" Then ds.ReadXml(New IO.StringReader(My.Resources.ProcesosQueryFacturak))
        If ds.Tables.Count > 0 Then ProcesosGrid.DataSource = ds.Tables(0)
    End Sub

    Private Sub EjecutarButton_Click(sender As Object, e As EventArgs) Handles EjecutarButton.Click
        Try
            For Each row As DataGridViewRow In ProcesosGrid.SelectedRows
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(CType(row.DataBoundItem, DataRowView)("Query").ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Next
            MessageBox.Show("Proceso terminado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(String.Format("ProcesosQueryList: {0}", ex.Message))
        End Try
    End Sub
End Class
