' Posts a credit note to the policy (póliza) book and holds checks shared with invoice posting.
' ContabilizaNotaDeCredito loads the process month and year, runs the duplicate and account
' checks, reserves the next policy folio, and builds customer credit, IVA and per-concept
' movements. It saves those movements as one policy and writes the folio back onto the note. The
' invoice helpers look up existing 'FAC' or 'CAN' policy headers by folio and series, fill in an
' empty stored policy folio when one is found, and reject dates before the period loaded by
' CargaMesAñoProceso. The tax checks read the class field ConfigGralCxCInfo, so that field must be
' loaded before they run; each returns "" when it passes, or a message naming the missing account.
Imports System.Data.SqlClient

Imports System.Collections.Generic

Imports LORVAVEX.MINETRA.CoreFoundation.Business
Imports LORVAVEX.MINETRA.CoreFoundation.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.multiMoneda
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.multiMoneda

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.ExternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Comun
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Sinf
Imports System.Collections

Namespace BusinessLayer.Procesos

    Partial Public Class CLS_ContabilizaBAL

#Region "Métodos Notas de Crédito en Book de Pólizas"

        ''' <summary>
        ''' StatusNotaCredito drives the flow: "F" runs the duplicate-note check, "C" runs the
        ''' duplicate-cancellation check, and only "N" and "C" write the new folio back onto the
        ''' note. The result is a validation message, the string returned by the policy save, or
        ''' "&lt;SI&gt; Importada Folio: n" on success.
        ''' </summary>
        Public Function ContabilizaNotaDeCredito(ByVal StatusNotaCredito As String, ByVal NotaBookDocument As CLS_Book_Document) As String

            Try

                Dim varMsg As String = ""

                ' Runs first so the period fields MesProceso and AnioProceso are set before any
                ' check that compares dates against them.
                CargaMesAñoProceso()

                Dim nota As DataRow
                ' Only the first header row is used, so a document with an empty header table
                ' throws here, and the catch below wraps that error.
                nota = NotaBookDocument.dtEnc.Rows(0)

                'Valida que la Nota de Crédito no exista
                If StatusNotaCredito = "F" Then ' Sólo para Notas Facuradas

                    ' A non-empty message means the note is already posted; it is returned at once
                    ' and nothing is written.
                    varMsg = ValidaExiste_NotaEnPolizas(NotaBookDocument)
                    If varMsg <> "" Then
                        Return varMsg
                    End If

                End If

                'Valida que La Cancelación de la Nota de Crédito no exista
                If StatusNotaCredito = "C" Then ' Sólo para Notas canceladas

                    varMsg = ValidaExisteCancelacionDeNotaEnPolizas(NotaBookDocument)
                    If varMsg <> "" Then
                        Return varMsg
                    End If

                End If

                ' The account checks run for every status, after the duplicate checks, so a
                ' duplicate is reported before a missing account.
                varMsg = Valida_CuentaCliente(nota)
                If varMsg <> "" Then
                    Return varMsg
                End If

                'Validación de Cuentas móviles para los conceptos de la factura.           
                varMsg = valida_ConceptosFactura(NotaBookDocument)
                If varMsg <> "" Then
                    Return varMsg
                End If

                ' Collects every movement of the policy in order (customer credit, IVA, then one
                ' per detail line) so they can be saved in a single call.
                Dim ListaNotasDePoliza As New List(Of CLS_PolizaInfo)()

                'Obtener el id de la captura para la poliza (desde la tabla SatConfig)            
                Dim IdCapturaPoliza As Integer = ObtenIdCapturaDePoliza()
                ' ObtenIdCapturaDePoliza is called twice: the local value feeds the folio request
                ' below, and the second call's result is stored in the class field
                ' IdCapturaContable for other members of the class.
                IdCapturaContable = ObtenIdCapturaDePoliza()


                Dim ds As New CLS_BookDataset("ePoliza", "1 > 2")


                'Obtener Mes y Año de Proceso de la Póliza
                Dim monthProceso As Integer = DateAndTime.Month(nota("FechaTimbrado"))
                ' Month and year both come from the stamping date (FechaTimbrado), not from the
                ' process period, so the folio series follows the note's own month.
                Dim yearProceso As Integer = DateAndTime.Year(nota("FechaTimbrado"))

                'Obtenemos Folio de Póliza a Utilizar           
                Dim polizaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL With {.ConnectionString = ConnectionString}
                ' A result of 0 means no folio could be reserved; the method then stops with a
                ' message before any movement is built.
                Dim folioPoliza As Long = polizaBAL.GetNextFolio_Serie_AnioMesProceso(yearProceso, monthProceso, IdCapturaPoliza)
                If folioPoliza = 0 Then
                    Return "No se pudo obtener siguiente Folio de Póliza a utilizar"
                End If

                'Insertamos Movimientos de Polizas
                'Abono Cliente observar que se devuelve IEnumerable
                Dim rfcCliente As String = nota("RFC").ToString().Replace("'", "''")
                ' Quotes in the RFC are doubled so they cannot break the filter text. When
                ' IdCliente is null or 0 the customer is matched by RFC alone; otherwise by RFC
                ' and num_doc, e.g. IdCliente 57 gives "RFC = '…' and num_doc = 57".
                Dim strFilter As String = IIf(IsDBNull(nota("IdCliente")) OrElse nota("IdCliente") = 0, String.Format("RFC = '{0}'", rfcCliente), String.Format("RFC = '{0}' and num_doc = {1}", rfcCliente, nota("IdCliente")))
                Dim Customer As New CLS_BookDataset("eClient", strFilter)

                ' Takes the first matching customer; if none matches, Rows(0) throws and the whole
                ' posting fails through the catch.
                Dim cveCuentaCliente As String = Customer.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim

                ' The credit helper returns a sequence, hence AddRange. The following IVA line
                ' picks CveCtaIva16 only when numIVA is exactly 16; a null or any other rate, e.g.
                ' 8, selects CveCtaIva11.
                ListaNotasDePoliza.AddRange(InsertaMovto_NotaAbono("F", StatusNotaCredito, nota, cveCuentaCliente, folioPoliza))

                ' Inserta Cuenta IVA  cveCtaIva                        
                ListaNotasDePoliza.Add(InsertaMovto_NotaIVA(StatusNotaCredito, nota, IIf(Not IsDBNull(nota("numIVA")) AndAlso nota("numIVA") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), folioPoliza))

                ' Zero-based counter passed to each concept movement, so the detail lines get 0,
                ' 1, 2… in table order.
                Dim consecutivoDet As Integer = 0
                For Each detailNota As DataRow In NotaBookDocument.dtDet.Rows
                    ListaNotasDePoliza.Add(InsertaMovto_NotaConcepto(StatusNotaCredito, nota, detailNota, folioPoliza, consecutivoDet))
                    consecutivoDet += 1
                Next

                'Guardamos la Poliza
                Dim PolizaBOOK As New CLS_PolizaBAL("ePoliza") With {.ConnectionString = ConnectionString}

                ' Saves all collected movements together under the reserved folio.
                Dim folio As String = PolizaBOOK.Save(ListaNotasDePoliza, Nothing)

                Dim msgFolio As String = IIf(String.IsNullOrEmpty(folio), nota("FolioNumber"), folio)
                ' A non-empty string from Save is handed back to the caller as is, and the note's
                ' folio fields are then left untouched.
                If Not String.IsNullOrEmpty(folio) Then Return folio

                'Se hace solo cuando es normal. Para no considerarla contabilizada si es activa o cancelada.
                If StatusNotaCredito = "N" Then
                    ' Records the policy folio on the note so later runs can see it as posted.
                    NotaBookDocument.dtEnc.Rows(0)("cxcFolioPoliza") = folioPoliza
                    NotaBookDocument.Save()
                End If

                ' Cancellations store their folio in a separate column, so the original posting
                ' folio is kept.
                If StatusNotaCredito = "C" Then
                    NotaBookDocument.dtEnc.Rows(0)("cxcFolioPolizaCanc") = folioPoliza
                    NotaBookDocument.Save()
                End If

                ' The "<SI>" prefix marks success; every other return path yields a plain message.
                varMsg = "<SI> Importada Folio: " & folioPoliza
                Return varMsg

            Catch ex As Exception
                ' Rewraps with the method name; only the message is kept, not the original
                ' exception object.
                Throw New Exception(String.Format("ContabilizaNota: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Returns "" when the invoice is neither posted yet nor dated before the process period,
        ''' otherwise a message. It reads MesProceso and AnioProceso, so CargaMesAñoProceso must
        ''' have run first.
        ''' </summary>
        Protected Function ValidaExiste_FacturaEnPolizas(ByVal FacturaBookDocument As CLS_Book_Document) As String

            Dim FuncStr As String = ""
            Try

                Dim RowFactura As DataRow = FacturaBookDocument.dtEnc.Rows(0)

                ' Assigned without ToString, so a null FolioNumber throws and is wrapped by the
                ' catch below.
                Dim FolioFactura As String = RowFactura("FolioNumber")
                Dim SerieFactura As String = RowFactura("FolioSerie").ToString.Trim

                Dim RowPoliza As DataRow = ExisteFacturaEnPolizas(FolioFactura, SerieFactura)
                ' A found header means the invoice is already posted; the date check is then
                ' skipped.
                If Not RowPoliza Is Nothing Then

                    Dim NumPoliza As String = RowPoliza("NumPoliza").ToString.Trim
                    Dim MesProceso As String = RowPoliza("MesProceso").ToString.Trim
                    Dim Folio As String = RowPoliza("FolioPoliza").ToString.Trim

                    FuncStr = "Factura ya existe en la Póliza: " + NumPoliza + " en el Mes: " + MesProceso + " Folio: " + Folio

                    ' The invoice's own folio column is filled only when it is empty, so a value
                    ' already there is never overwritten.
                    Dim FolioPolizaAux As String = RowFactura("cxcFolioPoliza").ToString.Trim
                    'Solo es Actualizado una vez cuando está en St. vacio
                    If String.IsNullOrEmpty(FolioPolizaAux) Then
                        FacturaBookDocument.dtEnc.Rows(0)("cxcFolioPoliza") = Folio
                        FacturaBookDocument.Save()
                    End If
                    Return FuncStr

                End If

                'Valida también la Fecha de la Factura no sea de otro Periodo ( Mes y Año del Proceso de la Poliza )                  
                Dim FechaFactura As Date = RowFactura("InvoiceDate")
                Dim MesFactura As Integer = DateAndTime.Month(FechaFactura)
                Dim AnioFactura As Integer = DateAndTime.Year(FechaFactura)

                ' Only a lower bound: with process month 3, an invoice dated month 2 or earlier of
                ' the process year is rejected, while month 3 or any later date passes.
                If FechaFactura < New Date(AnioProceso, MesProceso, 1) Then

                    FuncStr = "Fecha de la Factura es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:" & MesProceso & " y Anio: " & AnioProceso & " )"
                    Return FuncStr
                End If

                Return FuncStr

            Catch ex As Exception
                Throw New Exception(String.Format("ValidaExiste_FacturaEnPolizas: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Returns the first policy header posted for this invoice folio and series, or Nothing.
        ''' </summary>
        Private Function ExisteFacturaEnPolizas(ByVal FolioFactura As String, ByVal SerieFactura As String) As DataRow
            Dim RowPoliza As DataRow = Nothing
            Try

                ' 'FAC' marks invoice postings and 'CAN' marks cancellations. Null inputs become
                ' "" and quotes are doubled before being placed in the filter.
                Dim PolizaBook As New CLS_BookDataset("ePoliza", String.Format("NumReferencia='{0}' AND SerieReferencia = '{1}' AND TipoMovimiento = 'F' AND CveBusqueda1 = 'FAC'", If(FolioFactura, "").Replace("'", "''"), If(SerieFactura, "").Replace("'", "''")))

                If Not PolizaBook.HeaderTable Is Nothing AndAlso PolizaBook.HeaderTable.Rows.Count > 0 Then
                    RowPoliza = PolizaBook.HeaderTable.Rows(0)
                    Return RowPoliza
                End If

            Catch ex As Exception
                ' Rethrowing with Throw ex resets the stack trace to this line; the message is
                ' unchanged.
                Throw ex
            End Try

            Return RowPoliza

        End Function

        ''' <summary>
        ''' Mirrors ValidaExiste_FacturaEnPolizas for cancellations, using cxcFolioPolizaCanc, the
        ''' 'CAN' lookup and the CancelledOn date.
        ''' </summary>
        Protected Function ValidaExiste_CancelacionDeFacturaEnPolizas(ByVal FacturaBookDocument As CLS_Book_Document) As String

            Dim FuncStr As String = ""
            Try

                Dim RowFactura As DataRow = FacturaBookDocument.dtEnc.Rows(0)

                Dim FolioPolizaAux As String = RowFactura("cxcFolioPolizaCanc").ToString.Trim

                ' A text comparison, not a numeric one: "" and "0" do not pass it and go on to the
                ' lookup, while a stored folio such as "125" sorts after "0" and is reported as
                ' already cancelled.
                If FolioPolizaAux > "0" Then
                    FuncStr = "Cancelación ya existe en la Póliza: " + FolioPolizaAux
                    Return FuncStr

                End If

                Dim FolioFactura As String = RowFactura("FolioNumber")
                ' Unlike the invoice check, the series is passed untrimmed, so it must match the
                ' stored reference exactly.
                Dim SerieFactura As String = RowFactura("FolioSerie").ToString

                Dim RowPoliza As DataRow = ExisteCancelacionDeFacturaEnPolizas(FolioFactura, SerieFactura)
                If Not RowPoliza Is Nothing Then

                    Dim NumPoliza As String = RowPoliza("NumPoliza").ToString.Trim
                    Dim MesProceso As String = RowPoliza("MesProceso").ToString.Trim
                    Dim Folio As String = RowPoliza("FolioPoliza").ToString.Trim

                    FuncStr = "Cancelación ya existe en la Póliza: " + NumPoliza + " en el Mes: " + MesProceso + " Folio: " + Folio


                    ' Reached only when the stored value did not pass the check above; it is
                    ' filled only when it is empty.
                    If String.IsNullOrEmpty(FolioPolizaAux) Then
                        FacturaBookDocument.dtEnc.Rows(0)("cxcFolioPolizaCanc") = Folio
                        FacturaBookDocument.Save()
                    End If
                    Return FuncStr

                End If

                'Valida también la Fecha de la Cancelación de la Factura no sea de otro Periodo ( Mes y Año del Proceso de la Poliza )                 
                Dim FechaCancelacion As Date = RowFactura("CancelledOn")
                Dim MesCancelacion As Integer = DateAndTime.Month(FechaCancelacion)
                Dim AnioCancelacion As Integer = DateAndTime.Year(FechaCancelacion)

                ' CancelledOn is cast directly to Date, so a null value throws before this
                ' comparison and surfaces through the catch.
                If FechaCancelacion < New Date(AnioProceso, MesProceso, 1) Then
                    FuncStr = "Fecha de la Cancelación es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:" & MesProceso & " y Anio: " & AnioProceso & " )"
                    Return FuncStr
                End If

                Return FuncStr

            Catch ex As Exception
                Throw New Exception(String.Format("ValidaExiste_CancelacionDeFacturasEnPolizas: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Same lookup as ExisteFacturaEnPolizas, but matching cancellation headers ('CAN').
        ''' </summary>
        Private Function ExisteCancelacionDeFacturaEnPolizas(ByVal FolioFactura As String, ByVal SerieFactura As String) As DataRow
            Dim RowPoliza As DataRow = Nothing
            Try

                Dim PolizaBook As New CLS_BookDataset("ePoliza", String.Format("NumReferencia='{0}' AND SerieReferencia = '{1}' AND TipoMovimiento = 'F' AND CveBusqueda1 = 'CAN'", If(FolioFactura, "").Replace("'", "''"), If(SerieFactura, "").Replace("'", "''")))

                If Not PolizaBook.HeaderTable Is Nothing AndAlso PolizaBook.HeaderTable.Rows.Count > 0 Then
                    RowPoliza = PolizaBook.HeaderTable.Rows(0)
                    Return RowPoliza
                End If

            Catch ex As Exception
                Throw ex
            End Try

            Return RowPoliza

        End Function

#End Region

#Region "Validaciones para Impuestos"

        ''' <summary>
        ''' Any non-zero discount, negative ones included, needs a discount account configured; a
        ''' null discount counts as 0.
        ''' </summary>
        Protected Function Valida_Descuentos(ByVal RowFactura As DataRow) As String

            Try

                Dim varDescuento As Double = 0

                varDescuento = IIf(IsDBNull(RowFactura("Descuento")), 0, RowFactura("Descuento"))

                If varDescuento <> 0 Then
                    If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaDescuento) Then
                        Return "La Factura tiene Descuento, no está configurada la cuenta de Descuentos en el book 'eConfigGral'."
                    End If
                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_Descuentos: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Loads the general receivables configuration. A missing record (Id not above 0) or an
        ''' empty IVA 16% account throws. The local variable shadows the class field of the same
        ''' name, so the caller must store the result in the field that the checks read.
        ''' </summary>
        Public Function CargaConfiguracionGeneralCxC() As CLS_GeneralConfigInfo

            Dim entidad As CLS_GeneralConfigInfo = Nothing
            Try

                Dim BAL As New CLS_GeneralConfigBAL() With {.ConnectionString = ConnectionString}

                Dim ConfigGralCxCInfo As CLS_GeneralConfigInfo = BAL.GetEntityObject()

                If Not ConfigGralCxCInfo Is Nothing AndAlso ConfigGralCxCInfo.Id > 0 Then

                    With ConfigGralCxCInfo
                        If String.IsNullOrEmpty(.CveCtaIva16) Then
                            Throw New Exception("Falta configurar en el book 'eConfigGral', cual será la Cuenta Contable para Iva 16%.")
                        End If
                    End With

                    Return ConfigGralCxCInfo
                Else
                    Throw New Exception("No está configurado en el book 'eConfigGral', cual será la Cuenta Contable para Iva 16%.")

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Reads both period values from project variables; the date checks compare invoice and
        ''' cancellation dates against the first day of this month and year.
        ''' </summary>
        Protected Sub CargaMesAñoProceso()

            Dim ProjectBAL As New CLS_ProjectVariableBAL() With {.ConnectionString = ConnectionString}

            Dim ProjectVariableInfo As CLS_ProjectVariableInfo = ProjectBAL.GetProjectVariable("Polizas", "Polizas", "MesProceso")
            ' CInt truncates nothing here but will throw if the stored value is not numeric or out
            ' of Integer range.
            MesProceso = CInt(ProjectVariableInfo.NumeroValue)

            ProjectVariableInfo = ProjectBAL.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
            AnioProceso = CInt(ProjectVariableInfo.NumeroValue)

        End Sub

        ''' <summary>
        ''' Same pattern as Valida_Descuentos, applied to the hotel tax amount ISHimporte and its
        ''' account.
        ''' </summary>
        Protected Function Valida_ISH(ByVal RowFactura As DataRow) As String

            Try

                Dim varISH As Double = 0

                varISH = IIf(IsDBNull(RowFactura("ISHimporte")), 0, RowFactura("ISHimporte"))

                If varISH <> 0 Then
                    If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaISH) Then
                        Return "La Factura tiene Impuesto Sobre Hospedaje, no está configurada la cuenta de ISH en el book 'eConfigGral'."
                    End If
                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_ISH: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Sums the ISR withheld on all detail lines and also writes that total into the header's
        ''' RetencionISR column, so this check changes the document. For example, lines of 10.5,
        ''' null and 4.5 give 15.
        ''' </summary>
        Protected Function Valida_ISR(ByVal FacturaBookDocument As CLS_Book_Document) As String

            Try

                Dim varISR As Double = 0

                Dim RowDetalle As DataRow

                If Not FacturaBookDocument.dtDet Is Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then

                    For Each RowDetalle In FacturaBookDocument.dtDet.Rows
                        varISR += IIf(IsDBNull(RowDetalle("IsrRetImporteDET")), 0, RowDetalle("IsrRetImporteDET"))
                    Next

                End If

                ' Written even when the total is 0, which overwrites any earlier header value; an
                ' empty or missing detail table yields 0.
                FacturaBookDocument.dtEnc.Rows(0)("RetencionISR") = varISR

                If varISR <> 0 Then
                    If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaISR) Then
                        Return "La Factura tiene ISR, no está configurada la cuenta de ISR en el book 'eConfigGral'."
                    End If
                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_ISR: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Same pattern as Valida_ISR, summing IvaRetImporteDET into the header's RetencionIVA and
        ''' requiring CveCtaIvaRetenido when the total is non-zero.
        ''' </summary>
        Protected Function Valida_IVARetenido(ByVal FacturaBookDocument As CLS_Book_Document) As String

            Try

                Dim varRet As Double = 0

                Dim RowDetalle As DataRow

                If Not FacturaBookDocument.dtDet Is Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then

                    For Each RowDetalle In FacturaBookDocument.dtDet.Rows
                        varRet += IIf(IsDBNull(RowDetalle("IvaRetImporteDET")), 0, RowDetalle("IvaRetImporteDET"))
                    Next

                End If

                ' Like RetencionISR, this header value is always overwritten, with 0 when there
                ' are no detail lines.
                FacturaBookDocument.dtEnc.Rows(0)("RetencionIVA") = varRet

                If varRet <> 0 Then
                    If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaIvaRetenido) Then
                        Return "La Factura tiene IVA Retenido, no está configurada la cuenta de Iva Retenido en el book 'eConfigGral'."
                    End If
                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_ISR: {0}", ex.Message))
            End Try

        End Function

        Protected Function Valida_PropinaFront(ByVal RowFactura As DataRow) As String

            Try

                Dim varPropina As Double = 0

                ' The tip column is optional; when the table has no Propina column the check
                ' passes with "".
                If RowFactura.Table.Columns.Contains("Propina") Then
                    varPropina = IIf(IsDBNull(RowFactura("Propina")), 0, RowFactura("Propina"))

                    If varPropina <> 0 Then
                        If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaPropinaFront) Then
                            Return "La Factura tiene Propina, no está configurada la cuenta de Propina en el book 'eConfigGral'."
                        End If
                    End If
                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_PropinaFront: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Always returns "". When no adjustment account is set, it runs the account verification,
        ''' writes a fixed account key into configuration document 1 of the 'eConfigGral' book,
        ''' saves it, and copies the value into the in-memory configuration so later reads see it.
        ''' </summary>
        Protected Function Valida_CuentaAjuste() As String

            Try

                If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaAjuste) Then

                    Dim BAL As New CLS_CuentaContableBAL()
                    BAL.VerifyCuentasContables()

                    Dim doc As New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))
                    doc.SetNumDocto(1)

                    doc.dtEnc.Rows(0)("CveCtaAjuste") = "6300000002"

                    doc.Save()

                    ' Reading back from the saved row keeps the in-memory field equal to what was
                    ' written.
                    ConfigGralCxCInfo.CveCtaAjuste = CType(doc.dtEnc.Rows(0)("CveCtaAjuste"), String)

                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_CuentaAjuste: {0}", ex.Message))
            End Try

        End Function

        ''' <summary>
        ''' Same pattern as the other tax checks, for the local tax amount ImpLocTrasladoImporte and
        ''' its account CveCtaImpDerecho.
        ''' </summary>
        Protected Function Valida_ImpDerecho(ByVal RowFactura As DataRow) As String

            Try

                ' A null amount counts as 0, so the account is only required when the invoice
                ' actually carries this local tax.
                Dim ImpDerechoSAT As Double = IIf(IsDBNull(RowFactura("ImpLocTrasladoImporte")), 0, RowFactura("ImpLocTrasladoImporte"))

                If ImpDerechoSAT <> 0 Then
                    Dim myConfigGralCxC As CLS_GeneralConfigInfo = ConfigGralCxCInfo
                    If String.IsNullOrEmpty(myConfigGralCxC.CveCtaImpDerecho) Then
                        Return "La Factura tiene Impuesto Local Derecho, no está configurada la cuenta en el book 'eConfigGral'."
                    End If
                End If

                Return ""

            Catch ex As Exception
                Throw New Exception(String.Format("Valida_ImpDerecho: {0}", ex.Message))
            End Try

        End Function

#End Region

    End Class

End Namespace
