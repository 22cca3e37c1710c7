' Builds the balanced accounting entries (CLS_PolizaInfo) for one receivable invoice. For each
' product detail row there is a charge to the pending-collection account and an opposite entry to
' an income account, both for that row's share of the amount. ContabilizaPFCxC_ALDEVIAPOLIZA_AUX
' reads series, number, amount and receptor from a data row, takes the detail table from
' ObtenInfoFACTURA, and scales each detail Importe by the row amount over the stored invoice
' total. It resolves department, service and income account from eProduct, with per-series
' defaults. The two private builders choose reference text, search keys and the Cargo/Credito side
' from status and cancellation, and read FechaPoliza_, IdCapturaContable, MesProceso and
' AnioProceso, which the driver sets before its loop.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos
Namespace BusinessLayer.Procesos.Aldevia
    ''' <summary>
    ''' Uses ConfigGralCxCInfo, IdCapturaContable, MesProceso and AnioProceso, which it reads and
    ''' assigns without declaring them in this class.
    ''' </summary>
    Public Class CLS_ContabilizaBAL
        Inherits Procesos.CLS_ContabilizaBAL

        ''' <summary>
        ''' Date for the entries being built. It is set at the start of each posting call and copied
        ''' into every entry's FechaPoliza, so the builders depend on that call having run first.
        ''' </summary>
        Private FechaPoliza_ As Date


        ''' <summary>
        ''' Returns entries in pairs, charge then income, one pair per detail row, so 3 detail rows
        ''' give 6 entries. With frmGenPoliza true, every entry's NumPoliza is 0 instead of the
        ''' invoice number. If the invoice has no detail rows, it throws instead of returning a
        ''' list.
        ''' </summary>
        Public Overloads Function ContabilizaPFCxC_ALDEVIAPOLIZA_AUX(ByVal ePoliza_DatasetPxP As CLS_BookDataset, ByVal FechaPoliza As Date, ByVal nextFolioPxP As Integer,
                                 ByVal rowFactura As DataRow, ByVal Estatus As String, ByVal EsCancelacion As Boolean, ByVal Optional frmGenPoliza As Boolean = False) As List(Of CLS_PolizaInfo)

            Try
                Dim PolizaFacCxC As List(Of CLS_PolizaInfo)
                PolizaFacCxC = New List(Of CLS_PolizaInfo)
                Dim CveDepartamentoContable As String
                Dim id As Integer
                ' The receivables configuration is loaded only when it is missing or has no
                ' positive Id, so repeated calls reuse it.
                If ConfigGralCxCInfo Is Nothing OrElse ConfigGralCxCInfo.Id <= 0 Then
                    CargaConfiguracionGeneralCxC() ''carga la configuracion general en cuentas por cobrar
                End If
                ' The process period and capture id are refreshed on every call; each entry built
                ' below copies them.
                CargaMesAñoProceso()
                IdCapturaContable = ObtenIdCapturaDePoliza()
                Dim serieFact As String = String.Empty
                Dim MontoAPagar As Double = 0
                Dim ReceptorNames As String = String.Empty
                ' Stored in the field because the builders read the date from there, not from a
                ' parameter.
                FechaPoliza_ = FechaPoliza
                ' With no row, series stays empty, id 0 and amount 0. Given a nonzero invoice
                ' total, the scaling factor below is then 0 and every entry carries a zero amount.
                If Not (rowFactura Is Nothing) Then

                    ' The series comes from FolioSeries, then FolioSerie, then SerieReferencia. A
                    ' missing column or DBNull moves on to the next one, ending at an empty
                    ' string.
                    serieFact = If(rowFactura.Table.Columns.Contains("FolioSeries") AndAlso Not IsDBNull(rowFactura.Item("FolioSeries")), rowFactura.Item("FolioSeries"),
                                                            If(rowFactura.Table.Columns.Contains("FolioSerie") AndAlso Not IsDBNull(rowFactura.Item("FolioSerie")), rowFactura.Item("FolioSerie"),
                                                            If(rowFactura.Table.Columns.Contains("SerieReferencia") AndAlso Not IsDBNull(rowFactura.Item("SerieReferencia")), rowFactura.Item("SerieReferencia"), "")))
                    ' The number comes from FolioNumber, then NumReferencia. If neither holds a
                    ' value, the empty-string fallback cannot convert to Integer and the call
                    ' fails.
                    id = If(rowFactura.Table.Columns.Contains("FolioNumber") AndAlso Not IsDBNull(rowFactura.Item("FolioNumber")), rowFactura.Item("FolioNumber"),
                                                            If(rowFactura.Table.Columns.Contains("NumReferencia") AndAlso Not IsDBNull(rowFactura.Item("NumReferencia")), rowFactura.Item("NumReferencia"), ""))
                    ' The amount is taken from Saldo first, then TotalAPagar, then the Cargo,
                    ' Credito or Abono column.
                    MontoAPagar = If(rowFactura.Table.Columns.Contains("Saldo") AndAlso Not IsDBNull(rowFactura.Item("Saldo")), rowFactura.Item("Saldo"),
                                                            If(rowFactura.Table.Columns.Contains("TotalAPagar") AndAlso Not IsDBNull(rowFactura.Item("TotalAPagar")), rowFactura.Item("TotalAPagar"),
                                                            If(rowFactura.Table.Columns.Contains("Cargo") OrElse rowFactura.Table.Columns.Contains("Abono"), If(rowFactura.Table.Columns.Contains("Cargo") AndAlso Not IsDBNull(rowFactura.Item("Cargo")), rowFactura.Item("Cargo"), If(rowFactura.Table.Columns.Contains("Credito") AndAlso Not IsDBNull(rowFactura.Item("Credito")), rowFactura.Item("Credito"), If(rowFactura.Table.Columns.Contains("Abono") AndAlso Not IsDBNull(rowFactura.Item("Abono")), rowFactura.Item("Abono"), 0))), "")))
                    ' The receptor name is taken from ReceptorName, then ReferPoliza, then
                    ' NombreComercial, then RazonSocial, and is "" otherwise.
                    ReceptorNames = If(rowFactura.Table.Columns.Contains("ReceptorName") AndAlso Not IsDBNull(rowFactura.Item("ReceptorName")), rowFactura.Item("ReceptorName"),
                                        If(rowFactura.Table.Columns.Contains("ReferPoliza") AndAlso Not IsDBNull(rowFactura.Item("ReferPoliza")), rowFactura.Item("ReferPoliza"),
                                                                         If(rowFactura.Table.Columns.Contains("NombreComercial") AndAlso Not IsDBNull(rowFactura.Item("NombreComercial")), rowFactura.Item("NombreComercial"),
                                                                            If(rowFactura.Table.Columns.Contains("RazonSocial") AndAlso Not IsDBNull(rowFactura.Item("RazonSocial")),
                                                                            rowFactura.Item("RazonSocial"), ""))))
                End If

                ObtenInfoFACTURA(serieFact, id)

                ' The invoice department is mapped through book 217. A blank result falls back to
                ' the per-series default.
                CveDepartamentoContable = ObtenDeptoContable(_DepartamentoFactura)
                If CveDepartamentoContable.ToString.Trim = "" Then
                    CveDepartamentoContable = ObtenDeptoVacio(serieFact)
                End If
                Dim CveConceptoServicio = _ServicioFactura
                ' A blank or "." service counts as unset and is replaced by the series default.
                If CveConceptoServicio.ToString.Trim = "" Or CveConceptoServicio.ToString.Trim = "." Then
                    CveConceptoServicio = ObtenServicioVacio(serieFact)
                End If


                ' Numerator of the scaling factor computed inside the loop.
                Dim TotalAPagar = MontoAPagar

                ' The same lookup and defaults are applied again. Inside the loop, department and
                ' service are then replaced per product.
                ObtenInfoFACTURA(serieFact, id)

                CveDepartamentoContable = ObtenDeptoContable(_DepartamentoFactura)
                If CveDepartamentoContable.ToString.Trim = "" Then
                    CveDepartamentoContable = ObtenDeptoVacio(serieFact)
                End If
                CveConceptoServicio = _ServicioFactura
                If CveConceptoServicio.ToString.Trim = "" Or CveConceptoServicio.ToString.Trim = "." Then
                    CveConceptoServicio = ObtenServicioVacio(serieFact)
                End If

                ' Looked up once per invoice, so every charge entry uses the same
                ' pending-collection account. Throws if the configuration book has no header row.
                Dim CuentaFacturasPendientesCobro = ObtenCtaFctPendCobro()
                Dim dtDet = ObtenInfoFACTURA(serieFact, id).dtDet

                ' Nothing or an empty detail table leads to the exception below, so a partial list
                ' is never returned for such an invoice.
                If dtDet IsNot Nothing AndAlso dtDet.Rows.Count > 0 Then
                    ' Share of the invoice being posted. Example: row amount 500 and invoice total
                    ' 1000 give 0.5, so a detail Importe of 300 posts 150. A zero total makes this
                    ' Double division infinite or NaN, and the Decimal conversion below then
                    ' fails.
                    Dim fact As Double = TotalAPagar / _TotalAPagar
                    For Each row As DataRow In dtDet.Rows

                        ' A DBNull Importe counts as 0. Otherwise the scaled value is converted to
                        ' Decimal and later passed to the builders as Double.
                        Dim ImporteDet As Decimal = If(IsDBNull(row("Importe")), 0, (row("Importe") * fact))
                        Dim cveProd As String = row("ClaveProducto").ToString.Trim
                        Dim prodReg = ObtenProducto(cveProd)
                        ' For each row, the service becomes the product key and the department
                        ' comes from the product's eProduct record, overriding the invoice-level
                        ' values found above.
                        CveConceptoServicio = cveProd
                        CveDepartamentoContable = ObtenDepartamento_eProduct(cveProd)
                        ' Quotes in the key are doubled so the filter literal stays valid. A product
                        ' missing from eProduct gives a blank account, so the series default applies.
                        Dim book_eProduct = New CLS_BookDataset("eProduct", String.Format("Clave = '{0}'", cveProd.Replace("'", "''")))
                        Dim CveCtaContable As String = If(book_eProduct.HeaderTable IsNot Nothing AndAlso book_eProduct.HeaderTable.Rows.Count > 0, book_eProduct.HeaderTable.Rows(0)("CveCtaContable").ToString, "")
                        Dim CveDepto As String = If(book_eProduct.HeaderTable IsNot Nothing AndAlso book_eProduct.HeaderTable.Rows.Count > 0, book_eProduct.HeaderTable.Rows(0)("CveDepto").ToString, "")
                        Dim CveCtaIngresos As String = CveCtaContable
                        ' A blank product department falls back to the series default. An unknown
                        ' series leaves it blank, and the builders then store "50".
                        If CveDepartamentoContable.ToString.Trim = "" Then
                            CveDepartamentoContable = ObtenDeptoVacio(serieFact)
                        End If
                        ' Because the service is now the product key, this applies only to a blank
                        ' or "." key.
                        If CveConceptoServicio.ToString.Trim = "" Or CveConceptoServicio.ToString.Trim = "." Then
                            CveConceptoServicio = ObtenServicioVacio(serieFact)
                        End If
                        ' A product with no account uses the series income account. Example:
                        ' series "LAB" gives "415001".
                        If CveCtaContable.ToString.Trim = "" Then
                            CveCtaIngresos = ObtenCtaIngresosVacio(serieFact)
                        End If
                        ' Charge side. The invoice number serves both as the reference number and,
                        ' unless frmGenPoliza is set, as NumPoliza.
                        PolizaFacCxC.Add(Me.InsertaPagoFacturaCxC_CargoFACTURASPDTESCOBRO(CuentaFacturasPendientesCobro, id, ImporteDet, id, serieFact, CveDepartamentoContable, CveConceptoServicio, EsCancelacion, Estatus, ReceptorNames, frmGenPoliza)) 'Insertar la poliza contable cargo a cta. FACTURASPDTESCOBRO
                        If CveCtaIngresos.ToString.Trim = "" Then
                            CveCtaIngresos = ObtenCtaIngresosVacio(serieFact)
                        End If
                        ' Income side, with the same amount. Its Cargo/Credito choice mirrors the
                        ' charge entry, so each pair balances.
                        PolizaFacCxC.Add(Me.InsertaPagoFacturaCxC_CreditoINGRESOCUOTAS(CveCtaIngresos, id, ImporteDet, id, serieFact, CveDepartamentoContable, CveConceptoServicio, EsCancelacion, Estatus, ReceptorNames, frmGenPoliza)) 'Insertar la poliza contable credito a cta. INGRESOCUOTAS
                    Next
                Else
                    Throw New Exception("Factura no tiene productos")
                End If
                Return PolizaFacCxC
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Invoice department, filled from header column Departamento by
        ''' ObtenInfoFACTURA(CLS_Book_Document) and read by the posting method.
        ''' </summary>
        Private _DepartamentoFactura As String = ""
        Public Property DepartamentoFactura() As String
            Get
                Return _DepartamentoFactura
            End Get
            Set(ByVal value As String)
                _DepartamentoFactura = value
            End Set
        End Property
        ''' <summary>
        ''' Invoice service concept, filled from header column Observaciones3. The posting method
        ''' treats blank or "." as unset.
        ''' </summary>
        Private _ServicioFactura As String = ""
        Public Property ServicioFactura() As String
            Get
                Return _ServicioFactura
            End Get
            Set(ByVal value As String)
                _ServicioFactura = value
            End Set
        End Property
        ''' <summary>
        ''' Invoice total used as the denominator of the scaling factor. A value of 0 makes that
        ''' factor non-finite.
        ''' </summary>
        Private _TotalAPagar As Double = 0
        Public Property TotalAPagar() As Double
            Get
                Return _TotalAPagar
            End Get
            Set(ByVal value As Double)
                _TotalAPagar = value
            End Set
        End Property
        ''' <summary>
        ''' Maps an operating department key to the accounting department. It filters book 217 on
        ''' CveDepto and returns the first row's CveDepartamento, trimmed. No match gives "", and
        ''' Nothing is searched as an empty key.
        ''' </summary>
        Public Function ObtenDeptoContable(ByVal ClaveDeptoOperacion As String) As String
            Try
                Dim CveDeptoOperacion As String = ""
                ' Quotes are doubled so the key cannot break the filter literal.
                Dim dsDepto = New CLS_BookDataset(217, String.Format("CveDepto = '{0}'", If(ClaveDeptoOperacion, "").Replace("'", "''")))
                If dsDepto.HeaderTable IsNot Nothing AndAlso dsDepto.HeaderTable.Rows.Count > 0 Then
                    CveDeptoOperacion = dsDepto.HeaderTable.Rows(0).Item("CveDepartamento").ToString.Trim
                End If
                Return CveDeptoOperacion
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Resets the three invoice fields first, so a document without header rows leaves
        ''' department and service blank and the total 0, with nothing carried over from a previous
        ''' invoice. Otherwise it fills them from the first header row. It returns the detail table,
        ''' which may be Nothing.
        ''' </summary>
        Public Overloads Function ObtenInfoFACTURA(ByVal FacturaBookDocument As CLS_Book_Document) As DataTable
            _DepartamentoFactura = ""
            _ServicioFactura = ""
            _TotalAPagar = 0
            Try
                If FacturaBookDocument.dtEnc IsNot Nothing AndAlso FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                    _DepartamentoFactura = FacturaBookDocument.dtEnc.Rows(0)("Departamento").ToString.Trim
                    _ServicioFactura = FacturaBookDocument.dtEnc.Rows(0)("Observaciones3").ToString.Trim
                    ' This total is the denominator used to scale detail amounts in
                    ' ContabilizaPFCxC_ALDEVIAPOLIZA_AUX.
                    _TotalAPagar = FacturaBookDocument.dtEnc.Rows(0)("TotalAPagar")
                End If
                Return FacturaBookDocument.dtDet
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Default department per series, used when no department was found. The series is compared
        ''' as given, untrimmed: " PS" passes the blank check but matches no case and returns "".
        ''' EXT and CU share "05"; G and ORD share "02".
        ''' </summary>
        Public Function ObtenDeptoVacio(ByVal SerieReferencia As String) As String
            Try
                Dim CveDeptoOperacion As String = ""
                If SerieReferencia.ToString.Trim <> "" Then
                    Select Case SerieReferencia
                        Case "PS"
                            CveDeptoOperacion = "04"
                        Case "EXT"
                            CveDeptoOperacion = "05"
                        Case "CU"
                            CveDeptoOperacion = "05"
                        Case "LAB"
                            CveDeptoOperacion = "03"
                        Case "G"
                            CveDeptoOperacion = "02"
                        Case "ORD"
                            CveDeptoOperacion = "02"
                    End Select
                End If
                Return CveDeptoOperacion
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Default service concept per series, with the same matching and empty result as
        ''' ObtenDeptoVacio. EXT and ORD both give "AD001".
        ''' </summary>
        Public Function ObtenServicioVacio(ByVal SerieReferencia As String) As String
            Try
                Dim CveConceptoServicio As String = ""
                If SerieReferencia.ToString.Trim <> "" Then
                    Select Case SerieReferencia
                        Case "PS"
                            CveConceptoServicio = "INV004"
                        Case "EXT"
                            CveConceptoServicio = "AD001"
                        Case "CU"
                            CveConceptoServicio = "CAP008"
                        Case "LAB"
                            CveConceptoServicio = "JU018"
                        Case "G"
                            CveConceptoServicio = "AD009"
                        Case "ORD"
                            CveConceptoServicio = "AD001"
                    End Select
                End If
                Return CveConceptoServicio
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Reads the pending-collection account from document 1 of the ConfigCOPACONTABILIZ book. A
        ''' missing header row throws an exception naming the column to configure. A header whose
        ''' value is blank returns "".
        ''' </summary>
        Public Function ObtenCtaFctPendCobro() As String
            Try
                Dim CtaFctPendCobro As String = ""
                Dim Book As New CLS_Book_Document(New CLS_Book().GetBook(BookNames.ConfigCOPACONTABILIZ))
                Book.SetNumDocto(1)
                If Book.dtEnc IsNot Nothing AndAlso Book.dtEnc.Rows.Count > 0 Then
                    CtaFctPendCobro = Book.dtEnc.Rows(0).Item("CuentaFctPendCb").ToString.Trim
                Else
                    Throw New Exception("Configurar <CuentaFctPendCb> en book: 'configCOPAcontabiliz'")
                End If
                Return CtaFctPendCobro
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Returns the trimmed Departamento of the first eProduct record whose Clave matches the
        ''' product key, or "" when none matches. Quotes in the key are doubled for the filter.
        ''' </summary>
        Public Function ObtenDepartamento_eProduct(ByVal CveConceptoServicio As String) As String
            Try
                Dim CveDeptoOperacion As String = ""
                Dim ds_eProduct = New CLS_BookDataset("eProduct", String.Format("Clave = '{0}'", If(CveConceptoServicio, "").Replace("'", "''")))
                If ds_eProduct.HeaderTable IsNot Nothing AndAlso ds_eProduct.HeaderTable.Rows.Count > 0 Then
                    CveDeptoOperacion = ds_eProduct.HeaderTable.Rows(0).Item("Departamento").ToString.Trim
                End If
                Return CveDeptoOperacion
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Shared, so callers need no instance. Default income account per series, with the same
        ''' matching rules as ObtenDeptoVacio; CU and ORD both give "414001".
        ''' </summary>
        Public Shared Function ObtenCtaIngresosVacio(ByVal SerieReferencia As String) As String
            Try
                Dim CveCtaIngreso As String = ""
                If SerieReferencia.ToString.Trim <> "" Then
                    Select Case SerieReferencia
                        Case "PS"
                            CveCtaIngreso = "417001"
                        Case "EXT"
                            CveCtaIngreso = "412001"
                        Case "CU"
                            CveCtaIngreso = "414001"
                        Case "LAB"
                            CveCtaIngreso = "415001"
                        Case "G"
                            CveCtaIngreso = "430001"
                        Case "ORD"
                            CveCtaIngreso = "414001"
                    End Select
                End If
                Return CveCtaIngreso
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Fills and returns one CLS_PolizaInfo for the pending-collection account. Status values
        ''' handled are blank, "F", "P" and "C". A blank status is stored as "P". The cancellation
        ''' flag decides both the search keys and the Cargo/Credito side.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CargoFACTURASPDTESCOBRO(ByVal CuentaFacturasPendientesDeCobro As String, ByVal NumFactura As Integer, _
                                                                     ByVal CantidadAbonar As Double, ByVal NumFacturaEncPol As Integer, ByVal SerieFactura As String,
                                                                     ByVal CveDepartamentoContable As String, ByVal CveConceptoServicio As String,
                                                                     Optional ByVal EsCancelacion As Boolean = False, Optional ByVal Estatus As String = "", Optional ByVal ReceptorName As String = "", Optional ByVal frmGenPoliza As Boolean = False) As CLS_PolizaInfo
            Try
                Dim polizaInfo As New CLS_PolizaInfo

                With polizaInfo
                    Dim CveBusqueda As String = String.Empty
                    ' Blank status gives "PAGO", "F" gives "FAC_AUX", "P" gives "PAGO_AUX". Any
                    ' other status, such as "C", leaves the key empty unless EsCancelacion
                    ' replaces it below.
                    If String.IsNullOrWhiteSpace(Estatus) Then
                        CveBusqueda = "PAGO"
                    Else
                        Select Case Estatus
                            Case "F"
                                CveBusqueda = "FAC_AUX"
                            Case "P"
                                CveBusqueda = "PAGO_AUX"
                        End Select
                    End If
                    .CveBusqueda1 = CveBusqueda
                    .CveBusqueda2 = CveBusqueda
                    ' On cancellation both keys become "CAN_AUX" when a status is given and "CAN"
                    ' otherwise.
                    If EsCancelacion = True Then
                        .CveBusqueda1 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                        .CveBusqueda2 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                    End If
                    .Estatus = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus) 'Estatus "Aplicado"
                    .CveCtaContable = CuentaFacturasPendientesDeCobro
                    .EstatusDet = 0
                    ' Example: status "F", series "PS", number 15, receptor "CLIENTE" gives
                    ' "FAC/PS15 CLIENTE". Any other status gives "FACTURAS PDTES. DE COBRO/PS15
                    ' #Cuenta Cliente: " followed by the account.
                    If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = "F" Then
                        .ReferenciaMovto = "FAC/" & SerieFactura & NumFactura & " " & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    Else
                        .ReferenciaMovto = "FACTURAS PDTES. DE COBRO/" & SerieFactura & NumFactura & " #Cuenta Cliente: " & CuentaFacturasPendientesDeCobro
                    End If
                    ' Status "C" takes precedence over EsCancelacion. The cancellation texts
                    ' append the receptor with no space, e.g. "CANCELA PAG/PS15CLIENTE".
                    If Not String.IsNullOrWhiteSpace(Estatus) AndAlso Estatus = "C" Then
                        .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    ElseIf EsCancelacion = True Then
                        If Estatus = "P" Then
                            .ReferenciaMovto = "CANCELA PAG/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                        Else
                            .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                        End If
                    End If
                    Dim cuentaInfo As CLS_CuentaContableInfo
                    ' The entry's DescripCuenta is read directly from the object GetCuentaInfo
                    ' returns for the account key.
                    cuentaInfo = New CLS_CuentaContableBAL().GetCuentaInfo(.CveCtaContable)
                    .DescripCuenta = cuentaInfo.Descripcion
                    .SerieReferencia = SerieFactura
                    ' Only an exactly empty department becomes "50". The values passed in are
                    ' already trimmed lookups or series defaults.
                    .CveDepartamento = IIf(CveDepartamentoContable = "", "50", CveDepartamentoContable)
                    .CopaConceptoServicio = CveConceptoServicio
                    .FechaPoliza = FechaPoliza_ 'Fecha de Poliza 
                    .FechaMovto = Now 'Si se quiere saber  que dia se hizo la poliza en fisica
                    .FolioPoliza = 0 'Folio de Poliza.
                    ' NumPoliza is 0 when called from the poliza generation path; otherwise it is
                    ' the invoice number.
                    .NumPoliza = If(frmGenPoliza = True, 0, NumFacturaEncPol) 'Poliza de Diario.
                    .IdCapturaContable = IdCapturaContable  'Obtiene o establece el Identificador único en la tabla de Capturas Contables.
                    ' Both the charge and the income entry carry movement number 1.
                    .NumMovimiento = 1

                    ' Under cancellation the side depends only on the status, and the amount keeps
                    ' its sign. Example: "F" with 150 gives Credito 150 here and Cargo 150 on the
                    ' income entry.
                    If EsCancelacion = True Then
                        If Estatus = "P" Then
                            .Credito = 0
                            .Cargo = CantidadAbonar
                        Else
                            .Cargo = 0
                            .Credito = CantidadAbonar
                        End If
                    Else
                        ' A negative amount is made positive and moved to the opposite column from
                        ' the non-negative case. Example: "F" with -150 gives Credito 150.
                        If CantidadAbonar < 0 Then
                            If Estatus = "P" Then
                                .Credito = 0
                                .Cargo = CantidadAbonar * -1
                            Else
                                .Cargo = 0
                                .Credito = CantidadAbonar * -1
                            End If

                        Else
                            ' On this side only the status "P" puts a non-negative amount into
                            ' Credito. Every other status, including blank and "F", posts it as
                            ' Cargo.
                            If Estatus = "P" Then 'cargo para acreditar
                                .Credito = CantidadAbonar
                                .Cargo = 0
                            Else
                                .Cargo = CantidadAbonar
                                .Credito = 0
                            End If

                        End If
                    End If
                    ' The number is stored without the series. The movement type uses the same
                    ' blank-to-"P" fallback as Estatus.
                    .NumReferencia = NumFactura 'sin el codigo serie
                    .TipoMovimiento = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus) 'Saber si es pago factura o pago Aplicacion
                    .ReferPoliza = "" 'Depende de las polizas detalles
                    ' Month and year come from the process period loaded at the start of the
                    ' posting method.
                    .MesProceso = MesProceso 'NUM MES Solo restringido a cada mes proceso multiempresa cada empresa debe tener un mes abierto
                    .AnioProceso = AnioProceso
                End With
                Return polizaInfo
            Catch ex As Exception
                Throw ex 'Posiblemente ya existe.
            End Try
        End Function

        ''' <summary>
        ''' Income-account counterpart of the charge builder. Search keys, status, department, dates
        ''' and numbers are set the same way, but every Cargo/Credito choice is reversed, so two
        ''' entries built with the same arguments balance.
        ''' </summary>
        Private Function InsertaPagoFacturaCxC_CreditoINGRESOCUOTAS(ByVal CuentaIngresosAldevia As String, ByVal NumFactura As Integer, _
                                                                     ByVal CantidadAbonar As Double, ByVal NumFacturaEncPol As Integer, ByVal SerieFactura As String,
                                                                     ByVal CveDepartamentoContable As String, ByVal CveConceptoServicio As String,
                                                                     Optional ByVal EsCancelacion As Boolean = False, Optional ByVal Estatus As String = "",
                                                                     Optional ByVal ReceptorName As String = "", Optional ByVal frmGenPoliza As Boolean = False) As CLS_PolizaInfo
            Try
                Dim polizaInfo As New CLS_PolizaInfo

                With polizaInfo
                    Dim CveBusqueda As String = String.Empty
                    If String.IsNullOrWhiteSpace(Estatus) Then
                        CveBusqueda = "PAGO"
                    Else
                        Select Case Estatus
                            Case "F"
                                CveBusqueda = "FAC_AUX"
                            Case "P"
                                CveBusqueda = "PAGO_AUX"
                        End Select
                    End If
                    .CveBusqueda1 = CveBusqueda
                    .CveBusqueda2 = CveBusqueda
                    If EsCancelacion = True Then
                        .CveBusqueda1 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                        .CveBusqueda2 = If(Not String.IsNullOrWhiteSpace(Estatus), "CAN_AUX", "CAN")
                    End If
                    .Estatus = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus) 'Estatus "Aplicado"
                    .CveCtaContable = CuentaIngresosAldevia
                    .EstatusDet = 0
                    ' VB compares a Nothing status as an empty string, so it simply fails this
                    ' test. A non-"F" status gives "INGRESO CUOTAS FACTURA/PS15", without the
                    ' account.
                    If Estatus = "F" Then
                        .ReferenciaMovto = "FAC/" & SerieFactura & NumFactura & " " & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    Else
                        .ReferenciaMovto = "INGRESO CUOTAS FACTURA/" & SerieFactura & NumFactura
                    End If
                    If Estatus = "C" Then
                        .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                    ElseIf EsCancelacion = True Then
                        If Estatus = "P" Then
                            .ReferenciaMovto = "CANCELA PAG/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                        Else
                            .ReferenciaMovto = "CANCELA FAC/" & SerieFactura & NumFactura & If(Not String.IsNullOrWhiteSpace(ReceptorName), ReceptorName, "")
                        End If
                    End If
                    Dim cuentaInfo As CLS_CuentaContableInfo
                    cuentaInfo = New CLS_CuentaContableBAL().GetCuentaInfo(.CveCtaContable)
                    .DescripCuenta = cuentaInfo.Descripcion
                    .SerieReferencia = SerieFactura
                    .CveDepartamento = IIf(CveDepartamentoContable = "", "50", CveDepartamentoContable)
                    .CopaConceptoServicio = CveConceptoServicio
                    .FechaPoliza = FechaPoliza_ 'Fecha de Poliza 
                    .FechaMovto = Now 'Si se quiere saber  que dia se hizo la poliza en fisica
                    .FolioPoliza = 0 'Folio de Poliza.
                    .NumPoliza = If(frmGenPoliza = True, 0, NumFacturaEncPol) 'Poliza de Diario.
                    .IdCapturaContable = IdCapturaContable  'Obtiene o establece el Identificador único en la tabla de Capturas Contables.
                    .NumMovimiento = 1

                    ' Cancellation reverses the normal income posting. Example: "F" with 150 gives
                    ' Cargo 150 here, matching Credito 150 on the pending-collection entry.
                    If EsCancelacion = True Then
                        If Estatus = "P" Then
                            .Credito = CantidadAbonar
                            .Cargo = 0
                        Else
                            .Cargo = CantidadAbonar
                            .Credito = 0
                        End If
                    Else
                        ' A negative amount is made positive and placed opposite to the charge
                        ' entry's column. Example: "P" with -150 gives Credito 150 here and Cargo
                        ' 150 there.
                        If CantidadAbonar < 0 Then
                            If Estatus = "P" Then
                                .Credito = CantidadAbonar * -1
                                .Cargo = 0
                            Else
                                .Cargo = CantidadAbonar * -1
                                .Credito = 0
                            End If

                        Else
                            ' Normal case. Example: "F" with 150 gives Credito 150 to income,
                            ' while the pending-collection entry takes Cargo 150.
                            If Estatus = "P" Then 'cargo para acreditar
                                .Credito = 0
                                .Cargo = CantidadAbonar
                            Else
                                .Cargo = 0
                                .Credito = CantidadAbonar
                            End If

                        End If
                    End If
                    .NumReferencia = NumFactura 'sin el codigo serie
                    .TipoMovimiento = If(String.IsNullOrWhiteSpace(Estatus), "P", Estatus) 'Saber si es pago factura o pago Aplicacion
                    .ReferPoliza = "" 'Depende de las polizas detalles
                    .MesProceso = MesProceso 'NUM MES Solo restringido a cada mes proceso multiempresa cada empresa debe tener un mes abierto
                    .AnioProceso = AnioProceso
                End With
                Return polizaInfo
            Catch ex As Exception
                Throw ex
                'Posiblemente ya existe.
            End Try
        End Function

    End Class

End Namespace
