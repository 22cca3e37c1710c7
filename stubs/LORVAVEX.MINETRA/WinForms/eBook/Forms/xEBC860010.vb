' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBC860010: the companies console of an
' integrator; its control CtrL_SeguimientoEmpresas1 shows the documents of the integrator's configuration book in a grid.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.eBook.Forms
    Public Class xEBC860010
        Inherits Form

        Public ReadOnly Property CtrL_SeguimientoEmpresas1 As New CtrL_SeguimientoEmpresas With {.Dock = DockStyle.Fill}

        Public Sub New()
            Text = "Gestión de empresas"
            Size = New Size(900, 560)
            Controls.Add(CtrL_SeguimientoEmpresas1)
        End Sub
    End Class

    Public Class CtrL_SeguimientoEmpresas
        Inherits UserControl

        ''' <summary>Id of the integrator's configuration book whose documents (one per company) are listed.</summary>
        Public Property idConfigIntegrador As Integer
        Public Property ConnectionString As String = ""
        Private ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New()
            Controls.Add(Grid)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If idConfigIntegrador > 0 Then Grid.DataSource = New CLS_BookDataset(idConfigIntegrador, "NUM_DOC > 0", Nothing, ConnectionString).HeaderTable
        End Sub
    End Class
End Namespace
