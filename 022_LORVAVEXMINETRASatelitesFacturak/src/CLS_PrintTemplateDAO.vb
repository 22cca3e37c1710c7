' Reads and writes print templates kept in the eFact_PrintTemplates book. Each template is a row
' of the book's header table, keyed by num_doc and holding TemplateName, ReportType, ReportName
' and Report. Inserts and updates go through the eBOOK book functions. The other methods look up
' the header table name through CLS_MAESTRA on each call and then query that table directly, and
' most reads filter on num_doc>0. Methods that return entities build them with GetEntityObject,
' which maps the entity's Descripcion to the TemplateName column.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_PrintTemplateDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book name used both for the eBOOK insert and update calls and to look up the header table,
    ''' so every query in the class depends on it.
    ''' </summary>
    Private Const m_BookNamePrefix As String = "eFact_PrintTemplates"

    ''' <summary>
    ''' Exposes the book name typed as Object; callers get the same string held in m_BookNamePrefix.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As Object
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores a new template as a book row with all four fields sent as text. The id returned by
    ''' InsertinBook is written back into TemplateInfo.Id, so the caller's object then refers to the
    ''' stored row.
    ''' </summary>
    Public Function Insert(TemplateInfo As CLS_PrintTemplateInfo) As Integer
        Try
            Dim Id As Integer

            Dim ListValues As New List(Of CLS_FieldValues)
            With TemplateInfo
                ' The entity's Descripcion is stored in the TemplateName column, and
                ' GetEntityObject reads it back the same way.
                ListValues.Add(New CLS_FieldValues("TemplateName", .Descripcion, ModEnums.FieldType.Texto))
                ListValues.Add(New CLS_FieldValues("ReportType", .ReportType, ModEnums.FieldType.Texto))
                ListValues.Add(New CLS_FieldValues("ReportName", .ReportName, ModEnums.FieldType.Texto))
                ListValues.Add(New CLS_FieldValues("Report", .Report, ModEnums.FieldType.Texto))
            End With

            Id = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, ListValues, Nothing)
            TemplateInfo.Id = Id

            Return Id

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the four fields of the row whose num_doc is TemplateInfo.Id, so Id must already be
    ''' set, for example by Insert.
    ''' </summary>
    Public Function Update(TemplateInfo As CLS_PrintTemplateInfo) As Integer
        Try
            Dim intId As Integer

            Dim ListValues As New List(Of CLS_FieldValues)
            With TemplateInfo
                ListValues.Add(New CLS_FieldValues("TemplateName", .Descripcion, ModEnums.FieldType.Texto))
                ListValues.Add(New CLS_FieldValues("ReportType", .ReportType, ModEnums.FieldType.Texto))
                ListValues.Add(New CLS_FieldValues("ReportName", .ReportName, ModEnums.FieldType.Texto))
                ListValues.Add(New CLS_FieldValues("Report", .Report, ModEnums.FieldType.Texto))
            End With

            intId = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, ListValues, Nothing, TemplateInfo.Id)
            ' Turns UpdateinBook's result into the template id on success and 0 otherwise: a
            ' result of 1 with Id 42 returns 42, and a result of 0 returns 0.
            intId = IIf(intId > 0, TemplateInfo.Id, 0)

            Return intId


        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up one template by num_doc and returns Nothing when no row matches rather than
    ''' throwing.
    ''' </summary>
    Public Function GetPrintTemplate(TemplateId As Integer) As CLS_PrintTemplateInfo
        Dim oMaestra As CLS_MAESTRA
        Dim sTableName As String
        Dim sQuery As String

        Try
            oMaestra = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            If String.IsNullOrEmpty(sTableName) = False Then
                ' TemplateId is an Integer, so it is formatted into the query without quoting.
                ' Unlike the other reads, this query has no num_doc>0 filter.
                sQuery = String.Format("select * from {0} where num_doc = {1}", sTableName, TemplateId)
                Dim Dt As DataTable
                Dt = SqlHelper.ExecuteDatatable(sQuery, ConnectionString)
                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    Return GetEntityObject(Dt.Rows(0))
                End If
            Else
                ' Thrown inside the Try, so the caller receives it through the Catch below, as
                ' "CLS_PrintTemplateDAO.GetPrintTemplate: No fue posible ...".
                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", m_BookNamePrefix))
            End If

        Catch ex As Exception
            ' Every failure, including a missing table, is written to the console and rethrown as
            ' a new exception that carries only the prefixed message.
            Dim ErrMsg As String = String.Format("CLS_PrintTemplateDAO.GetPrintTemplate: {0}", ex.Message)
            Console.WriteLine(ErrMsg)

            Throw New Exception(ErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first template whose TemplateName equals the trimmed TemplateInfo.Descripcion,
    ''' or Nothing when none matches. Descripcion must not be Nothing, since Trim is called on it.
    ''' </summary>
    Public Function GetPrintTemplate(TemplateInfo As CLS_PrintTemplateInfo) As CLS_PrintTemplateInfo
        Dim oPrintTemplate As CLS_PrintTemplateInfo = Nothing
        Dim oMaestra As CLS_MAESTRA
        Dim sTableName As String
        Dim sQuery As String

        Try
            oMaestra = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' Single quotes are doubled, so a name like Rep'A becomes Rep''A inside the SQL
            ' literal.
            sQuery = String.Format("select * from {0} where (num_doc>0)and(TemplateName='{1}');", sTableName, TemplateInfo.Descripcion.Trim.Replace("'", "''"))

            Dim Dt As DataTable
            Dim Dw As DataRow
            Dt = SqlHelper.ExecuteDatatable(sQuery, ConnectionString)
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                Dw = Dt.Rows(0)
                oPrintTemplate = GetEntityObject(Dw)
            End If

            Return oPrintTemplate

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every template row with num_doc&gt;0 as a raw DataTable. The query runs through the
    ''' inherited ExecuteDatatable with no parameters instead of SqlHelper.
    ''' </summary>
    Public Function GetPrintTemplatesTable() As DataTable
        Try
            Dim sQuery As String
            Dim oBook As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim sTableName As String

            sTableName = oBook.GetHeaderTableName(m_BookNamePrefix)
            sQuery = String.Format("select * from {0} where (num_doc>0);", sTableName)
            Return ExecuteDatatable(sQuery, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Lists templates together with their attachment rows from dbFilesAttach, matched on IdSec and
    ''' on ProgramSec='PrintTemplate'.
    ''' </summary>
    Public Function GetTiposComprobanteTableWhitReport() As DataTable
        Try
            Dim sQuery As String
            Dim oBook As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim sTableName As String

            sTableName = oBook.GetHeaderTableName(m_BookNamePrefix)
            ' The left join keeps templates that have no attachment, with the fa columns null. A
            ' template with several attachments yields one row per attachment.
            sQuery = "select e.*, fa.* from " & sTableName & " e left join dbFilesAttach fa on (e.num_doc=fa.IdSec)and(fa.ProgramSec='PrintTemplate') where (num_doc>0)"
            Return SqlHelper.ExecuteDatatable(sQuery, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Replaces ReportName, ReportType and the report body of the row whose num_doc is
    ''' TemplateInfo.Id. The body comes from StreamReport, not from TemplateInfo.Report. Values are
    ''' passed as parameters, so no quote doubling is needed.
    ''' </summary>
    Public Function InsertReportLayout(TemplateInfo As CLS_PrintTemplateInfo, StreamReport As String) As Integer
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim sTableName, sQuery As String
            Dim Params() As String
            Dim Values() As Object

            sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            sQuery = String.Format("update {0} set ReportName=@ReportName,Report=@Report,ReportType=@ReportType where(num_doc=@num_doc)", sTableName)
            ' Params and Values are paired by position, so both arrays must keep the same order.
            Params = {"@ReportName", "@Report", "@ReportType", "@num_doc"}
            Values = {TemplateInfo.ReportName, StreamReport, TemplateInfo.ReportType, TemplateInfo.Id}
            Return ExecuteNonQuery(sQuery, Params, Values)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Query by example: each property of TemplateInfo that differs from a freshly built
    ''' CLS_PrintTemplateInfo becomes an exact-match condition, and properties left at their default
    ''' are ignored. Returns Nothing, not an empty list, when TemplateInfo is Nothing or no row
    ''' matches.
    ''' </summary>
    Public Function FindBy(TemplateInfo As CLS_PrintTemplateInfo) As List(Of CLS_PrintTemplateInfo)
        Dim lstIdN As List(Of CLS_PrintTemplateInfo) = Nothing
        Dim Dt As DataTable
        Dim sQuery As String
        Dim sWhere As String
        Dim DefaultPrintTemplateInfo As CLS_PrintTemplateInfo
        Try
            If TemplateInfo IsNot Nothing Then
                DefaultPrintTemplateInfo = New CLS_PrintTemplateInfo
                ' Because the clause starts with (NUM_DOC>0), each added filter is appended after
                ' " and ".
                sWhere = "where (NUM_DOC>0)"

                ' Example: with only Id set to 7 the clause is "where (NUM_DOC>0) and
                ' (NUM_DOC=7)". Also setting Descripcion to Rep'A appends " and
                ' (TemplateName='Rep''A')".
                If DefaultPrintTemplateInfo.Id <> TemplateInfo.Id Then
                    sWhere &= IIf(sWhere.Trim = String.Empty, "", " and ") & String.Format("(NUM_DOC={0})", TemplateInfo.Id)
                End If

                If DefaultPrintTemplateInfo.Descripcion <> TemplateInfo.Descripcion Then
                    sWhere &= IIf(sWhere.Trim = String.Empty, "", " and ") & String.Format("(TemplateName='{0}')", Replace(TemplateInfo.Descripcion, "'", "''"))
                End If

                If DefaultPrintTemplateInfo.ReportType <> TemplateInfo.ReportType Then
                    sWhere &= IIf(sWhere.Trim = String.Empty, "", " and ") & String.Format("(ReportType='{0}')", Replace(TemplateInfo.ReportType, "'", "''"))
                End If

                If DefaultPrintTemplateInfo.ReportName <> TemplateInfo.ReportName Then
                    sWhere &= IIf(sWhere.Trim = String.Empty, "", " and ") & String.Format("(ReportName='{0}')", Replace(TemplateInfo.ReportName, "'", "''"))
                End If

                Dim oMaestra = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
                sQuery = String.Format("select * from {0} {1};", sTableName, sWhere)
                Dt = SqlHelper.ExecuteDatatable(sQuery, ConnectionString)
                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    lstIdN = New List(Of CLS_PrintTemplateInfo)
                    For Each Dw As DataRow In Dt.Rows
                        DefaultPrintTemplateInfo = GetEntityObject(Dw)
                        lstIdN.Add(DefaultPrintTemplateInfo)
                    Next
                End If
            End If

            Return lstIdN

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps one header row to an entity, using 0 for a DBNull Id and an empty string for DBNull
    ''' text fields. The row must contain all five columns, or the indexer throws.
    ''' </summary>
    Private Function GetEntityObject(Row As DataRow) As CLS_PrintTemplateInfo
        Try
            Dim PrintTemplateInfo As New CLS_PrintTemplateInfo
            PrintTemplateInfo.Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
            PrintTemplateInfo.Descripcion = IIf(Not IsDBNull(Row("TemplateName")), Row("TemplateName"), "")
            PrintTemplateInfo.ReportType = IIf(Not IsDBNull(Row("ReportType")), Row("ReportType"), "")
            PrintTemplateInfo.ReportName = IIf(Not IsDBNull(Row("ReportName")), Row("ReportName"), "")
            PrintTemplateInfo.Report = IIf(Not IsDBNull(Row("Report")), Row("Report"), "")

            Return PrintTemplateInfo

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Changes the Report column to the text type only while it is still nvarchar, so once the
    ''' change is made, running this again does nothing.
    ''' </summary>
    Public Sub AlterTableFieldTemplate()
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim sTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim sQuery = "if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='" & sTableName & "')and(column_name='" & "Report" & "'))='nvarchar') begin " _
                        & "     ALTER TABLE " & sTableName & " ALTER COLUMN " & "Report" & " text" _
                        & " end"
            SqlHelper.ExecuteNonQuery(sQuery, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
