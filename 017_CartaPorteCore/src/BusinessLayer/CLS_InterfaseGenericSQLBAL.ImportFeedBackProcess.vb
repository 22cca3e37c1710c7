' Reads invoice data for import and feedback and dispatches the configured import and feedback
' routines for the generic SQL interface. VerifyInterfaseConnection resolves and caches
' GenericSQLConnectionString, and most data-access objects that ExecuteImportProcess and
' ExecuteFeedBackProcess create receive that string. Both dispatchers choose their branch from
' gSystemConfig, so one configuration value picks the external system for every call.
' GetOperations and GetOperationsByNoControl flatten one related-invoice row into a positional
' string list, and GetSaldoFacturak subtracts recorded payments from an invoice total.
' SetFolioNumber validates an operation's series, and can send an error result through the
' feedback dispatcher before it throws.
Imports System.Data.SqlClient
Imports LORVAVEX.FRAMEWORK.General
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.PeriodoVacacional
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Xml.XPath
Imports LORVAVEX.DataBase.DataAccessDataContext
Imports eFacturasCore
Imports eFacturasCore.Procedures
Imports System.Collections.Generic
Imports System.Data.DataTableExtensions

Namespace BusinessLayer
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase


    ''' <summary>
    ''' Returns an empty list when no related row is found; otherwise it returns nine strings by
    ''' position: 0 NUM_DOC, 1 cxcFolioPoliza, 2 the UUID argument, 3 FolioNumber, 4 FolioSerie, 5
    ''' ResidenciaFiscal, 6 NumRegIdTrib, 7 TotalAPagar, 8 NoDeOrden. Callers must read the entries
    ''' by index, so this order is part of the method's contract.
    ''' </summary>
    Private Function GetOperations(ByVal UUID As String, ByVal BookId As String, ByVal FolioSeries As String, FacturakConnectionString As String) As List(Of String)
        Dim objDAO As New CLS_GenericSQLInterfaseDAO()
        ' BookId is converted implicitly to Integer, so a non-numeric value such as "A1" throws a
        ' cast exception before any query runs.
        Dim OperationId As Integer = BookId
        Dim FacRel As DataRow
        Dim ListRetVal As New List(Of String)
        ' The connection string is set on the DAO and is also passed to getFacturaRel directly.
        objDAO.FacturakConnectionString = FacturakConnectionString

        FacRel = objDAO.getFacturaRel(UUID, OperationId, FacturakConnectionString)
        If Not (FacRel Is Nothing) Then

            Dim FacturakId As Decimal = FacRel.Item("NUM_DOC")
            Dim FacturakPoliza As String = FacRel.Item("cxcFolioPoliza").ToString.Trim
            Dim FacturakFolioSerie As String = FacRel.Item("FolioSerie").ToString.Trim
            Dim FacturakFolio As String = FacRel.Item("FolioNumber").ToString.Trim
            ' A database null total becomes 0, so a missing amount appears as "0" at index 7
            ' rather than failing the conversion.
            Dim TotalAPagar As Decimal = If(Not IsDBNull(FacRel.Item("TotalAPagar")), Convert.ToDecimal(FacRel.Item("TotalAPagar")), 0D)
            Dim FacturakResidenciaFiscal As String = FacRel.Item("ResidenciaFiscal").ToString.Trim()
            Dim FacturakNumRegIdTrib As String = FacRel.Item("NumRegIdTrib").ToString.Trim()
            ' A null order number becomes an empty string, so index 8 always exists when a row was
            ' found.
            Dim NumeroOrdenItem As String = IIf(Not IsDBNull(FacRel.Item("NoDeOrden")), FacRel.Item("NoDeOrden").ToString.Trim(), "")
            ' The Decimal id and, further down, the Decimal total are converted to text when
            ' added, so their format follows the current culture's number rules.
            ListRetVal.Add(FacturakId)
            ListRetVal.Add(FacturakPoliza)
            ListRetVal.Add(UUID)
            ListRetVal.Add(FacturakFolio)
            ListRetVal.Add(FacturakFolioSerie)
            ListRetVal.Add(FacturakResidenciaFiscal)
            ListRetVal.Add(FacturakNumRegIdTrib)
            ListRetVal.Add(TotalAPagar)
            ListRetVal.Add(NumeroOrdenItem)

        End If
        Return ListRetVal
    End Function

    ''' <summary>
    ''' Gets the outstanding balance by subtracting the amount that GetSaldoByUUID reports as paid
    ''' from the given total. For example, a total of 1000 with 250 already paid returns 750.
    ''' </summary>
    Private Function GetSaldoFacturak(ByVal UUID As String, ByVal TotalFactura As Decimal) As Decimal
        Dim Saldo As Decimal
        Dim objcliDAO As New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO
        Dim objRecepcPagosDAO As New CLS_RecepcionPagosDAO()
        Dim SaldoAnterior As Double = 0
        Dim MontoPagado As Double = 0
        Dim Factura_FacturakPagoDr As DataRow
        Dim ListFactura_FacturakPago As New List(Of CLS_DoctoRelacionado)
        ' Payments are looked up only by UUID, so the result depends on that identifier matching
        ' the stored payments.
        MontoPagado = objRecepcPagosDAO.GetSaldoByUUID(UUID)
        ' The arithmetic is done in Double and the result is converted back to Decimal when
        ' assigned, so amounts with many decimal places can pick up binary rounding.
        SaldoAnterior = Convert.ToDouble(TotalFactura) - MontoPagado
        Saldo = SaldoAnterior
        Return Saldo
    End Function

    ''' <summary>
    ''' Fills the same nine-entry list as GetOperations, but finds the row by control number, and it
    ''' takes the UUID from the row instead of from an argument.
    ''' </summary>
    Private Function GetOperationsByNoControl(ByVal NoControl As String, ByVal BookId As String, ByVal FolioSeries As String, Optional ByVal ConnString As String = "") As List(Of String)
        Dim objDAO As New CartaPorteCore.DataLayer.CLS_GenericSQLInterfaseDAO()
        Dim OperationId As Integer = BookId
        Dim FacRel As DataRow
        Dim ListRetVal As New List(Of String)


        ' When no connection string is supplied, or only whitespace is supplied, the system-wide
        ' connection string from the global configuration is used.
        FacRel = objDAO.getFacturaRelByNoControl(NoControl, OperationId, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
        If Not (FacRel Is Nothing) Then

            Dim FacturakId As Decimal = FacRel.Item("NUM_DOC")
            Dim FacturakPoliza As String = FacRel.Item("cxcFolioPoliza").ToString.Trim
            Dim FacturakUUId As String = FacRel.Item("UUID").ToString.Trim
            ' The variable names are swapped against their columns: FacturakFolioSerie holds
            ' FolioNumber and FacturakFolio holds FolioSerie. The Add calls below still put
            ' FolioNumber at index 3 and FolioSerie at index 4, which matches GetOperations.
            Dim FacturakFolioSerie As String = FacRel.Item("FolioNumber").ToString.Trim
            Dim FacturakFolio As String = FacRel.Item("FolioSerie").ToString.Trim
            Dim TotalAPagar As Decimal = If(Not IsDBNull(FacRel.Item("TotalAPagar")), Convert.ToDecimal(FacRel.Item("TotalAPagar")), 0D)
            Dim FacturakResidenciaFiscal As String = FacRel.Item("ResidenciaFiscal").ToString.Trim()
            Dim FacturakNumRegIdTrib As String = FacRel.Item("NumRegIdTrib").ToString.Trim()
            Dim NumeroOrdenItem As String = IIf(Not IsDBNull(FacRel.Item("NoDeOrden")), FacRel.Item("NoDeOrden").ToString.Trim(), "")
            ListRetVal.Add(FacturakId)
            ListRetVal.Add(FacturakPoliza)
            ' Index 2 here comes from the row's UUID column, trimmed.
            ListRetVal.Add(FacturakUUId.Trim)
            ListRetVal.Add(FacturakFolioSerie.Trim)
            ListRetVal.Add(FacturakFolio.Trim)
            ListRetVal.Add(FacturakResidenciaFiscal)
            ListRetVal.Add(FacturakNumRegIdTrib)
            ListRetVal.Add(TotalAPagar)
            ListRetVal.Add(NumeroOrdenItem)

        End If
        Return ListRetVal
    End Function

    ''' <summary>
    ''' Computes the same total-minus-paid balance as the two-argument overload. Any failure is
    ''' rethrown as a new exception whose message starts with "GetSaldoFacturak: ", and the original
    ''' exception is not attached.
    ''' </summary>
    Private Function GetSaldoFacturak(ByVal UUID As String, ByVal Serie As String, ByVal TotalFactura As Decimal) As Decimal
        Try
            Dim Saldo As Decimal
            Dim objRecepcPagosDAO As New CLS_RecepcionPagosDAO()
            Dim SaldoAnterior As Double = 0
            Dim MontoPagado As Double = 0
            Dim Factura_FacturakPagoDr As DataRow
            Dim ListFactura_FacturakPago As New List(Of CLS_DoctoRelacionado)
            MontoPagado = objRecepcPagosDAO.GetSaldoByUUID(UUID)
            SaldoAnterior = Convert.ToDouble(TotalFactura) - MontoPagado
            Saldo = SaldoAnterior
            Return Saldo
        Catch ex As Exception
            Throw New Exception(String.Concat("GetSaldoFacturak: ", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing only when the program is found and active; otherwise it returns a
    ''' user-facing Spanish message. Callers can treat any non-Nothing result as a reason to stop.
    ''' </summary>
    Public Shared Function GetSatelliteAlert(ProgramCode As String) As String
        Try
            Dim satBal = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
            Dim sat = satBal.GetSatellite(ProgramCode)
            If sat Is Nothing Then
                Return String.Format("No se encuentra instalado {0}", ProgramCode)
            Else
                If sat.IsActive = False Then
                    Return String.Format("No se encuentra activado {0}", ProgramCode)
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            ' Every exception, including failures inside GetSatellite, becomes one generic
            ' message, so the caller cannot tell a connection problem from other errors.
            Return "No se pudo establecer la conexión con el proyecto"
        End Try
    End Function

    ''' <summary>
    ''' Resolves the connection string only when it is still empty and caches it together with the
    ''' connection entity. Repeated calls therefore do not look it up again and do not re-verify it.
    ''' </summary>
    Protected Sub VerifyInterfaseConnection()
        Try
            If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                Dim cdb = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                ' The connection entity is looked up by the program name and the class-level
                ' SectionName, so both must match a configured database connection.
                Me.GenericSQLConn = cdb.GetEntityObject(ProgramName, CLS_InterfaseGenericSQLBAL.SectionName)
                Me.GenericSQLConnectionString = cdb.GetConnectionString(Me.GenericSQLConn)
                ' Checks the database right after the string is built, so a bad configuration
                ' fails here before any import or feedback DAO is created with it.
                SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Runs one import routine, chosen by the configured ImportProcess. Some branches create their
    ''' DAO only when its field is Nothing and then reuse it on later calls; others build a new DAO
    ''' on every call.
    ''' </summary>
    Protected Sub ExecuteImportProcess(Optional ByVal ListRFcsInterface As List(Of CartaPorteCore.EntityObjects.CLS_ConfiguracionInfo) = Nothing)
        Try
            Select Case gSystemConfig.ImportProcess
                Case CLS_ConfiguracionInfo.eImportProcess.AlmacenDeDrogas_To_Facturak
                Case CLS_ConfiguracionInfo.eImportProcess.SAPB1_To_Facturak
                    ' The SAP DAO is created once and reused, so any state it holds carries over
                    ' between imports and into the SAP feedback branch, which shares the same
                    ' field.
                    If SAPImportDAO Is Nothing Then
                        SAPImportDAO = New CLS_SAPB1DAO(Me.GenericSQLConnectionString)
                    End If
                    SAPImportDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.XMLAlleTix_To_Facturak
                    ' Unlike the lazily created DAOs, this one is rebuilt on every call, so each
                    ' import starts with a fresh object.
                    XMLAlleTixDAO = New CLS_XMLAlleTixDAO(Me.GenericSQLConnectionString)
                    XMLAlleTixDAO.ImportDocumentsEx()
                Case CLS_ConfiguracionInfo.eImportProcess.IxlaRa_To_Facturak
                    FileIxlaRaDAO = New CLS_FilesIxlaRaDAO(Me.GenericSQLConnectionString)
                    FileIxlaRaDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.GenericFiles_To_Facturak
                    FileGenericDAO = New CLS_FilesGenericDAO(Me.GenericSQLConnectionString)
                    FileGenericDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.DBFContpaqAdminPaq_To_Facturak
                    DBFContpaqAdminPaq = New CLS_DBFContpaqAdminPaq(Me.GenericSQLConnectionString)
                    DBFContpaqAdminPaq.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.Tactica_To_Facturak
                    If TacticaImportDAO Is Nothing Then
                        TacticaImportDAO = New CLS_TacticaDAO(Me.GenericSQLConnectionString)
                    End If
                    TacticaImportDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.AccessBrarara_To_Facturak
                    If BrararaImportDAO Is Nothing Then
                        BrararaImportDAO = New CLS_InterfaseBrararaDAO(Me.GenericSQLConnectionString)
                    End If
                    BrararaImportDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.XMLOperaQR_To_Facturak
                    If XMLQRDAO Is Nothing Then
                        XMLQRDAO = New CLS_XMLQRDAO(Me.GenericSQLConnectionString)
                    End If
                    XMLQRDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.JaltaNor_To_Facturak
                    If JaltaNorDAO Is Nothing Then
                        JaltaNorDAO = New CLS_JaltaNorDAO(Me.GenericSQLConnectionString)
                    End If
                    JaltaNorDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.MelvaTra2012_To_Facturak
                    If MelvaTra2012DAO Is Nothing Then
                        MelvaTra2012DAO = New CLS_MelvaTra2012DAO(Me.GenericSQLConnectionString)
                    End If
                    MelvaTra2012DAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.XMLHotelQuariLin_To_Facturak
                    If HotelQuariLinDAO Is Nothing Then
                        HotelQuariLinDAO = New CLS_XMLHotelQuariLinDAO(Me.GenericSQLConnectionString)
                    End If
                    HotelQuariLinDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.ZalviTor_To_Facturak
                    If ZalviTorDAO Is Nothing Then
                        ZalviTorDAO = New CLS_ZalviTorDAO(Me.GenericSQLConnectionString)
                    End If
                    ZalviTorDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.PDFHolidayInn_To_Facturak
                Case CLS_ConfiguracionInfo.eImportProcess.DradaLins_To_Facturak
                    If DradaLinDAO Is Nothing Then
                        ' This DAO and the sales DAO further down are built without the interface
                        ' connection string, so whatever connection they use comes from inside
                        ' those classes.
                        DradaLinDAO = New CLS_InterfazDradaLinDAO()
                    End If
                    DradaLinDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.PelriVia_To_Facturak
                    XMLPelriViaDAO = New CLS_XMLPelriViaDAO(Me.GenericSQLConnectionString)
                    XMLPelriViaDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.AlmacenDeDrogasSales_To_Facturak
                    If SoldeniaInterfaseSalesDAO Is Nothing Then
                        SoldeniaInterfaseSalesDAO = New CLS_SoldeniaInterfaseSalesDAO()
                    End If
                    SoldeniaInterfaseSalesDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.XmlCFD_To_Facturak
                    XMLCfd = New CLS_XmlCfdV22(Me.GenericSQLConnectionString)
                    XMLCfd.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.XmlCFDI_To_Facturak
                    XMLCfdi = New CLS_XmlCfdV32(Me.GenericSQLConnectionString)
                    XMLCfdi.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.GenericStoreProcedure_To_Facturak
                    If StoreProcedureDAO Is Nothing Then
                        StoreProcedureDAO = New CLS_InterfazStoreProcedureDAO(Me.GenericSQLConnectionString)
                    End If
                    StoreProcedureDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.XMLOrthodontics_To_Facturak
                    Me.XMLOrthopedicsDAO = New CLS_XMLOrthopedicsDAO(Me.GenericSQLConnectionString)
                    ' This branch calls the CFDI 3.3 import method, not ImportDocuments.
                    XMLOrthopedicsDAO.ImportDocuments_CFDIv33()
                Case CLS_ConfiguracionInfo.eImportProcess.PDFAlleTix_To_Facturak
                Case CLS_ConfiguracionInfo.eImportProcess.ZenroZo_To_Facturak
                    If ZenroZoDAO Is Nothing Then
                        ZenroZoDAO = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces.CLS_ZenroZoDAO(Me.GenericSQLConnectionString)
                    End If
                    ZenroZoDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.GrupoVelbeRo_To_Facturak
                    If GrupoKelQDAO Is Nothing Then
                        GrupoKelQDAO = New CLS_GrupoVelberoDAO(Me.GenericSQLConnectionString)
                    End If
                    GrupoKelQDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.Fenmeren_To_Facturak
                    Me.FenmerenDAO = New CLS_InterfaseFenmerenDAO(Me.GenericSQLConnectionString)
                    FenmerenDAO.ImportDocuments()
                    ' After the import, the DAO's conv value is copied into m_conv so that later
                    ' code in the class can use it.
                    m_conv = FenmerenDAO.conv
                Case CLS_ConfiguracionInfo.eImportProcess.VelrazoSAP_To_Facturak
                    If VelrazoSapDAO Is Nothing Then
                        VelrazoSapDAO = New CLS_VelrazoDAO(Me.GenericSQLConnectionString)
                    End If
                    VelrazoSapDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak
                    Me.VeldavikDAO = New CLS_VeldavikDAO()
                    Me.VeldavikDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.TordeLix_To_Facturak
                    If Me.TordeLixDAO Is Nothing Then
                        TordeLixDAO = New CLS_TordeLixDAO(Me.GenericSQLConnectionString)
                    End If
                    TordeLixDAO.ImportDocuments()
                Case CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak
                    FileGenericDAO = New CLS_FilesGenericDAO(Me.GenericSQLConnectionString)
                    ' TryCast gives Nothing instead of throwing if the list's element type differs
                    ' from the CLS_ConfiguracionInfo resolved by the imports. The list is also
                    ' Nothing when the optional argument was omitted.
                    Dim p = TryCast(CObj(ListRFcsInterface), List(Of CLS_ConfiguracionInfo))
                    FileGenericDAO.ImportDocuments(p)
            End Select
        Catch ex As Exception
            ' The message is written to the console and then rethrown as a plain Exception that
            ' carries only the original message text, so the original exception type and stack
            ' trace are lost to callers.
            Dim msg = String.Format("CLS_InterfaseGenericSQLBAL.ExecuteImportProcess: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Sends results back to the external system chosen by the configured FeedBackProcess. Most
    ''' branches use the operation and the receipt; the Welrolor branch uses only the positional
    ''' string list.
    ''' </summary>
    Protected Sub ExecuteFeedBackProcess(ByVal GenericSQLOperation As CLS_InterfaseGenericOperationInfo, ByVal Comprobante As CLS_ComprobanteInfo, Optional ByVal ListFileRes As List(Of String) = Nothing)
        Try
            Select Case gSystemConfig.FeedBackProcess
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SAPB1
                    ' Shares the lazily created SAP DAO with the import dispatcher, so an import
                    ' and a feedback in one instance use the same object.
                    If SAPImportDAO Is Nothing Then
                        SAPImportDAO = New CLS_SAPB1DAO(Me.GenericSQLConnectionString)
                    End If
                    SAPImportDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Fenrero
                    CLS_InterfazFenreroBAL.SaveFiles_PDF_XML_Repository(GenericSQLOperation, Comprobante)
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_GrupoDalmelio
                    CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SimpleDirectory
                    CLS_InterfaseBetaBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_MsDynamicsGP
                    Dim objInterfaceBAL As New CLS_InterfazMsDynamicsGPBAL
                    objInterfaceBAL.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, Comprobante)
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_VelrazoSAP
                    If VelrazoSapDAO Is Nothing Then
                        VelrazoSapDAO = New CLS_VelrazoDAO(Me.GenericSQLConnectionString)
                    End If
                    VelrazoSapDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)
                Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor
                    ' ListFileRes must hold at least seven entries, used in order as the seven
                    ' arguments. If it is Nothing or shorter, an exception is raised and then
                    ' wrapped by the Catch below.
                    Dim FilesGenericDao = New CLS_FilesGenericDAO(Me.GenericSQLConnectionString)
                    FilesGenericDao.CreateFileCodWelrolor(ListFileRes(0).ToString(),
                                                       ListFileRes(1).ToString(),
                                                       ListFileRes(2).ToString(),
                                                       ListFileRes(3).ToString(),
                                                       ListFileRes(4).ToString(),
                                                       ListFileRes(5).ToString(),
                                                       ListFileRes(6).ToString()
                                                      )
            End Select

        Catch ex As Exception
            ' Like the import dispatcher, this keeps only the message text, with a method prefix
            ' added.
            Dim msg As String = String.Format("CLS_InterfaseGenericSQLBAL.ExecuteFeedBackProcess: {0}", ex.Message)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the operation's series text with the stored series value and attaches the series
    ''' object. Later code can therefore rely on SQLOperacionInfo.Serie being set whenever this
    ''' method returns normally.
    ''' </summary>
    Protected Sub SetFolioNumber(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo)
        Try
            Dim SerieBAL As New CLS_SerieBAL()
            ' The lookup uses the trimmed series, so " A " and "A" find the same record, and the
            ' stored Serie value then replaces the untrimmed input.
            Dim Serie = SerieBAL.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim)
            If Not Serie Is Nothing Then
                SQLOperacionInfo.FolioSerie = Serie.Serie
                SQLOperacionInfo.Serie = Serie
            Else
                ' The error list is built only for this import type. It reaches a file only when
                ' FeedBackProcess is also set to Facturak_To_Welrolor; any other feedback setting
                ' matches no branch, and the call does nothing.
                If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                    ' The entries are positional and map to the seven arguments of
                    ' CreateFileSolviDex in this order: file name, empty, series, folio, code
                    ' "008", message, empty.
                    Dim ListFileRes As New List(Of String)
                    ListFileRes.Add(SQLOperacionInfo.FacturakFileNameTXT)
                    ListFileRes.Add("")
                    ListFileRes.Add(SQLOperacionInfo.FolioSerie)
                    ListFileRes.Add(SQLOperacionInfo.FacturakFolio)
                    ' The fixed code "008" in the fifth position identifies a series error in the
                    ' result sent back.
                    ListFileRes.Add("008")
                    ListFileRes.Add(String.Format("{0} ({1})", "Error en Serie", "La serie de la factura, no se encuentra configurada en facturak."))
                    ListFileRes.Add("")
                    ' The feedback call passes Nothing for the operation and the receipt, which
                    ' only the list-based branch can tolerate.
                    Call ExecuteFeedBackProcess(Nothing, Nothing, ListFileRes)
                End If
                ' The exception is thrown whether or not feedback was sent, so a missing series
                ' always stops processing of this operation.
                Throw New Exception(String.Format("No fue posible encontrar la serie [{0}]", SQLOperacionInfo.FolioSerie))
            End If

        Catch ex As Exception
            ' Any exception, including the missing-series one above, passes on to the caller
            ' unchanged apart from its stack trace.
            Throw ex
        End Try
    End Sub



End Class
End Namespace
