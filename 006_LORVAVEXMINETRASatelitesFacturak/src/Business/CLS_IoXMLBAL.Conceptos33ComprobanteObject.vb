' Converts invoice XML (CFD comprobantes) into the program's CLS_gComprobanteInfo header and
' CLS_gComprobanteDetalleInfo line objects. GetConceptos3_3 starts from a DataSet already inferred
' from the XML. It follows the parent-child columns Concepto_Id, Impuestos_Id, Traslados_Id and
' Retenciones_Id to attach transferred and withheld taxes to each concept. The two
' CreategComprobanteObject functions read a file, pass its text through RemoveAddendaNode and
' RemoveComplementosNode, and parse the result into a DataSet; they also load the same file into a
' typed Comprobante to fill header fields. Option Strict Off lets the "True"/"False" strings from
' Columns.Contains(...).ToString() serve as If conditions, and lets Object values from IIf and row
' indexers be assigned without casts.
Option Strict Off

Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports System.IO
Imports LORVAVEX.Cifrado
Imports LORVAVEX.Salud.Facturacion.BAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.AuxiliaresCFD
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2

Namespace Business
Partial Public Class CLS_IoXMLBAL
    ''' <summary>
    ''' Builds one detail per Concepto row, in row order. Each attribute is copied only when its
    ''' column exists, so attributes missing from every concept leave the detail's defaults. Returns
    ''' Nothing, not an empty list, when the DataSet has no Concepto table, so callers must check
    ''' for Nothing.
    ''' </summary>
    Public Shared Function GetConceptos3_3(ds As DataSet) As List(Of CLS_gComprobanteDetalleInfo)
        Try
            Dim gComprobanteDetalle As List(Of CLS_gComprobanteDetalleInfo) = New List(Of CLS_gComprobanteDetalleInfo)()
            Dim Tras_Base As String = String.Empty

            Dim Tras_Impuesto As String = String.Empty
            Dim Tras_TipoFactor As String = String.Empty

            ' DataTableCollection returns Nothing for an unknown table name, so each table is
            ' checked with Contains before it is indexed.
            If ds.Tables.Contains("Concepto") Then
                Dim dr As DataRow
                For Each dr In ds.Tables("Concepto").Rows
                    Dim DetalleConcepto As CLS_gComprobanteDetalleInfo = New CLS_gComprobanteDetalleInfo()

                    ' The column check matters because dr(name) throws for a column that is not in
                    ' the table. DataSet.ReadXml only creates a column when some Concepto element
                    ' carries that attribute.
                    If ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString() Then
                        DetalleConcepto.NoIdentificacion = dr("noIdentificacion").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("cantidad").ToString() Then
                        DetalleConcepto.Cantidad = dr("cantidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("descripcion").ToString() Then
                        DetalleConcepto.Descripcion = dr("descripcion").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("importe").ToString() Then
                        DetalleConcepto.Importe = dr("importe").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("unidad").ToString() Then
                        DetalleConcepto.Unidad = dr("unidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString() Then
                        DetalleConcepto.valorUnitario = dr("valorUnitario").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("ClaveProdServ").ToString() Then
                        DetalleConcepto.ClaveProdServ = dr("ClaveProdServ").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("ClaveUnidad").ToString() Then
                        DetalleConcepto.ClaveUnidad = dr("ClaveUnidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("Descuento").ToString() Then
                        ' An empty value, which is also what DBNull.ToString() gives when this row
                        ' lacks the attribute, becomes 0; otherwise the text is kept. For example,
                        ' "" gives 0 and "12.50" gives "12.50". IIf evaluates both branches, which
                        ' is harmless here because both only read the row.
                        DetalleConcepto.DescuentoC = IIf(dr("Descuento").ToString() = "", 0, dr("Descuento").ToString())
                    End If

                    ' Taxes are optional at every level. Each nested table is checked for
                    ' existence and rows before use, so a concept without taxes still gets added,
                    ' just without tax values.
                    If ds.Tables.Contains("Impuestos") Then
                        If ds.Tables("Impuestos").Rows.Count > 0 Then
                            If ds.Tables("Concepto").Columns.Contains("Concepto_Id") AndAlso ds.Tables("Impuestos").Columns.Contains("Concepto_Id") Then
                                ' Keeps only the Impuestos rows whose parent is this Concepto row,
                                ' via the Concepto_Id column that ReadXml generates for nested
                                ' elements. The value is quoted in the filter expression.
                                Dim drImpuestos() As DataRow = ds.Tables("Impuestos").Select(String.Format("Concepto_Id = '{0}'", dr("Concepto_Id")))
                                If drImpuestos IsNot Nothing Then
                                    If drImpuestos.Count > 0 Then
                                        If ds.Tables.Contains("Traslados") Then
                                            If ds.Tables("Traslados").Rows.Count > 0 Then
                                                For Each drI As DataRow In drImpuestos
                                                    ' Second hop of the chain Concepto → Impuestos →
                                                    ' Traslados → Traslado: for each of the concept's
                                                    ' Impuestos rows, find its Traslados container rows.
                                                    Dim drTraslados() As DataRow = ds.Tables("Traslados").Select(String.Format("Impuestos_Id = '{0}'", drI("Impuestos_Id")))
                                                    If drTraslados IsNot Nothing Then
                                                        If drTraslados.Count > 0 Then
                                                            If ds.Tables.Contains("Traslado") Then
                                                                If ds.Tables("Traslado").Rows.Count > 0 Then
                                                                    For Each drT As DataRow In drTraslados
                                                                        ' Third hop: the individual Traslado rows under this
                                                                        ' Traslados container.
                                                                        Dim drTraslado() As DataRow = ds.Tables("Traslado").Select(String.Format("Traslados_Id = '{0}'", drT("Traslados_Id")))
                                                                        If drTraslado IsNot Nothing Then
                                                                            If drTraslado.Count > 0 Then
                                                                                ' Each matching Traslado row overwrites the same
                                                                                ' Tras_* fields, so the last row wins for Base,
                                                                                ' Impuesto, TipoFactor, TasaOCuota and Importe.
                                                                                ' Example: an IVA row with Importe 16.00 followed by
                                                                                ' an IEPS row with 8.00 leaves Tras_Importe = 8.00.
                                                                                For Each drTra As DataRow In drTraslado
                                                                                    If ds.Tables("Traslado").Columns.Contains("Base") Then
                                                                                        ' An empty Base becomes 0 instead of an empty
                                                                                        ' string; any other value is assigned as text and
                                                                                        ' converted late-bound by the property.
                                                                                        DetalleConcepto.Tras_Base = If(drTra("Base").ToString() = "", 0, drTra("Base").ToString()) 'Tras_Base
                                                                                    End If
                                                                                    If ds.Tables("Traslado").Columns.Contains("Impuesto").ToString() Then
                                                                                        DetalleConcepto.Tras_Impuesto = drTra("Impuesto").ToString() 'Tras_Impuesto
                                                                                    End If
                                                                                    If ds.Tables("Traslado").Columns.Contains("TipoFactor").ToString() Then
                                                                                        DetalleConcepto.Tras_TipoFactor = drTra("TipoFactor").ToString() 'Tras_TipoFactor
                                                                                    End If
                                                                                    If ds.Tables("Traslado").Columns.Contains("TasaOCuota").ToString() Then
                                                                                        ' The same empty-to-0 rule as Base applies to the
                                                                                        ' rate.
                                                                                        DetalleConcepto.Tras_TasaoCuota = If(drTra("TasaOCuota").ToString() = "", 0, drTra("TasaOCuota").ToString()) 'Tras_TasaoCuota
                                                                                    End If
                                                                                    If ds.Tables("Traslado").Columns.Contains("Importe").ToString() Then
                                                                                        ' Importe uses the same empty-to-0 rule. It is also
                                                                                        ' the gate for the per-tax split below, so rows
                                                                                        ' without an Importe column never set Tras_Iva or
                                                                                        ' Tras_IEPS.
                                                                                        DetalleConcepto.Tras_Importe = If(drTra("Importe").ToString() = "", 0, drTra("Importe").ToString()) 'Tras_Importe
                                                                                        ' The per-tax fields are kept apart from the
                                                                                        ' overwritten Tras_Importe, so both survive when a
                                                                                        ' concept has an IVA and an IEPS row. In the
                                                                                        ' 16.00/8.00 example, Tras_Iva = 16.00 and Tras_IEPS
                                                                                        ' = 8.00. Codes matching neither case only affect
                                                                                        ' the generic Tras_* fields. The DBNull guard keeps
                                                                                        ' Select Case from comparing DBNull with the
                                                                                        ' strings.
                                                                                        If drTra("Impuesto") IsNot DBNull.Value Then
                                                                                            Select Case drTra("Impuesto")
                                                                                                ' Either the code form or the name form of the tax
                                                                                                ' is accepted.
                                                                                                Case "002", "IVA"
                                                                                                    ' The raw Object from the row is assigned; a DBNull
                                                                                                    ' Importe becomes 0.
                                                                                                    DetalleConcepto.Tras_Iva = If(drTra("Importe") IsNot DBNull.Value, drTra("Importe"), 0)
                                                                                                Case "003", "IEPS"
                                                                                                    DetalleConcepto.Tras_IEPS = If(drTra("Importe") IsNot DBNull.Value, drTra("Importe"), 0)
                                                                                            End Select
                                                                                        End If
                                                                                    End If
                                                                                Next
                                                                            End If
                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                        'Retenciones
                                        If ds.Tables.Contains("Retenciones") Then
                                            ' Withholdings are a separate pass over the same
                                            ' drImpuestos rows. It runs whenever the concept has
                                            ' Impuestos rows, whether or not any Traslados were
                                            ' found.
                                            If ds.Tables("Retenciones").Rows.Count > 0 Then
                                                For Each drI As DataRow In drImpuestos
                                                    Dim drRetenciones() As DataRow = ds.Tables("Retenciones").Select(String.Format("Impuestos_Id = '{0}'", drI("Impuestos_Id")))
                                                    If drRetenciones IsNot Nothing Then
                                                        If drRetenciones.Count > 0 Then
                                                            If ds.Tables.Contains("Retencion") Then
                                                                If ds.Tables("Retencion").Rows.Count > 0 Then
                                                                    For Each drT As DataRow In drRetenciones
                                                                        ' Fourth hop for withholdings: the Retencion rows
                                                                        ' under each Retenciones container.
                                                                        Dim drRetencion() As DataRow = ds.Tables("Retencion").Select(String.Format("Retenciones_Id = '{0}'", drT("Retenciones_Id")))
                                                                        If drRetencion IsNot Nothing Then
                                                                            If drRetencion.Count > 0 Then
                                                                                ' As with transfers, each Retencion row overwrites
                                                                                ' the Ret_* fields, so the last row wins. There is
                                                                                ' no per-tax split for withholdings.
                                                                                For Each drR As DataRow In drRetencion
                                                                                    If ds.Tables("Retencion").Columns.Contains("Base").ToString() Then
                                                                                        ' An empty withheld Base becomes 0; other values are
                                                                                        ' assigned as text.
                                                                                        DetalleConcepto.Ret_Base = If(drR("Base").ToString() = "", 0, drR("Base").ToString()) 'Ret_Base
                                                                                    End If
                                                                                    If ds.Tables("Retencion").Columns.Contains("Impuesto").ToString() Then
                                                                                        DetalleConcepto.Ret_Impuesto = drR("Impuesto").ToString() 'Ret_Impuesto
                                                                                    End If
                                                                                    If ds.Tables("Retencion").Columns.Contains("TipoFactor").ToString() Then
                                                                                        DetalleConcepto.Ret_TipoFactor = drR("TipoFactor").ToString() 'Ret_TipoFactor
                                                                                    End If
                                                                                    If ds.Tables("Retencion").Columns.Contains("TasaoCuota").ToString() Then
                                                                                        DetalleConcepto.Ret_TasaoCuota = If(drR("TasaoCuota").ToString() = "", 0, drR("TasaoCuota").ToString()) 'Ret_TasaoCuota
                                                                                    End If
                                                                                    If ds.Tables("Retencion").Columns.Contains("Importe").ToString() Then
                                                                                        ' An empty withheld Importe becomes 0, matching the
                                                                                        ' transfer side.
                                                                                        DetalleConcepto.Ret_Importe = If(drR("Importe").ToString() = "", 0, drR("Importe").ToString()) 'Ret_Importe
                                                                                    End If
                                                                                Next
                                                                            End If
                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Every concept row is added, with or without taxes. Without taxes, its Tras_*
                    ' and Ret_* fields keep the detail's defaults.
                    gComprobanteDetalle.Add(DetalleConcepto)
                Next
                Return gComprobanteDetalle
            End If
            ' Reached only when the DataSet has no Concepto table.
            Return Nothing
        Catch ex As Exception
            ' The new exception carries only the method name and the original message, not the
            ' original exception as InnerException.
            Throw New Exception($"GetConceptos3_3:{ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Fills the header and details for a stamped comprobante read from FullFileName, and stores Id
    ''' as IdgMaestra. A caller-supplied gComprobanteInfo is updated in place and returned, so any
    ''' field not assigned here keeps its earlier value.
    ''' </summary>
    Public Shared Function CreategComprobanteObject(gComprobanteInfo As CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As CLS_gComprobanteInfo
        Try
            Dim c As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
            ' Replaces two multi-character sequences with ü and Ü. This repair applies only to the
            ' text parsed into the DataSet below; the typed load at the LoadFromFile line reads
            ' the file directly and does not see it.
            c.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")

            Dim addendaBAL As CLS_AddendaBAL = New CLS_AddendaBAL()
            ' Both calls take c, and the StringReader is built from c.CFDXML only afterwards. Any
            ' change they make to the text must happen here, before parsing.
            addendaBAL.RemoveAddendaNode(c)

            Dim ioXMLBAL As CLS_IoXMLBAL = New CLS_IoXMLBAL()
            ioXMLBAL.RemoveComplementosNode(c)

            Dim reader As StringReader = New StringReader(c.CFDXML)
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo()
            Dim ds As DataSet = New DataSet()
            ' ReadXml infers one table per element name, with generated *_Id columns linking
            ' nested elements. The TimbreFiscalDigital and Concepto tables read below come from
            ' this inference.
            ds.ReadXml(reader)

            ' The typed object is loaded from the file path, independently of the edited text in
            ' c.CFDXML.
            Dim _comprobanteInfo As Comprobante = Comprobante.LoadFromFile(FullFileName)

            Dim gComprobanteDetalle As List(Of CLS_gComprobanteDetalleInfo) = New List(Of CLS_gComprobanteDetalleInfo)()
            ' Defaulting serie to an empty string means Serie is never Nothing in the result.
            If _comprobanteInfo.serie Is Nothing Then _comprobanteInfo.serie = String.Empty
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo()

            With gComprobanteInfo
                .CondicionesDePago = _comprobanteInfo.condicionesDePago
                .Descuento = Convert.ToDouble(_comprobanteInfo.descuento)
                ' Emisor.DomicilioFiscal and Receptor.Domicilio are dereferenced without checks. A
                ' missing address block raises an exception, which the Catch rethrows.
                .EmisorCalle = _comprobanteInfo.Emisor.DomicilioFiscal.calle
                .EmisorCodigoPostal = _comprobanteInfo.Emisor.DomicilioFiscal.codigoPostal
                .EmisorColonia = _comprobanteInfo.Emisor.DomicilioFiscal.colonia
                .EmisorEstado = _comprobanteInfo.Emisor.DomicilioFiscal.estado
                .EmisorMunicipio = _comprobanteInfo.Emisor.DomicilioFiscal.municipio
                .EmisorNoExterior = _comprobanteInfo.Emisor.DomicilioFiscal.noExterior
                .EmisorPais = _comprobanteInfo.Emisor.DomicilioFiscal.pais
                .EmisorRazonSocial = _comprobanteInfo.Emisor.nombre
                .EmisorRFC = _comprobanteInfo.Emisor.rfc
                .InvoiceDate = _comprobanteInfo.fecha
                ' Requires the parsed text to still hold a TimbreFiscalDigital element; otherwise
                ' indexing Rows(0) throws. Only the first stamp row is used, and CDate parses its
                ' text with the current culture.
                .FechaTimbrado = CDate(ds.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado").ToString())
                .Folio = _comprobanteInfo.folio
                .FormaDePago = _comprobanteInfo.formaDePago
                .IdgMaestra = Id
                ' Only the first transferred tax is taken as Iva. Example: Traslados [IVA 160,
                ' IEPS 80] gives Iva = 160. With no transfers, Iva keeps whatever value the object
                ' already had.
                If _comprobanteInfo.Impuestos.Traslados.Count > 0 Then
                    .Iva = Convert.ToDouble(_comprobanteInfo.Impuestos.Traslados(0).importe)
                End If
                ' The certificate number, both seals and UUID all come from the same first
                ' TimbreFiscalDigital row.
                .NoCertificadoSAT = ds.Tables("TimbreFiscalDigital").Rows(0)("noCertificadoSAT").ToString()
                .ReceptorCalle = _comprobanteInfo.Receptor.Domicilio.calle
                .ReceptorCodigoPostal = _comprobanteInfo.Receptor.Domicilio.codigoPostal
                .ReceptorColonia = _comprobanteInfo.Receptor.Domicilio.colonia
                .ReceptorEstado = _comprobanteInfo.Receptor.Domicilio.estado
                .ReceptorMunicipio = _comprobanteInfo.Receptor.Domicilio.municipio
                .ReceptorNoExterior = _comprobanteInfo.Receptor.Domicilio.noExterior
                .ReceptorPais = _comprobanteInfo.Receptor.Domicilio.pais
                .ReceptorRazonSocial = _comprobanteInfo.Receptor.nombre
                .ReceptorRFC = _comprobanteInfo.Receptor.rfc
                .SelloCFD = ds.Tables("TimbreFiscalDigital").Rows(0)("SelloCFD").ToString()
                .SelloSAT = ds.Tables("TimbreFiscalDigital").Rows(0)("SelloSAT").ToString()
                .Serie = _comprobanteInfo.serie
                .Subtotal = Convert.ToDouble(_comprobanteInfo.subTotal)
                .Total = Convert.ToDouble(_comprobanteInfo.total)
                .UUID = ds.Tables("TimbreFiscalDigital").Rows(0)("UUID").ToString()
                Dim dr As DataRow
                ' Unlike GetConceptos3_3, there is no check that the Concepto table exists;
                ' without it, ds.Tables("Concepto") is Nothing and the loop throws. Only six
                ' concept attributes are copied.
                For Each dr In ds.Tables("Concepto").Rows
                    Dim DetalleConcepto As CLS_gComprobanteDetalleInfo = New CLS_gComprobanteDetalleInfo()

                    If ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString() Then
                        DetalleConcepto.NoIdentificacion = dr("noIdentificacion").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("cantidad").ToString() Then
                        DetalleConcepto.Cantidad = dr("cantidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("descripcion").ToString() Then
                        DetalleConcepto.Descripcion = dr("descripcion").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("importe").ToString() Then
                        DetalleConcepto.Importe = dr("importe").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("unidad").ToString() Then
                        DetalleConcepto.Unidad = dr("unidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString() Then
                        DetalleConcepto.valorUnitario = dr("valorUnitario").ToString()
                    End If

                    ' Tax fields are reset to zero or empty instead of being read from the
                    ' concept's Impuestos. Concept-level taxes from this path therefore always
                    ' appear as none; GetConceptos3_3 is the path that reads them.
                    DetalleConcepto.Tras_Base = 0
                    DetalleConcepto.Tras_Impuesto = ""
                    DetalleConcepto.Tras_TipoFactor = ""
                    DetalleConcepto.Tras_TasaoCuota = 0
                    DetalleConcepto.Tras_Importe = 0
                    DetalleConcepto.Ret_Base = 0
                    DetalleConcepto.Ret_Impuesto = ""
                    DetalleConcepto.Ret_TipoFactor = ""
                    DetalleConcepto.Ret_TasaoCuota = 0
                    DetalleConcepto.Ret_Importe = 0

                    gComprobanteDetalle.Add(DetalleConcepto)
                Next
                ' Detalle is replaced, not appended to, so details already on a caller-supplied
                ' object are dropped.
                .Detalle = gComprobanteDetalle
            End With

            Return gComprobanteInfo
        Catch ex As Exception
            ' Every failure, such as a file read error, a missing table or a missing address,
            ' leaves through this rethrow.
            Throw ex
        End Try
    End Function

    Public Shared Function CreategComprobanteObject2_2(gComprobanteInfo As CLS_gComprobanteInfo, FullFileName As String, Id As Integer) As CLS_gComprobanteInfo
        Try
            Dim c As CLS_ComprobanteInfo = New CLS_ComprobanteInfo()
            ' The text is used as read. The ü/Ü repair applied in CreategComprobanteObject is
            ' absent here.
            c.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing)

            Dim addendaBAL As CLS_AddendaBAL = New CLS_AddendaBAL()
            ' As in CreategComprobanteObject, these calls run before the StringReader is built, so
            ' the DataSet sees their effect on c.CFDXML.
            addendaBAL.RemoveAddendaNode(c)

            Dim ioXMLBAL As CLS_IoXMLBAL = New CLS_IoXMLBAL()
            ioXMLBAL.RemoveComplementosNode(c)

            Dim reader As StringReader = New StringReader(c.CFDXML)
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)

            ' The header comes from the cfdv2_2 typed class, loaded directly from the file, so it
            ' is unaffected by the text edits above.
            Dim _comprobanteInfo As cfdv2_2.Comprobante = cfdv2_2.Comprobante.LoadFromFile(FullFileName)

            Dim gComprobanteDetalle As List(Of CLS_gComprobanteDetalleInfo) = New List(Of CLS_gComprobanteDetalleInfo)()
            If _comprobanteInfo.serie Is Nothing Then _comprobanteInfo.serie = String.Empty
            If gComprobanteInfo Is Nothing Then gComprobanteInfo = New CLS_gComprobanteInfo()

            With gComprobanteInfo
                .CondicionesDePago = _comprobanteInfo.condicionesDePago
                .Descuento = _comprobanteInfo.descuento
                .EmisorCalle = _comprobanteInfo.Emisor.DomicilioFiscal.calle
                .EmisorCodigoPostal = _comprobanteInfo.Emisor.DomicilioFiscal.codigoPostal
                .EmisorColonia = _comprobanteInfo.Emisor.DomicilioFiscal.colonia
                .EmisorEstado = _comprobanteInfo.Emisor.DomicilioFiscal.estado
                .EmisorMunicipio = _comprobanteInfo.Emisor.DomicilioFiscal.municipio
                .EmisorNoExterior = _comprobanteInfo.Emisor.DomicilioFiscal.noExterior
                .EmisorPais = _comprobanteInfo.Emisor.DomicilioFiscal.pais
                .EmisorRazonSocial = _comprobanteInfo.Emisor.nombre
                .EmisorRFC = _comprobanteInfo.Emisor.rfc
                .InvoiceDate = _comprobanteInfo.fecha
                ' No stamp data is read in this variant, so the stamp date mirrors the invoice
                ' date. NoCertificadoSAT, SelloCFD, SelloSAT and UUID are never assigned and keep
                ' the passed object's values.
                .FechaTimbrado = .InvoiceDate
                .Folio = _comprobanteInfo.folio
                .FormaDePago = _comprobanteInfo.formaDePago
                .IdgMaestra = Id
                ' The same first-transfer rule applies as in the other variant: only
                ' Traslados(0).importe becomes Iva.
                If _comprobanteInfo.Impuestos.Traslados.Count > 0 Then
                    .Iva = _comprobanteInfo.Impuestos.Traslados(0).importe
                End If
                .ReceptorCalle = _comprobanteInfo.Receptor.Domicilio.calle
                .ReceptorCodigoPostal = _comprobanteInfo.Receptor.Domicilio.codigoPostal
                .ReceptorColonia = _comprobanteInfo.Receptor.Domicilio.colonia
                .ReceptorEstado = _comprobanteInfo.Receptor.Domicilio.estado
                .ReceptorMunicipio = _comprobanteInfo.Receptor.Domicilio.municipio
                .ReceptorNoExterior = _comprobanteInfo.Receptor.Domicilio.noExterior
                .ReceptorPais = _comprobanteInfo.Receptor.Domicilio.pais
                .ReceptorRazonSocial = _comprobanteInfo.Receptor.nombre
                .ReceptorRFC = _comprobanteInfo.Receptor.rfc
                .Serie = _comprobanteInfo.serie
                .Subtotal = _comprobanteInfo.subTotal
                .Total = _comprobanteInfo.total


                Dim dr As DataRow
                ' The same unguarded Concepto loop copies the same six attributes.
                For Each dr In ds.Tables("Concepto").Rows
                    Dim DetalleConcepto As CLS_gComprobanteDetalleInfo = New CLS_gComprobanteDetalleInfo()

                    If ds.Tables("Concepto").Columns.Contains("noIdentificacion").ToString() Then
                        DetalleConcepto.NoIdentificacion = dr("noIdentificacion").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("cantidad").ToString() Then
                        DetalleConcepto.Cantidad = dr("cantidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("descripcion").ToString() Then
                        DetalleConcepto.Descripcion = dr("descripcion").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("importe").ToString() Then
                        DetalleConcepto.Importe = dr("importe").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("unidad").ToString() Then
                        DetalleConcepto.Unidad = dr("unidad").ToString()
                    End If
                    If ds.Tables("Concepto").Columns.Contains("valorUnitario").ToString() Then
                        DetalleConcepto.valorUnitario = dr("valorUnitario").ToString()
                    End If

                    ' The same reset as in the other variant: concept-level taxes are not read
                    ' from the XML here.
                    DetalleConcepto.Tras_Base = 0
                    DetalleConcepto.Tras_Impuesto = ""
                    DetalleConcepto.Tras_TipoFactor = ""
                    DetalleConcepto.Tras_TasaoCuota = 0
                    DetalleConcepto.Tras_Importe = 0
                    DetalleConcepto.Ret_Base = 0
                    DetalleConcepto.Ret_Impuesto = ""
                    DetalleConcepto.Ret_TipoFactor = ""
                    DetalleConcepto.Ret_TasaoCuota = 0
                    DetalleConcepto.Ret_Importe = 0

                    gComprobanteDetalle.Add(DetalleConcepto)
                Next

                ' This replaces any details already on a caller-supplied object.
                .Detalle = gComprobanteDetalle
            End With

            Return gComprobanteInfo
        Catch ex As Exception
            ' Errors from reading, parsing or missing address blocks are rethrown to the caller.
            Throw ex
        End Try
    End Function
End Class
End Namespace
