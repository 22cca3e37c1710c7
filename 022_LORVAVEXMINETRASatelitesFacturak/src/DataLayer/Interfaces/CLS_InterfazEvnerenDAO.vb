' Holds two data-access classes for interface processing. The first queries received CFDs for a
' date range, resolving physical table names through CLS_MAESTRA.GetHeaderTableName and joining
' operation-type and supplier tables. The second reads a stored-procedure name from the
' InterfazStoreProcCfg book in the system database and runs that procedure on its own connection.
' It also returns a document number from that same book.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Read-only query class; it uses the inherited ConnectionString both for table-name lookup and
    ''' for running the query.
    ''' </summary>
    Public Class CLS_InterfazEvnerenDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Returns one row per received document whose FHA_ALTA falls in the range. The company
        ''' reference from CLS_CompaniaBAL is added to every row as a constant Sociedad column.
        ''' Table names come from the configured books, so the query runs against whatever physical
        ''' tables those books map to.
        ''' </summary>
        Public Function GetComprobantesReceived(FechaInicial As Date, FechaFinal As Date) As DataTable

            Dim strSQL As New StringBuilder()

            Dim dataTable As New DataTable

            Try

                Dim dao As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}

                Dim _ReceivedCFD As String = dao.GetHeaderTableName("eFact_ReceivedCFD")

                Dim _OperType As String = dao.GetHeaderTableName("eFact_OperType")

                Dim _eSupplier As String = dao.GetHeaderTableName("eSupplier")

                Dim CompaniaDao As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

                Dim rowCiaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaDao.GetCompaniaInfo()

                ' Tipo falls back to 1 when a document has no matching operation-type row.
                strSQL.Append("select  isnull(f.CFDType,1) as Tipo")
                strSQL.AppendLine(",a.[FHA_ALTA]")
                strSQL.AppendLine(",a.[USUARIO]")
                ' Single quotes in the company reference are doubled, so a value such as A'B
                ' becomes the literal 'A''B' and does not end the string early.
                strSQL.AppendFormat(",'{0}' as Sociedad", Replace(rowCiaInfo.DomicilioFical.Referencia, "'", "''"))
                strSQL.AppendLine(",a.InvoiceDate as FechaDocumento")
                ' FechaContabilizacion is always an empty string in every row.
                strSQL.AppendLine(",'' as FechaContabilizacion")
                ' Series and number are joined as text: FolioSeries A with FolioNumber 15 gives
                ' A15, and a null series contributes nothing.
                strSQL.AppendLine(",isnull(a.FolioSeries,'') + convert(nvarchar(50),isnull(a.FolioNumber,'')) as Referencia")
                strSQL.AppendLine(",a.Total")
                strSQL.AppendLine(",a.Moneda")
                strSQL.AppendLine(",a.TasaIVA as ImpuestoTasa")
                strSQL.AppendLine(",a.IVA as ImpuestoImporte")
                strSQL.AppendLine(",a.UUID")
                strSQL.AppendLine(",a.NoDeOrden ")
                strSQL.AppendLine(",a.EmisorRFC ")
                strSQL.AppendLine(",a.EmisorName ")
                strSQL.AppendLine(",ISNULL(s.ClaveProveedor,'') as ClaveProveedor ")

                strSQL.AppendFormat("from {0} a ", _ReceivedCFD)
                ' Left joins keep every received document even without an operation-type or
                ' supplier match. When several eSupplier rows share an RFC, the document is
                ' repeated once per match.
                strSQL.AppendFormat("left join {0} f on a.OperationType = f.NUM_DOC ", _OperType)
                strSQL.AppendFormat("left join {0} s on a.EmisorRFC = s.RFC ", _eSupplier)

                ' Dates are written as yyyy-MM-dd, so the literal does not depend on the current
                ' culture. The range includes both end dates in full, and only rows with num_doc > 0 are
                ' returned.
                strSQL.AppendFormat("where (a.num_doc>0) and (a.[FHA_ALTA] >= '{0}' and a.[FHA_ALTA] < '{1}')", FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.Date.AddDays(1).ToString("yyyy-MM-dd"))

                Dim _sql As String = strSQL.ToString

                dataTable = ExecuteDatatable(_sql, Nothing, Nothing)

                Return dataTable

            Catch ex As Exception
                ' Exceptions are passed on without a method prefix, unlike the other methods here.
                Throw ex
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Runs a stored procedure named in configuration as the import step, instead of reading files.
    ''' </summary>
    Public Class CLS_InterfazStoreProcedureDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Name of the configuration book. Its header table supplies the StoreProcedure column read
        ''' by ImportDocuments and the num_doc read by GetDocumentId.
        ''' </summary>
        Public Const BookName As String = "InterfazStoreProcCfg"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Does nothing when gSystemConfig is Nothing. The configuration lookup uses the system
        ''' connection string, but the procedure runs on this instance's ConnectionString, so the
        ''' two can point at different databases.
        ''' </summary>
        Public Sub ImportDocuments()
            Try

                If gSystemConfig IsNot Nothing Then

                    Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString}

                    Dim HeaderTableName As String = dao.GetHeaderTableName(BookName)

                    If Not String.IsNullOrEmpty(HeaderTableName) Then

                        ' Only one row with num_doc > 0 is read. With no ORDER BY, SQL Server does
                        ' not fix which row is returned when several qualify.
                        Dim strSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", HeaderTableName)

                        Dim dTable As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)

                        If dTable IsNot Nothing AndAlso dTable.Rows.Count > 0 Then

                            ' Failures while running the procedure are only reported through
                            ' SetNewMensaje and are not rethrown. A missing table or row, by
                            ' contrast, throws to the outer Catch.
                            Try
                                Dim rowDoc As DataRow = dTable.Rows(0)
                                Dim procedure As String = rowDoc.Item("StoreProcedure").ToString.Trim

                                MOD_Interfase.SetNewMensaje("Realizando Importacion (" & Now.ToShortTimeString & ")...")

                                Using Connection As New SqlClient.SqlConnection(ConnectionString)
                                    Using Command As New SqlClient.SqlCommand(procedure, Connection)
                                        Connection.Open()
                                        Command.CommandType = CommandType.StoredProcedure
                                        ' Gives the procedure up to 360 seconds before the command
                                        ' times out.
                                        Command.CommandTimeout = 360
                                        Command.ExecuteNonQuery()
                                        Connection.Close()
                                    End Using
                                End Using

                                MOD_Interfase.SetNewMensaje("Finalizando Importacion (" & Now.ToShortTimeString & ")...")
                            Catch ex As Exception
                                MOD_Interfase.SetNewMensaje("Problema de Importacion: " & ex.Message)
                            End Try

                        Else
                            Throw New Exception("No existe registro de Configuración Interfase DradaLin.")
                        End If

                    Else
                        Throw New Exception("No fue posible encontrar la tabla de Configuración Interfase DradaLin.")
                    End If

                End If
            Catch ex As Exception
                ' Both missing-configuration errors are rewrapped here with a
                ' CLS_InterfazDradaLinDAO.ImportDocuments prefix.
                Dim ErrorMessage As String = String.Format("CLS_InterfazDradaLinDAO.ImportDocuments: {0}", ex.Message)
                Throw New Exception(ErrorMessage)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the num_doc of one row with num_doc &gt; 0 from the book table, or 0 when there
        ''' is none. The IF EXISTS batch makes the scalar 0 rather than empty. The table name is
        ''' resolved with this instance's ConnectionString, while the query itself runs on the
        ''' system connection string.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try

                Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}

                Dim HeaderTableName As String = dao.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim strSQL As New StringBuilder
                    strSQL.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", HeaderTableName))
                    strSQL.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HeaderTableName))
                    strSQL.AppendLine("else")
                    strSQL.AppendLine("select 0;")
                    ' The scalar result is converted implicitly to Integer on assignment.
                    Dim typeId As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(strSQL.ToString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                    Return typeId
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim ErrorMessage As String = String.Format("CLS_InterfazDradaLinDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
        End Function


    End Class

End Namespace
