' Drives the user actions for issued withholding documents: batch export to PDF or XML, XML
' preview, report preview, generation and cancellation. Methods that take a string receive the
' selected ids as one comma-separated string. The export methods parse it into an integer array
' and loop over it. The view and cancel methods refuse any string containing a comma. Each method
' builds its own business or report objects, so nothing is kept between calls, and all feedback
' reaches the user through message boxes.
#Region "Imports"
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Imports Procnasa.CFD
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports CFDLib.Code
Imports CFDLib.Entities.Facturas
Imports CFDLib.Entities.Retenciones
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports MinetraPresentation.UserInterface.Form
Imports MinetraLogic.v5.BusinessLayer.Facturack
Imports MinetraLogic.v5.Utils.Common
Imports CHK_NETWinForms
#End Region
Public Class CLS_InvoicesRetencion

    ''' <summary>
    ''' Asks for confirmation and then a target folder, and returns without exporting if either is
    ''' declined. For each id, the report definition named RetencionEmitida is looked up and
    ''' exported into that folder with the id as its only parameter.
    ''' </summary>
    Public Sub Export2PDF(ByVal idRet As String)
        If MessageBox.Show("¿Desea exportar los PDFs seleccionados?.",
                           "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim folderBrow As New FolderBrowserDialog
            If folderBrow.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim path As String = folderBrow.SelectedPath
            Dim idRets() As Integer

            ' Example: "12,15" becomes {12, 15} and "7" becomes {7}. Integer.Parse accepts
            ' surrounding spaces, but an empty entry such as the one in "12,,15" throws, and
            ' nothing here catches it.
            If idRet.Contains(",") Then
                Dim valuesId() As String = idRet.Split(","c)
                ReDim idRets(valuesId.Length - 1)
                For i As Integer = 0 To valuesId.Length - 1
                    idRets(i) = Integer.Parse(valuesId(i))
                Next
            Else
                ReDim idRets(0)
                idRets(0) = Integer.Parse(idRet)
            End If
            Dim rep As CLS_ReportBAL = New CLS_ReportBAL()
            For i As Integer = 0 To idRets.Length - 1
                Dim lstParams As New ArrayList
                lstParams.Add(idRets(i))
                Dim enty As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = rep.GetReport(ReportName:="RetencionEmitida")
                ' An id whose lookup returns Nothing or a non-positive Id is skipped without
                ' notice, and the success message below is still shown.
                If Not enty Is Nothing Then
                    If enty.Id > 0 Then
                        Dim repo As New CLS_Report()
                        repo.ExportReportToPDF(enty.Name, lstParams, path)
                    End If
                End If
            Next
            MessageBox.Show("Archivo(s) PDF guardado(s) correctamente en: " & path, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same confirmation, folder choice and id parsing as Export2PDF, but hands each id
    ''' with the folder path to CLS_RetencionesBAL.ExportToXML instead of the report engine.
    ''' </summary>
    Public Sub Export2XML(ByVal idRet As String)
        If MessageBox.Show("¿Desea exportar los XMLs seleccionados?.",
                           "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Dim folderBrow As New FolderBrowserDialog
            If folderBrow.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim path As String = folderBrow.SelectedPath
            Dim idRets() As Integer

            If idRet.Contains(",") Then
                Dim valuesId() As String = idRet.Split(","c)
                ReDim idRets(valuesId.Length - 1)
                For i As Integer = 0 To valuesId.Length - 1
                    idRets(i) = Integer.Parse(valuesId(i))
                Next
            Else
                ReDim idRets(0)
                idRets(0) = Integer.Parse(idRet)
            End If
            Dim rep As CLS_ReportBAL = New CLS_ReportBAL()
            Dim bl As New CLS_RetencionesBAL()

            For i As Integer = 0 To idRets.Length - 1
                bl.ExportToXML(idRets(i), path)
            Next
            MessageBox.Show("Archivo(s) XML guardado(s) correctamente en: " & path, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Only one id can be previewed; a comma means several rows were selected, so the method stops
    ''' after a notice.
    ''' </summary>
    Public Sub ViewXML(ByVal idRet As String)
        If idRet.Contains(",") Then
            MessageBox.Show(String.Format("Se ha seleccionado más de una Retencion para visualizar,{0}Debe seleccionar únicamente una factura a visualizar.{0}No se realizará ninguna acción.", ControlChars.CrLf),
                            "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim id = Integer.Parse(idRet)
        ' Zero or negative ids are ignored. The viewer opens only when the business layer returns
        ' a document whose XML is not empty.
        If id > 0 Then
            Dim bl As New CLS_RetencionesBAL
            Dim cmp As CLS_ComprobanteInfo = bl.GetComprobanteXML(id)

            If Not cmp Is Nothing AndAlso String.IsNullOrEmpty(cmp.CFDXML) = False Then
                Using view As New xFEC750010(cmp)
                    view.ShowDialog()
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike Cancel, this path asks for no confirmation and does not check the current
    ''' cancellation flags. Any exception, including a parse failure, is shown as a bare message.
    ''' </summary>
    Public Sub CancelarRetencion(ByVal idRet As String)
        Try
            If idRet.Contains(",") Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Retencion para cancelar,{0}Debe seleccionar únicamente una retencion para cancelar.{0}No se realizará ninguna acción.", ControlChars.CrLf),
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim id = Integer.Parse(idRet)
            If id > 0 Then
                Dim bal As New CLS_RetencionesBAL
                Dim ret As RetencionesEntity = bal.GetRetencion(idRet)

                bal.CancelarRetencion(ret)

                MessageBox.Show("Retencion cancelada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Takes an already parsed id. The report definition is found by name, then run by its numeric
    ''' Id with the retention id as the single parameter. A missing or non-positive definition shows
    ''' an error instead.
    ''' </summary>
    Public Sub ViewReport(ByVal idRet As Integer)
        Dim lstParams As New ArrayList
        lstParams.Add(idRet)
        Dim rep As CLS_ReportBAL = New CLS_ReportBAL()
        Dim enty As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo = rep.GetReport(ReportName:="RetencionEmitida")
        If Not enty Is Nothing AndAlso enty.Id > 0 Then
            Dim repo As New CLS_Report()
            repo.PerformReport(enty.Id, lstParams, 0)
        Else
            MessageBox.Show(String.Format("No ha sido posible crear el reporte.{0}No se realizará ninguna acción.",
                            ControlChars.CrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' The connection string comes from the global configuration before the record is loaded and
    ''' passed to CreateCfdWithLorvavexLibrary2. A Nothing result ends without a message, and any
    ''' exception appears as an error box.
    ''' </summary>
    Public Sub Commit(id As Integer)
        Dim bal As New CLS_RetencionesBAL With {
            .ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        }
        Try
            Dim Cfd = bal.CreateCfdWithLorvavexLibrary2(bal.GetRetencion(id), True)
            If Not Cfd Is Nothing Then
                MessageBox.Show("Proceso realizado correctamente")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub Cancel(ByVal idRet As Integer)
        ' Only zero counts as no selection.
        If idRet = 0 Then
            MessageBox.Show("No se ha seleccionado ninguna Factura para Cancelar.", "Aviso")
            Return
        End If
        Dim bal = New CLS_RetencionesBAL()
        Dim ret As RetencionesEntity = bal.GetRetencion(idRet)
        If MessageBox.Show(String.Format("¿Desea Cancelar la Factura, Serie: " & ret.Retenciones.Serie & " Folio: " & ret.Retenciones.FolioInt & " ?", idRet), "Seleccione una opción", MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question) = DialogResult.Yes Then
            ' The two flags decide the outcome. If both are True, it is already cancelled
            ' everywhere and nothing is sent. If it is cancelled locally but not at the SAT, the
            ' cancellation is sent after a notice. Any other combination cancels through the
            ' business layer and then reports success.
            If ret.Retenciones.IsCancelled = True And ret.Retenciones.IsCancelledSAT = True Then
                MessageBox.Show("El Comprobante CFDI de Retenciones, Serie: " & ret.Retenciones.Serie & " Folio: " & ret.Retenciones.FolioInt & " ya está Cancelado correctamente en el sistema y también en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            ElseIf ret.Retenciones.IsCancelled = True And ret.Retenciones.IsCancelledSAT = False Then
                MessageBox.Show("El Comprobante CFDI de Retenciones, Serie: " & ret.Retenciones.Serie & " Folio: " & ret.Retenciones.FolioInt & " está Cancelado en el sistema; ahora se enviará al PAC para que su registro en el SAT.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                bal.CancelarRetencion(ret)
            Else
                bal.CancelarRetencion(ret)
                MessageBox.Show("Retencion cancelada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Public Sub sendByMail(ParamArray ids As String())

    End Sub
End Class
