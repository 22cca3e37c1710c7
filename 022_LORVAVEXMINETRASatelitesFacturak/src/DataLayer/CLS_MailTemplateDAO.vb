' Stores and reads e-mail templates for document operation types in a configurable "book" whose
' physical table name is looked up at run time from the book prefix. Insert and Update go through
' the book layer, while the query methods and CheckFields build SQL against that table and run it
' through the inherited Execute helpers. GetEntityObject is the single point that turns a result
' row into a CLS_MailTemplateInfo, and every read method passes its rows through it. CheckFields
' adds and retypes the table's columns, and VerifyDefaultTemplatesCfg reads the stored templates
' and then adds or refreshes one per document type.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports BookFieldType = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType

Namespace DataLayer
    ''' <summary>
    ''' Data access for mail templates. Each method that builds its own SQL first resolves the
    ''' header table through CLS_MAESTRA, using this object's ConnectionString, so the book prefix
    ''' is the only name the class holds.
    ''' </summary>
    Public Class CLS_MailTemplateDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Logical book name. It is passed to the book layer and to GetHeaderTableName, and
        ''' CheckFields also matches it against des_bloq in dbconf_bloq.
        ''' </summary>
        Private Const m_BookNamePrefix As String = "eFact_EmailCfg"
        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookNamePrefix
            End Get
        End Property

#Region "CRUD functions"
        ''' <summary>
        ''' Adds a template row through the book layer and returns what InsertinBook returns.
        ''' num_doc is not sent, so the book layer is left to assign the row number.
        ''' </summary>
        Public Function Insert(ByVal TemplateInfo As CLS_MailTemplateInfo) As Integer
            Try
                Dim ListaCampos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                ' The Boolean flags below are stored as 1 or 0 because their columns are numeric.
                ' GetEntityObject reads them back by comparing against those same values.
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationType", TemplateInfo.OperationType, BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DisplayName", TemplateInfo.DisplayName, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", TemplateInfo.Email, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subject", TemplateInfo.Subject, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Body", TemplateInfo.Body, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendPdfFile", IIf(TemplateInfo.SendPdfFile, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendXmlFile", IIf(TemplateInfo.SendXmlFile, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendByWebService", IIf(TemplateInfo.SendByWebService, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendByOutlook", IIf(TemplateInfo.SendByOutlook, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendIdReport", TemplateInfo.SendIdReport, BookFieldType.Numero))

                ' The book name passed here is the prefix, not the resolved table name; the book
                ' layer resolves it itself.
                Return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, ListaCampos, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites every stored column of the template identified by TemplateInfo.Id. The field
        ''' list matches Insert's plus num_doc, so a new column must be added to both methods and to
        ''' GetEntityObject.
        ''' </summary>
        Public Function Update(ByVal TemplateInfo As CLS_MailTemplateInfo) As Integer
            Try
                Dim ListaCampos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", TemplateInfo.Id, BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationType", TemplateInfo.OperationType, BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DisplayName", TemplateInfo.DisplayName, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", TemplateInfo.Email, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Subject", TemplateInfo.Subject, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Body", TemplateInfo.Body, BookFieldType.Texto))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendPdfFile", IIf(TemplateInfo.SendPdfFile, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendXmlFile", IIf(TemplateInfo.SendXmlFile, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendByWebService", IIf(TemplateInfo.SendByWebService, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendByOutlook", IIf(TemplateInfo.SendByOutlook, 1, 0), BookFieldType.Numero))
                ListaCampos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SendIdReport", TemplateInfo.SendIdReport, BookFieldType.Numero))

                ' Id is passed twice, once as the num_doc field value and once as the row key that
                ' UpdateinBook uses.
                Return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, ListaCampos, Nothing, TemplateInfo.Id)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sets the Email column of every row whose DisplayName is exactly 'Facturak', whatever its
        ''' operation type. The function has no Return statement, so callers always receive the
        ''' Integer default of 0.
        ''' </summary>
        Public Function UpdateReceptorEmail(ByVal Email As String) As Integer
            Try
                Dim sqlstring As String

                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                maestra.ConnectionString = ConnectionString
                Dim bookname As String
                bookname = maestra.GetHeaderTableName(m_BookNamePrefix)

                ' Single quotes in the address are doubled so that the value stays inside the SQL
                ' string literal. For example, o'neil@x becomes 'o''neil@x'.
                sqlstring = String.Format("UPDATE {0} SET EMAIL = '{1}' WHERE DISPLAYNAME = 'Facturak'", bookname, Replace(Email, "'", "''"))

                ExecuteScalar(sqlstring, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps one row of the template table to a CLS_MailTemplateInfo. Text columns go through
        ''' ToString, so a DBNull becomes an empty string. Id, OperationType and SendIdReport are
        ''' assigned only when they are not DBNull; otherwise they keep the values the new object
        ''' starts with.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_MailTemplateInfo
            Try
                ' A Nothing row raises the Spanish message below. The Catch at the end of this
                ' method then wraps it, so callers see it prefixed with the method name.
                If Not Row Is Nothing Then
                    Dim MailTemplate As New CLS_MailTemplateInfo

                    With MailTemplate
                        .Body = Row("Body").ToString.Trim
                        .DisplayName = Row("DisplayName").ToString.Trim
                        .Email = Row("Email").ToString.Trim

                        If Not IsDBNull(Row("num_doc")) Then
                            .Id = Row("num_doc").ToString.Trim
                        End If

                        If Not IsDBNull(Row("OperationType")) Then
                            .OperationType = Row("OperationType").ToString.Trim
                        End If

                        ' The PDF and XML flags are only ever set to False, and only when the
                        ' stored value is 0. Any other number, or a DBNull, leaves them at the
                        ' value the new object starts with.
                        If Not IsDBNull(Row("SendPdfFile")) Then
                            ' The column is float, and it is compared with an Integer literal
                            ' through late binding, so a stored 0.0 counts as 0.
                            If Row("SendPdfFile") = 0 Then
                                .SendPdfFile = False
                            End If
                        End If

                        If Not IsDBNull(Row("SendXmlFile")) Then
                            If Row("SendXmlFile") = 0 Then
                                .SendXmlFile = False
                            End If
                        End If

                        .Subject = Row("Subject").ToString.Trim

                        ' The delivery flags work the other way from the attachment flags. They
                        ' are only set to True, and only when the column holds exactly 1; a 0, a
                        ' DBNull or a value such as 2 leaves the starting value in place.
                        If Not IsDBNull(Row("SendByWebService")) Then
                            If Row("SendByWebService") = 1 Then
                                .SendByWebService = True
                            End If
                        End If

                        If Not IsDBNull(Row("SendByOutlook")) Then
                            If Row("SendByOutlook") = 1 Then
                                .SendByOutlook = True
                            End If
                        End If

                        If Not IsDBNull(Row("SendIdReport")) Then
                            .SendIdReport = Row("SendIdReport").ToString.Trim
                        End If
                    End With

                    Return MailTemplate

                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
                End If
            Catch ex As Exception
                ' Only the message text is kept. It is written to the console and then thrown as a
                ' plain Exception, so callers cannot catch a more specific exception type.
                Dim errstr As String = String.Format("CLS_MailTemplateDAO.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(errstr)
                Throw New Exception(errstr)
            End Try
        End Function

        ''' <summary>
        ''' Returns the template for a document type, or Nothing when none exists. Rows with num_doc
        ''' of 0 or below are excluded. If several rows share the operation type, only the first row
        ''' the query returns is mapped.
        ''' </summary>
        Public Function GetMailTemplateByTipoComprobante(ByVal TipoInfo As CLS_TipoComprobanteInfo) As CLS_MailTemplateInfo
            Dim sqlstring As String
            Dim table As DataTable
            Dim row As DataRow
            Dim Template As CLS_MailTemplateInfo = Nothing

            Try
                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                maestra.ConnectionString = ConnectionString
                Dim bookname As String
                bookname = maestra.GetHeaderTableName(m_BookNamePrefix)

                ' TipoInfo.Id is formatted straight into the query, so with table T and Id 3 the
                ' query reads: select * from T where (num_doc>0)and(OperationType=3).
                sqlstring = String.Format("select * from {0} where (num_doc>0)and(OperationType={1})", bookname, TipoInfo.Id)
                table = ExecuteDatatable(sqlstring, Nothing, Nothing)
                If Not table Is Nothing AndAlso table.Rows.Count > 0 Then
                    row = table.Rows(0)
                    Return GetEntityObject(row)
                End If

                Return Template

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Like GetMailTemplateByTipoComprobante, but it maps every matching row. It returns
        ''' Nothing, not an empty list, when there are no matches, so callers must test for Nothing
        ''' before they iterate.
        ''' </summary>
        Public Function GetMailTemplatesByOperationType(ByVal OperationType As String) As List(Of CLS_MailTemplateInfo)
            Dim sqlstring As String
            Dim table As DataTable
            Dim Template As CLS_MailTemplateInfo = Nothing

            Try
                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                maestra.ConnectionString = ConnectionString
                Dim bookname As String
                bookname = maestra.GetHeaderTableName(m_BookNamePrefix)

                Dim Templates As New List(Of CLS_MailTemplateInfo)

                ' CInt throws if OperationType is not numeric text, for example "A". A value such
                ' as "2.6" is rounded to 3 before it goes into the query.
                sqlstring = String.Format("select * from {0} where (num_doc>0)and(OperationType={1})", bookname, CInt(OperationType))
                table = ExecuteDatatable(sqlstring, Nothing, Nothing)
                If Not table Is Nothing AndAlso table.Rows.Count > 0 Then
                    For Each row As DataRow In table.Rows
                        Template = GetEntityObject(row)
                        Templates.Add(Template)
                    Next

                    Return Templates
                End If

                ' The no-rows case also covers a table that came back as Nothing.
                Return Nothing
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns every template whose num_doc is above 0. Unlike GetMailTemplatesByOperationType,
        ''' it returns an empty list when there are no rows, and VerifyDefaultTemplatesCfg relies on
        ''' getting a list to call Find on.
        ''' </summary>
        Public Function GetMailTemplates() As List(Of CLS_MailTemplateInfo)
            Dim sqlstring As String
            Dim table As DataTable
            Dim row As DataRow
            Dim Template As CLS_MailTemplateInfo

            Try
                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                maestra.ConnectionString = ConnectionString
                Dim bookname As String
                bookname = maestra.GetHeaderTableName(m_BookNamePrefix)

                sqlstring = String.Format("select * from {0} where (num_doc>0)", bookname)
                table = ExecuteDatatable(sqlstring, Nothing, Nothing)

                Dim Templates As New List(Of CLS_MailTemplateInfo)

                If Not table Is Nothing AndAlso table.Rows.Count > 0 Then
                    For Each row In table.Rows
                        Template = GetEntityObject(row)
                        Templates.Add(Template)
                    Next
                End If

                Return Templates

            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region

#Region "Verifica campos y configuracion por default del libro"
        ''' <summary>
        ''' Brings the physical table into line with the nine template fields and registers each of
        ''' them in the book definition. It only acts when the schema came back with columns and an
        ''' active lock record is found for this book; otherwise it changes nothing. It ends without
        ''' a Return, so it always gives 0.
        ''' </summary>
        Public Function CheckFields() As Integer
            Dim newFields As String = ""
            Dim sqlstring As String
            Dim sqlstring2 As String = ""
            Dim sqlstring3 As String
            Dim tableTemplate As String
            Dim tablebitacorafields As DataTable
            Dim description As String
            Dim fieldValue As String
            Dim fieldDefinition As String
            Dim order As Integer

            Try
                'Se obtienen los campos del template de este libro
                tablebitacorafields = MOD_Funciones.GetHeaderTableSchema(m_BookNamePrefix)
                'Se obtiene el numero de bloqueo
                sqlstring = String.Format("select cve_doc from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", m_BookNamePrefix)
                ' If dbconf_bloq has no active row for this book, the scalar is Nothing, which
                ' converts to 0 and skips all of the work below.
                Dim bloqueo As Integer = ExecuteScalar(sqlstring, Nothing, Nothing)

                Dim maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                maestra.ConnectionString = ConnectionString
                tableTemplate = maestra.GetHeaderTableName(m_BookNamePrefix)

                ' Every field after the first is prefixed with this text, so sqlstring2 turns into
                ' a chain of separate ALTER COLUMN statements.
                Dim queryAlter As String = " alter Table {0} alter column "
                ' Each block below follows the same three steps. It queues the column for ADD if
                ' the schema lacks it, appends it to the ALTER COLUMN chain whether or not it
                ' exists, and registers it in the book template at the next order position, from 0
                ' to 8.
                If Not tablebitacorafields Is Nothing AndAlso tablebitacorafields.Columns.Count > 0 AndAlso bloqueo > 0 Then
                    order = 0
                    '/////////////Tipo de operacion del libro///////////////////////////////////////////////////////////////////
                    fieldValue = "OperationType"
                    fieldDefinition = String.Format("[{0}] int", fieldValue)
                    description = "Tipo de operación en la cual se usará este email."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        ' newFields becomes a comma-separated column list. For example, if only
                        ' Email and Body are missing it reads "[Email] varchar(150), [Body]
                        ' varchar(8000)".
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    ' The first field goes in bare and each later one is appended as " alter Table
                    ' T alter column [X] type". The two start as "[OperationType] int alter Table
                    ' T alter column [DisplayName] varchar(100)".
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    ' This call uses a longer overload of CheckFieldinTemplate than the other
                    ' eight fields, and it passes fieldValue twice.
                    CheckFieldinTemplate(order, FieldType.Numero, fieldValue, fieldValue, bloqueo, description, 20, 112, True, 0, "0")
                    order = order + 1
                    '/////////////Nombre de quien firma el mensaje o correo///////////////////////////////////////////////////////
                    fieldValue = "DisplayName"
                    fieldDefinition = String.Format("[{0}] varchar(100)", fieldValue)
                    description = "Nombre de quien firma el correo electrónico."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Texto, fieldValue, bloqueo, description, 100)
                    order = order + 1
                    '/////////////Email de quien firma el mensaje o correo///////////////////////////////////////////////////////
                    fieldValue = "Email"
                    fieldDefinition = String.Format("[{0}] varchar(150)", fieldValue)
                    description = "Email con el cual se enviará el correo electrónico."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Texto, fieldValue, bloqueo, description, 150)
                    order = order + 1
                    '///////////////Asunto que llevará el correo///////////////////////////////////////////////////////////////////
                    fieldValue = "Subject"
                    fieldDefinition = String.Format("[{0}] varchar(200)", fieldValue)
                    description = "Asunto que se utilizará para enviar el correo electrónico."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Texto, fieldValue, bloqueo, description, 200)
                    order = order + 1
                    '///////////////Cuerpo del correo /////////////////////////////////////////////////////////////////////////////
                    fieldValue = "Body"
                    ' varchar(8000) is the largest fixed length SQL Server allows for varchar, so
                    ' longer bodies are rejected on write.
                    fieldDefinition = String.Format("[{0}] varchar(8000)", fieldValue)
                    description = "Cuerpo del correo electrónico."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Texto, fieldValue, bloqueo, description, 8000)
                    order = order + 1
                    '///////////////Saber que debe adjuntar al estar listo para emitirse///////////////////////////////////////////////////////////////////
                    fieldValue = "SendPdfFile"
                    ' The four flags and SendIdReport are stored as float columns, although Insert
                    ' and Update write them as whole numbers.
                    fieldDefinition = String.Format("[{0}] float", fieldValue)
                    description = "Indica si se debe enviar el archivo pdf o no."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Numero, fieldValue, bloqueo, description, 50)
                    order = order + 1
                    '///////////////Saber que debe adjuntar al estar listo para emitirse///////////////////////////////////////////////////////////////////
                    fieldValue = "SendXmlFile"
                    fieldDefinition = String.Format("[{0}] float", fieldValue)
                    description = "Indica si se debe enviar el archivo pdf o no."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Numero, fieldValue, bloqueo, description, 50)
                    order = order + 1
                    '/////////////// SendByWebService //////////////////////////////////////////////////////////////////////////////////////////////
                    fieldValue = "SendByWebService"
                    fieldDefinition = String.Format("[{0}] float", fieldValue)
                    description = "Indica si el correo se debe enviar via webservice por problemas de puertos bloqueados."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Numero, fieldValue, bloqueo, description, 50)
                    order = order + 1
                    '/////////////// SendByOutlook //////////////////////////////////////////////////////////////////////////////////////////////
                    fieldValue = "SendByOutlook"
                    fieldDefinition = String.Format("[{0}] float", fieldValue)
                    description = "Indica si el correo se debe enviar via Outlook."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Numero, fieldValue, bloqueo, description, 50)
                    order = order + 1
                    '/////////////// SendIdReport //////////////////////////////////////////////////////////////////////////////////////////////
                    fieldValue = "SendIdReport"
                    fieldDefinition = String.Format("[{0}] float", fieldValue)
                    description = "Indica si el correo adjuntara un reporte de minetra."
                    If Not tablebitacorafields.Columns.Contains(fieldValue) Then
                        newFields = newFields & IIf(newFields.Trim = "", fieldDefinition, ", " & fieldDefinition)
                    End If
                    sqlstring2 = sqlstring2 & IIf(sqlstring2.Trim = "", fieldDefinition, String.Format(queryAlter & fieldDefinition, tableTemplate))
                    CheckFieldinTemplate(order, FieldType.Numero, fieldValue, bloqueo, description, 50)

                    ' Missing columns must be added before the ALTER COLUMN batch runs. Altering a
                    ' column that does not exist makes that statement fail.
                    If newFields.Trim <> "" Then
                        tableTemplate = maestra.GetHeaderTableName(m_BookNamePrefix)
                        sqlstring = String.Format("alter table {0} add {1}", tableTemplate, newFields)
                        ExecuteNonQuery(sqlstring, Nothing, Nothing)
                    End If

                    ' The leading text plus sqlstring2 produces one batch of nine ALTER COLUMN
                    ' statements, one for each field: "alter table T alter column [OperationType]
                    ' int alter Table T alter column [DisplayName] varchar(100) ...". This resets
                    ' each column's type on every run, even when nothing was added.
                    sqlstring3 = String.Format("alter table {0} alter column {1}", tableTemplate, sqlstring2)
                    ExecuteNonQuery(sqlstring3, Nothing, Nothing)
                End If
            Catch ex As Exception
                ' The prefix names Chk_Fields rather than the method name, so search for that text
                ' when tracing this error in logs.
                Dim errstr As String = String.Format("CLS_MailTemplateDAO.Chk_Fields: {0}", ex.Message)
                Console.WriteLine(errstr)
                Throw New Exception(errstr)
            End Try

        End Function

        ''' <summary>
        ''' Makes sure that each document type has a template. It reads all document types, the
        ''' stored templates and the client configuration once, then loops through the types. A
        ''' missing template is inserted, and a stored body that still equals the older default text
        ''' is replaced by the newer default.
        ''' </summary>
        Public Shared Sub VerifyDefaultTemplatesCfg()
            Dim tipoDataAccess As CLS_TipoComprobanteDAO
            Dim tiposComprobante As List(Of CLS_TipoComprobanteInfo)

            Dim template As CLS_MailTemplateInfo
            Dim templateDataAccess As CLS_MailTemplateDAO
            Dim templatesList As List(Of CLS_MailTemplateInfo)
            Dim templateExist As CLS_MailTemplateInfo
            Dim genConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo

            Try
                Dim clientConfig As New CLS_ClientConfiguration
                tipoDataAccess = New CLS_TipoComprobanteDAO
                tiposComprobante = tipoDataAccess.GetTiposComprobante()
                templateDataAccess = New CLS_MailTemplateDAO
                ' The list is loaded once before the loop and is not refreshed after each Insert.
                ' A matching template inserted earlier in the same pass is therefore not found by
                ' later lookups.
                templatesList = templateDataAccess.GetMailTemplates()
                genConfigurationInfo = clientConfig.GetConfig()

                For Each item As CLS_TipoComprobanteInfo In tiposComprobante
                    ' The probe object carries only OperationType and the SMTP login as Email.
                    ' When it is inserted, every other field keeps the value a new
                    ' CLS_MailTemplateInfo starts with.
                    template = New CLS_MailTemplateInfo
                    template.OperationType = item.Id
                    template.Email = genConfigurationInfo.SmtpLogin

                    ' The probe's own FindBy method decides which stored template counts as a
                    ' match.
                    templateExist = templatesList.Find(New Predicate(Of CLS_MailTemplateInfo)(AddressOf template.FindBy))

                    If templateExist Is Nothing Then
                        templateDataAccess.Insert(template)
                    Else
                        ' Only an unedited default body is upgraded. The comparison trims the
                        ' stored text and ignores case, so a body that differs from
                        ' GetDefaultEmailBody in any other way is left alone. A template with Id 0
                        ' or less is never updated.
                        If templateExist.Id > 0 AndAlso String.Compare(templateExist.Body.Trim(), templateExist.GetDefaultEmailBody(), True) = 0 Then
                            templateExist.Body = templateExist.GetDefaultEmailBody2012()
                            templateDataAccess.Update(templateExist)
                        End If
                    End If
                Next
            Catch ex As Exception
                Dim errstr As String = String.Format("CLS_MailTemplateDAO.VerifyDefaultTemplatesCfg: {0}", ex.Message)
                Console.WriteLine(errstr)
                Throw New Exception(errstr)
            End Try
        End Sub

#End Region

    End Class
End Namespace
