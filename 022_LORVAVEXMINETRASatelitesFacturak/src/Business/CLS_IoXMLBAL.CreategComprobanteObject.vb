' Builds a CLS_gComprobanteInfo invoice record and its detail lines from one of three sources: a
' parsed cfdv3_2 or cfdv3_3 Comprobante together with the XML file it came from, an XML string, or
' a gMaestra record. The file-based builders read the file text, pass it through RemoveAddendaNode
' and RemoveComplementosNode, then load it into a DataSet. Header fields are taken from the typed
' Comprobante, while the TimbreFiscalDigital values and the concept lines are looked up in the
' DataSet tables. The string overload writes the XML to a temporary file, hands the path and Id to
' another overload, and deletes the file afterwards. The builders that take a target object create
' a new one when it is Nothing; otherwise they fill in the caller's object and return it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
Partial Public Class CLS_IoXMLBAL

#Region "Screen Logic"
#Region "gComprobante"

#Region " Create gComprobanteObject "

    ''' <summary>
    ''' Metodo que lee la estructura de un comprobante en xml para formar un objeto tipo gComprobanteInfo
    ''' </summary>
    ''' <param name="gComprobanteInfo">Objeto gComprobanteInfo</param>
    ''' <param name="Comprobante">Estructura que lee un comprobante de XML</param>
    ''' <param name="FullFileName">Nombre del archivo con ruta completa</param>
    ''' <returns>Objeto tipo gComprobanteInfo</returns>
    Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, _
                                                    ByVal Comprobante As EntityObjects.cfdv3_2.Comprobante, _
                                                    ByVal FullFileName As String) As Entity.CLS_gComprobanteInfo
        ' The file is read again as text rather than taken from Comprobante, because the stamp
        ' values and concept rows below are looked up in the DataSet built from that text;
        ' Comprobante and FullFileName must therefore describe the same document.
        Try
            Dim oComprobanteInfo As New CLS_ComprobanteInfo
            oComprobanteInfo.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing)

            ' Both node removals receive oComprobanteInfo and run before the StringReader is
            ' created, so the DataSet is read from CFDXML as they leave it.
            Dim oAddendaBAL As New BusinessLayer.CLS_AddendaBAL
            oAddendaBAL.RemoveAddendaNode(oComprobanteInfo)

            Dim oIoXMLBAL As New CLS_IoXMLBAL
            oIoXMLBAL.RemoveComplementosNode(oComprobanteInfo)

            Dim stringWriter As New IO.StringReader(oComprobanteInfo.CFDXML)

            ' A Nothing target is replaced by a new object; otherwise the caller's object is
            ' updated in place and the same instance is returned, so any field not set below keeps
            ' its earlier value.
            If Not gComprobanteInfo Is Nothing Then

            Else
                gComprobanteInfo = New Entity.CLS_gComprobanteInfo
            End If


            Dim _ds As New DataSet

            ' ReadXml infers the schema. Each element with attributes or children becomes a table
            ' named by its local name without the prefix, so tfd:TimbreFiscalDigital is read as
            ' table TimbreFiscalDigital and each cfdi:Concepto becomes a row of table Concepto.
            _ds.ReadXml(stringWriter)


            Comprobante.serie = CType(IIf(Not oComprobanteInfo Is Nothing, Comprobante.serie, String.Empty), String)

            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New Entity.CLS_gComprobanteInfo

            With gComprobanteInfo

                .CondicionesDePago = Comprobante.condicionesDePago
                .Descuento = CDbl(Comprobante.descuento)
                .EmisorCalle = Comprobante.Emisor.DomicilioFiscal.calle
                .EmisorCodigoPostal = Comprobante.Emisor.DomicilioFiscal.codigoPostal
                .EmisorColonia = Comprobante.Emisor.DomicilioFiscal.colonia
                .EmisorEstado = Comprobante.Emisor.DomicilioFiscal.estado
                .EmisorMunicipio = Comprobante.Emisor.DomicilioFiscal.municipio
                .EmisorNoExterior = Comprobante.Emisor.DomicilioFiscal.noExterior
                .EmisorPais = Comprobante.Emisor.DomicilioFiscal.pais
                .EmisorRazonSocial = Comprobante.Emisor.nombre
                .EmisorRFC = Comprobante.Emisor.rfc
                .InvoiceDate = Comprobante.fecha
                ' The stamp fields all come from the first row of the TimbreFiscalDigital table.
                ' When that table is absent or empty, the lookup throws and the exception leaves
                ' the method through the Catch below.
                .FechaTimbrado = CDate(_ds.Tables("TimbreFiscalDigital").Rows.Item(0)("FechaTimbrado").ToString)
                .Folio = Comprobante.folio
                .FormaDePago = Comprobante.formaDePago
                .IdgMaestra = 0      'Se refiere a id de la tabla gMaestra
                ' Only the first traslado's importe is taken as Iva; with no traslados, Iva is not
                ' assigned and keeps whatever the target held.
                If Comprobante.Impuestos.Traslados.Count > 0 Then .Iva = CDbl(Comprobante.Impuestos.Traslados(0).importe)
                .NoCertificadoSAT = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("noCertificadoSAT").ToString
                .ReceptorCalle = Comprobante.Receptor.Domicilio.calle
                .ReceptorCodigoPostal = Comprobante.Receptor.Domicilio.codigoPostal
                .ReceptorColonia = Comprobante.Receptor.Domicilio.colonia
                .ReceptorEstado = Comprobante.Receptor.Domicilio.estado
                .ReceptorMunicipio = Comprobante.Receptor.Domicilio.municipio
                .ReceptorNoExterior = Comprobante.Receptor.Domicilio.noExterior
                .ReceptorPais = Comprobante.Receptor.Domicilio.pais
                .ReceptorRazonSocial = Comprobante.Receptor.nombre
                .ReceptorRFC = Comprobante.Receptor.rfc
                .SelloCFD = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("SelloCFD").ToString
                .SelloSAT = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("SelloSAT").ToString
                .Serie = Comprobante.serie
                .Subtotal = CDbl(Comprobante.subTotal)
                .Total = CDbl(Comprobante.total)
                .UUID = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("UUID").ToString

                Dim detalles As New List(Of CLS_gComprobanteDetalleInfo)

                ' Each Concepto row becomes one detail line, in document order. A field is copied
                ' only when the table has that column, since the inferred schema has columns only
                ' for attributes that appear in the file. For example, a row with cantidad 2 and
                ' valorUnitario 50.5 gives Cantidad 2.0 and valorUnitario 50.5.
                For Each row As DataRow In _ds.Tables("Concepto").Rows

                    Dim detalle As New CLS_gComprobanteDetalleInfo

                    If _ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString Then detalle.NoIdentificacion = row("noIdentificacion").ToString
                    If _ds.Tables("Concepto").Columns.Contains("cantidad").ToString Then detalle.Cantidad = CDbl(row("cantidad").ToString)
                    If _ds.Tables("Concepto").Columns.Contains("descripcion").ToString Then detalle.Descripcion = row("descripcion").ToString
                    If _ds.Tables("Concepto").Columns.Contains("importe").ToString Then detalle.Importe = CDbl(row("importe").ToString)
                    If _ds.Tables("Concepto").Columns.Contains("unidad").ToString Then detalle.Unidad = row("unidad").ToString
                    If _ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString Then detalle.valorUnitario = CDbl(row("valorUnitario").ToString)

                    detalles.Add(detalle)

                Next
                ' The new list replaces any Detalle the target already had.
                .Detalle = detalles
            End With

            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Follows the same flow as the cfdv3_2 builder, but for a cfdv3_3 Comprobante. It sets no
    ''' address fields and adds Confirmacion, the related-CFDI fields and the Receptor fiscal
    ''' fields. It also reads each concept's transferred and withheld taxes from the DataSet tables.
    ''' </summary>
    Public Shared Function CreategComprobanteObject3_3(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, _
                                                            ByVal Comprobante As EntityObjects.cfdv3_3.Comprobante, _
                                                            ByVal FullFileName As String) As Entity.CLS_gComprobanteInfo
        Try
            Dim oComprobanteInfo As New CLS_ComprobanteInfo
            ' Each occurrence of the two listed two-character sequences is replaced by ü or Ü
            ' before the text is stored in CFDXML, so the node removals and the DataSet both work
            ' on the replaced text.
            oComprobanteInfo.CFDXML = BusinessLayer.Interfaces.CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing) _
            .Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            Dim oAddendaBAL As New BusinessLayer.CLS_AddendaBAL
            oAddendaBAL.RemoveAddendaNode(oComprobanteInfo)

            Dim oIoXMLBAL As New CLS_IoXMLBAL
            oIoXMLBAL.RemoveComplementosNode(oComprobanteInfo)

            Dim stringWriter As New IO.StringReader(oComprobanteInfo.CFDXML)

            If Not gComprobanteInfo Is Nothing Then

            Else
                gComprobanteInfo = New Entity.CLS_gComprobanteInfo
            End If


            Dim _ds As New DataSet
            ' If the first ReadXml throws, the text is read again into a fresh DataSet from a new
            ' StringReader, since the first reader has already been advanced. Before that second
            ' read, cont is set to 0 and Tables_CollectionChanging is attached to
            ' CollectionChanging, so the handler is called as each table is about to be added. An
            ' exception from the second read reaches the outer Catch.
            Try
                _ds = New DataSet
                _ds.ReadXml(stringWriter)
            Catch ex As Exception
                cont = 0
                stringWriter = New IO.StringReader(oComprobanteInfo.CFDXML)
                _ds = New DataSet
                AddHandler _ds.Tables.CollectionChanging, AddressOf Tables_CollectionChanging
                _ds.ReadXml(stringWriter)
            End Try


            Comprobante.Serie = CType(IIf(Not oComprobanteInfo Is Nothing, Comprobante.Serie, String.Empty), String)

            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New Entity.CLS_gComprobanteInfo

            With gComprobanteInfo

                .CondicionesDePago = Comprobante.CondicionesDePago
                .Descuento = CDbl(Comprobante.Descuento)
                .EmisorRazonSocial = Comprobante.Emisor.Nombre
                .EmisorRFC = Comprobante.Emisor.Rfc
                .InvoiceDate = Comprobante.Fecha
                .FechaTimbrado = CDate(_ds.Tables("TimbreFiscalDigital").Rows.Item(0)("FechaTimbrado").ToString)
                .Folio = Comprobante.Folio
                .FormaDePago = Comprobante.FormaPago
                .IdgMaestra = 0      'Se refiere a id de la tabla gMaestra
                ' Each level is checked for Nothing before indexing, so a missing Impuestos or
                ' Traslados node leaves Iva untouched instead of failing.
                If Comprobante.Impuestos IsNot Nothing AndAlso Comprobante.Impuestos.Traslados IsNot Nothing AndAlso Comprobante.Impuestos.Traslados.Count > 0 Then .Iva = CDbl(Comprobante.Impuestos.Traslados(0).Importe)
                .NoCertificadoSAT = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("noCertificadoSAT").ToString

                .Confirmacion = Comprobante.Confirmacion

                ' CfdiRelacionados is Nothing when the invoice relates to no other CFDI; the
                ' related fields are then left as they were.
                If Comprobante.CfdiRelacionados IsNot Nothing Then
                    ' TipoRelacion is set whenever CfdiRelacionados exists, but
                    ' CfdiRelacionadoUUID is set only when at least one CfdiRelacionado is listed.
                    .CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion
                    ' Count is held as Object, so the comparison and the loop bound below are resolved
                    ' at run time.
                    Dim cantidadRelacionados As Object = Comprobante.CfdiRelacionados.CfdiRelacionado.Count
                    If cantidadRelacionados > 0 Then
                        Dim uuidsRelacionados As String = ""
                        ' Example: two related CFDI with UUIDs A and B give "A,B". The comma is
                        ' appended after every UUID except the last, and line feeds inside a UUID
                        ' are removed first.
                        For indice As Integer = 0 To cantidadRelacionados - 1
                            uuidsRelacionados += Comprobante.CfdiRelacionados.CfdiRelacionado(indice).UUID.Replace(vbLf, String.Empty) + IIf(indice < cantidadRelacionados - 1, ",", "")
                        Next
                        .CfdiRelacionadoUUID = uuidsRelacionados
                    End If
                End If

                .ReceptorRazonSocial = Comprobante.Receptor.Nombre
                .ReceptorRFC = Comprobante.Receptor.Rfc
                .ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal
                .ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib
                .ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI

                .SelloCFD = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("SelloCFD").ToString
                .SelloSAT = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("SelloSAT").ToString
                .Serie = Comprobante.Serie
                .Subtotal = CDbl(Comprobante.SubTotal)
                .Total = CDbl(Comprobante.Total)
                .UUID = _ds.Tables("TimbreFiscalDigital").Rows.Item(0)("UUID").ToString
                Dim Concepto_id As String = String.Empty
                Dim Impuestos_id As String = String.Empty
                Dim Traslados_id As String = String.Empty
                ' Without a Concepto table, no detail list is built and Detalle keeps its previous
                ' value.
                If _ds.Tables.Contains("Concepto") Then
                    Dim detalles As New List(Of CLS_gComprobanteDetalleInfo)

                    For Each row As DataRow In _ds.Tables("Concepto").Rows
                        Dim detalle As New CLS_gComprobanteDetalleInfo

                        If _ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString Then detalle.NoIdentificacion = row("noIdentificacion").ToString
                        If _ds.Tables("Concepto").Columns.Contains("cantidad").ToString Then detalle.Cantidad = CDbl(row("cantidad").ToString)
                        If _ds.Tables("Concepto").Columns.Contains("descripcion").ToString Then detalle.Descripcion = row("descripcion").ToString
                        If _ds.Tables("Concepto").Columns.Contains("importe").ToString Then detalle.Importe = CDbl(row("importe").ToString)
                        If _ds.Tables("Concepto").Columns.Contains("unidad").ToString Then detalle.Unidad = row("unidad").ToString
                        If _ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString Then detalle.valorUnitario = CDbl(row("valorUnitario").ToString)
                        If _ds.Tables("Concepto").Columns.Contains("ClaveProdServ").ToString Then detalle.ClaveProdServ = row("ClaveProdServ").ToString
                        If _ds.Tables("Concepto").Columns.Contains("ClaveUnidad").ToString Then detalle.ClaveUnidad = row("ClaveUnidad").ToString
                        ' An empty Descuento attribute is stored as 0 rather than being passed to
                        ' CDec.
                        If _ds.Tables("Concepto").Columns.Contains("Descuento").ToString Then detalle.DescuentoC = CDec(IIf(row("Descuento").ToString = "", 0, row("Descuento").ToString))

                        '<cfdi:Impuestos/>

                        If Not _ds Is Nothing AndAlso _ds.Tables.Contains("Impuestos") AndAlso _ds.Tables("Impuestos").Rows.Count > 0 Then

                            Dim tbl_Impuestos As DataTable = _ds.Tables("Impuestos")

                            If tbl_Impuestos.Columns.Contains("Concepto_Id") Then
                                ' The filter is built from this concept's generated id, for
                                ' example "Concepto_Id=0" for the first concept. Impuestos rows
                                ' nested elsewhere have no matching Concepto_Id and are not
                                ' selected.
                                Dim rows_Impuestos() As DataRow = tbl_Impuestos.Select(String.Format("Concepto_Id={0}", row("Concepto_Id").ToString))

                                If Not rows_Impuestos Is Nothing AndAlso rows_Impuestos.Length > 0 Then

                                    For Each row_Impuestos As DataRow In rows_Impuestos

                                        '<cfdi:Traslados/>
                                        If Not _ds Is Nothing AndAlso _ds.Tables.Contains("Traslados") AndAlso _ds.Tables("Traslados").Rows.Count > 0 Then

                                            Dim tbl_Traslados As DataTable = _ds.Tables("Traslados")
                                            Dim rows_Traslados() As DataRow = tbl_Traslados.Select(String.Format("Impuestos_Id={0}", row_Impuestos("Impuestos_Id").ToString))

                                            If Not rows_Traslados Is Nothing AndAlso rows_Traslados.Length > 0 Then

                                                For Each row_Traslados As DataRow In rows_Traslados

                                                    '<cfdi:Traslado/>
                                                    Dim tbl_Traslado As DataTable = _ds.Tables("Traslado")
                                                    ' Each Traslados row owns its Traslado rows through
                                                    ' Traslados_Id. The Traslado table is fetched
                                                    ' without a Contains check, so it is expected to
                                                    ' exist whenever Traslados rows exist.
                                                    Dim rows_Traslado() As DataRow = tbl_Traslado.Select(String.Format("Traslados_Id={0}", row_Traslados("Traslados_Id").ToString))

                                                    If Not rows_Traslado Is Nothing AndAlso rows_Traslado.Length > 0 Then

                                                        For Each row_Traslado As DataRow In rows_Traslado

                                                            ' When a concept has several Traslado rows, each one
                                                            ' overwrites the Tras_ fields, so the last row wins;
                                                            ' Tras_Iva and Tras_IEPS are kept apart by the
                                                            ' Impuesto code. Example: a 002 row with Importe 16
                                                            ' followed by a 003 row with Importe 8 leaves
                                                            ' Tras_Iva 16, Tras_IEPS 8 and Tras_Importe 8. Empty
                                                            ' Base, TasaOCuota or Importe text is stored as 0.
                                                            If Not IsDBNull(row_Traslado("Base")) Then detalle.Tras_Base = CDec(If(row_Traslado("Base").ToString = "", 0, row_Traslado("Base").ToString))
                                                            If Not IsDBNull(row_Traslado("Impuesto")) Then detalle.Tras_Impuesto = row_Traslado("Impuesto").ToString
                                                            If Not IsDBNull(row_Traslado("TipoFactor")) Then detalle.Tras_TipoFactor = row_Traslado("TipoFactor").ToString
                                                            If _ds.Tables("Traslado").Columns.Contains("TasaoCuota") AndAlso Not IsDBNull(row_Traslado("TasaOCuota")) Then detalle.Tras_TasaoCuota = CDec(If(row_Traslado("TasaOCuota").ToString = "", 0, row_Traslado("TasaOCuota").ToString))
                                                            If _ds.Tables("Traslado").Columns.Contains("Importe") AndAlso Not IsDBNull(row_Traslado("Importe")) Then
                                                                detalle.Tras_Importe = CDec(If(row_Traslado("Importe").ToString = "", 0, row_Traslado("Importe").ToString))
                                                                If Not IsDBNull(row_Traslado("Impuesto")) Then
                                                                    ' Both the code form and the name form are accepted:
                                                                    ' "002" and "IVA" feed Tras_Iva, and "003" and
                                                                    ' "IEPS" feed Tras_IEPS. Any other code sets only
                                                                    ' Tras_Importe.
                                                                    Select Case row_Traslado("Impuesto")
                                                                        Case "002", "IVA"
                                                                            detalle.Tras_Iva = CDec(IIf(Not IsDBNull(row_Traslado("Importe")), row_Traslado("Importe"), 0))
                                                                        Case "003", "IEPS"
                                                                            detalle.Tras_IEPS = CDec(IIf(Not IsDBNull(row_Traslado("Importe")), row_Traslado("Importe"), 0))
                                                                    End Select
                                                                End If
                                                            End If
                                                        Next

                                                    End If

                                                Next

                                            End If

                                        End If


                                        'Retenciones
                                        If Not _ds Is Nothing AndAlso _ds.Tables.Contains("Retenciones") AndAlso _ds.Tables("Retenciones").Rows.Count > 0 Then

                                            Dim tbl_Retenciones As DataTable = _ds.Tables("Retenciones")
                                            ' Retenciones hang off the same Impuestos row as
                                            ' Traslados, so they are selected by the same
                                            ' Impuestos_Id. Each Retencion row is then found by
                                            ' its Retenciones_Id.
                                            Dim rows_Retenciones() As DataRow = tbl_Retenciones.Select(String.Format("Impuestos_Id={0}", row_Impuestos("Impuestos_Id").ToString))

                                            If Not rows_Retenciones Is Nothing AndAlso rows_Retenciones.Length > 0 Then

                                                For Each row_Retenciones As DataRow In rows_Retenciones

                                                    '<cfdi:Retencion/>
                                                    Dim tbl_Retencion As DataTable = _ds.Tables("Retencion")
                                                    Dim rows_Retencion() As DataRow = tbl_Retencion.Select(String.Format("Retenciones_Id={0}", row_Retenciones("Retenciones_Id").ToString))

                                                    If Not rows_Retencion Is Nothing AndAlso rows_Retencion.Length > 0 Then

                                                        For Each row_Retencion As DataRow In rows_Retencion
                                                            ' As with traslados, several Retencion rows
                                                            ' overwrite one another, so the Ret_ fields hold the
                                                            ' values of the last one. An empty Base, TasaoCuota
                                                            ' or Importe is stored as 0.
                                                            If Not IsDBNull(row_Retencion("Base")) Then detalle.Ret_Base = CDec(If(row_Retencion("Base").ToString = "", 0, row_Retencion("Base").ToString))
                                                            If Not IsDBNull(row_Retencion("Impuesto")) Then detalle.Ret_Impuesto = row_Retencion("Impuesto").ToString
                                                            If Not IsDBNull(row_Retencion("TipoFactor")) Then detalle.Ret_TipoFactor = row_Retencion("TipoFactor").ToString
                                                            If _ds.Tables("Retencion").Columns.Contains("TasaoCuota") AndAlso Not IsDBNull(row_Retencion("TasaoCuota")) Then detalle.Ret_TasaoCuota = CDec(If(row_Retencion("TasaoCuota").ToString = "", 0, row_Retencion("TasaoCuota").ToString))
                                                            If _ds.Tables("Retencion").Columns.Contains("Importe") AndAlso Not IsDBNull(row_Retencion("Importe")) Then detalle.Ret_Importe = CDec(If(row_Retencion("Importe").ToString = "", 0, row_Retencion("Importe").ToString))
                                                        Next

                                                    End If

                                                Next
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                        End If
                        ' Every concept is added exactly once, whether or not any tax rows were
                        ' found for it.
                        detalles.Add(detalle)

                    Next
                    .Detalle = detalles
                End If

            End With

            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Metodo que devuelve un objeto CFDi2 desde el contenido del xml
    ''' </summary>
    ''' <param name="Id">Identificador del registro de gMaestra</param>
    ''' <param name="xml">Estructura del XML</param>
    Public Shared Function CreategComprobanteObject(ByVal Id As Integer, ByVal xml As String) As Entity.CLS_gComprobanteInfo
        ' LoadXml throws on text that is not well-formed XML before any file is written, so no
        ' temporary file is left behind in that case.
        Dim xmlDoc As New Xml.XmlDocument
        xmlDoc.LoadXml(xml)
        ' The XML is written to a temporary file in the current directory, named from a new Guid.
        ' The reader overload below takes a file path, not text.
        Dim FileName As String = IO.Path.Combine(IO.Directory.GetCurrentDirectory, String.Format("{0}.xml", Guid.NewGuid()))
        xmlDoc.Save(FileName)

        Dim gComprobante As Entity.CLS_gComprobanteInfo = Nothing
        Try
            ' The two-argument overload receives the path and the gMaestra Id. Any exception it
            ' raises passes to the caller after the Finally has run.
            gComprobante = CreategComprobanteObject(FileName, Id)
        Finally
            ' The temporary file is removed once the invoice object has been built from it, or
            ' when building it fails.
            If IO.File.Exists(FileName) Then IO.File.Delete(FileName)
        End Try

        ' Nothing is returned only if the called overload itself returns Nothing; a failure
        ' propagates as an exception instead.
        Return gComprobante
    End Function


    ''' <summary>
    ''' Builds the invoice from a gMaestra record alone. Only the summary fields are set, Descuento
    ''' and Iva are 0, and one placeholder detail line carries the whole subtotal. Example: a
    ''' Subtotal of 100 gives a single line with Cantidad 1, valorUnitario 100 and Importe 100.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(ByVal gComprobanteInfo As Entity.CLS_gComprobanteInfo, ByVal gMaestraInfo As Entity.CLS_gMaestraInfo, ByVal Id As Integer) As Entity.CLS_gComprobanteInfo
        Try
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New Entity.CLS_gComprobanteInfo

            Dim detalles As New List(Of CLS_gComprobanteDetalleInfo)
            Dim detalle As CLS_gComprobanteDetalleInfo

            With gComprobanteInfo
                .Descuento = 0
                .EmisorRazonSocial = gMaestraInfo.RazonSocialEmisor
                .EmisorRFC = gMaestraInfo.RFCEmisor
                ' Both dates come straight from the gMaestra record; no XML is read on this path.
                .InvoiceDate = gMaestraInfo.FechaFacturacion
                .FechaTimbrado = gMaestraInfo.FechaTimbrado
                .IdgMaestra = Id      'Se refiere a id de la tabla gMaestra
                .Iva = 0.0
                .ReceptorRazonSocial = gMaestraInfo.RazonSocialReceptor
                .ReceptorRFC = gMaestraInfo.RFCReceptor
                .Subtotal = gMaestraInfo.Subtotal
                .Total = gMaestraInfo.Total
                .UUID = gMaestraInfo.uuid

                detalle = New CLS_gComprobanteDetalleInfo
                detalle.NoIdentificacion = "XXXX"
                detalle.Cantidad = 1
                detalle.Descripcion = "Producto Creado automaticamente."
                detalle.Importe = gMaestraInfo.Subtotal
                detalle.Unidad = "N/A"
                detalle.valorUnitario = gMaestraInfo.Subtotal

                ' The line is appended to any existing Detalle rather than replacing it, so
                ' calling this twice on the same object leaves two placeholder lines.
                If gComprobanteInfo.Detalle Is Nothing Then gComprobanteInfo.Detalle = New List(Of CLS_gComprobanteDetalleInfo)

                gComprobanteInfo.Detalle.Add(detalle)

            End With

            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#End Region
#End Region

End Class
End Namespace
