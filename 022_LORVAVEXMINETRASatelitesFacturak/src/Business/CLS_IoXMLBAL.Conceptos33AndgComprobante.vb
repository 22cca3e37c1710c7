' Turns invoice XML into CLS_gComprobanteInfo headers and CLS_gComprobanteDetalleInfo line items.
' GetConceptos3_3 walks a DataSet already loaded from XML. It follows the parent _Id columns that
' DataSet.ReadXml infers from element nesting to attach tax rows to each concept. The two
' CreategComprobanteObject functions read a file and run the addenda and complementos removal on
' its text. They load that text into a DataSet for concept rows, and load the file again into a
' typed comprobante object for header fields. Both fill the caller's object in place, creating one
' when Nothing is passed, and return it.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business

    Partial Public Class CLS_IoXMLBAL

#Region "Seccion de funciones de generacion de Addendas"

#End Region

#Region "Funciones generales de Lectura y Escritura de facturas"

        ''' <summary>
        ''' Builds one detail object per row of the Concepto table. It returns Nothing when the
        ''' DataSet has no Concepto table and an empty list when that table has no rows. Each
        ''' optional column is copied only when the table has it, so a missing attribute leaves the
        ''' property at its default.
        ''' </summary>
        Public Shared Function GetConceptos3_3(ByVal ds As DataSet) As List(Of CLS_gComprobanteDetalleInfo)
            Try
                Dim prueba_Conceptos As New List(Of CLS_gComprobanteDetalleInfo)
                Dim ConceptoId As String = String.Empty
                Dim TrasladosId As String = String.Empty
                Dim RetencionesId As String = String.Empty

                If ds.Tables.Contains("Concepto") Then

                    For Each c As DataRow In ds.Tables("Concepto").Rows
                        Dim objDetalle As New CLS_gComprobanteDetalleInfo

                        ' Columns.Contains already returns a Boolean, and turning it into "True"
                        ' or "False" text and back through CBool gives the same value. Numeric
                        ' columns go through CDbl on their text, so an empty cantidad, importe or
                        ' valorUnitario throws and ends in the Catch below.
                        If CBool(ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then objDetalle.NoIdentificacion = c.Item("noIdentificacion").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("cantidad").ToString) Then objDetalle.Cantidad = CDbl(c.Item("cantidad").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("descripcion").ToString) Then objDetalle.Descripcion = c.Item("descripcion").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("importe").ToString) Then objDetalle.Importe = CDbl(c.Item("importe").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("unidad").ToString) Then objDetalle.Unidad = c.Item("unidad").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then objDetalle.valorUnitario = CDbl(c.Item("valorUnitario").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("ClaveProdServ").ToString) Then objDetalle.ClaveProdServ = c.Item("ClaveProdServ").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("ClaveUnidad").ToString) Then objDetalle.ClaveUnidad = c.Item("ClaveUnidad").ToString
                        ' An empty Descuento becomes 0, and any other text is converted to
                        ' Decimal. IIf evaluates both branches, which does no harm here because
                        ' both are plain values.
                        If CBool(ds.Tables("Concepto").Columns.Contains("Descuento").ToString) Then objDetalle.DescuentoC = CType(IIf(c.Item("Descuento").ToString = "", 0, c.Item("Descuento").ToString), Decimal)

                        ' The tax lookup needs Impuestos to have rows and needs the Concepto_Id
                        ' link column on both tables. If any piece is missing, the concept is
                        ' still added, with no tax fields set.
                        If ds.Tables.Contains("Impuestos") AndAlso
                            ds.Tables("Impuestos").Rows.Count > 0 Then

                            If ds.Tables("Concepto").Columns.Contains("Concepto_Id") AndAlso
                            ds.Tables("Impuestos").Columns.Contains("Concepto_Id") Then
                                ' ReadXml gives each nested table a <Parent>_Id column, so this
                                ' filter keeps only the Impuestos rows nested under the current
                                ' concept.
                                Dim rowsImpuestos = ds.Tables("Impuestos").Select(String.Format("Concepto_Id = '{0}'", c.Item("Concepto_Id")))
                                If rowsImpuestos IsNot Nothing AndAlso rowsImpuestos.Count > 0 Then

                                    If ds.Tables.Contains("Traslados") AndAlso
                                        ds.Tables("Traslados").Rows.Count > 0 Then
                                        ' The chain Impuestos → Traslados → Traslado is followed
                                        ' through Impuestos_Id and then Traslados_Id, the keys
                                        ' generated for each nesting level.
                                        For Each impuestoRow In rowsImpuestos
                                            Dim rowsTraslados = ds.Tables("Traslados").Select(String.Format("Impuestos_Id = '{0}'", impuestoRow("Impuestos_Id")))
                                            If rowsTraslados IsNot Nothing AndAlso rowsTraslados.Count > 0 Then
                                                If ds.Tables.Contains("Traslado") AndAlso
                                                        ds.Tables("Traslado").Rows.Count > 0 Then
                                                    For Each TrasladosRow In rowsTraslados
                                                        Dim rowsTraslado = ds.Tables("Traslado").Select(String.Format("Traslados_Id = '{0}'", TrasladosRow("Traslados_Id")))
                                                        If rowsTraslado IsNot Nothing AndAlso rowsTraslado.Count > 0 Then
                                                            ' Every matching Traslado row overwrites the same
                                                            ' Tras_ fields, so the generic fields keep the last
                                                            ' row's values. Example: a row with Impuesto "002"
                                                            ' and Importe 16 followed by one with "003" and
                                                            ' Importe 8 leaves Tras_Impuesto "003" and
                                                            ' Tras_Importe 8. Through the Select Case below,
                                                            ' Tras_Iva stays 16 and Tras_IEPS stays 8.
                                                            For Each trasRow In rowsTraslado
                                                                ' An empty Base becomes 0 before the Decimal
                                                                ' conversion.
                                                                If ds.Tables("Traslado").Columns.Contains("Base") Then objDetalle.Tras_Base = CDec(If(trasRow.Item("Base").ToString = "", 0, trasRow.Item("Base").ToString))
                                                                If CBool(ds.Tables("Traslado").Columns.Contains("Impuesto").ToString()) Then objDetalle.Tras_Impuesto = trasRow("Impuesto").ToString
                                                                If CBool(ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString()) Then objDetalle.Tras_TipoFactor = trasRow("TipoFactor").ToString
                                                                If CBool(ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString()) Then objDetalle.Tras_TasaoCuota = CType(If(trasRow.Item("TasaOCuota").ToString = "", 0, trasRow.Item("TasaOCuota").ToString), Decimal)
                                                                If CBool(ds.Tables("Traslado").Columns.Contains("Importe").ToString()) Then
                                                                    objDetalle.Tras_Importe = CType(If(trasRow.Item("Importe").ToString = "", 0, trasRow.Item("Importe").ToString), Decimal)
                                                                    ' The per-tax split runs only inside the Importe
                                                                    ' branch and only when Impuesto is not DBNull. Code
                                                                    ' "002" or name "IVA" fills Tras_Iva, and "003" or
                                                                    ' "IEPS" fills Tras_IEPS; any other value sets
                                                                    ' neither.
                                                                    If Not trasRow("Impuesto") Is DBNull.Value Then
                                                                        Select Case trasRow("Impuesto")
                                                                            Case "002", "IVA"
                                                                                ' CDec reads the raw cell here, so DBNull gives 0,
                                                                                ' but an empty string throws and ends in the Catch.
                                                                                objDetalle.Tras_Iva = CDec(If(trasRow("Importe") IsNot DBNull.Value, trasRow("Importe"), 0))
                                                                            Case "003", "IEPS"
                                                                                objDetalle.Tras_IEPS = CDec(If(trasRow("Importe") IsNot DBNull.Value, trasRow("Importe"), 0))
                                                                        End Select
                                                                    End If
                                                                End If
                                                            Next

                                                        End If
                                                    Next

                                                End If
                                            End If
                                        Next
                                    End If

                                    ' Retentions follow the same chain through Retenciones and
                                    ' Retencion, keyed by Impuestos_Id and then Retenciones_Id.
                                    ' There is no split per tax as there is for transfers.
                                    If ds.Tables.Contains("Retenciones") AndAlso
                                        ds.Tables("Retenciones").Rows.Count > 0 Then
                                        For Each impuestoRow In rowsImpuestos
                                            Dim rowsRetenciones = ds.Tables("Retenciones").Select(String.Format("Impuestos_Id = '{0}'", impuestoRow("Impuestos_Id")))
                                            If rowsRetenciones IsNot Nothing AndAlso rowsRetenciones.Count > 0 Then
                                                If ds.Tables.Contains("Retencion") AndAlso
                                                        ds.Tables("Retencion").Rows.Count > 0 Then
                                                    For Each RetencionesRow In rowsRetenciones
                                                        Dim rowsRetencion = ds.Tables("Retencion").Select(String.Format("Retenciones_Id = '{0}'", RetencionesRow("Retenciones_Id")))
                                                        If rowsRetencion IsNot Nothing AndAlso rowsRetencion.Count > 0 Then
                                                            ' As with transfers, each matching Retencion row
                                                            ' overwrites the Ret_ fields, so with several
                                                            ' retentions the last row decides them all. Empty
                                                            ' Base, rate or Importe text becomes 0.
                                                            For Each retRow In rowsRetencion
                                                                If CBool(ds.Tables("Retencion").Columns.Contains("Base").ToString()) Then objDetalle.Ret_Base = CType(If(retRow.Item("Base").ToString = "", 0, retRow.Item("Base").ToString), Decimal)
                                                                If CBool(ds.Tables("Retencion").Columns.Contains("Impuesto").ToString()) Then objDetalle.Ret_Impuesto = retRow("Impuesto").ToString
                                                                If CBool(ds.Tables("Retencion").Columns.Contains("TipoFactor").ToString()) Then objDetalle.Ret_TipoFactor = retRow("TipoFactor").ToString
                                                                If CBool(ds.Tables("Retencion").Columns.Contains("TasaoCuota").ToString()) Then objDetalle.Ret_TasaoCuota = CType(If(retRow.Item("TasaoCuota").ToString = "", 0, retRow.Item("TasaoCuota").ToString), Decimal)
                                                                If CBool(ds.Tables("Retencion").Columns.Contains("Importe").ToString()) Then objDetalle.Ret_Importe = CType(If(retRow.Item("Importe").ToString = "", 0, retRow.Item("Importe").ToString), Decimal)
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If

                                End If
                            End If
                        End If

                        ' Every concept is added even when no tax rows matched, so the list holds
                        ' exactly one entry per Concepto row, in table order.
                        prueba_Conceptos.Add(objDetalle)
                    Next
                    Return prueba_Conceptos

                End If

                ' Reached only when the DataSet has no Concepto table.
                Return Nothing
            Catch ex As Exception
                ' Any failure, even one bad number in one row, discards the whole list. It
                ' surfaces as a plain Exception whose message starts with "GetConceptos3_3:"
                ' followed by the original message.
                Throw New Exception(String.Format("GetConceptos3_3:{0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Fills a header and its line items from the file at FullFileName, reading the typed data
        ''' through EntityObjects.cfdv3_2 and the stamp fields from the TimbreFiscalDigital table.
        ''' Id is stored as IdgMaestra.
        ''' </summary>
        Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo,
                                                         ByVal FullFileName As String, ByVal Id As Integer) As Entity.CLS_gComprobanteInfo
            Try
                Dim comp As New CLS_ComprobanteInfo
                ' The sequences "Ã¼" and "Ãœ" in the file text are replaced by ü and Ü before any
                ' parsing. Only this text feeds the DataSet; the typed object below reads the file
                ' again without the replacement.
                comp.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

                Dim comprobanteAddendaBAL As New BusinessLayer.CLS_AddendaBAL
                ' The addenda and complementos removal calls run on comp before its CFDXML text is
                ' wrapped in the reader, so whatever they change is what the DataSet sees.
                comprobanteAddendaBAL.RemoveAddendaNode(comp)

                Dim ioXMLBAL As New CLS_IoXMLBAL
                ioXMLBAL.RemoveComplementosNode(comp)

                Dim xrReader As New StringReader(comp.CFDXML)

                ' When the caller passes Nothing, a new instance is filled. Otherwise the caller's
                ' object is changed in place and returned, so fields this method does not set keep
                ' their earlier values.
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New Entity.CLS_gComprobanteInfo
                End If

                Dim ds As New DataSet()

                ' ReadXml infers one table per element name. The code below needs a
                ' TimbreFiscalDigital table with at least one row and a Concepto table; without
                ' them the lookups throw.
                ds.ReadXml(xrReader)

                ' Header values come from this typed object loaded straight from the file, not
                ' from the DataSet.
                Dim CF = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FullFileName)
                Dim ocgrid As New List(Of CLS_gComprobanteDetalleInfo)
                ' A missing serie becomes an empty string, so Serie is never set to Nothing.
                If CF.serie Is Nothing Then
                    CF.serie = String.Empty
                End If
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New CLS_gComprobanteInfo
                End If

                With gComprobanteInfo
                    .CondicionesDePago = CF.condicionesDePago
                    .Descuento = CF.descuento
                    .EmisorCalle = CF.Emisor.DomicilioFiscal.calle
                    .EmisorCodigoPostal = CF.Emisor.DomicilioFiscal.codigoPostal
                    .EmisorColonia = CF.Emisor.DomicilioFiscal.colonia
                    .EmisorEstado = CF.Emisor.DomicilioFiscal.estado
                    .EmisorMunicipio = CF.Emisor.DomicilioFiscal.municipio
                    .EmisorNoExterior = CF.Emisor.DomicilioFiscal.noExterior
                    .EmisorPais = CF.Emisor.DomicilioFiscal.pais
                    .EmisorRazonSocial = CF.Emisor.nombre
                    .EmisorRFC = CF.Emisor.rfc
                    .InvoiceDate = CF.fecha
                    ' Stamp fields all come from row 0 of TimbreFiscalDigital. FechaTimbrado goes
                    ' through CDate on the text, so it follows VB date conversion under the
                    ' current culture.
                    .FechaTimbrado = CDate(ds.Tables("TimbreFiscalDigital").Rows(0).Item("FechaTimbrado").ToString)
                    .Folio = CF.folio
                    .FormaDePago = CF.formaDePago
                    .IdgMaestra = Id
                    ' Iva takes only the first transfer's importe: with transfers of 160 and then
                    ' 30 it becomes 160, and with no transfers it keeps its previous value.
                    If CF.Impuestos.Traslados.Count > 0 Then
                        .Iva = CF.Impuestos.Traslados(0).importe
                    End If
                    .NoCertificadoSAT = ds.Tables("TimbreFiscalDigital").Rows(0).Item("noCertificadoSAT").ToString
                    .ReceptorCalle = CF.Receptor.Domicilio.calle
                    .ReceptorCodigoPostal = CF.Receptor.Domicilio.codigoPostal
                    .ReceptorColonia = CF.Receptor.Domicilio.colonia
                    .ReceptorEstado = CF.Receptor.Domicilio.estado
                    .ReceptorMunicipio = CF.Receptor.Domicilio.municipio
                    .ReceptorNoExterior = CF.Receptor.Domicilio.noExterior
                    .ReceptorPais = CF.Receptor.Domicilio.pais
                    .ReceptorRazonSocial = CF.Receptor.nombre
                    .ReceptorRFC = CF.Receptor.rfc
                    .SelloCFD = ds.Tables("TimbreFiscalDigital").Rows(0).Item("SelloCFD").ToString
                    .SelloSAT = ds.Tables("TimbreFiscalDigital").Rows(0).Item("SelloSAT").ToString
                    .Serie = CF.serie
                    .Subtotal = CF.subTotal
                    .Total = CF.total
                    .UUID = ds.Tables("TimbreFiscalDigital").Rows(0).Item("UUID").ToString

                    ' Unlike GetConceptos3_3, each line item copies only six basic columns, and
                    ' ClaveProdServ, ClaveUnidad and Descuento are not read. Every Tras_ and Ret_
                    ' field is set to zero or empty, so no per-concept tax data comes from this
                    ' path.
                    For Each c As DataRow In ds.Tables("Concepto").Rows
                        Dim objDetalle As New CLS_gComprobanteDetalleInfo
                        If CBool(ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then objDetalle.NoIdentificacion = c.Item("noIdentificacion").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("cantidad").ToString) Then objDetalle.Cantidad = CDbl(c.Item("cantidad").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("descripcion").ToString) Then objDetalle.Descripcion = c.Item("descripcion").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("importe").ToString) Then objDetalle.Importe = CDbl(c.Item("importe").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("unidad").ToString) Then objDetalle.Unidad = c.Item("unidad").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then objDetalle.valorUnitario = CDbl(c.Item("valorUnitario").ToString)
                        objDetalle.Tras_Base = 0
                        objDetalle.Tras_Impuesto = ""
                        objDetalle.Tras_TipoFactor = ""
                        objDetalle.Tras_TasaoCuota = 0
                        objDetalle.Tras_Importe = 0
                        objDetalle.Ret_Base = 0
                        objDetalle.Ret_Impuesto = ""
                        objDetalle.Ret_TipoFactor = ""
                        objDetalle.Ret_TasaoCuota = 0
                        objDetalle.Ret_Importe = 0
                        ocgrid.Add(objDetalle)
                    Next
                    ' Detalle is replaced by the new list on every call rather than appended to.
                    .Detalle = ocgrid
                End With
                Return gComprobanteInfo
            Catch ex As Exception
                ' Any failure, including a missing table or a bad number, propagates to the caller
                ' with its original type and message.
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Follows the same flow as CreategComprobanteObject for files loaded through
        ''' EntityObjects.cfdv2_2, but performs no character replacement and reads no stamp table.
        ''' NoCertificadoSAT, SelloCFD, SelloSAT and UUID are left as they were on the passed
        ''' object.
        ''' </summary>
        Public Shared Function CreategComprobanteObject2_2(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo,
                                                             ByVal FullFileName As String, ByVal Id As Integer) As Entity.CLS_gComprobanteInfo
            Try
                Dim comp As New CLS_ComprobanteInfo
                ' The raw file text is used here, unlike the cfdv3_2 path, which replaces the "Ã¼"
                ' and "Ãœ" sequences first.
                comp.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing)

                Dim comprobanteAddendaBAL As New BusinessLayer.CLS_AddendaBAL
                comprobanteAddendaBAL.RemoveAddendaNode(comp)

                Dim ioXMLBAL As New CLS_IoXMLBAL
                ioXMLBAL.RemoveComplementosNode(comp)

                Dim xrReader As New StringReader(comp.CFDXML)

                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New Entity.CLS_gComprobanteInfo
                End If

                Dim ds As New DataSet()

                ' Here the DataSet supplies only the Concepto rows; every header value comes from
                ' the typed object.
                ds.ReadXml(xrReader)

                Dim CF = EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FullFileName)
                Dim ocgrid As New List(Of CLS_gComprobanteDetalleInfo)
                If CF.serie Is Nothing Then
                    CF.serie = String.Empty
                End If
                If gComprobanteInfo Is Nothing Then
                    gComprobanteInfo = New CLS_gComprobanteInfo
                End If

                With gComprobanteInfo
                    .CondicionesDePago = CF.condicionesDePago
                    .Descuento = CF.descuento
                    .EmisorCalle = CF.Emisor.DomicilioFiscal.calle
                    .EmisorCodigoPostal = CF.Emisor.DomicilioFiscal.codigoPostal
                    .EmisorColonia = CF.Emisor.DomicilioFiscal.colonia
                    .EmisorEstado = CF.Emisor.DomicilioFiscal.estado
                    .EmisorMunicipio = CF.Emisor.DomicilioFiscal.municipio
                    .EmisorNoExterior = CF.Emisor.DomicilioFiscal.noExterior
                    .EmisorPais = CF.Emisor.DomicilioFiscal.pais
                    .EmisorRazonSocial = CF.Emisor.nombre
                    .EmisorRFC = CF.Emisor.rfc
                    .InvoiceDate = CF.fecha
                    ' With no TimbreFiscalDigital table read, the stamp date is copied from the
                    ' invoice date.
                    .FechaTimbrado = .InvoiceDate
                    .Folio = CF.folio
                    .FormaDePago = CF.formaDePago
                    .IdgMaestra = Id
                    ' The same first-transfer rule as in CreategComprobanteObject applies: only
                    ' Traslados(0) is used, and Iva is untouched when there are none.
                    If CF.Impuestos.Traslados.Count > 0 Then
                        .Iva = CF.Impuestos.Traslados(0).importe
                    End If
                    .ReceptorCalle = CF.Receptor.Domicilio.calle
                    .ReceptorCodigoPostal = CF.Receptor.Domicilio.codigoPostal
                    .ReceptorColonia = CF.Receptor.Domicilio.colonia
                    .ReceptorEstado = CF.Receptor.Domicilio.estado
                    .ReceptorMunicipio = CF.Receptor.Domicilio.municipio
                    .ReceptorNoExterior = CF.Receptor.Domicilio.noExterior
                    .ReceptorPais = CF.Receptor.Domicilio.pais
                    .ReceptorRazonSocial = CF.Receptor.nombre
                    .ReceptorRFC = CF.Receptor.rfc
                    .Serie = CF.serie
                    .Subtotal = CF.subTotal
                    .Total = CF.total

                    ' Line items are built the same way as in CreategComprobanteObject: six basic
                    ' columns, with all tax fields reset. A missing Concepto table throws here.
                    For Each c As DataRow In ds.Tables("Concepto").Rows
                        Dim objDetalle As New CLS_gComprobanteDetalleInfo
                        If CBool(ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then objDetalle.NoIdentificacion = c.Item("noIdentificacion").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("cantidad").ToString) Then objDetalle.Cantidad = CDbl(c.Item("cantidad").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("descripcion").ToString) Then objDetalle.Descripcion = c.Item("descripcion").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("importe").ToString) Then objDetalle.Importe = CDbl(c.Item("importe").ToString)
                        If CBool(ds.Tables("Concepto").Columns.Contains("unidad").ToString) Then objDetalle.Unidad = c.Item("unidad").ToString
                        If CBool(ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then objDetalle.valorUnitario = CDbl(c.Item("valorUnitario").ToString)
                        objDetalle.Tras_Base = 0
                        objDetalle.Tras_Impuesto = ""
                        objDetalle.Tras_TipoFactor = ""
                        objDetalle.Tras_TasaoCuota = 0
                        objDetalle.Tras_Importe = 0
                        objDetalle.Ret_Base = 0
                        objDetalle.Ret_Impuesto = ""
                        objDetalle.Ret_TipoFactor = ""
                        objDetalle.Ret_TasaoCuota = 0
                        objDetalle.Ret_Importe = 0
                        ocgrid.Add(objDetalle)
                    Next
                    ' As above, Detalle is replaced by the freshly built list, so earlier line
                    ' items on a reused object are dropped.
                    .Detalle = ocgrid
                End With
                Return gComprobanteInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class

End Namespace
