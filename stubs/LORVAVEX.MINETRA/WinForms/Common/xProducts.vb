' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.Common.xProducts: the add-on products of the project
' (the catalog CLS_ProductoSatelliteBAL keeps) for the main form EstuderMainForm that opened it.
Namespace LORVAVEX.MINETRA.WinForms.Common
    Public Class xProducts
        Inherits Form

        Public Property EstuderMainForm As Form
        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New()
            Text = "Productos"
            ClientSize = New Size(640, 360)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(Grid)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Try
                Grid.DataSource = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProductoSatelliteBAL().GetProductosTable()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
    End Class
End Namespace
