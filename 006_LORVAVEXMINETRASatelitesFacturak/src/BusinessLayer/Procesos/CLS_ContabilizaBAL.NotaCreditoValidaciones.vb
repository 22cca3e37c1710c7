' Posts a credit note to the accounting policy book "ePoliza" and checks invoices before they are
' posted or cancelled. ContabilizaNotaDeCredito loads the general CxC configuration and the
' process month and year into class fields. It then runs validations, takes the next policy folio,
' builds a list of policy lines, saves them, and writes the folio back to the note. The invoice
' validators read those same fields (ConfigGralCxCInfo, MesProceso, AnioProceso), so
' CargaConfiguracionGeneralCxC and CargaMesAñoProceso must run before them. Validators return an
' empty string to pass or a user message to stop, and they rethrow errors prefixed with the method
' name.
Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL

#Region "NotaCredito"
    ''' <summary>
    ''' StatusNotaCredito "F" posts the note and "C" posts its cancellation; any other value skips
    ''' both the duplicate checks and the folio write-back. The result is a plain message on a
    ''' validation or save failure, or "&lt;SI&gt; Importada Folio: n" on success.
    ''' </summary>
    Public Function ContabilizaNotaDeCredito(StatusNotaCredito As String,
                                             NotaBookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document,
                                             Optional OperacionInfo As CLS_OperacionInfo = Nothing,
                                             Optional CveCtaBanco As String = "") As String
        Try
            'Se Carga una Vez para Utilizarla en todas las Validaciones y Generación de la Póliza
            If ConfigGralCxCInfo Is Nothing Or (ConfigGralCxCInfo IsNot Nothing AndAlso Not ConfigGralCxCInfo.Id > 0) Then
                ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
            End If

            'Carga Mes y Año de Proceso que se utilizaran en todas las Validaciones y Carga de Polizas
            CargaMesAñoProceso()

            'Inicia Validaciones de Integridad para una Nota
            Dim Mensaje As String
            ' Only the first header row is used; an empty dtEnc throws here and is rewrapped by
            ' the outer Catch.
            Dim NotaRow = NotaBookDocument.dtEnc.Rows(0)

            If StatusNotaCredito = "F" Then
                'Valida que Nota a Importar a Póliza no este Ya Importada Previamente
                Mensaje = ValidaExiste_NotaEnPolizas(NotaBookDocument)
                If Mensaje <> "" Then Return Mensaje
            End If

            If StatusNotaCredito = "C" Then
                'Valida que Nota a Cancelar a Póliza no este Ya Cancelada Previamente
                Mensaje = ValidaExisteCancelacionDeNotaEnPolizas(NotaBookDocument)
                If Mensaje <> "" Then Return Mensaje
            End If

            'Valida que Existan Cuentas del Cliente Contables Necesarias
            Mensaje = Valida_CuentaCliente(NotaRow)
            If Mensaje <> "" Then Return Mensaje

            'Valida Cuentas Contables por Serie del Ingreso en Conceptos de la Nota
            Mensaje = valida_ConceptosFactura(NotaBookDocument)
            If Mensaje <> "" Then Return Mensaje

            'Inicia Carga de Partidas de Póliza
            Dim PolizasList As New List(Of CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo)

            Dim IdCapturaDePoliza As Integer
            ' The capture id selects the folio series requested below, together with year and
            ' month.
            IdCapturaDePoliza = ObtenIdCapturaDePoliza()
            Me.IdCapturaContable = ObtenIdCapturaDePoliza()

            'Se Valida Exista Book ePoliza en la Solución 
            Dim PolizaBookDs As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2")

            'Se Carga Ejercicio y Período de la Póliza
            Dim MesPeriodo As Integer
            Dim AnioEjercicio As Integer
            ' The period comes from the note's stamp date, not from MesProceso; a note stamped in
            ' March goes to period 3 of that year.
            MesPeriodo = DateAndTime.Month(CDate(NotaRow("FechaTimbrado")))
            AnioEjercicio = DateAndTime.Year(CDate(NotaRow("FechaTimbrado")))

            'Se Obtiene Folio Siguiente para la Póliza a utilizar
            Dim pm = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL With {.ConnectionString = Me.ConnectionString}
            Dim NumeroPoliza As Long = pm.GetNextFolio_Serie_AnioMesProceso(AnioEjercicio, MesPeriodo, IdCapturaDePoliza)
            ' A zero folio is treated as failure, and nothing has been saved at this point.
            If NumeroPoliza = 0 Then Return "No se pudo obtener siguiente Folio de Póliza a utilizar"

            'Se Obtiene el Numero del Cliente desde la Nota para Insertar sus Movimientos....
            Dim CriteriaWhere As String = If(IsDBNull(NotaRow("IdCliente")) OrElse NotaRow("IdCliente") = 0, $"RFC = '{NotaRow("RFC").ToString.Replace("'", "''")}'", $"RFC = '{NotaRow("RFC").ToString.Replace("'", "''")}' and num_doc = {CLng(NotaRow("IdCliente"))}")
            Dim ClienteBookDs As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", CriteriaWhere)
            ' Takes the first matching client; if none matches, Rows(0) throws and the error is
            ' rewrapped by the outer Catch.
            Dim CveContaCliente As String = ClienteBookDs.HeaderTable.Rows(0)("CveCtaContable").ToString.Trim

            PolizasList.AddRange(InsertaMovto_NotaAbono("F", StatusNotaCredito, NotaRow, CveContaCliente, NumeroPoliza))

            'Inserta Movimiento de Partida de Iva

            If CDbl(IIf(IsDBNull(NotaRow("IVACalculado")), 0, NotaRow("IVACalculado"))) <> 0 Then
                ' numIVA equal to 16 selects the 16% account; any other value, including null or
                ' 8, falls to CveCtaIva11.
                PolizasList.Add(InsertaMovto_NotaIVA(StatusNotaCredito, NotaRow, IIf(Not IsDBNull(NotaRow("numIVA")) AndAlso NotaRow("numIVA") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), NumeroPoliza))
            End If

            ' Ord counts the detail rows from 0, so each concept line receives its position in
            ' dtDet.
            Dim Ord As Integer = 0
            For Each ConceptoRow As DataRow In NotaBookDocument.dtDet.Rows
                PolizasList.Add(InsertaMovto_NotaConcepto(StatusNotaCredito, NotaRow, ConceptoRow, NumeroPoliza, Ord))
                Ord += 1
            Next

            ' Only payment method "PUE" adds the bank credit and client charge lines; a missing
            ' OperacionInfo skips them.
            If OperacionInfo IsNot Nothing AndAlso OperacionInfo.MetodoPago = "PUE" Then

                PolizasList.Add(InsertaPagoFacturaCxC_CreditoBANCO(CveCtaBanco, NotaRow, NumeroPoliza, "", "", 4))
                PolizasList.Add(InsertaPagoFacturaCxC_CargoCLIENTE(CveContaCliente, OperacionInfo.FolioNumber, NotaRow, OperacionInfo.Moneda, OperacionInfo.Paridad, NumeroPoliza, False, "", 5))

            End If


            'Salva Registros a  Book Póliza
            Dim PolizaBal = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza") With {.ConnectionString = ConnectionString}
            ' Save reports failure as a non-empty string rather than an exception.
            Dim Error_System As String = PolizaBal.Save(PolizasList, Nothing)

            Dim MensajeRes As String = IIf(String.IsNullOrEmpty(Error_System), NotaRow("FolioNumber"), Error_System)
            If Not String.IsNullOrEmpty(Error_System) Then Return Error_System

            ' The folio is written to the note only after the policy save succeeded, so a failed
            ' save leaves cxcFolioPoliza untouched.
            If StatusNotaCredito = "F" Then
                'Actualiza Campo cxcFolioPoliza de la Nota 
                NotaBookDocument.dtEnc.Rows(0)("cxcFolioPoliza") = NumeroPoliza
                NotaBookDocument.Save()
            End If

            ' The cancellation folio goes to a separate field, so a note can hold both its posting
            ' and its cancellation policy numbers.
            If StatusNotaCredito = "C" Then
                'Actualiza Campo cxcFolioPolizaCanc de la Nota 
                NotaBookDocument.dtEnc.Rows(0)("cxcFolioPolizaCanc") = NumeroPoliza
                NotaBookDocument.Save()
            End If

            Return $"<SI> Importada Folio: {NumeroPoliza}"

        Catch ex As Exception
            ' Any exception, including those from missing rows or columns, is rethrown with the
            ' method name prefixed to its message.
            Throw New Exception($"ContabilizaNotaDeCredito: {ex.Message}")
        End Try
    End Function


#End Region

#Region "Facturas"
    ''' <summary>
    ''' Returns an empty string when the invoice is not yet in ePoliza and its date is not before
    ''' the process period.
    ''' </summary>
    Protected Function ValidaExiste_FacturaEnPolizas(ByVal FacturaBookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String

        Dim Mensaje As String = ""

        Try
            Dim FacturaRow = FacturaBookDocument.dtEnc.Rows(0)
            Dim FolioFactura As String = FacturaRow("FolioNumber")
            Dim SerieFactura As String = FacturaRow("FolioSerie").ToString.Trim

            Dim ePolizaRow As DataRow = ExisteFacturaEnPolizas(FolioFactura, SerieFactura)
            If ePolizaRow IsNot Nothing Then
                Dim NumeroPoliza As String = ePolizaRow("NumPoliza").ToString.Trim
                Dim MesPoliza As String = ePolizaRow("MesProceso").ToString.Trim
                Dim FolioPoliza As String = ePolizaRow("FolioPoliza").ToString.Trim

                Mensaje = $"Factura ya existe en la Póliza: {NumeroPoliza} en el Mes: {MesPoliza} Folio: {FolioPoliza}"

                ' When a policy is found but the invoice lacks cxcFolioPoliza, the folio is
                ' back-filled and saved, yet the message is still returned so the caller stops.
                If String.IsNullOrEmpty(FacturaRow("cxcFolioPoliza").ToString.Trim) Then
                    FacturaBookDocument.dtEnc.Rows(0)("cxcFolioPoliza") = FolioPoliza
                    FacturaBookDocument.Save()
                End If

                Return Mensaje
            End If

            Dim FechaTimbrado As Date = FacturaRow("InvoiceDate")
            Dim MesPeriodo As Integer = Month(FechaTimbrado)
            Dim AnioFactura As Integer = Year(FechaTimbrado)

            ' Only dates before the first day of the process month are rejected. With MesProceso
            ' 5, an invoice from month 4 of that year fails, while one from month 6 passes. A
            ' MesProceso of 0 makes the Date constructor throw.
            If FechaTimbrado < New Date(AnioProceso, MesProceso, 1) Then

                Mensaje = $"Fecha de la Factura es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:{MesProceso} y Anio: {AnioProceso} )"
                Return Mensaje
            End If

            Return Mensaje

        Catch ex As Exception
            Throw New Exception($"ValidaExiste_FacturaEnPolizas: {ex.Message}")
        End Try

    End Function
    ''' <summary>
    ''' Looks up an invoice posting line (TipoMovimiento 'F', CveBusqueda1 'FAC') by folio and
    ''' series, returning the first row or Nothing.
    ''' </summary>
    Private Function ExisteFacturaEnPolizas(FolioFactura As String, SerieFactura As String) As DataRow
        Dim RowDet As DataRow = Nothing
        Try

            Dim BookDs As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", $"NumReferencia='{FolioFactura?.Replace("'", "''")}' AND SerieReferencia = '{SerieFactura?.Replace("'", "''")}' AND TipoMovimiento = 'F' AND CveBusqueda1 = 'FAC'")
            If BookDs.HeaderTable IsNot Nothing AndAlso BookDs.HeaderTable.Rows.Count > 0 Then
                RowDet = BookDs.HeaderTable.Rows(0)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return RowDet
    End Function

    ''' <summary>
    ''' Same checks as for posting, but against cancellation lines and the CancelledOn date.
    ''' </summary>
    Protected Function ValidaExiste_CancelacionDeFacturaEnPolizas(ByVal FacturaBookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String

        Dim Mensaje As String = ""

        Try

            Dim FacturaRow = FacturaBookDocument.dtEnc.Rows(0)

            Dim NumPoliza As String = FacturaRow("cxcFolioPolizaCanc").ToString.Trim
            ' This is a string comparison: "12" and "00" sort after "0" and stop here, while an
            ' empty value or "0" continues to the ePoliza lookup.
            If NumPoliza > "0" Then
                Mensaje = $"Cancelación ya existe en la Póliza: {NumPoliza}"
                Return Mensaje
            End If

            Dim FolioFactura As String = FacturaRow("FolioNumber")
            Dim SerieFactura As String = FacturaRow("FolioSerie").ToString

            Dim ePolizaRow As DataRow = ExisteCancelacionDeFacturaEnPolizas(FolioFactura, SerieFactura)
            If ePolizaRow IsNot Nothing Then
                Dim NumeroPoliza As String = ePolizaRow("NumPoliza").ToString.Trim
                Dim MesPoliza As String = ePolizaRow("MesProceso").ToString.Trim
                Dim FolioPoliza As String = ePolizaRow("FolioPoliza").ToString.Trim

                Mensaje = $"Cancelación ya existe en la Póliza: {NumeroPoliza} en el Mes: {MesPoliza} Folio: {FolioPoliza}"

                ' NumPoliza is known here to be empty or "0"; only the empty case is back-filled
                ' from the found policy.
                If String.IsNullOrEmpty(NumPoliza) Then
                    FacturaBookDocument.dtEnc.Rows(0)("cxcFolioPolizaCanc") = FolioPoliza
                    FacturaBookDocument.Save()
                End If

                Return Mensaje
            End If

            ' The cancellation date, not the invoice date, is checked against the process period.
            Dim FechaTimbrado As Date = FacturaRow("CancelledOn")
            Dim MesPeriodo As Integer = Month(FechaTimbrado)
            Dim AnioFactura As Integer = Year(FechaTimbrado)

            If FechaTimbrado < New Date(AnioProceso, MesProceso, 1) Then
                Mensaje = $"Fecha de la Cancelación es de otro periodo a Mes y Anio Proceso del Sistema ( Mes:{MesProceso} y Anio: {AnioProceso} )"
                Return Mensaje
            End If

            Return Mensaje

        Catch ex As Exception
            Throw New Exception($"ValidaExiste_CancelacionDeFacturasEnPolizas: {ex.Message}")
        End Try

    End Function
    ''' <summary>
    ''' Same query as ExisteFacturaEnPolizas but for cancellation lines, with CveBusqueda1 'CAN'.
    ''' </summary>
    Private Function ExisteCancelacionDeFacturaEnPolizas(FolioFactura As String, SerieFactura As String) As DataRow
        Dim RowDet As DataRow = Nothing
        Try

            Dim BookDs As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", $"NumReferencia='{FolioFactura?.Replace("'", "''")}' AND SerieReferencia = '{SerieFactura?.Replace("'", "''")}' AND TipoMovimiento = 'F' AND CveBusqueda1 = 'CAN'")
            If BookDs.HeaderTable IsNot Nothing AndAlso BookDs.HeaderTable.Rows.Count > 0 Then
                RowDet = BookDs.HeaderTable.Rows(0)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return RowDet
    End Function

    Protected Function Valida_Descuentos(RowFactura As DataRow) As String
        Try
            ' A null Descuento counts as 0, so only a real discount requires the discount account.
            Dim Descuento As Double = IIf(IsDBNull(RowFactura("Descuento")), 0, RowFactura("Descuento"))
            If Descuento <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaDescuento) Then
                Return "La Factura tiene Descuento, no está configurada la cuenta de Descuentos en el book 'eConfigGral'."
            End If
            Return ""
        Catch ex As Exception
            Throw New Exception($"Valida_Descuentos: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Returns the configuration only when it exists with a positive Id and an IVA 16% account;
    ''' every other case throws, and the Catch rethrows the same exception.
    ''' </summary>
    Public Function CargaConfiguracionGeneralCxC() As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo
        Dim Result As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo = Nothing

        Try
            Dim GralCfgBAL = New CoreFoundation.eBook.BusinessLayer.Sinf.CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}
            Dim Cfg As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo = GralCfgBAL.GetEntityObject()
            If Cfg IsNot Nothing AndAlso Cfg.Id > 0 Then
                If String.IsNullOrEmpty(Cfg.CveCtaIva16) Then
                    Throw New Exception("Falta configurar en el book 'eConfigGral', cual será la Cuenta Contable para Iva 16%.")
                End If
                Return Cfg
            Else
                Throw New Exception("No está configurado en el book 'eConfigGral', cual será la Cuenta Contable para Iva 16%.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Fills the shared MesProceso and AnioProceso fields from the "Polizas" project variables; the
    ''' period checks in the validators depend on these values.
    ''' </summary>
    Protected Sub CargaMesAñoProceso()
        Dim PrjVariableInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo
        Dim ProjVrblBL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL With {.ConnectionString = Me.ConnectionString}

        PrjVariableInfo = ProjVrblBL.GetProjectVariable("Polizas", "Polizas", "MesProceso")
        MesProceso = PrjVariableInfo.NumeroValue
        PrjVariableInfo = ProjVrblBL.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
        AnioProceso = PrjVariableInfo.NumeroValue
    End Sub
    Private Function Valida_RetLocal(RowFactura As DataRow) As String
        Try
            Dim RetLocal As Double = IIf(IsDBNull(RowFactura("ImpLocRetenidoImporte")), 0, RowFactura("ImpLocRetenidoImporte"))
            If RetLocal <> 0 Then
                ' The local retention account is copied to cuenta_ImpRetlocal whenever the amount
                ' is non-zero, even when the account is empty and the method then reports a
                ' message.
                cuenta_ImpRetlocal = ConfigGralCxCInfo.CveCtaRetencionlocal

                If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaRetencionlocal) Then
                    Return "La Factura tiene Impuesto Local retenido, no está configurada la cuenta en el book 'eConfigGral'."
                End If


                Return ""
            End If
            Return ""
        Catch ex As Exception
            Throw New Exception($"Valida_ImpDerecho: {ex.Message}")
        End Try
    End Function
    Protected Function Valida_ISH(RowFactura As DataRow) As String
        Try
            ' Despite the variable name, this holds the ISHimporte amount, with null counted as 0.
            Dim Descuento As Double = IIf(IsDBNull(RowFactura("ISHimporte")), 0, RowFactura("ISHimporte"))
            If Descuento <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaISH) Then
                Return "La Factura tiene Impuesto Sobre Hospedaje, no está configurada la cuenta de ISH en el book 'eConfigGral'."
            End If
            Return ""
        Catch ex As Exception
            Throw New Exception($"Valida_ISH: {ex.Message}")
        End Try
    End Function
    Protected Function Valida_ISR(FacturaBookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String
        Try
            Dim Retencion As Double = 0
            If FacturaBookDocument.dtDet IsNot Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                For Each RowDet As DataRow In FacturaBookDocument.dtDet.Rows
                    ' Null detail amounts count as 0; details of 10, null and 5.5 give a Retencion
                    ' of 15.5.
                    Retencion += IIf(IsDBNull(RowDet("IsrRetImporteDET")), 0, RowDet("IsrRetImporteDET"))
                Next
            End If
            ' The total is written to the header even when it is zero, so calling this validator
            ' changes RetencionISR before anything is posted.
            FacturaBookDocument.dtEnc.Rows(0)("RetencionISR") = Retencion
            If Retencion <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaISR) Then
                Return "La Factura tiene ISR, no está configurada la cuenta de ISR en el book 'eConfigGral'."
            End If
            Return ""
        Catch ex As Exception
            Throw New Exception($"Valida_ISR: {ex.Message}")
        End Try
    End Function

    Protected Function Valida_IVARetenido(FacturaBookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document) As String
        Try
            Dim Retencion As Double = 0
            If FacturaBookDocument.dtDet IsNot Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                For Each RowDet As DataRow In FacturaBookDocument.dtDet.Rows
                    Retencion += IIf(IsDBNull(RowDet("IvaRetImporteDET")), 0, RowDet("IvaRetImporteDET"))
                Next
            End If
            ' As with ISR, the summed retention overwrites RetencionIVA on the header whether or
            ' not validation passes.
            FacturaBookDocument.dtEnc.Rows(0)("RetencionIVA") = Retencion
            If Retencion <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaIvaRetenido) Then
                Return "La Factura tiene IVA Retenido, no está configurada la cuenta de Iva Retenido en el book 'eConfigGral'."
            End If
            Return ""
        Catch ex As Exception
            Throw New Exception($"Valida_ISR: {ex.Message}")
        End Try
    End Function
    Protected Function Valida_PropinaFront(RowFactura As DataRow) As String
        Try


            ' Contains is checked first so that AndAlso never reads a Propina column the table
            ' lacks.
            If RowFactura.Table.Columns.Contains("Propina") AndAlso CDbl(IIf(IsDBNull(RowFactura("Propina")), 0, RowFactura("Propina"))) <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaPropinaFront) Then
                Return "La Factura tiene Propina, no está configurada la cuenta de Propina en el book 'eConfigGral'."
            End If
        Catch ex As Exception
            Throw New Exception($"Valida_PropinaFront: {ex.Message}")
        End Try
        Return ""
    End Function
    Protected Function Valida_CuentaAjuste() As String
        Try
            ' Instead of failing, a missing adjustment account is filled in, so this validator
            ' always returns an empty string unless an exception occurs.
            If String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaAjuste) Then
                Dim cta = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                cta.VerifyCuentasContables()

                Dim bookDoc = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                bookDoc.SetNumDocto(1)
                ' Writes a fixed account code into configuration document 1 and saves it, then
                ' copies the value into the cached ConfigGralCxCInfo so later checks in this run
                ' see it.
                bookDoc.dtEnc.Rows(0)("CveCtaAjuste") = "6300000002"
                bookDoc.Save()
                ConfigGralCxCInfo.CveCtaAjuste = bookDoc.dtEnc.Rows(0)("CveCtaAjuste")
            End If
            Return ""

        Catch ex As Exception
            Throw New Exception($"Valida_CuentaAjuste: {ex.Message}")
        End Try
    End Function
    Protected Function Valida_ImpDerecho(RowFactura As DataRow) As String
        Try
            ' Local transferred tax with null counted as 0; only a non-zero amount requires
            ' CveCtaImpDerecho.
            Dim ImpLocTrasladoImporte As Double = IIf(IsDBNull(RowFactura("ImpLocTrasladoImporte")), 0, RowFactura("ImpLocTrasladoImporte"))
            If ImpLocTrasladoImporte <> 0 AndAlso String.IsNullOrEmpty(ConfigGralCxCInfo.CveCtaImpDerecho) Then
                Return "La Factura tiene Impuesto Local Derecho, no está configurada la cuenta en el book 'eConfigGral'."
            End If
            Return ""
        Catch ex As Exception
            Throw New Exception($"Valida_ImpDerecho: {ex.Message}")
        End Try
    End Function

#End Region


End Class


End Namespace
