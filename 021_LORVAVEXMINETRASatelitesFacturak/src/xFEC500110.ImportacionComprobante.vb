' Checks whether an electronic invoice, identified by a folio number taken from a message, is
' already stored locally, and offers to import it when it is not. It first parses the folio from
' the message. It then resets the current series's next folio from the last folio the remote
' service reports. Next it looks up the remote record by issuer, series and folio, and searches
' the monthly local table for its UUID. If the UUID is missing and the user agrees, it downloads
' the XML from blob storage into a temporary folder under the application directory. It then reads
' the file back and hands it to the import routine.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraCharts
Imports DevExpress.XtraCharts.Wizard
Imports DevExpress.XtraReports
Imports CFDLib.BaseInterfaces
Imports CFDLib.Bussines
Imports System.Xml
Imports CFDLib.Reportes
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO
Imports System.Text.RegularExpressions
Imports BlobStorage
Imports LORVAVEX.MINETRA.CoreFoundation.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation.Facturak.Enums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.DataAccess.BusinessLogic
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Helper.Extensiones
Imports LORVAVEX.PROCNASA.WinForms

Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Callers cannot await this. Control returns to them at the first Await, and any
    ''' exception is shown to the user in a message box instead.
    ''' </summary>
    Public Async Sub ImportacionComprobante(m_OperacionInfo As CLS_OperacionInfo, mensaje As String)
        Try
            Dim companiaInfo = New CLS_CompaniaBAL().GetCompaniaInfo()
            ' The first number in square brackets is the folio, so "Error [1532]" yields 1532.
            Dim matchFolio As Match = Regex.Match(mensaje, "\[(\d+)\]")
            Dim facturakService = New CLS_FacturakServiceProxy()
            Dim emisorCLave = companiaInfo.Rfc
            Dim serieActual = m_OperacionInfo.FolioSerie
            Dim folio As Integer = Convert.ToInt32(matchFolio.Groups(1).Value)
            ' The next folio is one more than the Folio column of the first row the service
            ' returns for this issuer and series: a last folio of 1532 gives 1533.
            Dim siguienteFolio As Integer = facturakService.GetLastCFD(emisorCLave, serieActual).Rows.Item(0).Item("Folio") + 1

            Dim serieBAL = New CLS_SerieBAL
            Dim serieInfo As CLS_SerieInfo = New CLS_SerieInfo
            serieInfo = serieBAL.GetSeriesBySerie(serieActual)

            Dim sqlTransaction As CLS_SqlCommandWithTransaction = Nothing

            ' The counter update is committed in its own transaction before the invoice lookup, so
            ' it stays in place even if the user declines or the import fails.
            Try
                sqlTransaction = New CLS_SqlCommandWithTransaction(CONFIG.SystemConnectionString)
                serieBAL.SetNextFolioToWithTransact(serieInfo, siguienteFolio, sqlTransaction)
                sqlTransaction.CommitTransaction()
                sqlTransaction.Dispose()
            Catch ex As Exception
                ' Rollback is attempted only when a transaction was opened, and errors during
                ' rollback are ignored so that the original exception is the one rethrown.
                If sqlTransaction IsNot Nothing AndAlso sqlTransaction.Transaction IsNot Nothing Then
                    Try
                        sqlTransaction.RollBackTransaction()
                        sqlTransaction.Dispose()
                    Catch exception As Exception

                    End Try
                End If

                Throw ex
            End Try

            Dim facturas As DataTable = facturakService.GetCFDXSerieFolio(emisorCLave, serieActual, folio)
            ' If the service has no invoice for this series and folio, the method ends without any
            ' message.
            If facturas.Rows.Count <> 0 Then
                Dim factura As DataRow = facturas.Rows(0)
                Dim comprobanteInfo = New CLS_ComprobanteInfo
                Dim comprobanteBAL = New CLS_ComprobanteBAL
                comprobanteInfo.UUID = factura("UUID")
                comprobanteInfo.FechaTimbrado = factura("FechaTimbrado")
                ' Local invoices are split by month of stamping, so the table name is eFact_Cfds
                ' followed by the stamp's four-digit year and two-digit month.
                Dim periodo As String = Format(factura("FechaTimbrado"), "yyyyMM")
                Dim tablaCfds As String = String.Format("eFact_Cfds{0}", periodo)
                comprobanteInfo = comprobanteBAL.GetComprobante(comprobanteInfo.UUID, tablaCfds)
                ' A non-null result means the UUID is already stored locally, so no import is
                ' offered.
                If comprobanteInfo IsNot Nothing Then
                    Exit Sub
                End If
                Dim resp = MessageBox.Show($"El comprobante con Serie: {serieActual} y Folio: {folio}, no se encuentra en el sistema. ¿Desea importarlo?", "Confirmación", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If resp = DialogResult.No Then
                    Exit Sub
                End If

                Dim container = My.Resources.ContenedorAzure
                Dim tempFolder As String = "TempXmlBlob\"
                ' The folder path keeps its trailing separator because the file path below is
                ' built by plain string concatenation.
                Dim rutaXml As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, tempFolder)

                If Not Directory.Exists(rutaXml) Then
                    Directory.CreateDirectory(rutaXml)
                End If

                ' The file path below expects the download to be named by series then folio, so
                ' series A with folio 15 gives A15.xml.
                Await comprobanteBAL.DescargarXmlBlob(rutaXml, container, emisorCLave, factura)

                Dim xmlDocument = New XmlDocument
                Dim factHandler = New FacturaHandler()
                Dim cfdXmlBal = New CLS_ImportCFDBAL()
                Dim revalidate = True

                ' This one-row table exists to carry the XML text into ImportCFD, and only
                ' CFDXMLString is filled here.
                Dim dtb As New DataTable()
                dtb.Columns.Add("NUM_DOC", GetType(Integer))
                dtb.Columns.Add("EmisorClave", GetType(String))
                dtb.Columns.Add("EmisorEmail", GetType(String))
                dtb.Columns.Add("CFDXMLString", GetType(String))
                dtb.Columns.Add("AgrupacionId", GetType(Integer))

                Dim rutaXmlDoc = $"{rutaXml}{factura("Serie").ToString()}{factura("Folio").ToString()}.xml"
                Dim rowTmp = dtb.NewRow()
                rowTmp("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(rutaXmlDoc, Nothing)
                xmlDocument.LoadXml(rowTmp("CFDXMLString").ToString())
                ' The document's version attribute is passed to ImportCFD together with the row
                ' and the file path.
                Dim xmlVersion = factHandler.GetDocumentAttribute(xmlDocument, "version")
                dtb.Rows.Add(rowTmp)

                ' A False return ends the method silently, with no message to the user.
                If cfdXmlBal.ImportCFD(rutaXmlDoc, xmlVersion, rowTmp, "1", revalidate, Nothing) Then
                    MessageBox.Show("Documento Importado Correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Only the message is shown; the original exception type and stack trace are lost.
            MessageBox.Show($"importacionComprobante: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


End Class
