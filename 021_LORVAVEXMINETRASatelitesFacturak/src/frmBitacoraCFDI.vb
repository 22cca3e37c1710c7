#Region "Importaciones"
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Clientes.ValroNor
Imports LORVAVEX.MINETRA.CoreFoundation
#End Region


Public Class frmBitacoraCFDI
    Private m_BitacoraCFDIBAL = New CLS_Bitacora_CFDI_BAL
    Private dsBitacora = New eBook.BusinessLayer.CLS_BookDataset("BitacoraCFDI", "")
    Private m_StartDate As Date
    Private m_EndDate As Date

#Region "Manejadores de Eventos"
    Private Sub frmBitacoraCFDI_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Asigna el nombre del formulario a la barra de estatus inferior.
            FormNameBarStaticItem.Caption = Me.Name
            ' Asigna los valores por defecto a los controles de fecha.
            StartDateEdit.DateTime = Now.Date
            EndDateEdit.DateTime = Now.Date
        Catch ex As Exception
            MessageBox.Show(String.Format("frmBitacoraCFDI_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        Try
            'Asigna el rango de fechas a m_StartDate y  m_EndDate respectivamente.
            m_StartDate = StartDateEdit.DateTime.Date
            ' Time parts are dropped, so the range compares whole days, and a start equal to the
            ' end is a valid one-day range.
            m_EndDate = EndDateEdit.DateTime.Date
            'Valida que la fecha final sea mayor o  igual a la fecha inicial.
            If m_EndDate < m_StartDate Then
                MessageBox.Show("La fecha final no puede ser inferior a la fecha inicial", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            'Si hay un rango de fechas válido, consulta los registros de bitácora en ese intervalo.
            BitacoraGridControl.DataSource = m_BitacoraCFDIBAL.GetByDateRange(m_StartDate, m_EndDate)
            'Valida que hayan registros en el intervalo especificado.
            If BitacoraGridView.RowCount <= 0 Then
                MessageBox.Show("No existen registros en el rango de fechas seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Ajusta las columnas de la grid
            BitacoraGridView.BestFitColumns()
        Catch ex As Exception
            MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ExportExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick
        Try
            'Si la bitácora de registros tiene elementos, exporta a Excel; en caso contrario, muestra mensaje de advertencia.
            If BitacoraGridView.RowCount > 0 Then
                'Crea un nuevo diálogo para guardar archivos
                Dim svfile = New SaveFileDialog With {.Filter = "Excel|*.xls"}
                'Si las fechas son iguales asigna únicamente un valor al nombre de archivo, de lo contrario asigna un rango de fechas.
                If m_StartDate.ToString("d") = m_EndDate.ToString("d") Then
                    ' Only "/" is removed from the culture's short date, so 14/02/2018 gives
                    ' "Bitácora [14022018]"; other separators stay in the name.
                    svfile.FileName = String.Format("Bitácora [{0}]", m_StartDate.ToShortDateString.Replace("/", ""))
                Else
                    svfile.FileName = String.Format("Bitácora [{0}-{1}]", m_StartDate.ToShortDateString.Replace("/", ""), m_EndDate.ToShortDateString.Replace("/", ""))
                End If
                'Valida el resultado del cuadro de diálogo
                If svfile.ShowDialog = DialogResult.OK Then
                    Dim XlsxEO = New DevExpress.XtraPrinting.XlsExportOptions
                    ' Text mode writes cells as displayed, so the check columns export "Si"/"No"
                    ' and the send date keeps the "g" format.
                    XlsxEO.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Text
                    'Exporta a Excel
                    BitacoraGridControl.ExportToXls(svfile.FileName, XlsxEO)
                End If
            Else
                MessageBox.Show("No hay registros a exportar", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ExportExcelBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub StartDateEdit_EditValueChanged(sender As Object, e As EventArgs) Handles StartDateEdit.EditValueChanged
        Dim dte = TryCast(sender, DevExpress.XtraEditors.DateEdit)
        'Valida la fecha final, debe ser mayor o igual que la fecha inicial.
        If dte IsNot Nothing AndAlso dte.DateTime > EndDateEdit.DateTime Then
            ' Raising the end date fires EndDateEdit_EditValueChanged, which then finds the end
            ' not before the start and stops, so the two handlers cannot loop.
            EndDateEdit.DateTime = dte.DateTime
        End If
    End Sub

    Private Sub EndDateEdit_EditValueChanged(sender As Object, e As EventArgs) Handles EndDateEdit.EditValueChanged
        Dim dte = TryCast(sender, DevExpress.XtraEditors.DateEdit)
        'Valida la fecha inicial, debe ser menor o igual que la fecha final.
        If dte IsNot Nothing AndAlso dte.DateTime < StartDateEdit.DateTime Then
            ' This is the same rule from the other side: moving the end before the start pulls the
            ' start back with it.
            StartDateEdit.DateTime = dte.DateTime
        End If
    End Sub
#End Region

End Class
