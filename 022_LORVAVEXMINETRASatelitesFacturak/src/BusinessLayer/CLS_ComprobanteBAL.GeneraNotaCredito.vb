' Turns an existing invoice into either a CFDI cancellation or a new credit note, depending on the
' sign of OperationInfo.ExtraNumerico8. The original invoice row is read from the header table of
' the book that owns the operation's series. A negative number cancels that invoice's comprobante.
' A non-negative one reuses the incoming OperationInfo as a template for a document under the "NC"
' series: the object is rewritten from the original row and its carta porte data, saved through
' CLS_OperacionBAL, turned into a CFD and handed to PrintAndSendByMail.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.CFD.CFDI_4
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports System.Security.Cryptography.X509Certificates
Imports ThoughtWorks.QRCode.Codec
Imports System.Drawing.Imaging
Imports CFD
Imports CFDI_4
Namespace BusinessLayer

    Partial Public Class CLS_ComprobanteBAL

        ''' <summary>
        ''' Genera la nota de credito
        ''' </summary>
        ''' <param name="OperationInfo"></param>
        ''' <param name="Print"></param>
        Public Sub GeneraNotaCredito(ByVal OperationInfo As CLS_OperacionInfo, ByVal Print As Boolean, ByVal RenvovikOnQConfigInfo As CLS_GalbedexOnQInfo)
            ' Any failure below is rethrown as a new Exception whose message holds the original
            ' message and stack trace after the GeneraNotadeCredito prefix. This includes an empty
            ' result, because reading Rows(0) on an empty table throws.
            Try
                Dim OperationBAL As New CLS_OperacionBAL
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As New CLS_SerieInfo
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo
                Dim BookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                '1. recuperamos la factura
                SerieInfo = SerieBAL.GetSeriesBySerie(OperationInfo.FolioSerie)
                ' The series named by the operation's FolioSerie supplies the BookId, and that
                ' book's HeaderTableName is the table queried for the original invoice.
                BookInfo = BookBAL.GetBook(SerieInfo.BookId)
                Dim sql1 As String
                ' ExtraNumerico8 carries the num_doc of the original invoice, and its sign picks
                ' the mode. The query uses the absolute value, so -125 and 125 both read num_doc
                ' 125; the first cancels and the second issues a credit note.
                sql1 = String.Format("Select * from {0} where num_doc = {1}", _
                                          BookInfo.HeaderTableName, If(OperationInfo.ExtraNumerico8 < 0, OperationInfo.ExtraNumerico8 * -1, OperationInfo.ExtraNumerico8))
                Dim dtFacturaOriginal As DataTable
                ' Both branches use only the first returned row.
                dtFacturaOriginal = SqlHelper.ExecuteDatatable(sql1, PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 300)
                If OperationInfo.ExtraNumerico8 < 0 Then
                    'Es Cancelacion
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL
                    Dim ComprobanteInfo As New CLS_ComprobanteInfo
                    Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
                    Dim GeneralConfigInfo As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()
                    ' IIf evaluates both of its arguments, and a DBNull value becomes an empty
                    ' string. The two ids identify the stored comprobante. GetComprobante fills in
                    ' the rest, and CancelaCFDI then cancels it using the general configuration.
                    ComprobanteInfo.Id = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("ComprobanteID")) = True, "", dtFacturaOriginal.Rows(0)("ComprobanteID"))
                    ComprobanteInfo.SerieId = SerieInfo.Id
                    ComprobanteInfo.ComprobanteBookId = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("ComprobanteBookID")) = True, "", dtFacturaOriginal.Rows(0)("ComprobanteBookID"))
                    ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)
                    ComprobanteBAL.CancelaCFDI(ComprobanteInfo, GeneralConfigInfo, Nothing, Nothing, False)
                Else
                    '2. Generamos la nueva factura de rectificacion con el mismo numero de orden a referenciar
                    Dim FolioSerieNC As String = String.Format("NC{0}", SerieInfo.Serie)
                    ' The credit-note series is the original series name with an NC prefix, so
                    ' series A gives NCA; SerieInfo is replaced by that series from here on.
                    SerieInfo = New CLS_SerieInfo
                    SerieInfo = SerieBAL.GetSeriesBySerie(FolioSerieNC)
                    ' Built before OperationInfo is rewritten, so it still records the incoming
                    ' order number and folio next to the original invoice's folio taken from the
                    ' row.
                    Dim Observaciones As String = String.Format("Refacturacion Folio: {0} Factura: {1}-{2} Factura Generada {3}-{4}", OperationInfo.NumeroOrden, _
                                                            dtFacturaOriginal.Rows(0)("FolioSerie"), dtFacturaOriginal.Rows(0)("FolioNumber"), OperationInfo.FolioSerie, OperationInfo.FolioNumber.ToString())
                    ' When no NC series exists, the method ends without generating anything and
                    ' without raising an error.
                    If Not IsNothing(SerieInfo) Then
                        TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                        ' The ids, folio, control number and generated flag of the incoming
                        ' operation are cleared so the object can be saved again under the NC
                        ' series. Id later takes the value Save returns. ExtraNumerico8 is zeroed
                        ' so the new record no longer carries the original num_doc.
                        OperationInfo.Id = 0
                        OperationInfo.ExtraNumerico8 = 0
                        ' Receiver data comes from the original invoice row, not from the incoming
                        ' operation. Nullable columns become empty strings, while RFC is assigned
                        ' directly.
                        OperationInfo.Receptor.Rfc = dtFacturaOriginal.Rows(0)("RFC")
                        OperationInfo.Receptor.NombreComercial = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("NombreComercial")) = True, "", dtFacturaOriginal.Rows(0)("NombreComercial"))
                        OperationInfo.Receptor.RazonSocial = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("RazonSocial")) = True, "", dtFacturaOriginal.Rows(0)("RazonSocial"))
                        OperationInfo.Receptor.DomicilioFical.Calle = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("Calle")) = True, "", dtFacturaOriginal.Rows(0)("Calle"))
                        OperationInfo.Receptor.DomicilioFical.noExterior = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("NoExterior")) = True, "", dtFacturaOriginal.Rows(0)("NoExterior"))
                        OperationInfo.Receptor.DomicilioFical.noInterior = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("NoInterior")) = True, "", dtFacturaOriginal.Rows(0)("NoInterior"))
                        OperationInfo.Receptor.DomicilioFical.Colonia = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("Colonia")) = True, "", dtFacturaOriginal.Rows(0)("Colonia"))
                        OperationInfo.Receptor.DomicilioFical.Municipio = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("Municipio")) = True, "", dtFacturaOriginal.Rows(0)("Municipio"))
                        OperationInfo.Receptor.DomicilioFical.Estado = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("Estado")) = True, "", dtFacturaOriginal.Rows(0)("Estado"))
                        OperationInfo.Receptor.DomicilioFical.Pais = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("Pais")) = True, "", dtFacturaOriginal.Rows(0)("Pais"))
                        OperationInfo.Receptor.DomicilioFical.CodigoPostal = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("CodigoPostal")) = True, "", dtFacturaOriginal.Rows(0)("CodigoPostal"))
                        OperationInfo.NumeroOrden = ""
                        OperationInfo.Serie = SerieInfo
                        OperationInfo.TipoComprobante = TipoComprobanteInfo
                        OperationInfo.BookId = SerieInfo.BookId
                        OperationInfo.BookName = BookBAL.GetBook(SerieInfo.BookId).HeaderTableName
                        OperationInfo.FolioSerie = FolioSerieNC
                        OperationInfo.ExtraNumerico9 = 0
                        OperationInfo.Observaciones1 = Observaciones
                        OperationInfo.CfdBookId = 0
                        OperationInfo.CfdId = 0
                        OperationInfo.FolioNumber = 0
                        OperationInfo.IsGenerated = False
                        OperationInfo.Id = 0
                        OperationInfo.NumeroControl = ""
                        ' A null email on the original invoice falls back to the configured
                        ' CorreoFG address.
                        OperationInfo.Receptor.Email = IIf(IsDBNull(dtFacturaOriginal.Rows(0)("email")) = True, RenvovikOnQConfigInfo.CorreoFG, dtFacturaOriginal.Rows(0)("email"))
                        ' The new document is related to the original invoice's UUID with relation
                        ' type code 01.
                        OperationInfo.UUIDCFDIRelacionado = dtFacturaOriginal.Rows(0)("UUID")
                        OperationInfo.TipoRelacionCFDIRelacionado = "01"
                        ' The carta porte flag, dates, ids and trip subtype come from the original
                        ' invoice row; CartaPorteID also keys the lookup below.
                        OperationInfo.CartaPorte.EsMaterialPeligroso = dtFacturaOriginal.Rows(0)("es_material_peligroso")
                        OperationInfo.CartaPorte.Origen.Fecha = dtFacturaOriginal.Rows(0)("fecha_salida")
                        OperationInfo.CartaPorte.Destino.FechaLlegada = dtFacturaOriginal.Rows(0)("fecha_llegada")
                        OperationInfo.CartaPorte.CartaPorteBookID = dtFacturaOriginal.Rows(0)("CartaPorteBookID")
                        OperationInfo.CartaPorte.CartaPorteID = dtFacturaOriginal.Rows(0)("CartaPorteID")
                        OperationInfo.CartaPorte.SubTipoViajeOrigen = dtFacturaOriginal.Rows(0)("sub_tipo_viaje")

                        ' Reads the original carta porte and joins its client RFC to e_comercial.
                        ' It returns the client's RFC, its commercial name as the origin name, its
                        ' municipality as the origin locality, the trip subtype and an empty
                        ' nombre_oficial.
                        Dim psql1 As String = String.Format("Select c.rfc,c.nombrecomercial as RfcOrigen,c.municipio as DomicilioFiscalOrigen, cp.sub_tipo_viaje, '' nombre_oficial  from ep_CartaPorte cp  join e_comercial c on (cp.rfccliente = c.rfc)      where num_doc = {0}", _
                                              dtFacturaOriginal.Rows(0)("CartaPorteID"))

                        Dim dtCartaPorteOriginal As DataTable
                        dtCartaPorteOriginal = SqlHelper.ExecuteDatatable(psql1, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

                        ' Only the first matching carta porte row is used.
                        OperationInfo.CartaPorte.Rfc = dtCartaPorteOriginal.Rows(0)("Rfc")
                        OperationInfo.CartaPorte.Origen.Nombre = dtCartaPorteOriginal.Rows(0)("RfcOrigen")
                        OperationInfo.CartaPorte.Origen.Localidad = dtCartaPorteOriginal.Rows(0)("DomicilioFiscalOrigen")
                        ' ExtraVarchar4 is first restored from ExtraVarchar4Origen and, for
                        ' CON_REMOLQUE or SENCILLO trips, is then replaced by the carta porte RFC
                        ' just read.
                        OperationInfo.ExtraVarchar4 = OperationInfo.ExtraVarchar4Origen
                        OperationInfo.CartaPorte.Cliente.NombreOficial = dtCartaPorteOriginal.Rows(0)("nombre_oficial")

                        ' For these two subtypes ExtraVarchar3 takes the receiver's fiscal
                        ' address; any other subtype gets a fixed literal address string.
                        If OperationInfo.CartaPorte.SubTipoViajeOrigen = EntityObjects.CLS_CartaPorteInfo.eSubTipoViaje.CON_REMOLQUE Or
                            OperationInfo.CartaPorte.SubTipoViajeOrigen = EntityObjects.CLS_CartaPorteInfo.eSubTipoViaje.SENCILLO Then

                            OperationInfo.ExtraVarchar4 = OperationInfo.CartaPorte.Rfc
                            OperationInfo.CartaPorte.ExtraVarchar3 = OperationInfo.Receptor.DomicilioFiscalReceptor

                        Else

                            OperationInfo.CartaPorte.ExtraVarchar3 = "00000 Ciudad Ejemplo, Estado Ejemplo, MEXICO"
                        End If

                        ' ExtraVarchar18 takes the value held in ExtraVarchar18PeridoAnterior.
                        OperationInfo.ExtraVarchar18 = OperationInfo.ExtraVarchar18PeridoAnterior

                        'Generamos la entidad para enviar
                        Dim Id As Integer = OperationBAL.Save(SerieInfo, OperationInfo)
                        OperationInfo.Id = Id
                        OperationInfo.InvoiceDate = Now
                        Dim ComprobanteResult As New CLS_ComprobanteInfo
                        ' CreateCfdWithLorvavexLibrary2 builds the comprobante from the saved
                        ' operation, and PrintAndSendByMail then receives the caller's Print flag.
                        ComprobanteResult = OperationBAL.CreateCfdWithLorvavexLibrary2(OperationInfo)
                        Dim Result As Integer
                        Dim ComprobanteBal As New CLS_ComprobanteBAL
                        Result = ComprobanteBal.PrintAndSendByMail(ComprobanteResult, Print, True)
                    End If

                End If

            Catch ex As Exception
                Throw New Exception(String.Format("GeneraNotadeCredito: {0} {1}", ex.Message, ex.StackTrace))
            End Try
        End Sub

    End Class

End Namespace
