' Supports an invoice-interface business class that pulls documents from external sources into
' Facturak, sends results back out, and reads related invoice data and outstanding balances.
' GetOperations and GetOperationsByNoControl turn one related-invoice row into a nine-entry
' positional string list. The GetSaldoFacturak overloads subtract the amount already paid for a
' UUID from the invoice total. ExecuteImportProcess and ExecuteFeedBackProcess pick a DAO or BAL
' from the global configuration enums and build most of them from GenericSQLConnectionString,
' which VerifyInterfaseConnection fills when it is empty. SetFolioNumber resolves the series and,
' on failure, can route an error file through ExecuteFeedBackProcess before it throws.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Operaciones_Derivadas
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Operaciones_Derivadas
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects


Namespace BusinessLayer.Interfase

    ''' <summary>
    ''' Clase que maneja las interfases genericas SQL
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase


        ''' <summary>
        ''' Returns an empty list when no related row exists for the UUID and book. Otherwise it
        ''' returns nine entries in this fixed order: document number, policy folio, UUID, folio
        ''' number, series, fiscal residence, tax registration id, total to pay and order number.
        ''' Callers read the entries by index, so the order must match GetOperationsByNoControl.
        ''' </summary>
        Private Function GetOperations(UUID As String, BookId As String, FolioSeries As String, FacturakConnectionString As String) As List(Of String)
            Dim AdminDao As New CLS_GenericSQLInterfaseDAO
            ' The string is converted implicitly to Integer, so "12" becomes 12 and a non-numeric
            ' book id raises a cast exception before any database access.
            Dim iBookId As Integer = BookId
            Dim lst As New List(Of String)

            AdminDao.FacturakConnectionString = FacturakConnectionString
            Dim Dr As DataRow = AdminDao.getFacturaRel(UUID, iBookId, FacturakConnectionString)
            If Dr IsNot Nothing Then

                ' CDec fails when NUM_DOC is DBNull. Fiscal residence and tax registration id do
                ' not fail on DBNull, because ToString on DBNull gives an empty string.
                Dim numDoc As Decimal = CDec(Dr("NUM_DOC"))
                Dim Poliza As String = Dr("cxcFolioPoliza").ToString.Trim
                ' The UUID entry here is the input parameter itself, not a column of the row.
                Dim facturoID As String = UUID
                Dim Folio As String = Dr("FolioNumber").ToString.Trim
                Dim Serie As String = Dr("FolioSerie").ToString.Trim

                ' A DBNull total becomes 0, so an invoice with no total shows a total to pay of
                ' "0".
                Dim TotalAPagar As Decimal = If(IsDBNull(Dr("TotalAPagar")) = False _
                                               , Convert.ToDecimal(Dr("TotalAPagar")), 0)


                Dim ResidenciaFiscal As String = Dr("ResidenciaFiscal").ToString.Trim
                Dim NumRegIdTrib As String = Dr("NumRegIdTrib").ToString.Trim
                ' IIf evaluates both branches. This is harmless here, because ToString also works
                ' on DBNull. The Object it returns is converted implicitly to String.
                Dim NoDeOrden As String = IIf(IsDBNull(Dr("NoDeOrden")) = False, Dr("NoDeOrden").ToString.Trim, "")

                ' Adding numDoc and TotalAPagar to a List(Of String) converts the Decimal values
                ' to text with the current culture's format.
                lst.Add(numDoc)
                lst.Add(Poliza)
                lst.Add(facturoID)
                lst.Add(Folio)
                lst.Add(Serie)
                lst.Add(ResidenciaFiscal)
                lst.Add(NumRegIdTrib)
                lst.Add(TotalAPagar)
                lst.Add(NoDeOrden)
            End If

            Return lst
        End Function
        ''' <summary>
        ''' Balance is the invoice total minus the paid amount for the UUID. For example,
        ''' TotalFactura 1000.00 with 400.25 paid gives 599.75, and 1200 paid gives -200, because no
        ''' lower limit is applied. The subtraction is done in Double, and the result is converted
        ''' back to Decimal.
        ''' </summary>
        Private Function GetSaldoFacturak(UUID As String, TotalFactura As Decimal) As Decimal
            Dim AdminDao As New CLS_GenericSQLInterfaseDAO
            Dim dao As New CLS_RecepcionPagosDAO
            Dim Saldo As Double = 0
            Dim Pagado As Double = 0
            Dim lst As New List(Of CLS_DoctoRelacionado)


            Pagado = dao.GetSaldoByUUID(UUID)

            Saldo = CDbl(TotalFactura) - Pagado

            Return CType(Saldo, Decimal)
        End Function

        ''' <summary>
        ''' Uses the same nine-entry layout as GetOperations, but finds the row by control number
        ''' and takes the UUID from the row. An empty or whitespace ConnString falls back to the
        ''' global system connection string.
        ''' </summary>
        Private Function GetOperationsByNoControl(NoControl As String, BookId As String, FolioSeries As String, Optional ConnString As String = "") As List(Of String)
            Dim AdminDao As New CLS_GenericSQLInterfaseDAO
            Dim iBookId As Integer = BookId
            Dim lst As New List(Of String)

            ' The connection string is chosen before the DAO call. A whitespace-only ConnString
            ' counts as absent.
            Dim Dr As DataRow = AdminDao.getFacturaRelByNoControl(NoControl, iBookId, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, [GLOBAL].CONFIG.SystemConnectionString))

            If Dr IsNot Nothing Then

                Dim numDoc As Decimal = CDec(Dr("NUM_DOC"))
                Dim Poliza As String = Dr("cxcFolioPoliza").ToString.Trim
                ' Unlike GetOperations, the UUID comes from the row's UUID column, so it can
                ' differ from whatever the caller knows.
                Dim facturoID As String = Dr("UUID").ToString.Trim
                Dim Folio As String = Dr("FolioNumber").ToString.Trim
                Dim Serie As String = Dr("FolioSerie").ToString.Trim
                Dim TotalAPagar As Decimal = If(IsDBNull(Dr("TotalAPagar")) = False _
                                               , Convert.ToDecimal(Dr("TotalAPagar")), 0)
                Dim ResidenciaFiscal As String = Dr("ResidenciaFiscal").ToString.Trim
                Dim NumRegIdTrib As String = Dr("NumRegIdTrib").ToString.Trim
                Dim NoDeOrden As String = IIf(IsDBNull(Dr("NoDeOrden")) = False, Dr("NoDeOrden").ToString.Trim, "")

                lst.Add(numDoc)
                lst.Add(Poliza)
                lst.Add(facturoID.Trim)
                lst.Add(Folio.Trim)
                lst.Add(Serie.Trim)
                lst.Add(ResidenciaFiscal)
                lst.Add(NumRegIdTrib)
                lst.Add(TotalAPagar)
                lst.Add(NoDeOrden)

            End If

            Return lst
        End Function

        ''' <summary>
        ''' Funcion para obtener el saldo del comprobante a partir del UUID y el Total de la factura
        ''' </summary>
        ''' <param name="UUID"></param>
        ''' <param name="TotalFactura"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetSaldoFacturak(UUID As String, Serie As String, TotalFactura As Decimal) As Decimal

            ' Uses the same total-minus-paid calculation as the two-argument overload. The Serie
            ' argument does not take part in the calculation.
            Try

                Dim dao As New CLS_RecepcionPagosDAO
                Dim Saldo As Double = 0
                Dim Pagado As Double = 0
                Dim lst As New List(Of CLS_DoctoRelacionado)

                Pagado = dao.GetSaldoByUUID(UUID)

                Saldo = CDbl(TotalFactura) - Pagado

                Return CType(Saldo, Decimal)

            Catch ex As Exception
                ' Only the message is kept, with the method name as a prefix. The original
                ' exception type and stack trace are not attached, so callers see a plain
                ' Exception.
                Throw New Exception("GetSaldoFacturak: " + ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' funcion compartida que se asegura que el sistema se encuentre activado e instalado
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSatelliteAlert(ProgramCode As String) As String

            ' Returns Nothing when the satellite program is both installed and active, and returns
            ' a message otherwise. Callers treat Nothing as the all-clear.
            Try

                Dim bl As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                Dim satelliteInfo As CLS_SatelliteInfo = bl.GetSatellite(ProgramCode)
                ' A missing satellite record is reported as not installed, before activation is
                ' checked.
                If satelliteInfo Is Nothing Then
                    Return String.Format("No se encuentra instalado {0}", ProgramCode)
                End If

                If Not satelliteInfo.IsActive Then
                    Return String.Format("No se encuentra activado {0}", ProgramCode)
                End If

                Return Nothing

            Catch ex As Exception
                ' Any failure during the lookup becomes this fixed message, so a connection
                ' problem also returns non-Nothing and blocks the caller in the same way.
                Return "No se pudo establecer la conexión con el proyecto"
            End Try

        End Function

#Region "Funciones de la interface"


        ''' <summary>
        ''' Verifica que se encuentre la conexion a la interface
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub VerifyInterfaseConnection()

            ' The connection is resolved only once. After GenericSQLConnectionString is set, later
            ' calls skip both the lookup and the verification.
            Try


                If String.IsNullOrEmpty(GenericSQLConnectionString) Then

                    Dim bl As New CLS_DatabaseConnection
                    ' The connection entity is found from ProgramName and SectionName. The string
                    ' built from it is then kept in the shared field that the import and feedback
                    ' DAOs are created with.
                    GenericSQLConn = bl.GetEntityObject(ProgramName, SectionName)
                    GenericSQLConnectionString = bl.GetConnectionString(GenericSQLConn)
                    ' The resolved string is checked against the database before this method
                    ' returns, so a bad configuration surfaces here rather than during an import.
                    SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)

                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Funcion que hace procesa la importacion hacia facturak
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub ExecuteImportProcess(Optional ByVal ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)

            ' Dispatches on the configured import process. Some DAOs are cached in fields and
            ' created only when the field is Nothing. Those keep the connection string they were
            ' first built with, even if GenericSQLConnectionString changes later. Other DAOs are
            ' rebuilt on every call. Enum values with an empty case, or with no case at all, do
            ' nothing.
            Try

                Select Case MOD_General.gSystemConfig.ImportProcess

                    ' This value, PDFFensaBex_To_Facturak and PDFAlleTix_To_Facturak have no body,
                    ' so configuring them performs no import and raises no error.
                    Case CLS_ConfiguracionInfo.eImportProcess.AlmacenDeDrogas_To_Facturak

                    Case CLS_ConfiguracionInfo.eImportProcess.SAPB1_To_Facturak
                        ' Creates the DAO once and reuses it. ExecuteFeedBackProcess reads the
                        ' same SAPImportDAO field, so an instance built here is reused there, and
                        ' the reverse also holds.
                        If SAPImportDAO Is Nothing Then
                            SAPImportDAO = New CLS_SAPB1DAO(GenericSQLConnectionString)
                        End If
                        SAPImportDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLAlleTix_To_Facturak
                        ' This DAO is rebuilt on each call and uses ImportDocumentsEx rather than
                        ' ImportDocuments.
                        XMLAlleTixDAO = New CLS_XMLAlleTixDAO(GenericSQLConnectionString)
                        XMLAlleTixDAO.ImportDocumentsEx()

                    Case CLS_ConfiguracionInfo.eImportProcess.IxlaRa_To_Facturak
                        FileIxlaRaDAO = New CLS_FilesIxlaRaDAO(GenericSQLConnectionString)
                        FileIxlaRaDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.GenericFiles_To_Facturak
                        FileGenericDAO = New CLS_FilesGenericDAO(GenericSQLConnectionString)
                        FileGenericDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.DBFContpaqAdminPaq_To_Facturak
                        DBFContpaqAdminPaq = New CLS_DBFContpaqAdminPaq(GenericSQLConnectionString)
                        DBFContpaqAdminPaq.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.Tactica_To_Facturak

                        If TacticaImportDAO Is Nothing Then
                            TacticaImportDAO = New CLS_TacticaDAO(GenericSQLConnectionString)
                        End If
                        TacticaImportDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.AccessBrarara_To_Facturak
                        If BrararaImportDAO Is Nothing Then
                            BrararaImportDAO = New CLS_InterfaseBrararaDAO(GenericSQLConnectionString)
                        End If
                        BrararaImportDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLOperaQR_To_Facturak
                        If XMLQRDAO Is Nothing Then
                            XMLQRDAO = New CLS_XMLQRDAO(GenericSQLConnectionString)
                        End If
                        XMLQRDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.JaltaNor_To_Facturak
                        If JaltaNorDAO Is Nothing Then
                            JaltaNorDAO = New CLS_JaltaNorDAO(GenericSQLConnectionString)
                        End If
                        JaltaNorDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.MelvaTra2012_To_Facturak
                        If MelvaTra2012DAO Is Nothing Then
                            MelvaTra2012DAO = New CLS_MelvaTra2012DAO(GenericSQLConnectionString)
                        End If
                        MelvaTra2012DAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLHotelQuariLin_To_Facturak
                        If HotelQuariLinDAO Is Nothing Then
                            HotelQuariLinDAO = New CLS_XMLHotelQuariLinDAO(GenericSQLConnectionString)
                        End If
                        HotelQuariLinDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.ZalviTor_To_Facturak
                        If ZalviTorDAO Is Nothing Then
                            ZalviTorDAO = New CLS_ZalviTorDAO(GenericSQLConnectionString)
                        End If
                        ZalviTorDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.PDFFensaBex_To_Facturak

                    Case CLS_ConfiguracionInfo.eImportProcess.DradaLins_To_Facturak
                        If DradaLinDAO Is Nothing Then
                            ' This DAO is built without GenericSQLConnectionString. The same is
                            ' true for the sales DAO below and the Veldavik DAO.
                            DradaLinDAO = New CLS_InterfazDradaLinDAO()
                        End If
                        DradaLinDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.PelriVia_To_Facturak
                        XMLPelriViaDAO = New CLS_XMLPelriViaDAO(GenericSQLConnectionString)
                        XMLPelriViaDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.AlmacenDeDrogasSales_To_Facturak
                        If SoldeniaInterfaseSalesDAO Is Nothing Then
                            SoldeniaInterfaseSalesDAO = New CLS_SoldeniaInterfaseSalesDAO()
                        End If
                        SoldeniaInterfaseSalesDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XmlCFD_To_Facturak
                        XMLCfd = New CLS_XmlCfdV22(GenericSQLConnectionString)
                        XMLCfd.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XmlCFDI_To_Facturak
                        XMLCfdi = New CLS_XmlCfdV32(GenericSQLConnectionString)
                        XMLCfdi.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.GenericStoreProcedure_To_Facturak
                        If StoreProcedureDAO Is Nothing Then
                            StoreProcedureDAO = New CLS_InterfazStoreProcedureDAO(GenericSQLConnectionString)
                        End If
                        StoreProcedureDAO.ImportDocuments()


                    Case CLS_ConfiguracionInfo.eImportProcess.XMLOrthodontics_To_Facturak
                        XMLOrthopedicsDAO = New CLS_XMLOrthopedicsDAO(GenericSQLConnectionString)
                        ' The XMLOrthodontics_To_Facturak value is handled by the
                        ' CLS_XMLOrthopedicsDAO field through its ImportDocuments_CFDIv33 entry
                        ' point.
                        XMLOrthopedicsDAO.ImportDocuments_CFDIv33()

                    Case CLS_ConfiguracionInfo.eImportProcess.PDFAlleTix_To_Facturak

                    Case CLS_ConfiguracionInfo.eImportProcess.ZenroZo_To_Facturak
                        If ZenroZoDAO Is Nothing Then
                            ZenroZoDAO = New CLS_ZenroZoDAO(GenericSQLConnectionString)
                        End If
                        ZenroZoDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.GrupoVelbeRo_To_Facturak
                        ' The GrupoKelQDAO field holds a CLS_GrupoVelberoDAO instance and is
                        ' created lazily, like the other cached DAOs.
                        If GrupoKelQDAO Is Nothing Then
                            GrupoKelQDAO = New CLS_GrupoVelberoDAO(GenericSQLConnectionString)
                        End If
                        GrupoKelQDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.Fenmeren_To_Facturak
                        FenmerenDAO = New CLS_InterfaseFenmerenDAO(GenericSQLConnectionString)
                        FenmerenDAO.ImportDocuments()
                        ' The conversion table is kept from the Fenmeren DAO after its import.
                        m_conv = FenmerenDAO.conv

                    Case CLS_ConfiguracionInfo.eImportProcess.VelrazoSAP_To_Facturak
                        ' The VelrazoSapDAO field is shared with the Facturak_To_VelrazoSAP
                        ' feedback case, so whichever path runs first creates the instance.
                        If VelrazoSapDAO Is Nothing Then
                            VelrazoSapDAO = New CLS_VelrazoDAO(GenericSQLConnectionString)
                        End If
                        VelrazoSapDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak
                        VeldavikDAO = New CLS_VeldavikDAO
                        ' Veldavik gets a new CartaPorte BAL on each run, not the
                        ' InterfaseCartaPorteBal field of this class.
                        VeldavikDAO.InterfaseCartaPorteBal = New CLS_InterfaseCartaPorte_BAL
                        VeldavikDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.TordeLix_To_Facturak
                        ' Uses the same lazy creation as the other cached DAOs, written on one
                        ' line.
                        If Me.TordeLixDAO Is Nothing Then TordeLixDAO = New CLS_TordeLixDAO(GenericSQLConnectionString)
                        TordeLixDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak
                        ' The FileGenericDAO field is also written by the GenericFiles_To_Facturak
                        ' case. Both cases replace it with a new instance on each call.
                        FileGenericDAO = New CLS_FilesGenericDAO(GenericSQLConnectionString)
                        ' Only DraroTro passes the RFC configuration list. It is Nothing when the
                        ' caller omits it.
                        FileGenericDAO.ImportDocuments(ListRFcsInterface)

                End Select

            Catch ex As Exception
                ' The failure is written to the console and rethrown as a new Exception that
                ' carries only the prefixed message.
                Dim msg As String = String.Format("CLS_InterfaseGenericSQLBAL.ExecuteImportProcess: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Funcion que procesa los datos para dar retroalimentacion a otros sistemas
        ''' </summary>
        ''' <param name="GenericSQLOperation"></param>
        ''' <param name="Comprobante"></param>
        ''' <remarks></remarks>
        Protected Sub ExecuteFeedBackProcess(GenericSQLOperation As CLS_InterfaseGenericOperationInfo, Comprobante As CLS_ComprobanteInfo, Optional ListFileRes As List(Of String) = Nothing)

            Try

                ' Dispatches on the configured feedback process. GenericSQLOperation and
                ' Comprobante are forwarded unchecked, so a Nothing value reaches whichever
                ' handler is selected.
                Select Case MOD_General.gSystemConfig.FeedBackProcess

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SAPB1
                        If SAPImportDAO Is Nothing Then
                            SAPImportDAO = New CLS_SAPB1DAO(GenericSQLConnectionString)
                        End If
                        SAPImportDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Fenrero
                        ' The three directory and repository cases call shared methods, so no
                        ' instance state of this class is involved.
                        CLS_InterfazFenreroBAL.SaveFiles_PDF_XML_Repository(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_GrupoDalmelio
                        CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SimpleDirectory
                        CLS_InterfaseBetaBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_MsDynamicsGP
                        ' A new BAL is created on every call, so nothing is cached between
                        ' feedback runs for this case.
                        Dim bl As New CLS_InterfazMsDynamicsGPBAL
                        bl.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_VelrazoSAP
                        If VelrazoSapDAO Is Nothing Then
                            VelrazoSapDAO = New CLS_VelrazoDAO(GenericSQLConnectionString)
                        End If
                        VelrazoSapDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor

                        Dim dao As New CLS_FilesGenericDAO(GenericSQLConnectionString)
                        ' ListFileRes must hold at least seven entries, and they are passed by
                        ' position 0 to 6. If the list is Nothing or too short, the call throws,
                        ' and the error comes out wrapped by the Catch below.
                        dao.CreateFileCodWelrolor(ListFileRes(0).ToString, ListFileRes(1).ToString, ListFileRes(2).ToString, ListFileRes(3).ToString, ListFileRes(4).ToString, ListFileRes(5).ToString, ListFileRes(6).ToString)

                End Select

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_InterfaseGenericSQLBAL.ExecuteFeedBackProcess: {0}", ex.Message)
                ' The caller receives a new Exception with the method-name prefix. Unlike the
                ' import path, nothing is written to the console.
                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' Looks up the configured series by the trimmed FolioSerie. When the series is found,
        ''' FolioSerie is replaced with the stored series value and the full series info is
        ''' attached. For example, " A " is looked up as "A" and ends as serieInfo.Serie.
        ''' </summary>
        Protected Sub SetFolioNumber(SQLOperacionInfo As CLS_InterfaseGenericOperationInfo)

            Try

                Dim blSerie As New CLS_SerieBAL
                ' FolioSerie must not be Nothing, because Trim is called on it before the lookup.
                Dim serieInfo As CLS_SerieInfo = blSerie.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim)

                If serieInfo IsNot Nothing Then
                    SQLOperacionInfo.FolioSerie = serieInfo.Serie
                    SQLOperacionInfo.Serie = serieInfo
                Else
                    ' For the DraroTro import, a result file is produced before the exception is
                    ' thrown. It goes through ExecuteFeedBackProcess, so it is only written when
                    ' the configured feedback process is Facturak_To_Welrolor.
                    If MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                        ' The seven entries are positional and feed the seven arguments of
                        ' CreateFileCodWelrolor in this order: TXT file name, blank, series, folio,
                        ' result code "008", message, blank.
                        Dim ListFileRes As New List(Of String)
                        ' FacturakFileNameTXT and FacturakFolio go into the list as they are,
                        ' without trimming.
                        ListFileRes.Add(SQLOperacionInfo.FacturakFileNameTXT)
                        ListFileRes.Add("")
                        ListFileRes.Add(SQLOperacionInfo.FolioSerie)
                        ListFileRes.Add(SQLOperacionInfo.FacturakFolio)
                        ListFileRes.Add("008")
                        ListFileRes.Add(String.Format("{0} ({1})", "Error en Serie", "La serie de la factura, no se encuentra configurada en facturak."))
                        ListFileRes.Add("")
                        ' The Welrolor feedback path reads only ListFileRes, so no operation or
                        ' comprobante is passed.
                        ExecuteFeedBackProcess(Nothing, Nothing, ListFileRes)
                    End If
                    ' This runs after the optional feedback file. If ExecuteFeedBackProcess itself
                    ' throws, its wrapped exception propagates instead of this series error.
                    Throw New Exception(String.Format("No fue posible encontrar la serie [{0}]", SQLOperacionInfo.FolioSerie))
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

#End Region

    End Class

End Namespace
