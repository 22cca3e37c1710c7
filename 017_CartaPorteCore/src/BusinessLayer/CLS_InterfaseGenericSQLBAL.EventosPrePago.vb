' Maps a generic interface operation onto an invoice operation record and finishes pre-payment
' saves. SetValuesToOperationEventos copies the header, totals, observation and extra fields, then
' works out derived values: a payment account for PUE operations, a merged recipient e-mail, and a
' related-UUID list in which short control numbers are resolved to UUIDs. SavePrePago runs after a
' payment operation has been built: it records the feedback, optionally prints the pre-invoice,
' saves the payments and updates their generated state. The PUE branch reuses the class field
' m_InterfaseDAO and creates it the first time it is needed.
Imports CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports FacturasCore.BusinessLayer


Namespace BusinessLayer
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase


    ''' <summary>
    ''' Convierte un CLS_InterfaseGenericOperationInfo a un CLS_OperacionInfo
    ''' Si se modifica este método revisar el área similar en Facturak
    ''' </summary>
    ''' <param name="SQLOperacionInfo">Tipo <see cref="CLS_InterfaseGenericOperationInfo">CLS_InterfaseGenericOperationInfo</see></param>
    ''' <param name="OperationInfo">Tipo <see cref="CLS_OperacionInfo">CLS_OperacionInfo</see></param>
    ''' <returns>Objeto Tipo <see cref="CLS_OperacionInfo">CLS_OperacionInfo</see> con los datos Convertidos</returns>
    Public Function SetValuesToOperationEventos(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim lImpuestoInfo As CLS_ImpuestoInfo
        Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
        Dim GeneralConfigInfo As New CLS_GeneralConfigInfo
        ' The general configuration is loaded on every call, but only CuentaPagoDefault is read
        ' from it below.
        GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion()

        OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
        OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber
        ' The same source date feeds both InvoiceDate and FechaFactura.
        OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
        OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
        OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
        OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
        OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago

        ' Only for PUE is a payment account chosen. The configured default is kept when it has at
        ' least 10 characters. Otherwise (null, empty or shorter, e.g. a 6-character value) the
        ' account whose description matches "banco" is looked up instead.
        If OperationInfo.MetodoPago = "PUE" Then
            OperationInfo.CveCtaContablePago = GeneralConfigInfo.CuentaPagoDefault
            If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 10 Then
                ' The DAO is created lazily and kept in the class field, so later calls reuse it.
                If m_InterfaseDAO Is Nothing Then
                    m_InterfaseDAO = New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO
                End If
                OperationInfo.CveCtaContablePago = m_InterfaseDAO.GetCuentaByDescripcion("banco")
            End If
            ' GenPago is set True only when some account was found. It is never set False here, so
            ' a True value already on the passed object stays.
            If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                OperationInfo.GenPago = True
            End If

        End If
        OperationInfo.MotivoDescuento = SQLOperacionInfo.MotivoDescuento
        OperationInfo.Moneda = SQLOperacionInfo.Moneda
        OperationInfo.Paridad = SQLOperacionInfo.Paridad
        OperationInfo.NumeroOrden = SQLOperacionInfo.NumeroOrden
        OperationInfo.NumeroControl = SQLOperacionInfo.NumeroControl
        OperationInfo.NumeroRemision = SQLOperacionInfo.NumeroRemision

        ' The source branch (Sucursal) becomes the issuing location.
        OperationInfo.ExpedidoEn = SQLOperacionInfo.Sucursal
        OperationInfo.Receptor = SQLOperacionInfo.Receptor
        OperationInfo.EntregarA = SQLOperacionInfo.EntregarA
        OperationInfo.Impresiones = SQLOperacionInfo.Impresiones
        OperationInfo.Subtotal = SQLOperacionInfo.Subtotal
        OperationInfo.DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
        OperationInfo.DescuentoImporte = SQLOperacionInfo.DescuentoImporte
        OperationInfo.IvaRetenido = SQLOperacionInfo.IvaRetenido
        OperationInfo.IsrRetenido = SQLOperacionInfo.IsrRetenido
        OperationInfo.IepsImporte = SQLOperacionInfo.IepsImporte
        OperationInfo.IepsPorciento = SQLOperacionInfo.IepsPorciento
        OperationInfo.TasaIva = SQLOperacionInfo.TasaIva
        OperationInfo.TotalIva = SQLOperacionInfo.TotalIva
        OperationInfo.TotalImporte = SQLOperacionInfo.TotalImporte
        OperationInfo.ISHPorciento = SQLOperacionInfo.ISHPorciento
        OperationInfo.ISHImporte = SQLOperacionInfo.ISHImporte
        OperationInfo.Observaciones1 = SQLOperacionInfo.Observaciones1
        OperationInfo.Observaciones2 = SQLOperacionInfo.Observaciones2
        OperationInfo.Observaciones3 = SQLOperacionInfo.Observaciones3
        OperationInfo.Observaciones4 = SQLOperacionInfo.Observaciones4
        OperationInfo.Observaciones5 = SQLOperacionInfo.Observaciones5
        OperationInfo.Observaciones6 = SQLOperacionInfo.Observaciones6
        OperationInfo.Observaciones7 = SQLOperacionInfo.Observaciones7
        OperationInfo.Observaciones8 = SQLOperacionInfo.Observaciones8
        OperationInfo.Observaciones9 = SQLOperacionInfo.Observaciones9
        OperationInfo.Observaciones10 = SQLOperacionInfo.Observaciones10
        OperationInfo.Observaciones11 = SQLOperacionInfo.Observaciones11
        OperationInfo.Observaciones12 = SQLOperacionInfo.Observaciones12
        OperationInfo.Observaciones13 = SQLOperacionInfo.Observaciones13
        OperationInfo.Observaciones14 = SQLOperacionInfo.Observaciones14
        OperationInfo.Observaciones15 = SQLOperacionInfo.Observaciones15
        OperationInfo.Observaciones16 = SQLOperacionInfo.Observaciones16
        OperationInfo.Observaciones17 = SQLOperacionInfo.Observaciones17
        OperationInfo.Observaciones18 = SQLOperacionInfo.Observaciones18
        OperationInfo.Observaciones19 = SQLOperacionInfo.Observaciones19
        OperationInfo.Observaciones20 = SQLOperacionInfo.Observaciones20
        OperationInfo.Observaciones21 = SQLOperacionInfo.Observaciones21
        OperationInfo.Observaciones22 = SQLOperacionInfo.Observaciones22
        OperationInfo.Observaciones23 = SQLOperacionInfo.Observaciones23
        OperationInfo.Observaciones24 = SQLOperacionInfo.Observaciones24
        OperationInfo.Observaciones25 = SQLOperacionInfo.Observaciones25
        OperationInfo.ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
        OperationInfo.ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
        OperationInfo.ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
        OperationInfo.ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
        OperationInfo.ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
        OperationInfo.ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
        OperationInfo.ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
        OperationInfo.ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
        OperationInfo.ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
        OperationInfo.ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10

        OperationInfo.PDFFile = SQLOperacionInfo.PDFFile

        OperationInfo.Detalle = SQLOperacionInfo.Detalle
        OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante
        ' One tax entry built from TasaIva and TotalIva is appended. Impuestos is not cleared
        ' first, so mapping twice onto the same object leaves two entries.
        lImpuestoInfo = New CLS_ImpuestoInfo
        lImpuestoInfo.Tasa = SQLOperacionInfo.TasaIva
        lImpuestoInfo.Importe = SQLOperacionInfo.TotalIva
        OperationInfo.Impuestos.Add(lImpuestoInfo)
        OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
        OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
        OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
        OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
        OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
        ' Serie must be set on the source, since its BookId is read directly.
        OperationInfo.BookId = SQLOperacionInfo.Serie.BookId
        OperationInfo.Complemento = SQLOperacionInfo.Complemento
        ' The cancellation policy folio is reset to 0 for every mapped operation.
        OperationInfo.cxcFolioPolizaCanc = 0
        OperationInfo.CCE = SQLOperacionInfo.CCE

        ' Receptor must not be Nothing. An empty recipient e-mail takes DefaultMail, or stays
        ' empty when DefaultMail is empty too.
        If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
            OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail),
                                                MOD_General.gSystemConfig.DefaultMail,
                                                String.Empty)
        Else
            If String.Compare(OperationInfo.Receptor.Email, MOD_General.gSystemConfig.DefaultMail) <> 0 Then
                OperationInfo.Receptor.Email =
                    $"{OperationInfo.Receptor.Email}{If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail),
                    $";{MOD_General.gSystemConfig.DefaultMail}", String.Empty)}"
            End If
        End If

        '   Versión 3.3 
        OperationInfo.Version = SQLOperacionInfo.Version
        OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
        OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
        OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal
        ''fin de 3.3
        ''Fase III
        OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado

        ' Related UUIDs are rebuilt only when both a relation type and a comma-separated UUID list
        ' are present.
        If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) AndAlso
            Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) Then
            If (Not SQLOperacionInfo.UUIDCFDIRelacionado Is Nothing) Then
                Dim newList As List(Of String) = New List(Of String)
                newList = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList()
                Dim UUIDCFDIrel As String = ""
                For Each item As String In newList
                    ' Entries shorter than 36 characters (the length of a UUID) are treated as
                    ' control numbers and resolved to a UUID through the series books; unresolved
                    ' ones are dropped. Full-length entries are kept as given. Example:
                    ' "F100,<36-char UUID>" yields "<UUID of F100>,<36-char UUID>", or only the
                    ' second UUID if F100 is not found.
                    If item.Length < 36 Then
                        ' A new DAO is created and the book list fetched again for each short
                        ' entry.
                        Dim OperacionSqlDAO As New CLS_OperacionDAO
                        OperacionSqlDAO.ConnectionString = CONFIG.SystemConnectionString
                        Dim books As List(Of Integer) = OperacionSqlDAO.GetSeriesBookId
                        Dim UUIDByNoControl As String = OperacionSqlDAO.GetUUIDByNoControl(item, books)

                        If (Not String.IsNullOrEmpty(UUIDByNoControl)) Then
                            ' A comma is added only between entries, so the result never begins
                            ' with one.
                            UUIDCFDIrel &= If(UUIDCFDIrel = "", UUIDByNoControl, String.Format(",{0}", UUIDByNoControl))
                        End If
                    Else
                        UUIDCFDIrel &= If(UUIDCFDIrel = "", item, String.Format(",{0}", item))
                    End If

                Next
                OperationInfo.UUIDCFDIRelacionado = UUIDCFDIrel
            End If
        End If

        ' VB string equality treats Nothing as empty. When OperationInfo ends up with no related
        ' UUID, the relation type is cleared too, keeping the pair consistent.
        If OperationInfo.UUIDCFDIRelacionado = String.Empty Then
            OperationInfo.TipoRelacionCFDIRelacionado = String.Empty
        End If

        Return OperationInfo

    End Function

    ''' <summary>
    ''' Finishes a pre-payment in a fixed order: feedback update, optional pre-invoice print,
    ''' payment save, then generated-status updates. PagoList must hold at least one item, because
    ''' only item 0 is used after saving.
    ''' </summary>
    Public Function SavePrePago(ByVal m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal m_InterfaseDAO As CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO, ByVal m_OperationBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL, ByVal PagoList As List(Of CLS_Pago), RecepcionPagosBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL, ByVal OperationPago As CLS_OperacionInfo, ByVal MessageRow As DataRow, ByVal ID_Op_Pago As Integer)
        '   Actualizamos pago
        m_GenericOperationInfo.IsError = False
        ' The source operation is flagged as processed without error before the feedback is
        ' written through the passed DAO.
        m_GenericOperationInfo.FacturakProcesado = True
        m_InterfaseDAO.UpdateFeedBackPagoInfo(m_GenericOperationInfo)
        ' MessageRow receives a progress message (code 1) here and the final status (code 888) at
        ' the end.
        SetNewMensaje(MessageRow, 1, True, "Imprimiendo una prefactura...(4)")
        If gSystemConfig.AutoPrintPreInvoice Then
            m_OperationBAL.PrintPrefactura(OperationPago)
        End If
        ' The id returned by Save is stored on the first payment. That payment is then marked not
        ' generated and passed to UpdatePagoGen with the payment operation's id and book.
        PagoList.Item(0).Id = RecepcionPagosBAL.Save(PagoList)
        PagoList.Item(0).IsGenerated = "0"
        RecepcionPagosBAL.UpdatePagoGen(PagoList.Item(0), OperationPago.Id, OperationPago.Serie.BookId, OperationPago.Id)

        ' When a separate payment operation id is given, it replaces OperationPago.Id and that
        ' operation is marked not generated. A value of 0 or less leaves OperationPago untouched.
        If ID_Op_Pago > 0 Then
            OperationPago.Id = ID_Op_Pago
            OperationPago.IsGenerated = False
            m_OperationBAL.UpdateStatusGenerado(OperationPago)
        End If

        SetNewMensaje(MessageRow, 888, False, "Procesado ...OK.")
    End Function

    ''' <summary>
    ''' Returns the DAO's validation text for the amounts paid against the given UUID and
    ''' installment number.
    ''' </summary>
    Private Function GetValidaCantidadesPagadas(ByVal UUID As String, ByVal TotalFactura As Decimal, ByVal ImpPagado As Decimal, ByVal ImpSaldoAnt As Decimal, ByVal ImpSaldoInsoluto As Decimal, ByVal Parcialidad As Integer) As String
        Try
            Dim RecepcionPagosDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_RecepcionPagosDAO
            Dim lPagos As New List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
            Return RecepcionPagosDAO.GetValidaCantidadesPagadas(UUID, ImpPagado, ImpSaldoAnt, ImpSaldoInsoluto, Parcialidad)

        Catch ex As Exception
            ' Failures are rethrown as a plain Exception that carries only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
End Namespace
