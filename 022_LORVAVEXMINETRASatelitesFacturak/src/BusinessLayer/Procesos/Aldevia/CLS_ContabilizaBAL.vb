' Turns one invoice into a list of accounting-entry records for a policy.
' ContabilizaPFCxC_ALDEVIAPOLIZA_AUX reads the invoice's series, folio, amount and client name
' from a DataRow whose columns vary by source. It resolves department, service and accounts
' through eBook dataset lookups or the per-series tables, then calls the two private builders once
' each per detail line. The builders only fill and return CLS_PolizaInfo objects, and the list is
' handed back without being saved here. The builders are called only from that method and read
' state it sets first: FechaPoliza_, IdCapturaContable and the inherited MesProceso and
' AnioProceso.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.eBook

Namespace BusinessLayer.Procesos.Aldevia
''' <summary>
''' Posts Aldevia invoices. In the default case each product line gets a charge to the
''' pending-collection account and a credit to the product's income account. Department, service and
''' account fall back to defaults by invoice series when missing.
''' </summary>
Public Class CLS_ContabilizaBAL
    Inherits Facturak.BusinessLayer.Procesos.CLS_ContabilizaBAL
    ''' <summary>
    ''' Set at the start of each ContabilizaPFCxC_ALDEVIAPOLIZA_AUX call and copied into every entry
    ''' the builders create, so when the instance is reused the latest call's date applies.
    ''' </summary>
    Private FechaPoliza_ As Date
    ''' <summary>
    ''' These three properties are filled from the header row by the document overload of
    ''' ObtenInfoFACTURA, which clears them first; they stay at their defaults when the header table
    ''' is missing or empty.
    ''' </summary>
    Public Property DepartamentoFactura As String = ""
    Public Property ServicioFactura As String = ""
    ''' <summary>
    ''' Used as the divisor when detail amounts are scaled to the amount being posted; a zero value
    ''' makes that ratio infinite or NaN.
    ''' </summary>
    Public Property TotalAPagar As Double = 0
    Public Sub New()


    End Sub
    ''' <summary>
    ''' Looks up the Departamento book by CveDepto and returns the first match's CveDepartamento,
    ''' trimmed, or "" when nothing matches. Nothing is treated as an empty key, and single quotes
    ''' are doubled so the value stays inside the filter literal: O'X becomes 'O''X'.
    ''' </summary>
    Public Function ObtenDeptoContable(ClaveDeptoOperacion As String) As String
        Dim DEPTO As String = ""

        Try
            Dim dtDepartamentos As New eBook.BusinessLayer.CLS_BookDataset(eBook.Books.Departamento, $"CveDepto = '{If(ClaveDeptoOperacion, "").Replace("'", "''")}'")
            If dtDepartamentos.HeaderTable IsNot Nothing Then
                If dtDepartamentos.HeaderTable.Rows.Count > 0 Then
                    DEPTO = dtDepartamentos.HeaderTable.Rows(0)("CveDepartamento").ToString().Trim()
                End If
            End If

            Return DEPTO

        Catch ex As Exception
            ' Throw ex passes the exception up with the same type and message, but its stack trace
            ' restarts in this method; every method here uses the same pattern.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Clears the three invoice properties before reading, so a document with no header rows leaves
    ''' them empty and zero rather than holding the previous invoice's values. Only the first header
    ''' row is read, and the detail table is returned as is.
    ''' </summary>
    Public Overloads Function ObtenInfoFACTURA(FacturaBookDocument As eBook.BusinessLayer.CLS_Book_Document) As DataTable

        DepartamentoFactura = ""
        ServicioFactura = ""
        TotalAPagar = 0

        Try
            If FacturaBookDocument.dtEnc IsNot Nothing Then
                If FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    DepartamentoFactura = FacturaBookDocument.dtEnc.Rows(0)("Departamento").ToString().Trim()
                    ServicioFactura = FacturaBookDocument.dtEnc.Rows(0)("Observaciones3").ToString().Trim()
                    ' The cell value is converted to Double implicitly; a DBNull in TotalAPagar
                    ' fails that conversion and the exception is rethrown.
                    TotalAPagar = FacturaBookDocument.dtEnc.Rows(0)("TotalAPagar")
                End If
            End If

            Return FacturaBookDocument.dtDet
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Maps an invoice series to a default department code for when no department could be
    ''' resolved. The match is exact and case-sensitive on the untrimmed value, so "LAB" gives "03",
    ''' while "lab", " PS" or an unknown series give "". "EXT" and "CU" share "05", and "G" and
    ''' "ORD" share "02". The argument must not be Nothing, since ToString is called on it.
    ''' </summary>
    Public Function ObtenDeptoVacio(SerieReferencia As String) As String
        Dim DEPA As String = ""

        Try
            If SerieReferencia.ToString().Trim() <> "" Then
                Select Case SerieReferencia
                    Case Is = "PS"
                        DEPA = "04"

                    Case Is = "EXT"
                        DEPA = "05"

                    Case Is = "CU"
                        DEPA = "05"

                    Case Is = "LAB"
                        DEPA = "03"

                    Case Is = "G"
                        DEPA = "02"

                    Case Is = "ORD"
                        DEPA = "02"
                End Select
            End If

            Return DEPA

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Default service key per invoice series, used when the invoice's own service is blank or ".".
    ''' Matching is exact and untrimmed, as in ObtenDeptoVacio; "EXT" and "ORD" both give "AD001",
    ''' and any other series gives "".
    ''' </summary>
    Public Function ObtenServicioVacio(SerieReferencia As String) As String
        Dim SERV As String = ""

        Try
            If SerieReferencia.ToString().Trim() <> "" Then
                Select Case SerieReferencia
                    Case Is = "PS"
                        SERV = "INV004"

                    Case Is = "EXT"
                        SERV = "AD001"

                    Case Is = "CU"
                        SERV = "CAP008"

                    Case Is = "LAB"
                        SERV = "JU018"

                    Case Is = "G"
                        SERV = "AD009"

                    Case Is = "ORD"
                        SERV = "AD001"

                End Select
            End If

            Return SERV
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds the entries for one invoice. rowFactura may come from different sources, so each
    ''' value is taken from the first listed column that exists and is not DBNull. EsCancelacion and
    ''' Estatus go unchanged to both builders, where they choose search keys, reference text and the
    ''' charge or credit side; frmGenPoliza makes every entry's NumPoliza 0 instead of the folio.
    ''' Any failure, including a missing configuration or an invoice with no detail lines, raises an
    ''' exception and no list is returned.
    ''' </summary>
    Public Function ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(ePoliza_DatasetPxP As eBook.BusinessLayer.CLS_BookDataset,
                                                                         FechaPoliza As Date,
                                                                         nextFolioPxP As Integer,
                                                                         rowFactura As System.Data.DataRow,
                                                                         Estatus As String,
                                                                         EsCancelacion As Boolean,
                                                                         Optional frmGenPoliza As Boolean = False) As List(Of CLS_PolizaInfo)

        Try

            Dim lstPolizasInfo As New List(Of CLS_PolizaInfo)

            ' The general CxC configuration is loaded only when it is absent or its Id is not
            ' positive, so repeated calls on one instance reuse it.
            If ConfigGralCxCInfo Is Nothing OrElse Not ConfigGralCxCInfo.Id > 0 Then CargaConfiguracionGeneralCxC()
            ' Runs before any entry is built; both builders copy MesProceso and AnioProceso into
            ' each record.
            CargaMesAñoProceso()
            ' One capture id per call: every entry in the returned list carries this same
            ' IdCapturaContable.
            IdCapturaContable = ObtenIdCapturaDePoliza()

            Dim SerieReferenciaHeadFact As String = String.Empty
            Dim TotalAPagarFact As Double = 0
            Dim ClienteName As String = String.Empty
            Dim FolioFactura As Integer
            ' Must be set before the builders run, since they read the field rather than this
            ' parameter.
            FechaPoliza_ = FechaPoliza

            'Carga la informacion de la factura
            If rowFactura IsNot Nothing Then 'selecciono opcion de excel

                ' Series order is FolioSeries, then FolioSerie, then SerieReferencia; a row with
                ' FolioSeries DBNull and FolioSerie "PS" yields "PS". With none present the series
                ' is "", and every series-based fallback then returns "".
                SerieReferenciaHeadFact = If(rowFactura.Table.Columns.Contains("FolioSeries") AndAlso Not IsDBNull(rowFactura("FolioSeries")), rowFactura("FolioSeries"),
                                        If(rowFactura.Table.Columns.Contains("FolioSerie") AndAlso Not IsDBNull(rowFactura("FolioSerie")), rowFactura("FolioSerie"),
                                        If(rowFactura.Table.Columns.Contains("SerieReferencia") AndAlso Not IsDBNull(rowFactura("SerieReferencia")), rowFactura("SerieReferencia"), "")))

                ' Folio is taken from FolioNumber, then NumReferencia, and converted to Integer on
                ' assignment.
                FolioFactura = If(rowFactura.Table.Columns.Contains("FolioNumber") AndAlso Not IsDBNull(rowFactura("FolioNumber")), rowFactura("FolioNumber"),
                                                If(rowFactura.Table.Columns.Contains("NumReferencia") AndAlso Not IsDBNull(rowFactura("NumReferencia")), rowFactura("NumReferencia"), ""))

                ' Saldo is tried before TotalAPagar so a partly paid invoice is posted for its
                ' outstanding balance. Cargo, Credito or Abono are read only when neither of those
                ' columns has a value.
                TotalAPagarFact = If(rowFactura.Table.Columns.Contains("Saldo") AndAlso Not IsDBNull(rowFactura("Saldo")), rowFactura("Saldo"),
                                                If(rowFactura.Table.Columns.Contains("TotalAPagar") AndAlso Not IsDBNull(rowFactura("TotalAPagar")), rowFactura("TotalAPagar"),
                                                   If((rowFactura.Table.Columns.Contains("Cargo") OrElse rowFactura.Table.Columns.Contains("Abono")), If(rowFactura.Table.Columns.Contains("Cargo") AndAlso Not IsDBNull(rowFactura("Cargo")), rowFactura("Cargo"), If(rowFactura.Table.Columns.Contains("Credito") AndAlso Not IsDBNull(rowFactura("Credito")), rowFactura("Credito"), If(rowFactura.Table.Columns.Contains("Abono") AndAlso Not IsDBNull(rowFactura("Abono")), rowFactura("Abono"), 0))), "")))

                ' Client name tries ReceptorName, ReferPoliza, NombreComercial and RazonSocial in
                ' that order; it appears only in the reference text the builders write, and ""
                ' leaves the name out.
                ClienteName = If(rowFactura.Table.Columns.Contains("ReceptorName") AndAlso Not IsDBNull(rowFactura("ReceptorName")), rowFactura("ReceptorName"),
                                            If(rowFactura.Table.Columns.Contains("ReferPoliza") AndAlso Not IsDBNull(rowFactura("ReferPoliza")), rowFactura("ReferPoliza"),
                                            If(rowFactura.Table.Columns.Contains("NombreComercial") AndAlso Not IsDBNull(rowFactura("NombreComercial")), rowFactura("NombreComercial"), If(rowFactura.Table.Columns.Contains("RazonSocial") AndAlso Not IsDBNull(rowFactura("RazonSocial")), rowFactura("RazonSocial"), ""))))

            Else
                'aun no es posible reactivar cuando se generaron desde documentos
            End If

            'Obtenemos la Informacion de la factura
            ObtenInfoFACTURA(SerieReferenciaHeadFact, FolioFactura)

            ' DepartamentoFactura and ServicioFactura are read right after the lookup call; a
            ' blank department falls back to the series default, so "PS" with no department gives
            ' "04".
            Dim DEPTO = ObtenDeptoContable(DepartamentoFactura)
            If DEPTO.ToString().Trim() = "" Then
                DEPTO = ObtenDeptoVacio(SerieReferenciaHeadFact)
            End If

            Dim SERVICIO As Object = ServicioFactura
            ' A service of "." counts as empty, the same as blank or whitespace.
            If SERVICIO.ToString().Trim() = "" Or SERVICIO.ToString().Trim() = "." Then
                SERVICIO = ObtenServicioVacio(SerieReferenciaHeadFact)
            End If

            'Inserta el cargo y abono en la poliza(auxiliar) por movimiento de la factura/importe/det
            Dim totalImporte As Double = TotalAPagarFact

            'Obtenemos la Informacion de la factura
            ObtenInfoFACTURA(SerieReferenciaHeadFact, FolioFactura)

            ' Inside the detail loop DEPTO and SERVICIO are reassigned per product before any
            ' builder reads them, so the values resolved here are replaced on each line.
            DEPTO = ObtenDeptoContable(DepartamentoFactura)
            If DEPTO.ToString().Trim() = "" Then
                DEPTO = ObtenDeptoVacio(SerieReferenciaHeadFact)
            End If

            SERVICIO = ServicioFactura
            If SERVICIO.ToString().Trim() = "" Or SERVICIO.ToString().Trim() = "." Then
                SERVICIO = ObtenServicioVacio(SerieReferenciaHeadFact)
            End If

            ' Read once per invoice; if the configuration book has no header row, an exception
            ' stops the call before any entry is built.
            Dim CuentaFacturasPendientesDeCobro As String = ObtenCtaFctPendCobro()

            ' This overload returns the invoice document whose detail table supplies the product
            ' lines.
            Dim book As eBook.BusinessLayer.CLS_Book_Document = ObtenInfoFACTURA(SerieReferenciaHeadFact, FolioFactura)
            Dim dtDet As DataTable = book.dtDet
            If dtDet IsNot Nothing AndAlso dtDet.Rows.Count > 0 Then
                ' Scales each line to the amount being posted. With Saldo 500 and TotalAPagar 1000
                ' the ratio is 0.5, so an Importe of 200 posts 100. When TotalAPagar is 0 the
                ' ratio is infinite or NaN, and CDec raises an OverflowException.
                Dim porcImporte As Double = (totalImporte / TotalAPagar)
                ' Each detail row appends two entries, the charge and then the credit, both for
                ' the same amount, department and service, so the list holds two entries per line
                ' in that order.
                For Each rowx As DataRow In dtDet.Rows
                    ' A DBNull Importe posts 0, which the builders treat as a non-negative amount.
                    Dim CantidadAbonar As Decimal = CDec(If(IsDBNull(rowx("Importe")), 0, rowx("Importe") * porcImporte))
                    Dim CveConceptoServicio As String = rowx("ClaveProducto").ToString().Trim()
                    ObtenProducto(CveConceptoServicio)
                    ' The service on every entry is the product's own key; the series default is
                    ' used only when that key is blank or ".".
                    SERVICIO = CveConceptoServicio
                    ' Department comes from the product's Departamento column; a blank value falls
                    ' back to the series default below, and a value still blank becomes "50"
                    ' inside the builders.
                    DEPTO = ObtenDepartamento_eProduct(CveConceptoServicio)
                    ' Product lookup by Clave with quotes doubled; CveCtaContable gives the income
                    ' account for the credit entry, or "" when the product is not found.
                    Dim eProductCarga As New eBook.BusinessLayer.CLS_BookDataset("eProduct", $"Clave = '{CveConceptoServicio.Replace("'", "''")}'")
                    Dim CveCtaIngreso As String = If(eProductCarga.HeaderTable IsNot Nothing AndAlso eProductCarga.HeaderTable.Rows.Count > 0, eProductCarga.HeaderTable.Rows(0)("CveCtaContable").ToString(), "")
                    Dim CveDeptoeProduct As String = If(eProductCarga.HeaderTable IsNot Nothing AndAlso eProductCarga.HeaderTable.Rows.Count > 0, eProductCarga.HeaderTable.Rows(0)("CveDepto").ToString(), "")

                    ' Despite its name this holds the product's income account, which goes to the
                    ' credit builder, while the charge builder gets the pending-collection
                    ' account.
                    Dim CuentaContableCliente As String = CveCtaIngreso
                    If DEPTO.ToString().Trim() = "" Then
                        DEPTO = ObtenDeptoVacio(SerieReferenciaHeadFact)
                    End If

                    If SERVICIO.ToString().Trim() = "" Or SERVICIO.ToString().Trim() = "." Then
                        SERVICIO = ObtenServicioVacio(SerieReferenciaHeadFact)
                    End If

                    If CuentaContableCliente.ToString().Trim() = "" Then
                        ' A product with no income account uses the series account, so "LAB" gives
                        ' "415001"; an unknown series leaves it "".
                        CuentaContableCliente = ObtenCtaIngresosVacio(SerieReferenciaHeadFact)
                    End If

                    'Inserta en el Auxiliar el CARGO/Factura por Pagar para aplicar el PAGO A LA FACTURA
                    lstPolizasInfo.Add(InsertaPagoFacturaCxC_CargoFACTURASPDTESCOBRO(CuentaFacturasPendientesDeCobro, FolioFactura, CantidadAbonar, FolioFactura,
                                                                             SerieReferenciaHeadFact, DEPTO, SERVICIO,
                                                                             EsCancelacion, Estatus, ClienteName, frmGenPoliza))
                    If CuentaContableCliente.ToString().Trim() = "" Then
                        CuentaContableCliente = ObtenCtaIngresosVacio(SerieReferenciaHeadFact)
                    End If
                    ' Same amount and flags as the charge just added, so the two entries offset
                    ' each other in the policy.
                    lstPolizasInfo.Add(InsertaPagoFacturaCxC_CreditoINGRESOCUOTAS(CuentaContableCliente, FolioFactura, CantidadAbonar, FolioFactura,
                                                                             SerieReferenciaHeadFact, DEPTO, SERVICIO,
                                                                             EsCancelacion, Estatus, ClienteName, frmGenPoliza))

                Next
            Else
                ' Raised when the document has no detail table or it is empty, so an invoice with
                ' no products produces no entries.
                Throw New Exception($"Factura no tiene productos")
            End If

            Return lstPolizasInfo

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    'Obtiene la configuracion de la cuenta contable para las facturas proceso de cobro
    Public Function ObtenCtaFctPendCobro() As String
        ' Reads document 1 of the ConfigCOPAContabiliz book and returns its CuentaFctPendCb value,
        ' trimmed. A missing header row raises an exception naming the setting; a present but
        ' blank value is returned as "".
        Dim CveCtaFctPendCb As String = ""

        Try
            Dim ConfigBook As New eBook.BusinessLayer.CLS_Book_Document(BAL_Book.GetBook("ConfigCOPAContabiliz"))
            ConfigBook.SetNumDocto(1)
            If ConfigBook.dtEnc IsNot Nothing AndAlso ConfigBook.dtEnc.Rows.Count > 0 Then
                CveCtaFctPendCb = ConfigBook.dtEnc.Rows(0)("CuentaFctPendCb").ToString().Trim()
            Else
                Throw New Exception($"Configurar <CuentaFctPendCb> en book: 'configCOPAcontabiliz'")
            End If

            Return CveCtaFctPendCb
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed Departamento of the eProduct record whose Clave matches, or "" when none
    ''' matches; Nothing is treated as an empty key. The detail loop reads CveDepto from the same
    ''' book separately.
    ''' </summary>
    Public Function ObtenDepartamento_eProduct(CveConceptoServicio As String) As String
        Dim DeptoProduct As String = ""

        Try
            Dim eProductCarga As New eBook.BusinessLayer.CLS_BookDataset("eProduct", $"Clave = '{If(CveConceptoServicio, "").Replace("'", "''")}'")
            If eProductCarga.HeaderTable IsNot Nothing AndAlso eProductCarga.HeaderTable.Rows.Count > 0 Then
                DeptoProduct = eProductCarga.HeaderTable.Rows(0)("Departamento").ToString().Trim()
            End If

            Return DeptoProduct

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Shared, so it needs no instance. Gives the default income account per series, with the same
    ''' exact matching as the other series tables: "CU" and "ORD" both give "414001", "G" gives
    ''' "430001", and anything else gives "".
    ''' </summary>
    Public Shared Function ObtenCtaIngresosVacio(SerieReferencia As String) As String
        Dim CUENTA As String = ""

        Try
            If SerieReferencia.ToString().Trim() <> "" Then
                Select Case SerieReferencia
                    Case Is = "PS"
                        CUENTA = "417001"

                    Case Is = "EXT"
                        CUENTA = "412001"

                    Case Is = "CU"
                        CUENTA = "414001"

                    Case Is = "LAB"
                        CUENTA = "415001"

                    Case Is = "G"
                        CUENTA = "430001"

                    Case Is = "ORD"
                        CUENTA = "414001"
                End Select
            End If

            Return CUENTA
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds, without saving, the entry for the pending-collection account. Search keys follow
    ''' Estatus: blank gives "PAGO", "F" gives "FAC_AUX", "P" gives "PAGO_AUX", and any other value,
    ''' such as "C", leaves them "". A cancellation replaces both with "CAN_AUX", or with "CAN" when
    ''' Estatus is blank.
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_CargoFACTURASPDTESCOBRO(CuentaFacturasPendientesDeCobro As String,
                                                                    NumFactura As Integer, CantidadAbonar As Double,
                                                                    NumFacturaEncPol As Integer, SerieFactura As String,
                                                                    CveDepartamentoContable As String, CveConceptoServicio As String,
                                                                    Optional EsCancelacion As Boolean = False,
                                                                    Optional ByVal Estatus As String = "",
                                                                    Optional ReceptorName As String = "",
                                                                    Optional ByVal frmGenPoliza As Boolean = False) As CLS_PolizaInfo

        Try
            Dim Info As New CLS_PolizaInfo
            With Info
                Dim busqueda As String = String.Empty
                If String.IsNullOrWhiteSpace(Estatus) Then 'PAGAnalizaPxPPoliza
                    busqueda = "PAGO"
                Else
                    Select Case Estatus   'PAGAnalizaPxPPoliza
                        Case Is = "F"
                            busqueda = "FAC_AUX"
                        Case Is = "P"
                            busqueda = "PAGO_AUX"
                    End Select
                End If
                .CveBusqueda1 = busqueda
                .CveBusqueda2 = busqueda
                If EsCancelacion Then
                    .CveBusqueda1 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                    .CveBusqueda2 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                End If
                ' Blank Estatus is stored as "P", but the later side choice tests the raw
                ' argument, so a blank Estatus follows the non-"P" branches there.
                .Estatus = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus)
                .CveCtaContable = CuentaFacturasPendientesDeCobro
                .EstatusDet = 0
                ' For "F" the reference is "FAC/" plus series, folio, a space and the client name;
                ' series PS with folio 12 gives "FAC/PS12 " followed by the name. Other statuses
                ' get the pending-collection text with the account appended.
                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = "F" Then '18/julio/2017
                    .ReferenciaMovto = "FAC/" & SerieFactura & NumFactura & " " & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "") '23/julio/2017
                Else
                    .ReferenciaMovto = "FACTURAS PDTES. DE COBRO/" & SerieFactura & NumFactura & " #Cuenta Cliente: " & CuentaFacturasPendientesDeCobro
                End If
                ' Estatus "C" and cancellations overwrite the reference chosen above, and these
                ' texts join the folio and client name with no separator.
                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = "C" Then '4/enero/2019
                    .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                ElseIf EsCancelacion Then
                    If Estatus = "P" Then
                        .ReferenciaMovto = "CANCELA PAG/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    Else
                        .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    End If
                End If

                Dim cuentaBL As New CLS_CuentaContableBAL
                'busca descripcion de la CuentaPlan
                Dim cuenta As CLS_CuentaContableInfo = cuentaBL.GetCuentaInfo(.CveCtaContable)
                .DescripCuenta = cuenta.Descripcion
                .SerieReferencia = SerieFactura
                ' An empty department is stored as "50".
                .CveDepartamento = If(CveDepartamentoContable = "", "50", CveDepartamentoContable)
                .CopaConceptoServicio = CveConceptoServicio
                ' The policy date comes from the field set by ContabilizaPFCxC_ALDEVIAPOLIZA_AUX,
                ' while the movement date is the current time.
                .FechaPoliza = FechaPoliza_
                .FechaMovto = Now
                .FolioPoliza = 0
                ' frmGenPoliza stores 0 as the policy number; otherwise the invoice folio is used.
                .NumPoliza = If(frmGenPoliza, 0, NumFacturaEncPol)
                .IdCapturaContable = IdCapturaContable
                ' Every entry is numbered movement 1, so the two entries of a line and all lines
                ' of an invoice share this value.
                .NumMovimiento = 1
                ' A cancellation posts the amount as a credit, or as a charge for Estatus "P".
                ' Otherwise a non-negative amount is a charge, or a credit for "P". A
                ' negative amount is negated and goes to the charge side for "P" and the credit
                ' side for anything else, so -150 with "F" becomes a credit of 150.
                If EsCancelacion Then
                    If Estatus = "P" Then
                        .Credito = 0
                        .Cargo = CantidadAbonar
                    Else
                        .Cargo = 0
                        .Credito = CantidadAbonar
                    End If
                Else
                    If Not CantidadAbonar < 0 Then
                        If Estatus = "P" Then
                            .Credito = CantidadAbonar
                            .Cargo = 0
                        Else
                            .Cargo = CantidadAbonar
                            .Credito = 0
                        End If
                    Else
                        If Estatus = "P" Then 'PAGAnalizaPxPPoliza
                            .Credito = 0
                            .Cargo = CantidadAbonar * -1
                        Else
                            .Cargo = 0
                            .Credito = CantidadAbonar * -1
                        End If
                    End If
                End If
                .NumReferencia = NumFactura
                ' TipoMovimiento gets the same defaulted status as Estatus.
                .TipoMovimiento = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus)
                .ReferPoliza = ""
                .MesProceso = MesProceso
                .AnioProceso = AnioProceso
            End With

            Return Info

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds the income-account entry with the same search keys, status, department default and
    ''' numbering rules as the charge builder. When Estatus is not "F", its reference is "INGRESO
    ''' CUOTAS FACTURA/" plus series and folio, with no account suffix.
    ''' </summary>
    Private Function InsertaPagoFacturaCxC_CreditoINGRESOCUOTAS(CuentaIngresosAldevia As String,
                                                                    NumFactura As Integer, CantidadAbonar As Double,
                                                                    NumFacturaEncPol As Integer, SerieFactura As String,
                                                                    CveDepartamentoContable As String, CveConceptoServicio As String,
                                                                    Optional EsCancelacion As Boolean = False, Optional ByVal Estatus As String = "",
                                                                    Optional ReceptorName As String = "",
                                                                    Optional ByVal frmGenPoliza As Boolean = False) As CLS_PolizaInfo
        Try
            Dim Info As New CLS_PolizaInfo
            With Info
                Dim busqueda As String = String.Empty
                If String.IsNullOrWhiteSpace(Estatus) Then 'PAGAnalizaPxPPoliza
                    busqueda = "PAGO"
                Else
                    Select Case Estatus   'PAGAnalizaPxPPoliza
                        Case Is = "F"
                            busqueda = "FAC_AUX"
                        Case Is = "P"
                            busqueda = "PAGO_AUX"
                    End Select
                End If
                .CveBusqueda1 = busqueda
                .CveBusqueda2 = busqueda
                If EsCancelacion Then
                    .CveBusqueda1 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                    .CveBusqueda2 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                End If
                .Estatus = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus)
                .CveCtaContable = CuentaIngresosAldevia
                .EstatusDet = 0
                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = "F" Then '18/julio/2017
                    .ReferenciaMovto = "FAC/" & SerieFactura & NumFactura & " " & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "") '23/julio/2017
                Else
                    .ReferenciaMovto = "INGRESO CUOTAS FACTURA/" & SerieFactura & NumFactura
                End If
                If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = "C" Then '4/enero/2019
                    .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                ElseIf EsCancelacion Then
                    If Estatus = "P" Then
                        .ReferenciaMovto = "CANCELA PAG/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    Else
                        .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    End If
                End If

                Dim cuentaBL As New CLS_CuentaContableBAL
                'busca descripcion de la CuentaPlan
                Dim cuenta As CLS_CuentaContableInfo = cuentaBL.GetCuentaInfo(.CveCtaContable)
                .DescripCuenta = cuenta.Descripcion
                .SerieReferencia = SerieFactura
                .CveDepartamento = If(CveDepartamentoContable = "", "50", CveDepartamentoContable)
                .CopaConceptoServicio = CveConceptoServicio
                .FechaPoliza = FechaPoliza_
                .FechaMovto = Now
                .FolioPoliza = 0
                .NumPoliza = If(frmGenPoliza, 0, NumFacturaEncPol)
                .IdCapturaContable = IdCapturaContable
                .NumMovimiento = 1
                ' Every side choice mirrors the charge builder's, so each pair balances. With 100:
                ' Estatus "F" gives Credito 100 here and Cargo 100 there, and "P" swaps them. A
                ' cancellation with "F" gives Cargo 100 here, and -100 with "F" also gives Cargo
                ' 100 here.
                If EsCancelacion Then
                    If Estatus = "P" Then
                        .Credito = CantidadAbonar
                        .Cargo = 0
                    Else
                        .Cargo = CantidadAbonar
                        .Credito = 0
                    End If
                Else
                    If Not CantidadAbonar < 0 Then
                        If Estatus = "P" Then 'PAGAnalizaPxPPoliza
                            .Credito = 0
                            .Cargo = CantidadAbonar
                        Else
                            .Cargo = 0
                            .Credito = CantidadAbonar
                        End If
                    Else
                        If Estatus = "P" Then 'PAGAnalizaPxPPoliza
                            .Credito = CantidadAbonar * -1
                            .Cargo = 0
                        Else
                            .Cargo = CantidadAbonar * -1
                            .Credito = 0
                        End If
                    End If
                End If
                .NumReferencia = NumFactura
                .TipoMovimiento = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus)
                .ReferPoliza = ""
                .MesProceso = MesProceso
                .AnioProceso = AnioProceso
            End With

            Return Info

        Catch ex As Exception
            Throw ex
        End Try

    End Function

End Class
End Namespace
