' Collects one line item (quantity, unit price, description, a check flag and a date) and appends
' it as a new row to the DataTable the caller passes in through the datatable property. The caller
' must set that property before saving, then read the added row from its own table after the form
' closes.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA
Imports DevExpress.XtraCharts
Imports LORVAVEX.MINETRA.Ensambles.eFacturasCore
Imports LORVAVEX.MINETRA.Satelites.eFacturasCFDI
Imports LORVAVEX.DATA

Public Class xFEC500212

    Private m_datatable As DataTable

    ''' <summary>
    ''' Reads and writes the status-bar caption; also used as the error dialog title.
    ''' </summary>
    Public Property FormName As String
        Get
            Return FormNameBarStaticItem.Caption
        End Get
        Set(value As String)
            FormNameBarStaticItem.Caption = value
        End Set
    End Property

    Public Property datatable As DataTable
        Get
            Return m_datatable
        End Get
        Set(value As DataTable)
            m_datatable = value
        End Set
    End Property

    Private Sub MinetraGeneralBarXtraForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VersionBarStaticItem.Caption = Application.ProductVersion
        ' The user caption is left unchanged when gUsuario is Nothing or has no name.
        If Not gUsuario Is Nothing AndAlso Not String.IsNullOrEmpty(gUsuario.Nombre) Then
            UserNameBarStaticItem.Caption = gUsuario.Nombre
        End If
        DateEditFecha.EditValue = Date.Now
    End Sub

    Public Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        ' DoEvents lets the new caption repaint at once, even during a long-running call.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' On any exception its message is shown, no row is added and the form stays open.
    ''' </summary>
    Private Sub SimpleButtonGuardar_Click(sender As Object, e As EventArgs) Handles SimpleButtonGuardar.Click
        Try
            Dim Cantidad As Double = CDbl(SpinEditCantidad.EditValue)
            Dim ValorUnitario As Double = CDbl(SpinEditValorUnitario.EditValue)
            Dim Descripcion As String = UCase(TextEditDescripcion.Text)
            Dim ISH As Boolean = CBool(CheckEditGeneraISH.EditValue)
            ' The date is stored as text through ToString, so its format follows the current
            ' culture.
            Dim Fecha As String = DateEditFecha.EditValue.ToString

            Dim row As DataRow = datatable.NewRow
            row("Cantidad") = Cantidad
            row("ValorUnitario") = ValorUnitario
            row("Descripcion") = Descripcion
            row("ExtraNumericoDET1") = ISH
            row("ObservacionesDET") = Fecha
            ' Importe is computed once here, e.g. 3 × 12.5 gives 37.5.
            row("Importe") = Cantidad * ValorUnitario
            datatable.Rows.Add(row)
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, FormName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub SimpleButtonCancelar_Click(sender As Object, e As EventArgs) Handles SimpleButtonCancelar.Click
        ' Closes without touching the table.
        Me.Close()
    End Sub
End Class
