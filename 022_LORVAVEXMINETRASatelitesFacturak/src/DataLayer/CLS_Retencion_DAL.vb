' Stores and reports captured retention receipts kept in the Retencion_Captura book. It widens
' text columns of that book's header table, writes stamping and cancellation results back to an
' existing row through Functions.UpdateinBook, installs a stored procedure from an embedded
' script, and builds report SQL text. Book ids and header table names are resolved by name through
' CLS_Book and CLS_MAESTRA rather than hard-coded. Several steps ignore the instance
' ConnectionString and use [GLOBAL].CONFIG.SystemConnectionString directly, so the global
' configuration must be loaded before AlterRetencionesTable or ExecuteScript_SP_Retencion run.
Imports System.Text
Imports CFDLib.Entities.Retenciones
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports SpreadsheetGear.Data

Namespace DataLayer

    ''' <summary>
    ''' Retenciones Captura
    ''' </summary>
    Public Class CLS_Retencion_DAL
        Inherits CLS_BaseDataObject
        ''' <summary>
        ''' Book holding the captured receipts.
        ''' </summary>
        Public Const BookName As String = "Retencion_Captura"
        Public Const rptFctrkRetencion As String = "rptFctrkRetencion"
        ''' <summary>
        ''' Name of the procedure that ExecuteScript_SP_Retencion drops and then recreates from the
        ''' embedded script.
        ''' </summary>
        Public Const spFctrkRetencion As String = "SP_Fctrk_Retencion"
        ''' <summary>
        ''' Passed as the command timeout to both SqlHelper calls in ExecuteScript_SP_Retencion.
        ''' </summary>
        Const _Timeout As Integer = 999

        ''' <summary>
        ''' Falls back to an empty connection string when no configuration is loaded or its system
        ''' connection string is empty.
        ''' </summary>
        Sub New()
            Me.ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, "")
        End Sub

        ''' <summary>
        ''' Widens the xml, Sello, Cert and SelloSAT columns of the receipt header table to
        ''' nvarchar(max). The table name is looked up with the instance connection, but the ALTER
        ''' statements run on the global system connection.
        ''' </summary>
        Public Sub AlterRetencionesTable()
            Try
                Dim MaestraDAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableName As String = MaestraDAL.GetHeaderTableName(BookName)
                Dim query As String

                ' INFORMATION_SCHEMA reports nvarchar(max) as 'nvarchar' too, so a repeated run
                ' issues the same ALTER again without changing anything. If the column does not
                ' exist, the subquery yields NULL, the test is not true, and nothing happens.
                query = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin " &
                     "     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max) end",
                                      TableName, "xml")
                SqlHelper.ExecuteNonQuery(query.ToString, [GLOBAL].CONFIG.SystemConnectionString)

                query = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin " &
                     "     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max) end",
                                      TableName, "Sello")
                SqlHelper.ExecuteNonQuery(query.ToString, [GLOBAL].CONFIG.SystemConnectionString)

                query = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin " &
                     "     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max) end",
                                      TableName, "Cert")
                SqlHelper.ExecuteNonQuery(query.ToString, [GLOBAL].CONFIG.SystemConnectionString)

                query = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') begin " &
                     "     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max) end",
                                      TableName, "SelloSAT")
                SqlHelper.ExecuteNonQuery(query.ToString, [GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Copies series, folio, generated and cancelled flags, UUID, certificates, seals, XML and
        ''' both dates from the entity onto its stored row. It returns whatever UpdateinBook
        ''' returns.
        ''' </summary>
        Public Function UpdateStatusGenerado(operationInfo As BaseRetencionEntity) As Integer
            Dim RecFields As New List(Of CLS_FieldValues)
            With operationInfo
                RecFields.Add(New CLS_FieldValues("serie", .Serie, ModEnums.FieldType.eTexto))
                ' The integer folio is sent as a text field.
                RecFields.Add(New CLS_FieldValues("Folio", .FolioInt, ModEnums.FieldType.eTexto))
                ' Booleans are written as 1 or 0 with eBool; a true IsGenerated stores 1.
                RecFields.Add(New CLS_FieldValues("isGenerated", IIf(.IsGenerated, 1, 0), ModEnums.FieldType.eBool))
                RecFields.Add(New CLS_FieldValues("isCancelled", IIf(.IsCancelled, 1, 0), ModEnums.FieldType.eBool))
                RecFields.Add(New CLS_FieldValues("uuid", .UUID, ModEnums.FieldType.eTexto))
                RecFields.Add(New CLS_FieldValues("Cert", .Cert, ModEnums.FieldType.eTexto))
                RecFields.Add(New CLS_FieldValues("NumCert", .NumCert, ModEnums.FieldType.eTexto))
                RecFields.Add(New CLS_FieldValues("Sello", .Sello, ModEnums.FieldType.eTexto))
                RecFields.Add(New CLS_FieldValues("xml", .XML, ModEnums.FieldType.eTexto))
                RecFields.Add(New CLS_FieldValues("FechaExp", CStr(.FechaExp), ModEnums.FieldType.eFecha))
                RecFields.Add(New CLS_FieldValues("FechaTimb", CStr(.FechaTimbrado), ModEnums.FieldType.eFecha))
                RecFields.Add(New CLS_FieldValues("SelloSAT", .SelloSAT, ModEnums.FieldType.eTexto))
                RecFields.Add(New CLS_FieldValues("CertSAT", .CertificadoSAT, ModEnums.FieldType.eTexto))
            End With
            ' The row is found by operationInfo.Id within operationInfo.BookId, so the entity must
            ' carry both from an earlier load; no extra field list is passed (Nothing).
            Return Functions.UpdateinBook(operationInfo.BookId, RecFields, Nothing, operationInfo.Id, ConnectionString)
        End Function

        ''' <summary>
        ''' Sets only cancelledOn and isCancelled. Any exception is caught and rethrown to the
        ''' caller.
        ''' </summary>
        Public Function UpdateEstatusCancelado(operationInfo As BaseRetencionEntity) As Integer
            Try
                Dim RecFields As New List(Of CLS_FieldValues)
                With operationInfo
                    RecFields.Add(New CLS_FieldValues("cancelledOn", CStr(.CancelledOn), ModEnums.FieldType.eFecha))
                    ' Here the flag is written as the text of the Boolean, "True" or "False",
                    ' using eLogico rather than the 1/0 eBool form used by UpdateStatusGenerado.
                    RecFields.Add(New CLS_FieldValues("isCancelled", CStr(.IsCancelled), ModEnums.FieldType.eLogico))
                End With
                Return Functions.UpdateinBook(operationInfo.BookId, RecFields, Nothing, operationInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' corre el codigo para la creacion del sp en la DB
        ''' </summary>
        Public Sub ExecuteScript_SP_Retencion()
            Try
                ' Maestra is bound to the global system connection, not this object's
                ' ConnectionString.
                Dim BookBL As New CLS_Book, Maestra As New CLS_MAESTRA With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}
                Dim BookId As Integer = BookBL.GetId(BookName)
                ' The company-info header table name replaces the ECOMPANIAENC marker in the
                ' script.
                Dim HeadTable As String = Maestra.GetHeaderTableName("eFact_CompanyInfo")
                ' The procedure is dropped only when an object of that name exists with type P or
                ' PC, so the first install on a fresh database skips the drop.
                Dim DropString As String = String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) " &
                                                         "DROP PROCEDURE [dbo].[{0}]",
                                                         spFctrkRetencion)
                SqlHelper.ExecuteNonQuery(DropString, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
                Dim result As String
                result = My.Resources.SP_Fctrk_Retencion
                result = result.Replace("ECOMPANIAENC", HeadTable)
                ' String.Replace changes every occurrence of the text 200 in the script, not just
                ' the first; if GetId returns 57, each 200 becomes 57.
                result = result.Replace("200", CStr(BookId))
                SqlHelper.ExecuteNonQuery(result, [GLOBAL].CONFIG.SystemConnectionString, _Timeout)
            Catch ex As Exception
                ' Callers receive a plain Exception carrying only this prefixed message; the
                ' original exception is not attached as an inner exception.
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_Retencion: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        Public Shared Function getRetencionEmitidaScript(conString As String) As String
            Dim BookBL As New CLS_Book()
            Dim bookID As Integer = BookBL.GetId(BookName)
            Dim MaestraDAL As New CLS_MAESTRA With {.ConnectionString = conString}
            Dim head As String = MaestraDAL.GetHeaderTableName("eFact_CompanyInfo")
            Dim retenciontable As String = MaestraDAL.GetHeaderTableName(BookName)
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("--CREAR TABLA TEMPORAL CON EL RESULTADO DEL CÓDIGO QR")
            ' The column count, order and types of #RESULTADOS must match the procedure's result
            ' set, or INSERT ... EXEC fails.
            strSQL.AppendLine("CREATE TABLE #RESULTADOS (COMPROBANTEID FLOAT, COMPBOOKID FLOAT, DIRECC FLOAT, QR IMAGE)")
            strSQL.AppendLine("")
            strSQL.AppendLine("--LLENAR CON RESULTADOS DEL STORED PROCEDURE DEL QR")
            ' Fills #RESULTADOS with the QR row for receipt @DOC in the Retencion_Captura book.
            strSQL.AppendLine(String.Format("INSERT INTO #RESULTADOS EXEC DBO.USP_RPT_GETCOMPROBANTEQRCODE @DOC,{0},0", bookID))
            strSQL.AppendLine("")
            strSQL.AppendLine("---SELECCIONAR TODA LA INFO NECESARIA")
            strSQL.AppendLine("SELECT FECHAEXP AS [FECHA], SERIE AS [SERIE], FOLIO AS [FOLIO], UUID AS [FIOLO_FISCAL], CERTSAT AS")
            strSQL.AppendLine(" [NO_SERIE_SAT],")
            strSQL.AppendLine(" MONTOTOTAL AS [TOTAL], MONTOTOTALRETEN AS [TOTAL_RETENIDO], SELLO AS [SELLO_DE_CFDI], SELLOSAT AS ")
            strSQL.AppendLine("[SELLO_DE_SAT], ")
            strSQL.AppendLine(" FECHATIMB AS [FECHA_TIMBRADO], RFC  AS [RFC], RAZONSOCIAL AS [RAZON_SOCIAL], NUMCERT AS [NO_SERIECFDI], ")
            ' NOEXTERIOR is defaulted to 'SN'; any other null address part counts as an empty
            ' string, so ADRESS is never null.
            strSQL.AppendLine(" ('CALLE ' + ISNULL(CALLE,'') + ' NO. EXTERIOR ' + ISNULL(NOEXTERIOR,'SN') + ' COLONIA ' + ISNULL(COLONIA,'') + ' MUNICIPIO ")
            strSQL.AppendLine("' + ISNULL(MUNICIPIO,'') + ' ESTADO ' +")
            strSQL.AppendLine(" ISNULL(ESTADO,'') + ' ' + ISNULL(PAIS,'') + ' CP. ' + ISNULL(CODIGOPOSTAL,'')) AS [ADRESS], ")
            strSQL.AppendLine("RAZNSOCIALRECEP AS [RS_RECEPTOR], ")
            strSQL.AppendLine(" QR ")
            strSQL.AppendLine(String.Format("FROM {0} ", retenciontable))
            ' The join does not relate the company row to the receipt; every receipt is paired
            ' with the single company record whose NUM_DOC is 1.
            strSQL.AppendLine(String.Format("JOIN {0} ON {0}.NUM_DOC = 1 ", head))
            ' This is an inner join, so when the QR procedure returns no row for @DOC the query
            ' returns nothing.
            strSQL.AppendLine("JOIN #RESULTADOS ON COMPROBANTEID = @DOC ")
            ' Receipts that have not been generated give an empty result, even if the row exists.
            strSQL.AppendLine(String.Format("WHERE ISGENERATED=1 AND {0}.NUM_DOC = @DOC", retenciontable))
            strSQL.AppendLine("")
            strSQL.AppendLine("--BORRAR TABLA TEMPORAL ")
            ' The temporary table is dropped inside the same batch, so the script can run again on
            ' the same session.
            strSQL.AppendLine("DROP TABLE #RESULTADOS")

            Return strSQL.ToString
        End Function
    End Class

End Namespace
