' Reads and writes print templates kept as a book named eFact_PrintTemplates, whose header table
' name is resolved through CLS_MAESTRA on each call. Inserts and updates go through the book
' functions with a list of field values. Lookups, the attachment join, the layout update and the
' column change run SQL directly against that header table. Each row read becomes a
' CLS_PrintTemplateInfo through GetEntityObject, which maps the TemplateName column to
' Descripcion. Every read query except the lookup by Id skips rows with num_doc of zero or less.
Imports eBook = LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports eBdl = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports cDl = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

''' <summary>
''' Clase de acceso a datos para la tabla PrintTemplate
''' Variamos la clase para que sea sateli del Book
''' </summary>
Public Class CLS_PrintTemplateDAO
    Inherits CLS_BaseDataObject
    Private Const m_BookNamePrefix As String = "eFact_PrintTemplates"

    '-----------------------------------------------------------------
    Public Shared ReadOnly Property BookName
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    ''' <summary>
    ''' Adds a template as a new book entry and returns the id the book insert gives back. That id
    ''' is also written into TemplateInfo.Id, so the same object can then be passed to Update or
    ''' InsertReportLayout. Descripcion is stored in the TemplateName column.
    ''' </summary>
    Public Function Insert(ByVal TemplateInfo As CLS_PrintTemplateInfo) As Integer

        Try
            Dim IdDoc As Integer
            Dim LstFiledsValues As New List(Of cDl.CLS_FieldValues)
            With TemplateInfo
                LstFiledsValues.Add(New cDl.CLS_FieldValues("TemplateName", .Descripcion))
                LstFiledsValues.Add(New cDl.CLS_FieldValues("ReportType", .ReportType))
                LstFiledsValues.Add(New cDl.CLS_FieldValues("ReportName", .ReportName))
                LstFiledsValues.Add(New cDl.CLS_FieldValues("Report", .Report))
            End With

            IdDoc = eBdl.Functions.InsertinBook(m_BookNamePrefix, LstFiledsValues)
            TemplateInfo.Id = IdDoc
            Return IdDoc

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Rewrites the four template fields of the entry whose id is TemplateInfo.Id. It returns the
    ''' id when the book update reports a value above zero, otherwise 0. For Id 7, an update result
    ''' of 1 returns 7 and a result of 0 returns 0, so a 0 result means nothing was updated.
    ''' </summary>
    Public Function Update(ByVal TemplateInfo As CLS_PrintTemplateInfo) As Integer
        Try
            Dim resp As Integer
            Dim LstFiledsValues As New List(Of cDl.CLS_FieldValues)
            With TemplateInfo
                LstFiledsValues.Add(New cDl.CLS_FieldValues("TemplateName", .Descripcion))
                LstFiledsValues.Add(New cDl.CLS_FieldValues("ReportType", .ReportType))
                LstFiledsValues.Add(New cDl.CLS_FieldValues("ReportName", .ReportName))
                LstFiledsValues.Add(New cDl.CLS_FieldValues("Report", .Report))
            End With

            ' The empty argument leaves that optional parameter at its default, and the id is
            ' passed as Long.
            resp = eBdl.Functions.UpdateinBook(m_BookNamePrefix, LstFiledsValues, , CLng(TemplateInfo.Id))

            Return IIf(resp > 0, TemplateInfo.Id, 0)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Loads one template by num_doc and returns Nothing when no row matches. A header table name
    ''' that cannot be resolved is raised as an error rather than returned as no result. Any failure
    ''' is written to the console and rethrown as a new exception that carries only the prefixed
    ''' message.
    ''' </summary>
    Public Function GetPrintTemplate(ByVal TemplateId As Integer) As CLS_PrintTemplateInfo
        Dim TemplateInfo As CLS_PrintTemplateInfo = Nothing
        Try
            Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)
            If Not String.IsNullOrEmpty(tbName) Then
                Dim DT As DataTable
                DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable _
                (String.Format("select * from {0} where num_doc = {1}", tbName, TemplateId), ConnectionString)

                If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                    TemplateInfo = GetEntityObject(DT.Rows(0))
                End If
            Else
                Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", m_BookNamePrefix))
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_PrintTemplateDAO.GetPrintTemplate: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return TemplateInfo
    End Function

    ''' <summary>
    ''' Returns the first template whose TemplateName equals the trimmed Descripcion, with single
    ''' quotes doubled so the name stays inside the SQL literal. Descripcion must not be Nothing,
    ''' since Trim is called on it. Unlike the lookup by Id, no check is made for an empty table
    ''' name.
    ''' </summary>
    Public Function GetPrintTemplate(ByVal TemplateInfo As CLS_PrintTemplateInfo) As CLS_PrintTemplateInfo
        Dim TemplateInfoR As CLS_PrintTemplateInfo = Nothing
        Try

            Dim MaestraDal As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim strSql, tbName As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)
            strSql = String.Format("select * from {0} where (num_doc>0)and(TemplateName='{1}');", tbName, TemplateInfo.Descripcion.Trim.Replace("'", "''"))

            Dim DT As DataTable
            DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString)

            If (Not DT Is Nothing) AndAlso (DT.Rows.Count > 0) Then
                Dim Rw As DataRow = DT.Rows(0)
                TemplateInfoR = GetEntityObject(Rw)
            End If

            Return TemplateInfoR
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns every template row with num_doc above zero as a raw DataTable. The query goes
    ''' through the inherited ExecuteDatatable rather than SqlHelper.
    ''' </summary>
    Public Function GetPrintTemplatesTable() As DataTable
        Try
            Dim MaestraDal As New eBdl.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)
            Dim SQL As String = String.Format("select * from {0} where (num_doc>0);", tbName)

            Dim tb As DataTable = ExecuteDatatable(SQL)

            Return tb
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Joins templates to their rows in dbFilesAttach, matching num_doc to IdSec and limited to
    ''' ProgramSec PrintTemplate. Because this is a left join, a template without an attachment
    ''' still appears once with null attachment columns, and a template with two attachments appears
    ''' twice.
    ''' </summary>
    Public Function GetTiposComprobanteTableWhitReport() As DataTable
        Try
            Dim MaestraDal As New eBdl.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)

            Dim SQL As String = "select e.*, fa.* from " & tbName & " e " &
                                "left join dbFilesAttach fa on (e.num_doc=fa.IdSec)and(fa.ProgramSec='PrintTemplate') " &
                                "where (num_doc>0)"

            Dim tb As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQL, ConnectionString)

            Return tb

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes a layout into an existing template row instead of adding one. The row is chosen by
    ''' TemplateInfo.Id, and the layout comes from StreamReport, not from TemplateInfo.Report.
    ''' Values are bound by position, so the names in aparams and the values in avalues must stay in
    ''' the same order. The result is whatever the inherited ExecuteNonQuery returns.
    ''' </summary>
    Public Function InsertReportLayout(ByVal TemplateInfo As CLS_PrintTemplateInfo, ByVal StreamReport As String) As Integer

        Try
            Dim MaestraDal As New eBdl.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName As String
            Dim strSql As String
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)
            strSql = String.Format("update {0} set ReportName=@ReportName,Report=@Report,ReportType=@ReportType where(num_doc=@num_doc)", tbName)
            Dim aparams() As String = {"@ReportName", "@Report", "@ReportType", "@num_doc"}
            Dim avalues() As Object = {TemplateInfo.ReportName, StreamReport, TemplateInfo.ReportType, TemplateInfo.Id}

            Return ExecuteNonQuery(strSql, aparams, avalues)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Builds a filter only from the fields of TemplateInfo that differ from a fresh
    ''' CLS_PrintTemplateInfo, so fields left at their defaults add no condition. For example,
    ''' Descripcion Factura and ReportType X, with the rest at defaults, give: where (NUM_DOC&gt;0)
    ''' and (TemplateName='Factura') and (ReportType='X'). The method returns Nothing, not an empty
    ''' list, when the argument is Nothing or no row matches.
    ''' </summary>
    Public Function FindBy(ByVal TemplateInfo As CLS_PrintTemplateInfo) As List(Of CLS_PrintTemplateInfo)
        Dim LstTemplate As List(Of CLS_PrintTemplateInfo) = Nothing

        Try
            If Not TemplateInfo Is Nothing Then

                Dim Rw As CLS_PrintTemplateInfo = New CLS_PrintTemplateInfo
                ' The clause starts non-empty, so every condition added below is joined with " and
                ' ".
                Dim strw As String = "where (NUM_DOC>0)"

                If Rw.Id <> TemplateInfo.Id Then
                    ' Id is numeric and goes in without quotes. The text fields below are quoted,
                    ' with single quotes doubled.
                    strw &= IIf(strw.Trim = String.Empty, "", " and ") &
                            String.Format("(NUM_DOC={0})", TemplateInfo.Id)
                End If

                If Rw.Descripcion <> TemplateInfo.Descripcion Then
                    strw &= IIf(strw.Trim = String.Empty, "", " and ") &
                            String.Format("(TemplateName='{0}')", Replace(TemplateInfo.Descripcion, "'", "''"))
                End If

                If Rw.ReportType <> TemplateInfo.ReportType Then
                    strw &= IIf(strw.Trim = String.Empty, "", " and ") &
                            String.Format("(ReportType='{0}')", Replace(TemplateInfo.ReportType, "'", "''"))
                End If

                If Rw.ReportName <> TemplateInfo.ReportName Then
                    strw &= IIf(strw.Trim = String.Empty, "", " and ") &
                            String.Format("(ReportName='{0}')", Replace(TemplateInfo.ReportName, "'", "''"))
                End If

                Dim MaestraDal As New eBdl.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tbName As String
                tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)

                Dim DT As DataTable
                DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable _
                (String.Format("select * from {0} {1};", tbName, strw), ConnectionString)

                If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                    LstTemplate = New List(Of CLS_PrintTemplateInfo)
                    For Each Row As DataRow In DT.Rows
                        Rw = GetEntityObject(Row)
                        LstTemplate.Add(Rw)
                    Next

                End If


            End If

            Return LstTemplate
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Maps a header row to a template, turning DBNull into 0 for the id and into an empty string
    ''' for the text columns. The row must contain all five columns, or reading a column by name
    ''' throws.
    ''' </summary>
    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_PrintTemplateInfo
        Try
            Return New CLS_PrintTemplateInfo With
                        {
                            .Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0),
                            .Descripcion = IIf(Not IsDBNull(Row("TemplateName")), Row("TemplateName"), ""),
                            .ReportType = IIf(Not IsDBNull(Row("ReportType")), Row("ReportType"), ""),
                            .ReportName = IIf(Not IsDBNull(Row("ReportName")), Row("ReportName"), ""),
                            .Report = IIf(Not IsDBNull(Row("Report")), Row("Report"), "")
                        }

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Changes the Report column of the header table to text when INFORMATION_SCHEMA reports its
    ''' type as nvarchar. Once the column has been changed, or if it has any other type, the
    ''' statement does nothing, so repeated calls have no further effect.
    ''' </summary>
    Public Sub AlterTableFieldTemplate()
        'checar el tipo de la columna:

        Try
            Dim tbName As String
            Dim SQL As String
            Dim MaestraDal As New eBdl.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tbName = MaestraDal.GetHeaderTableName(m_BookNamePrefix)
            SQL = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='nvarchar') " &
                                "begin     " &
                                " ALTER TABLE {0} ALTER COLUMN {1} text " &
                                "end", tbName, "Report")

            Dim resExec As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SQL, ConnectionString)
        Catch ex As Exception

            Throw ex
        End Try

    End Sub

End Class
