' Turns one invoice header and its detail rows into a balanced list of journal lines, saves them
' as a poliza and writes the folio back to the invoice. ContabilizaFactura first loads the general
' receivables configuration when needed, along with the process month and year and a capture id.
' It then runs a chain of validations; the first non-empty message is returned and nothing is
' saved. Next it builds lines in a fixed order: customer charge, IVA, concepts or a single BAJA
' charge, optional tax and tip lines, memo accounts and a final adjustment when charges and
' credits differ. Status "F" records a stamped invoice and "C" its cancellation.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports NativeExcel
Imports CFDlibSerializer.Serializer.CFDv33
Imports System.Security.Cryptography
Imports System.Web
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer.Utils
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace BusinessLayer.Procesos
Partial Public Class CLS_ContabilizaBAL


    Public Const ProgramName As String = "Polizas"
    Public Const SectionName As String = ProgramName
    Protected MesProceso As Integer
    Protected AnioProceso As Integer
    Protected IdCapturaContable As Integer = 0
    ''' <summary>
    ''' Flag value compared with ConfigGralCxCInfo.CxCContabilizaCtasOrden; only when the
    ''' configuration holds exactly "S" are the customer memo-account lines added.
    ''' </summary>
    Private CxCContabilizaOrdenPoliza As String = "S"
    Public Const versPoliza As String = "20191117" 'version de poliza 20191117 desglose por producto y cuenta devengar ingresos
    ''' <summary>
    ''' Account passed to Inserta_ImpLocRet for local retained tax lines; it starts empty and
    ''' ContabilizaFactura only reads it, never assigns it.
    ''' </summary>
    Private cuenta_ImpRetlocal As String = ""

    ''' <summary>
    ''' Backing field for the connection string; the constructor may preset it, and
    ''' ContabilizaFactura hands it on to the Aldevia helper and to CLS_PolizaBAL.
    ''' </summary>
    Private _ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property
    ''' <summary>
    ''' Cached receivables configuration; a caller may preset it, but ContabilizaFactura reloads it
    ''' whenever it is Nothing or its Id is zero or negative.
    ''' </summary>
    Private _ConfigGralCxCInfo As CLS_GeneralConfigInfo
    Public Property ConfigGralCxCInfo() As CLS_GeneralConfigInfo
        Get
            Return _ConfigGralCxCInfo
        End Get
        Set(ByVal Value As CLS_GeneralConfigInfo)
            _ConfigGralCxCInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the system connection string only when the global CONFIG object exists and its string
    ''' is non-empty; otherwise ConnectionString stays Nothing until a caller assigns it.
    ''' </summary>
    Public Sub New()

        If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End If


    End Sub
    ''' <summary>
    ''' Returns a validation message, the message from CLS_PolizaBAL.Save, or "&lt;SI&gt; Importada
    ''' Folio: n" on success; StatusFactura is expected to be "F" or "C", and other values skip
    ''' every status-specific step.
    ''' </summary>
    Public Overridable Function ContabilizaFactura(ByVal StatusFactura As String, ByVal FacturaBookDocument As CLS_Book_Document) As String
        Try
            Dim Msg As String
            Dim drEnc As DataRow

            Dim ComprobanteInfo As CLS_ComprobanteInfo
            Dim TimbreFiscalDigitalInfo As CFDLib.Entities.TimbreFiscalDigitalEntity

            ' Only the first header row is used; an empty header table throws here and is reported
            ' through the Catch below.
            drEnc = FacturaBookDocument.dtEnc.Rows(0)

            ' Or does not short-circuit, but the AndAlso keeps the Id check safe, so the reload
            ' happens exactly when the object is Nothing or has Id <= 0.
            If ConfigGralCxCInfo Is Nothing Or (Not ConfigGralCxCInfo Is Nothing AndAlso ConfigGralCxCInfo.Id <= 0) Then
                ConfigGralCxCInfo = CargaConfiguracionGeneralCxC()
            End If

            ' Runs before any validation, so the process month, year and capture id are loaded
            ' even for invoices that a validation later rejects.
            CargaMesAñoProceso()

            IdCapturaContable = ObtenIdCapturaDePoliza()

            'Valida que la factura, proforma o cancelacion no se haya contabilizdo previamente
            If StatusFactura = "F" Then
                ' The duplicate check for an already-posted invoice applies only to status "F"; a
                ' cancellation is checked separately below.
                Msg = ValidaExiste_FacturaEnPolizas(FacturaBookDocument)
                If Msg <> "" Then
                    Return Msg
                End If
            End If

            If StatusFactura = "C" Then
                Msg = ValidaExiste_CancelacionDeFacturaEnPolizas(FacturaBookDocument)
                If Msg <> "" Then
                    Return Msg
                End If
            End If

            'Valida que la factura, proforma este habilitada para sus respectivos descuentos
            Msg = Valida_Descuentos(drEnc)
            ' Every validator returns an empty string when it passes; any text stops processing
            ' before a single line is built, so nothing is written.
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma este habilitada para sus respectivos ish
            Msg = Valida_ISH(drEnc)
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma este habilitada para sus respectivos isr
            Msg = Valida_ISR(FacturaBookDocument)
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma este habilitada para sus respectivos IVARetenido
            Msg = Valida_IVARetenido(FacturaBookDocument)
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma este habilitada para sus respectivos PropinaFr
            Msg = Valida_PropinaFront(drEnc)
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma tenga cuenta de ajuste
            Msg = Valida_CuentaAjuste()
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma tenga cuenta de derecho

            Msg = Valida_ImpDerecho(drEnc)
            If Msg <> "" Then
                Return Msg
            End If

            'Valida que la factura, proforma tenga cuenta de RetLocal
            Msg = Valida_RetLocal(drEnc)
            If Msg <> "" Then
                Return Msg
            End If

            'Antes de procesar la factura , pre-procesar cada renglón para validar las cuentas contables
            Msg = Valida_CuentaCliente(drEnc)
            If Msg <> "" Then
                Return Msg
            End If

            'Vaida que la factura tenga conceptos 
            Msg = valida_ConceptosFactura(FacturaBookDocument)
            If Msg <> "" Then
                Return Msg
            End If

            ' Order matters: the customer charge is added first and IVA second, which is why
            ' concept numbering later starts at 3.
            Dim Polizalist As List(Of CLS_PolizaInfo) = New List(Of CLS_PolizaInfo)


            Dim mes = Month(drEnc("FechaTimbrado"))
            Dim anio = Year(drEnc("FechaTimbrado"))

            ' Assigning Nothing to a DateTime gives DateTime.MinValue; the refacturation date is
            ' used only for the first customer charge and is cleared right after it.
            Dim FHAFacturaOriginalPolizaRefact As DateTime = Nothing
            If Not drEnc.IsNull("FHAFacturaOriginalRefact") Then
                FHAFacturaOriginalPolizaRefact = drEnc("FHAFacturaOriginalRefact")
            End If

            Dim GeneraAbono As Boolean = False
            Dim dImpTotal As Double = 0
            Dim dImpAbono As Double = 0
            ' Builds the customer filter with single quotes doubled. For example, IdCliente 57 and
            ' RFC ABC010101XYZ give "RFC = 'ABC010101XYZ' and num_doc = 57", while a null or 0
            ' IdCliente filters by RFC alone.
            Dim strCondicion As String = IIf(IsDBNull(drEnc("IdCliente")) OrElse drEnc("IdCliente") = 0, String.Format("RFC = '{0}'", drEnc("RFC").ToString().Replace("'", "''")), String.Format("RFC = '{0}' and num_doc = {1}", drEnc("RFC").ToString().Replace("'", "''"), drEnc("IdCliente")))
            Dim clsClientes As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eClient", strCondicion)
            ' Takes the first matching customer's account; when no customer matches, Rows(0)
            ' throws and the error surfaces through the Catch.
            Dim cveCtaClienteTest As String = clsClientes.HeaderTable.Rows(0).Item("CveCtaContable").ToString.Trim
            Dim FolioSerie As String = drEnc("FolioSerie")
            Dim FolioNumber As Integer = drEnc("FolioNumber")

            Dim Depto As String = ""
            Dim Servicio As String = ""


            Dim Servicio_Documento As String = ""
            ' The filter "1 > 2" matches no rows, so this dataset serves only to test whether the
            ' poliza table has the CopaConceptoSer column.
            Dim clsBookdata As New CLS_BookDataset("ePoliza", "1 > 2")
            If Not clsBookdata Is Nothing Then
                ' Aldevia mode requires both that column and ProcesoAldevia(). Department and
                ' service come from the helper, falling back to the series' defaults when empty
                ' (or ".", for service).
                If clsBookdata.HeaderTable.Columns.Contains("CopaConceptoSer") AndAlso ProcesoAldevia() Then
                    Dim clsBal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL
                    clsBal.ConnectionString = Me.ConnectionString

                    Depto = clsBal.ObtenDeptoContable(clsBal.DepartamentoFactura)
                    'obten Depto fijo cuando el eConcepto.ExcluirXXXFijo (l de campo) = true se toma del campo DptoVacio
                    If Depto.ToString.Trim = "" Then
                        Depto = clsBal.ObtenDeptoVacio(FolioSerie)
                    End If

                    Servicio = clsBal.ServicioFactura
                    'obten servicio fijo cuando el eConcepto.ExcluirXXXFijo (l de campo) = true se toma del campo servicio vacio
                    If Servicio.ToString.Trim = "" Or Servicio.ToString.Trim = "." Then
                        Servicio = clsBal.ObtenServicioVacio(FolioSerie)
                    End If

                    Servicio_Documento = Servicio

                    ' GeneraAbono can become True only for a cancellation whose Observaciones25
                    ' equals "BAJA"; it replaces all concept lines with one charge to the baja
                    ' account.
                    If StatusFactura = "C" Then
                        'Si la factura es una BAJA esta variable se marca como true para que no contabilice los conceptos individuales
                        GeneraAbono = (Not IsDBNull(drEnc("Observaciones25")) AndAlso drEnc("Observaciones25") = "BAJA")
                    End If

                End If
            End If

            ' Customer charge of type "F" against the customer's account, carrying the department,
            ' the service and, on this line only, the original refacturation date.
            Polizalist.Add(InsertaCargo("F", StatusFactura, drEnc, cveCtaClienteTest, FolioNumber, Depto, Servicio, FHAFacturaOriginalPolizaRefact))
            FHAFacturaOriginalPolizaRefact = Nothing
            ' The IVA line is added only for a non-zero IVACalculado; numIVA 16 selects
            ' CveCtaIva16, and any other rate or a null selects CveCtaIva11.
            If CDbl(IIf(IsDBNull(drEnc("IVACalculado")), 0, drEnc("IVACalculado"))) <> 0 Then
                Polizalist.Add(Inserta_IVA(StatusFactura, drEnc, IIf(Not IsDBNull(drEnc("numIVA")) AndAlso drEnc("numIVA") = 16, ConfigGralCxCInfo.CveCtaIva16, ConfigGralCxCInfo.CveCtaIva11), FolioNumber))
            End If

            If Not GeneraAbono Then
                'Aqui es cuando contabiliza cada uno de los registros del detalle
                If Not FacturaBookDocument.dtDet Is Nothing AndAlso FacturaBookDocument.dtDet.Rows.Count > 0 Then
                    ' The counter advances only for concepts that are posted, so numbering has no
                    ' gaps. For example, with three detail rows and the second excluded, the lines
                    ' get 3 and 4.
                    Dim No_Consecutivo As Integer = 3 '1 = CargoCte 2 = IVA
                    For Each drDetalle As DataRow In FacturaBookDocument.dtDet.Rows

                        'Los documentos " F" de CFDI, Los conceptos traen el codigo del producto o servicio en el campo ClaveProducto
                        'y esto es lo que se envia al Departamento_Servicio como servicio
                        If Not clsBookdata Is Nothing Then
                            If clsBookdata.HeaderTable.Columns.Contains("CopaConceptoSer") AndAlso ProcesoAldevia() Then
                                Dim clsBal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL
                                clsBal.ConnectionString = Me.ConnectionString
                                ' In Aldevia mode each concept's product code overwrites Servicio,
                                ' so the service is set per row; the department is looked up only
                                ' while it is still empty.
                                Servicio = drDetalle("ClaveProducto").ToString.Trim

                                If Depto.ToString.Trim = "" Then
                                    Depto = clsBal.ObtenDeptoVacio(FolioSerie)
                                End If
                                'obten servicio fijo cuando el eConcepto.ExcluirXXXFijo (l de campo) = true se toma del campo servicio vacio
                                If Servicio.ToString.Trim = "" Or Servicio.ToString.Trim = "." Then
                                    Servicio = clsBal.ObtenServicioVacio(FolioSerie)
                                End If

                            End If
                        End If

                        Dim ExcluirXXXFijo As Boolean = False
                        If Not IsDBNull(drDetalle("ExcluirDelCFD")) Then
                            ' The text of ExcluirDelCFD is converted implicitly to Boolean:
                            ' "True", "False" or numeric text convert, and any other text throws
                            ' an InvalidCastException.
                            ExcluirXXXFijo = drDetalle("ExcluirDelCFD").ToString.Trim
                        End If

                        If Not ExcluirXXXFijo Then
                            Polizalist.Add(Inserta_Concepto(StatusFactura, drEnc, drDetalle, No_Consecutivo, FolioNumber, Servicio))
                            No_Consecutivo += 1
                        End If

                    Next
                End If

            ElseIf GeneraAbono Then

                ' BAJA path: department and service get the same fallbacks, and only one charge to
                ' the configured baja account is added. If that account is empty, no line is added
                ' and the imbalance falls to the adjustment step.
                Dim clsBal = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Procesos.Aldevia.CLS_ContabilizaBAL

                If Depto.ToString.Trim = "" Then
                    Depto = clsBal.ObtenDeptoVacio(FolioSerie)
                End If
                'obten servicio fijo cuando el eConcepto.ExcluirXXXFijo (l de campo) = true se toma del campo servicio vacio
                If Servicio.ToString.Trim = "" Or Servicio.ToString.Trim = "." Then
                    Servicio = clsBal.ObtenServicioVacio(FolioSerie)
                End If

                Dim CtaBaja As String = New CLS_GeneralConfigBAL().GetCtaBajaAldevia
                If Not String.IsNullOrEmpty(CtaBaja) Then
                    If StatusFactura = "C" Then
                        Polizalist.Add(InsertaCargoCtaBaja("F", StatusFactura, drEnc, CtaBaja, FolioNumber, Depto, Servicio, Nothing))
                    End If
                End If

            End If

            'agrega descuento, ish y retenciones
            If CDbl(IIf(IsDBNull(drEnc("Descuento")), 0, drEnc("Descuento"))) <> 0 Then
                ' The optional lines below are added only when their header amount is non-zero,
                ' with null read as 0. Invoices use FechaTimbrado as the line date and
                ' cancellations use CancelledOnSAT; the discount line posts to CveCtaDescuento.
                Polizalist.Add(InsertaCargo("D", StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaDescuento, FolioNumber, "", "", Nothing))
            End If

            If CDbl(IIf(IsDBNull(drEnc("ISHimporte")), 0, drEnc("ISHimporte"))) <> 0 Then
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_ISH(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaISH, drEnc("FechaTimbrado").ToString.Trim, FolioNumber))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_ISH(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaISH, drEnc("CancelledOnSAT").ToString.Trim, FolioNumber))
                End If
            End If

            If CDbl(IIf(IsDBNull(drEnc("ImpLocTrasladoImporte")), 0, drEnc("ImpLocTrasladoImporte"))) <> 0 Then
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_ImpDerecho(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaImpDerecho, drEnc("FechaTimbrado").ToString.Trim, FolioNumber))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_ImpDerecho(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaImpDerecho, drEnc("CancelledOnSAT").ToString.Trim, FolioNumber))
                End If
            End If

            If CDbl(IIf(IsDBNull(drEnc("ImpLocRetenidoImporte")), 0, drEnc("ImpLocRetenidoImporte"))) <> 0 Then
                ' The local retained tax line is dated from InvoiceDate or CancelledOn rather than
                ' the SAT dates, and it receives no folio number.
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_ImpLocRet(StatusFactura, drEnc, cuenta_ImpRetlocal, drEnc("InvoiceDate").ToString.Trim))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_ImpLocRet(StatusFactura, drEnc, cuenta_ImpRetlocal, drEnc("CancelledOn").ToString.Trim))
                End If
            End If

            If CDbl(IIf(IsDBNull(drEnc("RetencionISR")), 0, drEnc("RetencionISR"))) <> 0 Then
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_ISR(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaISR, drEnc("FechaTimbrado").ToString.Trim, FolioNumber))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_ISR(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaISR, drEnc("CancelledOnSAT").ToString.Trim, FolioNumber))
                End If
            End If

            If CDbl(IIf(IsDBNull(drEnc("RetencionIVA")), 0, drEnc("RetencionIVA"))) <> 0 Then
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_IVARetenido(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaIvaRetenido, drEnc("FechaTimbrado").ToString.Trim, FolioNumber))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_IVARetenido(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaIvaRetenido, drEnc("CancelledOnSAT").ToString.Trim, FolioNumber))
                End If
            End If

            If CDbl(IIf(IsDBNull(drEnc("Propina")), 0, drEnc("Propina"))) <> 0 Then
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_PropinaFront(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaPropinaFront, drEnc("FechaTimbrado").ToString.Trim, FolioNumber))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_PropinaFront(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaPropinaFront, drEnc("CancelledOnSAT").ToString.Trim, FolioNumber))
                End If
            End If

            'Agrega las cuentas de orden del cliente y las acredita
            If Not ConfigGralCxCInfo Is Nothing Then
                With ConfigGralCxCInfo
                    ' Memo accounts are posted only when the flag matches. A DBNull customer or
                    ' devengar memo account throws, which aborts the whole posting before anything
                    ' is saved.
                    If .CxCContabilizaCtasOrden = CxCContabilizaOrdenPoliza Then
                        If Not IsDBNull(.CtaClienteOrden) Then
                            Polizalist.Add(InsertaCargo("F", StatusFactura, drEnc, .CtaClienteOrden, "", Servicio_Documento, "", Nothing))
                            If Not IsDBNull(.CtaDevengarOrden) Then : Polizalist.Add(InsertaCreditoDevengarOrden("F", StatusFactura, drEnc, .CtaDevengarOrden, "", Servicio_Documento))
                            Else : Throw New Exception("No se declaró una cuenta devengar orden, favor de configurar.")
                            End If
                        Else
                            Throw New Exception("No se declaró una cuenta de cliente orden, favor de configurar.")
                        End If
                    End If
                End With
            End If

            '***agrega una linea de ajuste si es que la factura no sumó 0 o presenta faltantes por calculos y redondeos
            If Not Polizalist Is Nothing AndAlso Polizalist.Count > 0 Then
                ' Adds up the Cargo and Credito of every line built so far, including the
                ' memo-account lines.
                For Each PolizaInfo As CLS_PolizaInfo In Polizalist : dImpTotal += PolizaInfo.Cargo : dImpAbono += PolizaInfo.Credito
                Next
            End If

            ' Totals are compared after rounding to 2 decimals. For example, 1160.004 against
            ' 1159.996 both round to 1160.00 and need no adjustment, while 1160.00 against 1159.99
            ' gets an Inserta_Ajuste line built from the current list.
            If Math.Round(dImpTotal, 2) <> Math.Round(dImpAbono, 2) Then
                If StatusFactura = "F" Then : Polizalist.Add(Inserta_Ajuste(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaAjuste, drEnc("FechaTimbrado").ToString.Trim, Polizalist))
                End If
                If StatusFactura = "C" Then
                    Polizalist.Add(Inserta_Ajuste(StatusFactura, drEnc, ConfigGralCxCInfo.CveCtaAjuste, drEnc("CancelledOnSAT").ToString.Trim, Polizalist))
                End If
            End If

            Dim folioPoliza As String
            Const nombre = "ePoliza"

            Dim clsPolizaBAL = New CLS_PolizaBAL(nombre) With {.ConnectionString = Me.ConnectionString}
            ' A non-empty message from Save is returned as it is, and the invoice header is left
            ' without a poliza folio.
            Dim Msgs = clsPolizaBAL.Save(Polizalist, Nothing)
            If Not String.IsNullOrEmpty(Msgs) Then Return Msgs

            ' An empty result from Save means the invoice FolioNumber is stored as the folio.
            folioPoliza = FolioNumber

            ' The folio goes into cxcFolioPoliza for an invoice or cxcFolioPolizaCanc for a
            ' cancellation, and the invoice document is then saved.
            If StatusFactura = "F" AndAlso FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                FacturaBookDocument.dtEnc.Rows(0).Item("cxcFolioPoliza") = folioPoliza
                FacturaBookDocument.Save()
            End If
            If StatusFactura = "C" AndAlso FacturaBookDocument.dtEnc.Rows.Count > 0 Then
                FacturaBookDocument.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = folioPoliza
                FacturaBookDocument.Save()
            End If

            ' The "<SI>" prefix sets success apart from the plain validation or save messages
            ' returned earlier.
            Msg = "<SI> Importada Folio: " & folioPoliza

            Return Msg

        Catch ex As Exception
            ' Every failure is rethrown as a plain Exception prefixed with the method name; only
            ' the message is kept, not the original exception type or inner exception.
            Throw New Exception(String.Format("ContabilizaFactura: {0}", ex.Message))
        End Try
    End Function


End Class
End Namespace
