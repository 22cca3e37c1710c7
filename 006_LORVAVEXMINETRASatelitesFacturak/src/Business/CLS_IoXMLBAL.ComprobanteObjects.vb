' Builds a CLS_gComprobanteInfo invoice summary, with its list of line items, from one of three
' sources: a file paired with an already deserialized cfdv3_2 or cfdv3_3 Comprobante, a raw XML
' string, or a CLS_gMaestraInfo record. The file-based methods read the file text and remove the
' addenda and complement nodes. They then load what remains into an untyped DataSet. Its inferred
' tables (TimbreFiscalDigital, Concepto, Impuestos, Traslado, Retencion and others) supply the
' stamp values and line items, while the header values come from the Comprobante object. The
' string overload saves the XML to a temporary file and hands that path to a path-based overload.
' Every method fills the summary passed in, or a new one when Nothing is passed, and returns it.
Imports CFDlibSerializer
Imports System.IO
Imports System.Data
Imports System.Xml.Schema
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFD
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Namespace Business
Partial Public Class CLS_IoXMLBAL
    'Creacion de gcomprobantes
    Public Shared Function CreategComprobanteObject(gComprobanteInfo As CLS_gComprobanteInfo, Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante, FullFileName As String) As CLS_gComprobanteInfo
        ' Header, emitter and receiver values come from the Comprobante object, while the stamp
        ' values and line items come from the file text parsed as a DataSet. Nothing checks that
        ' the two describe the same invoice. Any exception is rethrown to the caller.
        Try
            Dim CFDInfo As New CLS_ComprobanteInfo
            CFDInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing)
            'Remover el nodo de addenda si existe
            Dim addendaBAL As New CLS_AddendaBAL
            ' The StringReader below is built from CFDInfo.CFDXML after both removal calls, so the
            ' DataSet sees only the text they leave.
            addendaBAL.RemoveAddendaNode(CFDInfo)
            Dim ioXML As New CLS_IoXMLBAL
            ioXML.RemoveComplementosNode(CFDInfo)
            Dim reader As New StringReader(CFDInfo.CFDXML)
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If
            Dim result As New DataSet
            ' ReadXml with no schema infers one table per repeated or nested element name, plus
            ' hidden <Parent>_Id key columns that link child rows to parent rows.
            result.ReadXml(reader)
            Comprobante.serie = IIf(CFDInfo IsNot Nothing, Comprobante.serie, String.Empty)
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If
            With gComprobanteInfo
                .CondicionesDePago = Comprobante.condicionesDePago
                .Descuento = Convert.ToDouble(Comprobante.descuento)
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
                ' A TimbreFiscalDigital table with at least one row is required here. If the table
                ' is missing, Tables returns Nothing; if it has no rows, Rows(0) throws. Either
                ' way the exception reaches the caller. CDate parses the text using the current
                ' culture.
                .FechaTimbrado = CDate(result.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString)
                .Folio = Comprobante.folio
                .FormaDePago = Comprobante.formaDePago
                .IdgMaestra = 0
                ' Only the first transfer's amount becomes Iva. With no transfers, Iva keeps
                ' whatever value the summary already had.
                If Comprobante.Impuestos.Traslados.Count > 0 Then
                    .Iva = Convert.ToDouble(Comprobante.Impuestos.Traslados(0).importe)
                End If
                .NoCertificadoSAT = result.Tables("TimbreFiscalDigital").Rows(0)("noCertificadoSAT").ToString
                .ReceptorCalle = Comprobante.Receptor.Domicilio.calle
                .ReceptorCodigoPostal = Comprobante.Receptor.Domicilio.codigoPostal
                .ReceptorColonia = Comprobante.Receptor.Domicilio.colonia
                .ReceptorEstado = Comprobante.Receptor.Domicilio.estado
                .ReceptorMunicipio = Comprobante.Receptor.Domicilio.municipio
                .ReceptorNoExterior = Comprobante.Receptor.Domicilio.noExterior
                .ReceptorPais = Comprobante.Receptor.Domicilio.pais
                .ReceptorRazonSocial = Comprobante.Receptor.nombre
                .ReceptorRFC = Comprobante.Receptor.rfc
                .SelloCFD = result.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString()
                .SelloSAT = result.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString()
                .Serie = Comprobante.serie
                .Subtotal = Convert.ToDouble(Comprobante.subTotal)
                .Total = Convert.ToDouble(Comprobante.total)
                .UUID = result.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString()
                'Detalle
                Dim lstDetalle As New List(Of CLS_gComprobanteDetalleInfo)()
                ' This version requires a Concepto table; without it Tables("Concepto") is Nothing
                ' and the loop throws.
                For Each dr As DataRow In result.Tables("Concepto").Rows
                    Dim concepto As New CLS_gComprobanteDetalleInfo()
                    ' Contains returns a Boolean, and CBool turns its "True"/"False" text back
                    ' into one. A column exists when any concept carries that attribute. Rows
                    ' without the attribute hold DBNull, whose ToString gives an empty string.
                    If CBool(result.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then
                        concepto.NoIdentificacion = dr("noIdentificacion").ToString()
                    End If
                    If CBool(result.Tables("Concepto").Columns.Contains("cantidad").ToString) Then
                        concepto.Cantidad = dr("cantidad").ToString()
                    End If
                    If CBool(result.Tables("Concepto").Columns.Contains("descripcion").ToString) Then
                        concepto.Descripcion = dr("descripcion").ToString()
                    End If
                    If CBool(result.Tables("Concepto").Columns.Contains("importe").ToString) Then
                        concepto.Importe = dr("importe").ToString()
                    End If
                    If CBool(result.Tables("Concepto").Columns.Contains("unidad").ToString) Then
                        concepto.Unidad = dr("unidad").ToString()
                    End If
                    If CBool(result.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then
                        concepto.valorUnitario = dr("valorUnitario").ToString()
                    End If
                    lstDetalle.Add(concepto)
                Next
                ' Detalle is replaced outright, so line items already on a reused summary are
                ' discarded.
                .Detalle = lstDetalle
            End With
            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This is the cfdv3_3 counterpart. It takes no address fields. It adds Confirmacion,
    ''' related-CFDI data, the receiver's residency, registration and usage fields, and a per-line
    ''' breakdown of transferred and withheld taxes. It also tolerates missing Impuestos,
    ''' CfdiRelacionados and Concepto data.
    ''' </summary>
    Public Shared Function CreategComprobanteObject3_3(gComprobanteInfo As CLS_gComprobanteInfo, Comprobante As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3.Comprobante, FullFileName As String) As CLS_gComprobanteInfo
        Try


            Dim CFDInfo As New CLS_ComprobanteInfo
            ' Two literal substitutions are applied to the raw file text before anything else, so
            ' the addenda removal and the DataSet both work on the substituted text.
            CFDInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

            'Remover el nodo de addenda si existe
            Dim addendaBAL As New CLS_AddendaBAL
            addendaBAL.RemoveAddendaNode(CFDInfo)
            Dim ioXML As New CLS_IoXMLBAL
            ioXML.RemoveComplementosNode(CFDInfo)
            Dim reader As New StringReader(CFDInfo.CFDXML)
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If
            Dim result As New DataSet
            ' The first parse uses a plain DataSet. On any exception, the catch makes one more
            ' attempt with a different setup; if that also fails, the outer catch rethrows.
            Try
                result = New DataSet
                result.ReadXml(reader)
            Catch ex As Exception
                cont = 0
                ' A new StringReader is required because the failed ReadXml has already advanced
                ' the first one. A new DataSet also drops any tables the failed attempt created.
                ' cont is set to 0 before Tables_CollectionChanging is attached, so each retry
                ' starts from zero.
                reader = New StringReader(CFDInfo.CFDXML)
                result = New DataSet
                AddHandler result.Tables.CollectionChanging, AddressOf Tables_CollectionChanging
                result.ReadXml(reader)
            End Try


            Comprobante.Serie = IIf(CFDInfo IsNot Nothing, Comprobante.Serie, String.Empty)
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo
            End If
            With gComprobanteInfo
                .CondicionesDePago = Comprobante.CondicionesDePago
                .Descuento = Convert.ToDouble(Comprobante.Descuento)
                .EmisorRazonSocial = Comprobante.Emisor.Nombre
                .EmisorRFC = Comprobante.Emisor.Rfc
                .InvoiceDate = Comprobante.Fecha
                .FechaTimbrado = CDate(result.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString)
                .Folio = Comprobante.Folio
                .FormaDePago = Comprobante.FormaPago
                .IdgMaestra = 0
                ' Each level is checked for Nothing, so an invoice without taxes leaves Iva
                ' unchanged instead of throwing.
                If Comprobante.Impuestos IsNot Nothing AndAlso Comprobante.Impuestos.Traslados IsNot Nothing AndAlso Comprobante.Impuestos.Traslados.Count > 0 Then
                    .Iva = Convert.ToDouble(Comprobante.Impuestos.Traslados(0).Importe)
                End If
                .NoCertificadoSAT = result.Tables("TimbreFiscalDigital").Rows(0)("noCertificadoSAT").ToString
                .Confirmacion = Comprobante.Confirmacion
                ' CfdiRelacionados is absent when the invoice relates to no other CFDI; the
                ' related fields are then left as they were.
                If Comprobante.CfdiRelacionados IsNot Nothing Then
                    .CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion
                    Dim cuantos = Comprobante.CfdiRelacionados.CfdiRelacionado.Count
                    If cuantos > 0 Then
                        Dim cadena As String = ""
                        ' The UUIDs are joined with commas and no trailing comma. For example,
                        ' three related UUIDs A, B and C give "A,B,C", because a comma is appended
                        ' only while i < 2. Line feeds inside each UUID are removed.
                        For i As Integer = 0 To cuantos - 1

                            cadena += Comprobante.CfdiRelacionados.CfdiRelacionado(i).UUID.Replace(vbLf, String.Empty) + IIf(i < cuantos - 1, ",", "")

                        Next
                        .CfdiRelacionadoUUID = cadena
                    End If
                End If

                .ReceptorRazonSocial = Comprobante.Receptor.Nombre
                .ReceptorRFC = Comprobante.Receptor.Rfc
                .ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal
                .ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib
                .ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI
                .SelloCFD = result.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString()
                .SelloSAT = result.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString()
                .Serie = Comprobante.Serie
                .Subtotal = Convert.ToDouble(Comprobante.SubTotal)
                .Total = Convert.ToDouble(Comprobante.Total)
                .UUID = result.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString()
                'Agregado 28 de Julio 2020
                Dim Data_Impuestos As String = String.Empty
                Dim Data_Resumen As String = String.Empty
                Dim Data_Retenciones As String = String.Empty
                'Fin Cambio 28 de Julio 2020
                'Detalle
                If result.Tables.Contains("Concepto") Then
                    Dim lstDetalle As New List(Of CLS_gComprobanteDetalleInfo)()
                    For Each dr As DataRow In result.Tables("Concepto").Rows
                        Dim concepto As New CLS_gComprobanteDetalleInfo()
                        If CBool(result.Tables("Concepto").Columns.Contains("noIdentificacion").ToString) Then
                            concepto.NoIdentificacion = dr("noIdentificacion").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("cantidad").ToString) Then
                            concepto.Cantidad = dr("cantidad").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("descripcion").ToString) Then
                            concepto.Descripcion = dr("descripcion").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("importe").ToString) Then
                            concepto.Importe = dr("importe").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("unidad").ToString) Then
                            concepto.Unidad = dr("unidad").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("valorUnitario").ToString) Then
                            concepto.valorUnitario = dr("valorUnitario").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("ClaveProdServ").ToString) Then
                            concepto.ClaveProdServ = dr("ClaveProdServ").ToString()
                        End If
                        If CBool(result.Tables("Concepto").Columns.Contains("ClaveUnidad").ToString) Then
                            concepto.ClaveUnidad = dr("ClaveUnidad").ToString()
                        End If
                        'Agregado 28 de Julio 2020
                        If CBool(result.Tables("Concepto").Columns.Contains("Descuento").ToString) Then
                            ' An empty Descuento becomes 0, and other text goes through CDec, so
                            ' "12.50" gives 12.50 and "" gives 0.
                            concepto.DescuentoC = CDec(IIf(dr("Descuento").ToString = "", 0, dr("Descuento").ToString))
                        End If
                        'Impuestos de la linea
                        If Not result Is Nothing AndAlso result.Tables.Contains("Impuestos") AndAlso _
                           result.Tables("Impuestos").Rows.Count > 0 Then
                            Dim impuesto As DataTable = result.Tables("Impuestos")
                            If impuesto.Columns.Contains("Concepto_Id") Then
                                ' The filter is built from the current concept's key. For the
                                ' first concept this is "Concepto_Id=0"; rows with a null
                                ' Concepto_Id never match.
                                Dim rfi As DataRow() = impuesto.Select(String.Format("Concepto_Id={0}", dr("Concepto_Id").ToString()))
                                If Not rfi Is Nothing AndAlso rfi.Length > 0 Then
                                    For Each ri As DataRow In rfi
                                        'Traslados
                                        If Not result Is Nothing AndAlso result.Tables.Contains("Traslados") AndAlso _
                                           result.Tables("Traslados").Rows.Count > 0 Then
                                            ' The rows are followed down the inferred chain:
                                            ' Impuestos to Traslados by Impuestos_Id, then
                                            ' Traslados to Traslado by Traslados_Id.
                                            Dim rTras As DataRow() = result.Tables("Traslados").Select(String.Format("Impuestos_Id={0}", ri("Impuestos_Id").ToString()))
                                            If Not rTras Is Nothing AndAlso rTras.Length > 0 Then
                                                For Each r As DataRow In rTras
                                                    Dim rt As DataRow() = result.Tables("Traslado").Select(String.Format("Traslados_Id={0}", r("Traslados_Id").ToString()))
                                                    If Not rt Is Nothing AndAlso rt.Length > 0 Then
                                                        ' Every matching Traslado row overwrites the same
                                                        ' Tras_ fields, so the last row wins. For example,
                                                        ' IVA with Importe 16 followed by IEPS with Importe
                                                        ' 8 gives Tras_Iva 16, Tras_IEPS 8 and Tras_Importe
                                                        ' 8.
                                                        For Each rTi As DataRow In rt
                                                            ' Base, Impuesto and TipoFactor are read without a
                                                            ' Contains check, so those columns must exist in the
                                                            ' Traslado table.
                                                            If Not IsDBNull(rTi("Base")) Then
                                                                concepto.Tras_Base = CDec(If(rTi("Base").ToString = "", 0, rTi("Base").ToString))
                                                            End If
                                                            If Not IsDBNull(rTi("Impuesto")) Then
                                                                concepto.Tras_Impuesto = rTi("Impuesto").ToString()
                                                            End If
                                                            If Not IsDBNull(rTi("TipoFactor")) Then
                                                                concepto.Tras_TipoFactor = rTi("TipoFactor").ToString()
                                                            End If
                                                            If result.Tables("Traslado").Columns.Contains("TasaoCuota") AndAlso Not IsDBNull(rTi("TasaOCuota")) Then
                                                                concepto.Tras_TasaoCuota = CDec(If(rTi("TasaOCuota").ToString = "", 0, rTi("TasaOCuota").ToString))
                                                            End If
                                                            If result.Tables("Traslado").Columns.Contains("Importe") AndAlso Not IsDBNull(rTi("Importe")) Then
                                                                concepto.Tras_Importe = CDec(If(rTi("Importe").ToString = "", 0, rTi("Importe").ToString))
                                                                If Not IsDBNull(rTi("Impuesto")) Then
                                                                    ' Both the catalog code and the tax name are
                                                                    ' accepted. Any other value updates only
                                                                    ' Tras_Importe and leaves Tras_Iva and Tras_IEPS
                                                                    ' untouched.
                                                                    Select Case rTi("Impuesto")
                                                                        Case "002", "IVA"
                                                                            concepto.Tras_Iva = CDec(IIf(Not IsDBNull(rTi("Importe")), rTi("Importe"), 0))
                                                                        Case "003", "IEPS"
                                                                            concepto.Tras_IEPS = CDec(IIf(Not IsDBNull(rTi("Importe")), rTi("Importe"), 0))
                                                                    End Select
                                                                End If
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If
                                        'Retenciones
                                        If Not result Is Nothing AndAlso result.Tables.Contains("Retenciones") AndAlso _
                                                       result.Tables("Retenciones").Rows.Count > 0 Then
                                            ' Withholdings follow the same chain through
                                            ' Retenciones and Retencion. As with transfers, the
                                            ' last row overwrites the Ret_ fields, and no split is
                                            ' made by tax type.
                                            Dim rri As DataRow() = result.Tables("Retenciones").Select(String.Format("Impuestos_Id={0}", ri("Impuestos_Id").ToString()))
                                            If Not rri Is Nothing AndAlso rri.Length > 0 Then
                                                For Each r As DataRow In rri
                                                    Dim rt As DataRow() = result.Tables("Retencion").Select(String.Format("Retenciones_Id={0}", r("Retenciones_Id").ToString()))
                                                    If Not rt Is Nothing AndAlso rt.Length > 0 Then
                                                        For Each rTi As DataRow In rt
                                                            If Not IsDBNull(rTi("Base")) Then
                                                                concepto.Ret_Base = CDec(If(rTi("Base").ToString = "", 0, rTi("Base").ToString))
                                                            End If
                                                            If Not IsDBNull(rTi("Impuesto")) Then
                                                                concepto.Ret_Impuesto = rTi("Impuesto").ToString()
                                                            End If
                                                            If Not IsDBNull(rTi("TipoFactor")) Then
                                                                concepto.Ret_TipoFactor = rTi("TipoFactor").ToString()
                                                            End If
                                                            If result.Tables("Retencion").Columns.Contains("TasaoCuota") AndAlso Not IsDBNull(rTi("TasaoCuota")) Then
                                                                concepto.Ret_TasaoCuota = CDec(If(rTi("TasaoCuota").ToString = "", 0, rTi("TasaoCuota").ToString))
                                                            End If
                                                            If result.Tables("Retencion").Columns.Contains("Importe") AndAlso Not IsDBNull(rTi("Importe")) Then
                                                                concepto.Ret_Importe = CDec(If(rTi("Importe").ToString = "", 0, rTi("Importe").ToString))
                                                            End If
                                                        Next
                                                    End If
                                                Next
                                            End If
                                        End If

                                    Next
                                End If
                            End If
                        End If
                        ' Each concept is added whether or not any tax rows matched it.
                        lstDetalle.Add(concepto)
                    Next
                    .Detalle = lstDetalle
                End If
            End With
            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the XML to a file in the current directory named from a new Guid, then reuses the
    ''' file-based overload with that path.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(Id As Integer, xml As String) As CLS_gComprobanteInfo
        ' LoadXml throws on malformed XML before any file is written.
        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.LoadXml(xml)
        ' The file goes in the process's current directory and is named "<new guid>.xml", so
        ' concurrent calls do not share a path.
        Dim path As String = System.IO.Path.Combine(Directory.GetCurrentDirectory, String.Format("{0}.xml",
                                                                                                 Guid.NewGuid()))
        xmlDoc.Save(path)
        'Depues de guardado el archivo xml se procede a relanzar el proceso llamando esta misma funcion 
        Dim data As CLS_gComprobanteInfo = Nothing
        Try
            ' This calls the overload that takes a path and an Id; the Finally below runs whether
            ' it returns or throws.
            data = CreategComprobanteObject(path, Id)
        Finally
            ' Removes the file once the file-based overload has returned or thrown.
            If System.IO.File.Exists(path) Then
                System.IO.File.Delete(path)
            End If
        End Try
        Return data
    End Function

    ''' <summary>
    ''' Fills the summary from a master record with no XML at all: header values are copied,
    ''' Descuento and Iva are forced to 0, IdgMaestra takes Id, and one placeholder line item is
    ''' added.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(gComprobanteInfo As CLS_gComprobanteInfo, gMaestraInfo As CLS_gMaestraInfo, Id As Integer) As CLS_gComprobanteInfo
        Try
            If gComprobanteInfo Is Nothing Then
                gComprobanteInfo = New CLS_gComprobanteInfo()
            End If
            'Detalle
            Dim detalle = New List(Of CLS_gComprobanteDetalleInfo)()

            gComprobanteInfo.Descuento = 0
            gComprobanteInfo.EmisorRazonSocial = gMaestraInfo.RazonSocialEmisor
            gComprobanteInfo.EmisorRFC = gMaestraInfo.RFCEmisor
            gComprobanteInfo.InvoiceDate = gMaestraInfo.FechaFacturacion
            gComprobanteInfo.FechaTimbrado = gMaestraInfo.FechaTimbrado
            gComprobanteInfo.IdgMaestra = Id
            gComprobanteInfo.Iva = 0
            gComprobanteInfo.ReceptorRazonSocial = gMaestraInfo.RazonSocialReceptor
            gComprobanteInfo.ReceptorRFC = gMaestraInfo.RFCReceptor
            gComprobanteInfo.Subtotal = gMaestraInfo.Subtotal
            gComprobanteInfo.Total = gMaestraInfo.Total
            gComprobanteInfo.UUID = gMaestraInfo.uuid
            ' For example, a master Subtotal of 100 gives one line with Cantidad 1, valorUnitario
            ' 100 and Importe 100, so the line total equals the subtotal.
            Dim gcdi As New CLS_gComprobanteDetalleInfo()
            gcdi.NoIdentificacion = "XXXX"
            gcdi.Cantidad = 1
            gcdi.Descripcion = "Producto Creado automaticamente."
            gcdi.Importe = gMaestraInfo.Subtotal
            gcdi.Unidad = "N/A"
            gcdi.valorUnitario = gMaestraInfo.Subtotal
            ' The placeholder is appended rather than replacing the list, so passing the same
            ' summary in twice leaves two placeholder lines.
            If gComprobanteInfo.Detalle Is Nothing Then
                gComprobanteInfo.Detalle = New System.Collections.Generic.List(Of CLS_gComprobanteDetalleInfo)()
            End If
            gComprobanteInfo.Detalle.Add(gcdi)
            Return gComprobanteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Class
End Namespace
