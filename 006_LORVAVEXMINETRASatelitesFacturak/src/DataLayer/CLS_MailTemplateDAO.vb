' Stores and reads e-mail templates, one per operation type, in the book named by
' m_BookNamePrefix, and maps each row to a CLS_MailTemplateInfo. Inserts and updates go through
' the book helpers in Functions. Reads and the bulk e-mail change instead find the book's physical
' header table through CLS_MAESTRA and run SQL on it directly. GetEntityObject is the one
' row-to-object mapper that all three readers share. CheckFields matches the table columns and
' template field definitions to the nine fields used here, and VerifyDefaultTemplatesCfg makes
' sure each type from GetTiposComprobante has a template, creating it or refreshing its default
' body.
Option Strict Off
Option Explicit On
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace DataLayer
''' <summary>
''' Data access for the e-mail template book. ConnectionString and GetHeaderTableSchema come from
''' CLS_BaseDataObject and are used by every query below.
''' </summary>
Public Class CLS_MailTemplateDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' This is the book's name, not a table name. The real table name is always resolved at run
    ''' time through GetHeaderTableName.
    ''' </summary>
    Private Const m_BookNamePrefix As String = "eFact_EmailCfg"

    ''' <summary>
    ''' Exposes the book name so other code can reach the same book without building its own
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Builds the field list for a new book record. Each boolean is sent as the string "1" or "0"
    ''' with type Numero, so the float columns created by CheckFields get 1 or 0. No num_doc is
    ''' supplied, so the book helper assigns it. The result is whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(TemplateInfo As CLS_MailTemplateInfo) As Integer
        Try
            Dim Fields As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("OperationType", CType(TemplateInfo.OperationType, String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("DisplayName", TemplateInfo.DisplayName, ModEnums.FieldType.Texto),
                New CLS_FieldValues("Email", TemplateInfo.Email, ModEnums.FieldType.Texto),
                New CLS_FieldValues("Subject", TemplateInfo.Subject, ModEnums.FieldType.Texto),
                New CLS_FieldValues("Body", TemplateInfo.Body, ModEnums.FieldType.Texto),
                New CLS_FieldValues("SendPdfFile", CType(IIf(TemplateInfo.SendPdfFile, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendXmlFile", CType(IIf(TemplateInfo.SendXmlFile, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendByWebService", CType(IIf(TemplateInfo.SendByWebService, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendByOutlook", CType(IIf(TemplateInfo.SendByOutlook, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendIdReport", CType(TemplateInfo.SendIdReport, String), ModEnums.FieldType.Numero)
            }
            ' The Nothing argument is passed the same way in Update.
            Return Functions.InsertinBook(m_BookNamePrefix, Fields, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Has the same field list as Insert, plus num_doc. TemplateInfo.Id is also passed as the
    ''' record key, so an Id of 0 or less does not point at any stored template (the readers only
    ''' load num_doc &gt; 0).
    ''' </summary>
    Public Function Update(TemplateInfo As CLS_MailTemplateInfo) As Integer
        Try
            Dim Fields As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("num_doc", CType(TemplateInfo.Id, String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("OperationType", CType(TemplateInfo.OperationType, String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("DisplayName", TemplateInfo.DisplayName, ModEnums.FieldType.Texto),
                New CLS_FieldValues("Email", TemplateInfo.Email, ModEnums.FieldType.Texto),
                New CLS_FieldValues("Subject", TemplateInfo.Subject, ModEnums.FieldType.Texto),
                New CLS_FieldValues("Body", TemplateInfo.Body, ModEnums.FieldType.Texto),
                New CLS_FieldValues("SendPdfFile", CType(IIf(TemplateInfo.SendPdfFile, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendXmlFile", CType(IIf(TemplateInfo.SendXmlFile, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendByWebService", CType(IIf(TemplateInfo.SendByWebService, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendByOutlook", CType(IIf(TemplateInfo.SendByOutlook, 1, 0), String), ModEnums.FieldType.Numero),
                New CLS_FieldValues("SendIdReport", CType(TemplateInfo.SendIdReport, String), ModEnums.FieldType.Numero)
            }
            Return Functions.UpdateinBook(m_BookNamePrefix, Fields, Nothing, TemplateInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets the Email column on every row whose DISPLAYNAME equals the fixed literal in the WHERE
    ''' clause. It does not touch a single template by Id. If no row matches, nothing changes.
    ''' </summary>
    Public Function UpdateReceptorEmail(Email As String) As Integer
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' Single quotes are doubled so the address stays inside the SQL string literal. For
            ' example, o'neil@x becomes o''neil@x.
            Dim sSQL As String = $"UPDATE {TableName} SET EMAIL = '{Replace(Email, "'", "''")}' WHERE DISPLAYNAME = 'Facturak'"
            ' Runs the UPDATE through ExecuteScalar, and its return value is not used.
            DataAccess.SqlHelper.ExecuteScalar(sSQL, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns one row of the header table into a template object. The row must hold every column
    ''' read below, or the indexer throws. Any failure, including a null row, is rethrown with this
    ''' method's name as a prefix.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_MailTemplateInfo
        Try
            If Row IsNot Nothing Then
                Dim Instance As New CLS_MailTemplateInfo()
                With Instance
                    ' Text columns go through ToString, so a DBNull becomes an empty string, not
                    ' Nothing.
                    .Body = Row("Body").ToString().Trim()
                    .DisplayName = Row("DisplayName").ToString().Trim()
                    .Email = Row("Email").ToString().Trim()
                    ' Numeric columns are converted from their trimmed text. A non-numeric value
                    ' throws here and ends up in the wrapped message at the catch.
                    If Not IsDBNull(Row("num_doc")) Then .Id = CType(Row("num_doc").ToString().Trim(), Integer)
                    If Not IsDBNull(Row("OperationType")) Then .OperationType = CType(Row("OperationType").ToString().Trim(), Integer)
                    ' The flags are not read symmetrically. The PDF and XML flags are only ever
                    ' switched off, on a stored 0, while the web service and Outlook flags are
                    ' only switched on, on a stored 1. Any other value, or DBNull, leaves the flag
                    ' at whatever the new instance starts with.
                    If Not IsDBNull(Row("SendPdfFile")) AndAlso Row("SendPdfFile") = 0 Then .SendPdfFile = False
                    If Not IsDBNull(Row("SendXmlFile")) AndAlso Row("SendXmlFile") = 0 Then .SendXmlFile = False
                    .Subject = Row("Subject").ToString().Trim()
                    If Not IsDBNull(Row("SendByWebService")) AndAlso Row("SendByWebService") = 1 Then .SendByWebService = True
                    If Not IsDBNull(Row("SendByOutlook")) AndAlso Row("SendByOutlook") = 1 Then .SendByOutlook = True
                    If Not IsDBNull(Row("SendIdReport")) Then .SendIdReport = CType(Row("SendIdReport").ToString().Trim(), Integer)
                End With
                Return Instance
            Else
                ' A missing row is reported as an error, not as Nothing, so callers must check for
                ' a row before calling.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta funcion.")
            End If
        Catch ex As Exception
            ' The prefix shows where the failure happened once the exception has passed up through
            ' the other readers.
            Dim Message As String = $"CLS_MailTemplateDAO.GetEntityObject: {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first template whose OperationType equals TipoInfo.Id, or Nothing when there is
    ''' none. Rows with num_doc of 0 or less are ignored. Only Rows(0) is used, so any extra
    ''' templates for the same type are skipped.
    ''' </summary>
    Public Function GetMailTemplateByTipoComprobante(TipoInfo As CLS_TipoComprobanteInfo) As CLS_MailTemplateInfo
        Try
            Dim Instance As CLS_MailTemplateInfo = Nothing

            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim oTable As DataTable = (DataAccess.SqlHelper.ExecuteDatatable($"select * from {TableName} where (num_doc>0)and(OperationType={TipoInfo.Id})", ConnectionString))
            If oTable IsNot Nothing AndAlso oTable.Rows.Count > 0 Then
                Dim Row As DataRow = oTable.Rows(0)
                Instance = GetEntityObject(Row)
                Return Instance
            Else
                Return Instance
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every template for the given operation type. Unlike GetMailTemplates, it returns
    ''' Nothing when there are no matches, not an empty list, so callers must test for Nothing.
    ''' </summary>
    Public Function GetMailTemplatesByOperationType(OperationType As String) As List(Of CLS_MailTemplateInfo)
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim Result As New List(Of CLS_MailTemplateInfo)
            ' Val reads the leading number of the text, and CLng makes it an integer literal in
            ' the SQL. For example, "3abc" gives 3, and "abc" or "" gives 0, which then queries
            ' type 0.
            Dim oTable As DataTable = (DataAccess.SqlHelper.ExecuteDatatable($"select * from {TableName} where (num_doc>0)and(OperationType={CLng(Val(OperationType))})", ConnectionString))
            If oTable IsNot Nothing AndAlso oTable.Rows.Count > 0 Then
                For Each Row As DataRow In oTable.Rows
                    Result.Add(GetEntityObject(Row))
                Next
                Return Result
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads every template with num_doc &gt; 0. On no rows it returns an empty list, never
    ''' Nothing, which VerifyDefaultTemplatesCfg depends on when it calls Find.
    ''' </summary>
    Public Function GetMailTemplates() As List(Of CLS_MailTemplateInfo)
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim oTable As DataTable = (DataAccess.SqlHelper.ExecuteDatatable($"select * from {TableName} where (num_doc>0)", ConnectionString))
            Dim Result As New List(Of CLS_MailTemplateInfo)
            If oTable IsNot Nothing AndAlso oTable.Rows.Count > 0 Then
                For Each Row As DataRow In oTable.Rows
                    Result.Add(GetEntityObject(Row))
                Next
            End If
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Makes the physical table and the template definition match the nine fields below. It does
    ''' nothing unless the schema has columns and an active ('A') entry for this book exists in
    ''' dbconf_bloq with a positive id. Missing columns are collected into Fields, and every
    ''' column's type is collected into AlterTableFields.
    ''' </summary>
    Public Function CheckFields() As Integer
        Dim Fields As String = ""
        Dim FieldDefinition As String
        Dim FieldDefinition2 As String
        Dim AlterTableFields As String = ""
        Try
            Dim oDataTable As DataTable = GetHeaderTableSchema(m_BookNamePrefix)
            ' idBloqueo is the active lock row's cve_doc. It is passed to every
            ' CheckFieldinTemplate call, which ties each field definition to this book.
            Dim idBloqueo As Integer = CType(DataAccess.SqlHelper.ExecuteScalar($"select cve_doc from dbconf_bloq where des_bloq = '{m_BookNamePrefix}' and estatus = 'A';", ConnectionString), Integer)
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' {0} is filled with TableName by String.Format. Each field after the first is
            ' prefixed with a whole new ALTER statement, so the text builds into a batch.
            Dim ALTER_TABLE As String = " alter Table {0} alter column "
            If oDataTable IsNot Nothing AndAlso oDataTable.Columns.Count > 0 AndAlso idBloqueo > 0 Then
                ' Position sets each field's order in the template, from 0 for OperationType to 8
                ' for SendIdReport. That is why it is not incremented after the last field.
                Dim Position As Integer = 0
                'OperationType
                FieldDefinition = "OperationType"
                FieldDefinition2 = $"[{FieldDefinition}] int"
                Dim Descripcion As String = "Tipo de operación en la cual se usará este email."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    ' Missing columns are joined with commas. For example, if only Email and Body
                    ' are missing, Fields ends as "[Email] varchar(150), [Body] varchar(8000)".
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                ' The first field goes in bare, to follow "alter column" on the final statement.
                ' Later fields add " alter Table T alter column [DisplayName] varchar(100)" and so
                ' on. The result is nine ALTER COLUMN statements run as one batch.
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                ' OperationType is registered with a longer argument list than the other fields,
                ' which all use the six-argument form.
                CheckFieldinTemplate(Position, FieldType.Numero, FieldDefinition, FieldDefinition, idBloqueo, Descripcion, 20, 112, True, 0, "0")
                Position += 1

                'DisplayName
                FieldDefinition = "DisplayName"
                FieldDefinition2 = $"[{FieldDefinition}] varchar(100)"
                Descripcion = "Nombre de quien firma el correo electrónico."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Texto, FieldDefinition, idBloqueo, Descripcion, 100)
                Position += 1

                'Email
                FieldDefinition = "Email"
                FieldDefinition2 = $"[{FieldDefinition}] varchar(150)"
                Descripcion = "Email con el cual se enviará el correo electrónico."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Texto, FieldDefinition, idBloqueo, Descripcion, 150)
                Position += 1

                'Subject
                FieldDefinition = "Subject"
                FieldDefinition2 = $"[{FieldDefinition}] varchar(200)"
                Descripcion = "Asunto que se utilizará para enviar el correo electrónico."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Texto, FieldDefinition, idBloqueo, Descripcion, 200)
                Position += 1

                'Body
                FieldDefinition = "Body"
                FieldDefinition2 = $"[{FieldDefinition}] varchar(8000)"
                Descripcion = "Cuerpo del correo electrónico."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Texto, FieldDefinition, idBloqueo, Descripcion, 8000)
                Position += 1

                'SendPdfFile
                FieldDefinition = "SendPdfFile"
                ' The flags are stored as float columns, and Insert and Update write 1 or 0 into
                ' them.
                FieldDefinition2 = $"[{FieldDefinition}] float"
                Descripcion = "Indica si se debe enviar el archivo pdf o no."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Numero, FieldDefinition, idBloqueo, Descripcion, 50)
                Position += 1

                'SendXmlFile
                FieldDefinition = "SendXmlFile"
                FieldDefinition2 = $"[{FieldDefinition}] float"
                Descripcion = "Indica si se debe enviar el archivo pdf o no."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Numero, FieldDefinition, idBloqueo, Descripcion, 50)
                Position += 1

                'SendByWebService
                FieldDefinition = "SendByWebService"
                FieldDefinition2 = $"[{FieldDefinition}] float"
                Descripcion = "Indica si el correo se debe enviar via webservice por problemas de puertos bloqueados."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Numero, FieldDefinition, idBloqueo, Descripcion, 50)
                Position += 1

                'SendByOutlook
                FieldDefinition = "SendByOutlook"
                FieldDefinition2 = $"[{FieldDefinition}] float"
                Descripcion = "Indica si el correo se debe enviar via Outlook."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Numero, FieldDefinition, idBloqueo, Descripcion, 50)
                Position += 1

                'SendIdReport
                FieldDefinition = "SendIdReport"
                FieldDefinition2 = $"[{FieldDefinition}] float"
                Descripcion = "Indica si el correo adjuntara un reporte de minetra."
                If Not oDataTable.Columns.Contains(FieldDefinition) Then
                    Fields &= CType(IIf(Fields.Trim() = "", FieldDefinition2, ", " & FieldDefinition2), String)
                End If
                AlterTableFields &= CType(IIf(AlterTableFields.Trim() = "", FieldDefinition2, String.Format(ALTER_TABLE & FieldDefinition2, TableName)), String)
                CheckFieldinTemplate(Position, FieldType.Numero, FieldDefinition, idBloqueo, Descripcion, 50)

                ' Missing columns are added before the ALTER COLUMN batch runs. The batch names
                ' all nine columns, so it would fail on any column that did not exist yet.
                If Fields.Trim() <> "" Then
                    TableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
                    DataAccess.SqlHelper.ExecuteNonQuery($"alter table {TableName} add {Fields}", ConnectionString)
                End If
                ' Runs even when nothing was added, so existing columns are always reset to the
                ' types and lengths listed above.
                DataAccess.SqlHelper.ExecuteNonQuery($"alter table {TableName} alter column {AlterTableFields}", ConnectionString)
            End If
        Catch ex As Exception
            Dim Message As String = $"CLS_MailTemplateDAO.Chk_Fields: {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Makes sure each type from GetTiposComprobante has a template. It loads all types and all
    ''' templates once, then matches each type in memory. The configured SMTP login becomes the
    ''' sender address of any new template.
    ''' </summary>
    Public Shared Sub VerifyDefaultTemplatesCfg()
        Try
            Dim oCliente As New CLS_ClientConfiguration
            Dim oDAOTipo As New CLS_TipoComprobanteDAO
            Dim TiposComprobante As List(Of CLS_TipoComprobanteInfo) = oDAOTipo.GetTiposComprobante()
            Dim oDAO As New CLS_MailTemplateDAO
            Dim Templates As List(Of CLS_MailTemplateInfo) = oDAO.GetMailTemplates()
            Dim oEstuderInfo As CLS_EstuderConfigurationInfo = oCliente.GetConfig()

            For Each item As CLS_TipoComprobanteInfo In TiposComprobante
                Dim oInstance As New CLS_MailTemplateInfo With {
                    .OperationType = item.Id,
                    .Email = oEstuderInfo.SmtpLogin
                }
                ' Matching is done by oInstance.FindBy over the list loaded above. Templates
                ' inserted in this loop are not added to that list.
                Dim oTemp As CLS_MailTemplateInfo = Templates.Find(AddressOf oInstance.FindBy)
                If oTemp Is Nothing Then
                    ' A new template has only OperationType and Email set here. Every other field
                    ' keeps the starting value of CLS_MailTemplateInfo.
                    oDAO.Insert(oInstance)
                Else
                    ' An existing template gets the default body only where its body is empty or
                    ' still the old default, so an edited body is kept. The other fields are
                    ' written back unchanged.
                    If oTemp.Id > 0 AndAlso (oTemp.Body.Trim() = "" OrElse String.Compare(oTemp.Body.Trim(), oTemp.GetDefaultEmailBody(), True) = 0) Then
                        oTemp.Body = CType(oTemp.GetDefaultEmailBody2022(), String)
                        ' Update keys on oTemp.Id, which the condition above has required to be
                        ' positive.
                        oDAO.Update(oTemp)
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure, such as loading types, templates or configuration, or a single insert
            ' or update, stops the loop. Templates already written in earlier iterations stay
            ' written.
            Dim Message As String = $"CLS_MailTemplateDAO.VerifyDefaultTemplatesCfg: {ex.Message}"
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

End Class
End Namespace
