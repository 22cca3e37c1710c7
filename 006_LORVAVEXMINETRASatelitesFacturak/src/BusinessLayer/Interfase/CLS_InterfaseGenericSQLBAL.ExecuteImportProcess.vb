' Selects and runs one import routine and, separately, one feedback routine, each chosen from
' global configuration values; it also reads rows and balances of related invoices.
' ExecuteImportProcess switches on gSystemConfig.ImportProcess, creates or reuses a data-access
' object held in a protected field, and calls its import method, usually passing
' GenericSQLConnectionString. VerifyInterfaseConnection fills that string once from stored
' connection settings, so the import branches see whatever it holds at call time. SetFolioNumber
' resolves a series and, for one import kind, writes a rejection file through
' ExecuteFeedBackProcess before throwing. The GetOperations helpers flatten one related-invoice
' row into a positional string list, and GetSaldoFacturak subtracts the amount paid from a total.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfases

Namespace BusinessLayer.Interfase

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' ProgramName and SectionName are the two keys VerifyInterfaseConnection passes to
        ''' GetEntityObject to find the stored connection settings.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"
        Public Const DefaultBookPoliza As String = "ePoliza"

        ''' <summary>
        ''' Settings entity loaded by VerifyInterfaseConnection. The string below is derived from it
        ''' and also serves as the load marker: while it is empty, the next
        ''' VerifyInterfaseConnection call loads both again.
        ''' </summary>
        Protected GenericSQLConn As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
        Protected GenericSQLConnectionString As String

        ' Los DAO y BAL de cada Interfase
        Protected SAPImportDAO As DataLayer.Interfaces.CLS_SAPB1DAO
        ''' <summary>
        ''' Branches that test one of these fields for Nothing build it on first use and reuse it on
        ''' later runs of this instance. Branches without that test assign a new object to the field
        ''' on every run.
        ''' </summary>
        Protected TacticaImportDAO As DataLayer.Interfaces.CLS_TacticaDAO
        Protected BrararaImportDAO As DataLayer.Interfaces.CLS_InterfaseBrararaDAO
        Protected XMLAlleTixDAO As DataLayer.Interfaces.CLS_XMLAlleTixDAO
        Protected XMLQRDAO As DataLayer.Interfaces.CLS_XMLQRDAO
        Protected FileIxlaRaDAO As DataLayer.Interfaces.CLS_FilesIxlaRaDAO
        Protected FileGenericDAO As DataLayer.Interfaces.CLS_FilesGenericDAO
        Protected DBFContpaqAdminPaq As DataLayer.Interfaces.CLS_DBFContpaqAdminPaq

        Protected JaltaNorDAO As DataLayer.Interfaces.CLS_JaltaNorDAO
        Protected MelvaTra2012DAO As DataLayer.Interfaces.CLS_MelvaTra2012DAO

        Protected HotelQuariLinDAO As DataLayer.Interfaces.CLS_XMLHotelQuariLinDAO

        Protected ZalviTorDAO As DataLayer.Interfaces.CLS_ZalviTorDAO

        Protected DradaLinDAO As DataLayer.Interfaces.CLS_InterfazDradaLinDAO
        Protected XMLPelriViaDAO As DataLayer.Interfaces.CLS_XMLPelriViaDAO

        Protected XMLCfd As DataLayer.Interfaces.CLS_XmlCfdV22
        Protected XMLCfdi As DataLayer.Interfaces.CLS_XmlCfdV32
        Protected StoreProcedureDAO As DataLayer.Interfaces.CLS_InterfazStoreProcedureDAO
        Protected ZenroZoDAO As DataLayer.Interfaces.CLS_ZenroZoDAO
        Protected GrupoKelQDAO As DataLayer.Interfaces.CLS_GrupoVelberoDAO
        Protected FenmerenDAO As DataLayer.Interfaces.CLS_InterfaseFenmerenDAO
        Protected VelrazoSapDAO As DataLayer.Interfaces.CLS_VelrazoDAO
        Protected VeldavikDAO As DataLayer.Interfaces.CLS_VeldavikDAO
        Protected TordeLixDAO As DataLayer.Interfaces.CLS_TordeLixDAO
        Protected SoldeniaInterfaseSalesDAO As DataLayer.Interfaces.CLS_SoldeniaInterfaseSalesDAO
        Protected XMLOrthopedicsDAO As DataLayer.Interfaces.CLS_XMLOrthopedicsDAO

        ''' <summary>
        ''' The import branch for Veldavik builds its own new instance for its DAO and does not read
        ''' this field.
        ''' </summary>
        Public InterfaseCartaPorteBal As CLS_InterfaseCartaPorte_BAL

        ''' <summary>
        ''' In this code only the Fenmeren import branch assigns this field, so it stays Nothing
        ''' until such an import has run on this instance.
        ''' </summary>
        Private m_conv As DataTable

        ''' <summary>
        ''' Looks up the invoice related to UUID in book BookId and returns nine texts in a fixed
        ''' order: document number, policy folio, the UUID argument, the FolioNumber column, series,
        ''' fiscal residence, tax registration id, total to pay, and order number. Slot 2 here is
        ''' the argument, while GetOperationsByNoControl puts the row's own UUID column there.
        ''' </summary>
        Private Function GetOperations(UUID As String, BookId As String, FolioSeries As String, FacturakConnectionString As String) As List(Of String)
            Dim mDAO As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO

            ' CInt throws on non-numeric text and rounds decimals, so "12" gives 12 and "12.6"
            ' gives 13.
            Dim bId As Integer = CInt(BookId)
            Dim ListDatos As New List(Of String)
            mDAO.FacturakConnectionString = FacturakConnectionString

            Dim dRow As DataRow = mDAO.getFacturaRel(UUID, bId, FacturakConnectionString)

            If dRow IsNot Nothing Then
                ' This column is converted without a DBNull check, so a null document number
                ' throws. The text columns below turn DBNull into an empty string through
                ' ToString.
                Dim NumeroDocumento As Decimal = dRow("NUM_DOC")
                Dim folioPoliza As String = dRow("cxcFolioPoliza").ToString().Trim
                Dim UUIDFacturak As String = dRow("FolioNumber").ToString.Trim
                Dim folioSerie As String = dRow("FolioSerie").ToString.Trim
                ' A null total becomes 0D, so the list receives "0" rather than an empty slot.
                Dim TotalAPagar As Decimal = If(Not IsDBNull(dRow("TotalAPagar")), Convert.ToDecimal(dRow("TotalAPagar")), 0D)
                Dim ResidenciaFiscal As String = dRow("ResidenciaFiscal").ToString().Trim
                Dim NumRegIdTrib As String = dRow("NumRegIdTrib").ToString().Trim
                ' IIf evaluates both arguments, but ToString on a DBNull value returns an empty
                ' string, so the true branch does not throw either.
                Dim NoDeOrden As String = IIf(Not IsDBNull(dRow("NoDeOrden")), dRow("NoDeOrden").ToString.Trim, "")

                ' Callers read this list by index, so the order of these Add calls is its
                ' contract. The Decimal values are converted to text implicitly as they are added.
                ListDatos.Add(NumeroDocumento)
                ListDatos.Add(folioPoliza)
                ListDatos.Add(UUID)
                ListDatos.Add(UUIDFacturak)
                ListDatos.Add(folioSerie)
                ListDatos.Add(ResidenciaFiscal)
                ListDatos.Add(NumRegIdTrib)
                ListDatos.Add(TotalAPagar)
                ListDatos.Add(NoDeOrden)
            End If
            ' When no related row is found the list is empty, not Nothing, so callers must check
            ' Count before indexing.
            Return ListDatos
        End Function
        ''' <summary>
        ''' Remaining balance is TotalFactura minus the amount GetSaldoByUUID reports as paid. For
        ''' example, a total of 1000 with 250 paid returns 750. The subtraction runs in Double and
        ''' the result is converted back to Decimal on return.
        ''' </summary>
        Private Function GetSaldoFacturak(UUID As String, TotalFactura As Decimal) As Decimal
            Dim mDAO As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO
            Dim dao As New DataLayer.Complementos.CLS_RecepcionPagosDAO
            Dim ImportePagado As Double = 0
            Dim Saldo As Double = 0
            Dim dctos As New List(Of Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
            ImportePagado = dao.GetSaldoByUUID(UUID)
            Saldo = TotalFactura - ImportePagado
            Return Saldo
        End Function
        ''' <summary>
        ''' Same nine-slot layout as GetOperations, but the invoice is found by control number. Slot
        ''' 2 holds the row's UUID column and slot 3 its FolioNumber.
        ''' </summary>
        Private Function GetOperationsByNoControl(NoControl As String, BookId As String, FolioSeries As String, Optional ConnString As String = "") As List(Of String)
            Dim mDAO As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO

            Dim bId As Integer = CInt(BookId)
            Dim ListDatos As New List(Of String)

            ' A blank or whitespace-only ConnString, such as "  ", falls back to the global system
            ' connection string. IIf evaluates both arguments, so the global setting is read even
            ' when ConnString is given.
            Dim dRow As DataRow = mDAO.getFacturaRelByNoControl(NoControl, bId, IIf(Not String.IsNullOrWhiteSpace(ConnString), ConnString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString))


            If dRow IsNot Nothing Then
                Dim NumeroDocumento As Decimal = dRow("NUM_DOC")
                Dim folioPoliza As String = dRow("cxcFolioPoliza").ToString().Trim
                Dim UUIDFacturak As String = dRow("UUID").ToString.Trim
                Dim folioNumber As String = dRow("FolioNumber").ToString.Trim
                Dim folioSerie As String = dRow("FolioSerie").ToString.Trim
                Dim TotalAPagar As Decimal = If(Not IsDBNull(dRow("TotalAPagar")), Convert.ToDecimal(dRow("TotalAPagar")), 0D)
                Dim ResidenciaFiscal As String = dRow("ResidenciaFiscal").ToString().Trim
                Dim NumRegIdTrib As String = dRow("NumRegIdTrib").ToString().Trim
                Dim NoDeOrden As String = IIf(Not IsDBNull(dRow("NoDeOrden")), dRow("NoDeOrden").ToString.Trim, "")

                ListDatos.Add(NumeroDocumento)
                ListDatos.Add(folioPoliza)
                ListDatos.Add(UUIDFacturak.Trim)
                ListDatos.Add(folioNumber.Trim)
                ListDatos.Add(folioSerie.Trim)
                ListDatos.Add(ResidenciaFiscal)
                ListDatos.Add(NumRegIdTrib)
                ListDatos.Add(TotalAPagar)
                ListDatos.Add(NoDeOrden)
            End If

            Return ListDatos
        End Function
        ''' <summary>
        ''' Same computation as the two-argument overload. Any failure is rethrown as a new
        ''' Exception whose message is prefixed with the method name, and the original exception is
        ''' not attached as InnerException.
        ''' </summary>
        Private Function GetSaldoFacturak(UUID As String, Serie As String, TotalFactura As Decimal) As Decimal
            Try
                Dim dao As New DataLayer.Complementos.CLS_RecepcionPagosDAO
                Dim ImportePagado As Double = 0
                Dim Saldo As Double = 0
                Dim dctos As New List(Of Facturak.EntityObjects.Complementos.CLS_DoctoRelacionado)
                ImportePagado = dao.GetSaldoByUUID(UUID)
                Saldo = TotalFactura - ImportePagado
                Return Saldo
            Catch ex As Exception
                Throw New Exception("GetSaldoFacturak: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Returns Nothing when the satellite with this code exists and is active. Otherwise it
        ''' returns a message for missing or inactive. Any exception during the lookup returns a
        ''' generic connection message instead of propagating, so callers treat Nothing as the only
        ''' success result.
        ''' </summary>
        Public Shared Function GetSatelliteAlert(ProgramCode As String) As String
            Try
                Dim FacturakSatellite As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo = New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL().GetSatellite(ProgramCode)
                If FacturakSatellite Is Nothing Then
                    Return String.Format("No se encuentra instalado {0}", ProgramCode)
                ElseIf FacturakSatellite.IsActive = False Then
                    Return String.Format("No se encuentra activado {0}", ProgramCode)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return "No se pudo establecer la conexión con el proyecto"
            End Try
        End Function

        ''' <summary>
        ''' Loads and verifies the connection only while the string is empty. Once it is set, later
        ''' calls do nothing, so settings changed during this instance's life are not reloaded.
        ''' </summary>
        Protected Sub VerifyInterfaseConnection()
            Try
                If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                    Dim eBookBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                    GenericSQLConn = eBookBAL.GetEntityObject(ProgramName, SectionName)
                    GenericSQLConnectionString = eBookBAL.GetConnectionString(GenericSQLConn)
                    ' Se verifica que la conexión a la base de datos sea correcta
                    PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' ListRFcsInterface is read only by the DraroTro branch; every other branch ignores it.
        ''' Failures are printed to the console and rethrown as a new Exception with the method name
        ''' prefixed.
        ''' </summary>
        Public Overridable Sub ExecuteImportProcess(Optional ListRFcsInterface As List(Of CLS_ConfiguracionInfo) = Nothing)
            Try
                ' A configured value with no matching Case runs no import and raises no error.
                Select Case gSystemConfig.ImportProcess
                    Case CLS_ConfiguracionInfo.eImportProcess.SAPB1_To_Facturak
                        If SAPImportDAO Is Nothing Then
                            SAPImportDAO = New DataLayer.Interfaces.CLS_SAPB1DAO(GenericSQLConnectionString)
                        End If
                        SAPImportDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLAlleTix_To_Facturak
                        ' A new DAO replaces the one in the field on every run; there is no
                        ' Nothing check here.
                        XMLAlleTixDAO = New DataLayer.Interfaces.CLS_XMLAlleTixDAO(GenericSQLConnectionString)
                        XMLAlleTixDAO.ImportDocumentsEx()

                    Case CLS_ConfiguracionInfo.eImportProcess.IxlaRa_To_Facturak
                        FileIxlaRaDAO = New DataLayer.Interfaces.CLS_FilesIxlaRaDAO(GenericSQLConnectionString)
                        FileIxlaRaDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.GenericFiles_To_Facturak
                        FileGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(GenericSQLConnectionString)
                        ' The same DAO serves DraroTro_To_Facturak below. This branch passes
                        ' Nothing where DraroTro passes the RFC list.
                        FileGenericDAO.ImportDocuments(Nothing)

                    Case CLS_ConfiguracionInfo.eImportProcess.DBFContpaqAdminPaq_To_Facturak
                        DBFContpaqAdminPaq = New DataLayer.Interfaces.CLS_DBFContpaqAdminPaq(GenericSQLConnectionString)
                        DBFContpaqAdminPaq.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.Tactica_To_Facturak
                        If TacticaImportDAO Is Nothing Then
                            TacticaImportDAO = New DataLayer.Interfaces.CLS_TacticaDAO(GenericSQLConnectionString)
                        End If
                        TacticaImportDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.AccessBrarara_To_Facturak
                        If BrararaImportDAO Is Nothing Then
                            BrararaImportDAO = New DataLayer.Interfaces.CLS_InterfaseBrararaDAO(GenericSQLConnectionString)
                        End If
                        BrararaImportDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLOperaQR_To_Facturak
                        If XMLQRDAO Is Nothing Then
                            XMLQRDAO = New DataLayer.Interfaces.CLS_XMLQRDAO(GenericSQLConnectionString)
                        End If
                        XMLQRDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.JaltaNor_To_Facturak
                        If JaltaNorDAO Is Nothing Then
                            JaltaNorDAO = New DataLayer.Interfaces.CLS_JaltaNorDAO(GenericSQLConnectionString)
                        End If
                        JaltaNorDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.MelvaTra2012_To_Facturak
                        If MelvaTra2012DAO Is Nothing Then
                            MelvaTra2012DAO = New DataLayer.Interfaces.CLS_MelvaTra2012DAO(GenericSQLConnectionString)
                        End If
                        MelvaTra2012DAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XMLHotelQuariLin_To_Facturak
                        If HotelQuariLinDAO Is Nothing Then
                            HotelQuariLinDAO = New DataLayer.Interfaces.CLS_XMLHotelQuariLinDAO(GenericSQLConnectionString)
                        End If
                        HotelQuariLinDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.ZalviTor_To_Facturak
                        If ZalviTorDAO Is Nothing Then
                            ZalviTorDAO = New DataLayer.Interfaces.CLS_ZalviTorDAO(GenericSQLConnectionString)
                        End If

                        ZalviTorDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.DradaLins_To_Facturak
                        If DradaLinDAO Is Nothing Then
                            ' Built without a connection string, unlike most branches. The same
                            ' holds for the SeldaRixSales and Veldavik DAOs.
                            DradaLinDAO = New DataLayer.Interfaces.CLS_InterfazDradaLinDAO()
                        End If

                        DradaLinDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.PelriVia_To_Facturak
                        XMLPelriViaDAO = New DataLayer.Interfaces.CLS_XMLPelriViaDAO(GenericSQLConnectionString)
                        XMLPelriViaDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.SeldaRixSales_To_Facturak
                        If SoldeniaInterfaseSalesDAO Is Nothing Then
                            SoldeniaInterfaseSalesDAO = New DataLayer.Interfaces.CLS_SoldeniaInterfaseSalesDAO()
                        End If

                        SoldeniaInterfaseSalesDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XmlCFD_To_Facturak
                        XMLCfd = New DataLayer.Interfaces.CLS_XmlCfdV22(GenericSQLConnectionString)
                        XMLCfd.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.XmlCFDI_To_Facturak
                        XMLCfdi = New DataLayer.Interfaces.CLS_XmlCfdV32(GenericSQLConnectionString)
                        XMLCfdi.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.GenericStoreProcedure_To_Facturak
                        If StoreProcedureDAO Is Nothing Then
                            StoreProcedureDAO = New DataLayer.Interfaces.CLS_InterfazStoreProcedureDAO(GenericSQLConnectionString)
                        End If
                        StoreProcedureDAO.ImportDocuments()
                    ' This branch calls ImportDocuments_CFDIv33 rather than ImportDocuments, and
                    ' its DAO class name differs from the enum member's name.
                    Case CLS_ConfiguracionInfo.eImportProcess.XMLOrthodontics_To_Facturak
                        XMLOrthopedicsDAO = New DataLayer.Interfaces.CLS_XMLOrthopedicsDAO(GenericSQLConnectionString)
                        XMLOrthopedicsDAO.ImportDocuments_CFDIv33()
                    Case CLS_ConfiguracionInfo.eImportProcess.ZenroZo_To_Facturak
                        If ZenroZoDAO Is Nothing Then
                            ZenroZoDAO = New DataLayer.Interfaces.CLS_ZenroZoDAO(GenericSQLConnectionString)
                        End If

                        ZenroZoDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.GrupoVelbeRo_To_Facturak
                        If GrupoKelQDAO Is Nothing Then
                            GrupoKelQDAO = New DataLayer.Interfaces.CLS_GrupoVelberoDAO(GenericSQLConnectionString)
                        End If
                        GrupoKelQDAO.ImportDocuments()

                    Case CLS_ConfiguracionInfo.eImportProcess.Fenmeren_To_Facturak
                        FenmerenDAO = New DataLayer.Interfaces.CLS_InterfaseFenmerenDAO(GenericSQLConnectionString)
                        FenmerenDAO.ImportDocuments()
                        ' After an import, m_conv holds the conv table of the DAO from this run.
                        ' Each Fenmeren run replaces it.
                        m_conv = FenmerenDAO.conv

                    Case CLS_ConfiguracionInfo.eImportProcess.VelrazoSAP_To_Facturak
                        If VelrazoSapDAO Is Nothing Then
                            VelrazoSapDAO = New DataLayer.Interfaces.CLS_VelrazoDAO(GenericSQLConnectionString)
                        End If
                        VelrazoSapDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak
                        ' A new DAO is built on every run, without a connection string, and
                        ' receives its own new carta-porte BAL instead of this class's public
                        ' field.
                        VeldavikDAO = New DataLayer.Interfaces.CLS_VeldavikDAO()
                        VeldavikDAO.InterfaseCartaPorteBal = New CLS_InterfaseCartaPorte_BAL()
                        VeldavikDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.TordeLix_To_Facturak
                        If TordeLixDAO Is Nothing Then
                            TordeLixDAO = New DataLayer.Interfaces.CLS_TordeLixDAO(GenericSQLConnectionString)
                        End If
                        TordeLixDAO.ImportDocuments()
                    Case CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak
                        FileGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(GenericSQLConnectionString)
                        ' The caller's RFC list is passed unchanged, so it is Nothing when
                        ' ExecuteImportProcess was called without an argument.
                        FileGenericDAO.ImportDocuments(ListRFcsInterface)
                End Select

            Catch ex As Exception
                ' For example, a DAO failure with message "timeout" becomes
                ' "CLS_InterfaseGenericSQLBAL.ExecuteImportProcess: timeout". Only the text
                ' survives, because the original exception is not kept as InnerException.
                Dim message As String = String.Format("CLS_InterfaseGenericSQLBAL.ExecuteImportProcess: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try
        End Sub
        ''' <summary>
        ''' The branch is picked by gSystemConfig.FeedBackProcess, independent of the import branch.
        ''' Most branches use GenericSQLOperation and Comprobante. Facturak_To_Welrolor reads only
        ''' ListFileRes.
        ''' </summary>
        Protected Sub ExecuteFeedBackProcess(GenericSQLOperation As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo,
                                             Comprobante As CLS_ComprobanteInfo,
                                             Optional ListFileRes As List(Of String) = Nothing)
            Try
                ' A configured value with no matching Case performs no feedback and raises no
                ' error.
                Select Case gSystemConfig.FeedBackProcess
                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SAPB1
                        If SAPImportDAO Is Nothing Then
                            SAPImportDAO = New DataLayer.Interfaces.CLS_SAPB1DAO(GenericSQLConnectionString)
                        End If
                        SAPImportDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Fenrero
                        ' These branches call shared methods directly, so no DAO field is created
                        ' or reused.
                        BusinessLayer.Interfaces.CLS_InterfazFenreroBAL.SaveFiles_PDF_XML_Repository(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_GrupoDalmelio
                        BusinessLayer.Interfaces.CLS_IntefazGrupoDalmelioBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_SimpleDirectory
                        CLS_InterfaseBetaBAL.SaveFile_XML_InputDirectory(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_MsDynamicsGP
                        ' A new BAL instance is built for each feedback call, and nothing is kept
                        ' on this class.
                        Dim GpBal As New BusinessLayer.Interfaces.CLS_InterfazMsDynamicsGPBAL()
                        GpBal.Guardar_MsDynamicsGP_CLT(GenericSQLOperation, Comprobante)

                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_VelrazoSAP
                        If VelrazoSapDAO Is Nothing Then
                            VelrazoSapDAO = New DataLayer.Interfaces.CLS_VelrazoDAO(GenericSQLConnectionString)
                        End If

                        VelrazoSapDAO.ExecuteFeedBackProcess(GenericSQLOperation, Comprobante)
                    Case CLS_ConfiguracionInfo.eFeedBackProcess.Facturak_To_Welrolor
                        ' This local variable shadows the protected FileGenericDAO field, so the
                        ' field keeps whatever the import branches last assigned.
                        Dim FileGenericDAO = New DataLayer.Interfaces.CLS_FilesGenericDAO(GenericSQLConnectionString)
                        ' ListFileRes must hold at least seven entries, in the positional order
                        ' CreateFileCodWelrolor takes. SetFolioNumber builds it that way. With
                        ' Nothing or a shorter list this line throws.
                        FileGenericDAO.CreateFileCodWelrolor(ListFileRes(0).ToString, ListFileRes(1).ToString, ListFileRes(2).ToString, ListFileRes(3).ToString, ListFileRes(4).ToString, ListFileRes(5).ToString, ListFileRes(6).ToString)
                End Select
            Catch ex As Exception
                ' The original exception is not kept as InnerException; only its message text
                ' survives, after the method-name prefix.
                Throw New Exception(String.Format("CLS_InterfaseGenericSQLBAL.ExecuteFeedBackProcess: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Resolves the operation's series by its trimmed FolioSerie text. On a match, FolioSerie
        ''' is replaced by the stored Serie text, so " A " becomes the stored "A", and the full
        ''' series record is attached. With no match, an exception is thrown for every import kind.
        ''' </summary>
        Protected Sub SetFolioNumber(SQLOperacionInfo As Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo)
            Try
                'Se obtiene la serie
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                SerieInfo = SerieBAL.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim())
                If SerieInfo IsNot Nothing Then
                    SQLOperacionInfo.FolioSerie = SerieInfo.Serie

                    SQLOperacionInfo.Serie = SerieInfo
                Else
                    ' For DraroTro imports, a result file is written back before failing, so the
                    ' source system learns of the rejection.
                    If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.DraroTro_To_Facturak Then
                        ' Positions are: text file name, blank, series, folio, a fixed code, error
                        ' message, blank. This is the seven-entry order the Welrolor feedback
                        ' branch indexes 0 through 6.
                        Dim ListFileRes As New List(Of String)
                        ListFileRes.Add(SQLOperacionInfo.FacturakFileNameTXT)
                        ListFileRes.Add("")
                        ' This entry takes the imported series text, because the lookup found no
                        ' record.
                        ListFileRes.Add(SQLOperacionInfo.FolioSerie)
                        ListFileRes.Add(SQLOperacionInfo.FacturakFolio)
                        ListFileRes.Add("008")
                        ListFileRes.Add(String.Format("{0} ({1})", "Error en Serie", "La serie de la factura, no se encuentra configurada en facturak."))
                        ListFileRes.Add("")
                        ' No operation or receipt is passed, only the list. This matches the
                        ' Facturak_To_Welrolor feedback branch, which reads just the seven list
                        ' entries.
                        ExecuteFeedBackProcess(Nothing, Nothing, ListFileRes)
                    End If

                    ' Thrown even after the DraroTro result file is written, so the caller still
                    ' treats the document as failed.
                    Throw New Exception(String.Format("No fue posible encontrar la serie [{0}]", SQLOperacionInfo.FolioSerie))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class
End Namespace
