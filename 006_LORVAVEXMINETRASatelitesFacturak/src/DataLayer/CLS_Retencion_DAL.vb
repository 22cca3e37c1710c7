' Maintains the retention book in SQL Server. It widens the text columns that hold the XML, seals
' and certificates, and writes the stamping and cancellation data for a record through the eBOOK
' UpdateinBook function. It also recreates the SP_Fctrk_Retencion stored procedure from an
' embedded script, with placeholders replaced by the company table and the book id. A shared
' function builds a T-SQL batch for a generated retention document and its QR code. Table names
' are resolved at run time from the book name through CLS_MAESTRA, so every generated statement
' depends on those lookups succeeding.
Imports System.Text
Imports CFDLib.Entities.Retenciones
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.DataAccess


Namespace DataLayer

    ''' <summary>
    ''' ConnectionString is not declared here; it comes from CLS_BaseDataObject and is set in the
    ''' constructor.
    ''' </summary>
    Public Class CLS_Retencion_DAL
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' BookName is the key used to resolve both the header table name and the book id used by
        ''' the methods below.
        ''' </summary>
        Public Const BookName As String = "Retencion_Captura"

        Public Const rptFctrkRetencion As String = "rptFctrkRetencion"
        ''' <summary>
        ''' ExecuteScript_SP_Retencion drops a procedure with this name and creates it again.
        ''' </summary>
        Public Const spFctrkRetencion As String = "SP_Fctrk_Retencion"
        ''' <summary>
        ''' This value is passed as the command timeout to each ExecuteNonQuery call in
        ''' ExecuteScript_SP_Retencion.
        ''' </summary>
        Private Const _Timeout As Integer = 999

        Public Sub New()
            ' If the global configuration is missing or has no connection string, an empty string
            ' is used instead. As a result, construction does not throw, and the failure shows up
            ' later, at the first query.
            ConnectionString = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")
        End Sub
        ''' <summary>
        ''' Issues four separate batches, one for each of the columns xml, Sello, Cert and SelloSAT.
        ''' Each batch alters its column to nvarchar(max) only when INFORMATION_SCHEMA reports the
        ''' column's type as 'nvarchar'. The header table name is resolved through the instance
        ''' connection string, but the ALTER statements run against the global system connection
        ''' string. A failure in one batch stops the remaining ones and propagates to the caller.
        ''' </summary>
        Public Sub AlterRetencionesTable()
            Try
                Dim retencionTable = (New CLS_MAESTRA With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
                Dim stx As New StringBuilder()
                ' For a header table T, the batch for the xml column reads: if ((select top 1
                ' data_type ... table_name='T' and column_name='xml')='nvarchar') begin ALTER
                ' TABLE T ALTER COLUMN xml nvarchar(max) end.
                stx.Append(String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar')", retencionTable, "xml"))
                stx.Append(" begin ")
                stx.Append(String.Format("     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)", retencionTable, "xml"))
                stx.Append(" end")
                Dim result = SqlHelper.ExecuteNonQuery(stx.ToString(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' The builder is reused for each column. Without Clear, the next batch would also
                ' contain the previous batch's statement.
                stx.Clear()

                stx.Append(String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar')", retencionTable, "Sello"))
                stx.Append(" begin ")
                stx.Append(String.Format("     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)", retencionTable, "Sello"))
                stx.Append(" end")
                result = SqlHelper.ExecuteNonQuery(stx.ToString(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                stx.Clear()

                stx.Append(String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar')", retencionTable, "Cert"))
                stx.Append(" begin ")
                stx.Append(String.Format("     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)", retencionTable, "Cert"))
                stx.Append(" end")
                result = SqlHelper.ExecuteNonQuery(stx.ToString(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                stx.Clear()

                stx.Append(String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar')", retencionTable, "SelloSAT"))
                stx.Append(" begin ")
                stx.Append(String.Format("     ALTER TABLE {0} ALTER COLUMN {1} nvarchar(max)", retencionTable, "SelloSAT"))
                stx.Append(" end")
                result = SqlHelper.ExecuteNonQuery(stx.ToString(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                stx.Clear()
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Writes the generation and stamping data onto the existing record identified by the
        ''' entity's BookId and Id, and returns UpdateinBook's integer result. The two flags are
        ''' sent as 1 or 0 with t_bool. UpdateEstatusCancelado, by contrast, sends a raw Boolean
        ''' with t_boolean.
        ''' </summary>
        Public Function UpdateStatusGenerado(operationInfo As BaseRetencionEntity) As Integer
            Dim fieldValues As New List(Of CLS_FieldValues)

            With operationInfo
                fieldValues.Add(New CLS_FieldValues("serie", .Serie, FieldType.t_text))
                ' The integer folio is stored in the Folio column but declared as text.
                fieldValues.Add(New CLS_FieldValues("Folio", .FolioInt, FieldType.t_text))
                fieldValues.Add(New CLS_FieldValues("isGenerated", IIf(.IsGenerated, 1, 0), FieldType.t_bool))
                fieldValues.Add(New CLS_FieldValues("isCancelled", IIf(.IsCancelled, 1, 0), FieldType.t_bool))
                fieldValues.Add(New CLS_FieldValues("uuid", .UUID, FieldType.t_text))
                fieldValues.Add(New CLS_FieldValues("Cert", .Cert, FieldType.t_text))
                fieldValues.Add(New CLS_FieldValues("NumCert", .NumCert, FieldType.t_text))
                fieldValues.Add(New CLS_FieldValues("Sello", .Sello, FieldType.t_text))
                fieldValues.Add(New CLS_FieldValues("xml", .XML, FieldType.t_text))
                ' Two entity properties are stored under different column names: FechaTimbrado
                ' goes to FechaTimb, and CertificadoSAT goes to CertSAT.
                fieldValues.Add(New CLS_FieldValues("FechaExp", .FechaExp, FieldType.t_date))
                fieldValues.Add(New CLS_FieldValues("FechaTimb", .FechaTimbrado, FieldType.t_date))
                fieldValues.Add(New CLS_FieldValues("SelloSAT", .SelloSAT, FieldType.t_text))
                fieldValues.Add(New CLS_FieldValues("CertSAT", .CertificadoSAT, FieldType.t_text))
            End With


            Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(operationInfo.BookId,
                                fieldValues,
                                Nothing,
                                operationInfo.Id,
                                ConnectionString)
        End Function
        ''' <summary>
        ''' Records the cancellation date and flag. Here the flag goes in as the raw Boolean with
        ''' t_boolean. Any exception is caught and rethrown to the caller.
        ''' </summary>
        Public Function UpdateEstatusCancelado(operationInfo As BaseRetencionEntity) As Integer
            Try
                Dim fieldValues As New List(Of CLS_FieldValues)
                With operationInfo
                    fieldValues.Add(New CLS_FieldValues("cancelledOn", .CancelledOn, FieldType.t_date))
                    fieldValues.Add(New CLS_FieldValues("isCancelled", .IsCancelled, FieldType.t_boolean))
                End With
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(operationInfo.BookId,
                                        fieldValues,
                                        Nothing,
                                        operationInfo.Id,
                                        ConnectionString)
            Catch ex As Exception
                Throw
            End Try
        End Function
        ''' <summary>
        ''' The drop must run first, because the script's create step would fail if a procedure with
        ''' the same name already existed. Both statements run against the global system connection
        ''' string.
        ''' </summary>
        Public Sub ExecuteScript_SP_Retencion()
            Try
                ' The book id is looked up by name here and substituted into the script below.
                Dim bookId As Integer = New CLS_Book().GetId(BookName)
                Dim companyTable As String = (New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}).GetHeaderTableName("eFact_CompanyInfo")

                SqlHelper.ExecuteNonQuery(String.Format("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[{0}]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[{0}]", spFctrkRetencion), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)
                ' Every occurrence of "ECOMPANIAENC" in the embedded script becomes the company
                ' header table name. Every occurrence of the text "200" becomes the book id; for
                ' example, with book id 57, "200" becomes "57".
                SqlHelper.ExecuteNonQuery(My.Resources.SP_Fctrk_Retencion.Replace("ECOMPANIAENC", companyTable).Replace("200", bookId), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, _Timeout)

            Catch ex As Exception
                ' The new exception keeps only the message, prefixed with the method label. The
                ' same text is also written to the console.
                Dim msg As String = String.Format("CLS_BasicReportDAL.ExecuteScript_SP_Retencion: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
        Public Shared Function getRetencionEmitidaScript(conString As String) As String
            Dim bookId = New CLS_Book().GetId(BookName)
            Dim companytable = (New CLS_MAESTRA With {.ConnectionString = conString}).GetHeaderTableName("eFact_CompanyInfo")
            Dim retenciontable = (New CLS_MAESTRA With {.ConnectionString = conString}).GetHeaderTableName(BookName)

            Dim stx As New System.Text.StringBuilder
            stx.AppendLine("--CREAR TABLA TEMPORAL CON EL RESULTADO DEL CÓDIGO QR")
            ' The column list must match the shape of the result set that
            ' USP_RPT_GETCOMPROBANTEQRCODE returns, because INSERT ... EXEC maps the columns by
            ' position.
            stx.AppendLine("CREATE TABLE #RESULTADOS (COMPROBANTEID FLOAT, COMPBOOKID FLOAT, DIRECC FLOAT, QR IMAGE)")
            stx.AppendLine("")
            stx.AppendLine("--LLENAR CON RESULTADOS DEL STORED PROCEDURE DEL QR")
            ' The procedure is called with the document number, this book's id and 0.
            stx.AppendLine(String.Format("INSERT INTO #RESULTADOS EXEC DBO.USP_RPT_GETCOMPROBANTEQRCODE @DOC,{0},0", bookId))
            stx.AppendLine("")
            stx.AppendLine("---SELECCIONAR TODA LA INFO NECESARIA")
            ' The aliases become the result-set column names, so renaming one changes what
            ' consumers of the batch receive.
            stx.AppendLine("SELECT FECHAEXP AS [FECHA], SERIE AS [SERIE], FOLIO AS [FOLIO], UUID AS [FIOLO_FISCAL], CERTSAT AS")
            stx.AppendLine(" [NO_SERIE_SAT],")
            stx.AppendLine(" MONTOTOTAL AS [TOTAL], MONTOTOTALRETEN AS [TOTAL_RETENIDO], SELLO AS [SELLO_DE_CFDI], SELLOSAT AS ")
            stx.AppendLine("[SELLO_DE_SAT], ")
            stx.AppendLine(" FECHATIMB AS [FECHA_TIMBRADO], RFC  AS [RFC], RAZONSOCIAL AS [RAZON_SOCIAL], NUMCERT AS [NO_SERIECFDI], ")
            ' The exterior number falls back to 'SN'; any other NULL address part is treated as
            ' an empty string, so ADRESS is never NULL.
            stx.AppendLine(" ('CALLE ' + ISNULL(CALLE,'') + ' NO. EXTERIOR ' + ISNULL(NOEXTERIOR,'SN') + ' COLONIA ' + ISNULL(COLONIA,'') + ' MUNICIPIO ")
            stx.AppendLine("' + ISNULL(MUNICIPIO,'') + ' ESTADO ' +")
            stx.AppendLine(" ISNULL(ESTADO,'') + ' ' + ISNULL(PAIS,'') + ' CP. ' + ISNULL(CODIGOPOSTAL,'')) AS [ADRESS], ")
            stx.AppendLine("RAZNSOCIALRECEP AS [RS_RECEPTOR], ")
            stx.AppendLine(" QR ")
            ' The header table name of the book is used as the table name here.
            stx.AppendLine(String.Format("FROM {0} ", retenciontable))
            ' The company table is joined on its own NUM_DOC = 1, not on a column of the retention
            ' table. Only the company row numbered 1 supplies the issuer fields; if that row is
            ' missing, no rows come back.
            stx.AppendLine(String.Format("JOIN {0} ON {0}.NUM_DOC = 1 ", companytable))
            ' The QR rows are matched to @DOC directly, not to a column of the retention table.
            stx.AppendLine("JOIN #RESULTADOS ON COMPROBANTEID = @DOC ")
            ' Only generated records are returned, so a document with ISGENERATED other than 1
            ' yields an empty result.
            stx.AppendLine(String.Format("WHERE ISGENERATED=1 AND {0}.NUM_DOC = @DOC", retenciontable))
            stx.AppendLine("")
            stx.AppendLine("--BORRAR TABLA TEMPORAL ")
            ' Dropping the temporary table at the end lets the batch run again on the same
            ' connection, where the CREATE TABLE would otherwise fail.
            stx.AppendLine("DROP TABLE #RESULTADOS")

            Return stx.ToString()
        End Function

    End Class
End Namespace
