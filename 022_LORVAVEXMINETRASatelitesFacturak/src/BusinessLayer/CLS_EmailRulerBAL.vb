' Stores and applies the e-mail rules. Each rule is a header row, and its conditions are rows in
' the detail table of the same book. GetBookStructure lays out that book, Save and Delete write to
' it, and GetEntityObject reads every rule with its conditions. GetMailTemplateRuler walks those
' rules in NUM_DOC order to pick the mail template for a document, using Holds to test each
' condition against the report DataSet. Every database call uses the instance's ConnectionString.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports FN = LORVAVEX.MINETRA.Satelites.Facturak.CLS_EmailRulersInfo.DataBaseFieldname
Imports RN = LORVAVEX.MINETRA.Satelites.Facturak.CLS_EmailRulersInfo.RulerFieldNames.Fieldnames

Namespace BusinessLayer
    ''' <summary>
    ''' E-mail rules: which mail template a document is sent with. A rule (header) names the template and
    ''' the document type it was made for; its conditions (detail rows) are "Table.Field" = value pairs
    ''' checked against the document's report data, the same way as the print rules
    ''' (CLS_ComprobanteBAL.GetComprobantePrintRuleEx).
    ''' </summary>
    Public Class CLS_EmailRulerBAL
        Public Const BookName As String = "eFact_EmailRulers"
        Public Const TemplateVersion As String = "1.0.0.0"

        ''' <summary>
        ''' This is read once, when the instance is created, and is empty if the global
        ''' configuration is not loaded yet. In that case set it before calling any method that
        ''' reaches the database.
        ''' </summary>
        Public Property ConnectionString As String = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1,
                .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, .Name = BookName, .HeaderTableName = BookName, .IsForModule = True,
                .Description = "Reglas de envío de correo"}
            Dim fields As New CLS_Template_Field_Collection
            ' Header fields (E) hold the template, name, description and operation type, and the
            ' two detail fields (D) hold one condition per row. TEXTO fields are 250 long and the
            ' rest 50. Y keeps growing across both sections: 5, 30 and so on up to 130.
            Dim defs = {({FN.IdEmailTemplate, "NUMERO", "Plantilla de correo", "E"}), ({FN.Name, "TEXTO", "Nombre", "E"}), ({FN.Description, "TEXTO", "Descripción", "E"}),
                        ({FN.OperationType, "NUMERO", "Tipo de operación", "E"}), ({RN.FieldName, "TEXTO", "Campo (Tabla.Campo)", "D"}), ({RN.FieldValue, "TEXTO", "Valor", "D"})}
            For i As Integer = 0 To defs.Length - 1
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .SectionType = CChar(defs(i)(3)), .Length = If(defs(i)(1) = "TEXTO", 250, 50), .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = TemplateVersion})
        End Function

        ''' <summary>All the rules with their conditions.</summary>
        Public Function GetEntityObject() As List(Of CLS_EmailRulersInfo)
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' Rows are ordered by NUM_DOC, so GetMailTemplateRuler tries the rules in that order
            ' and the first match wins. Rows with NUM_DOC 0 or below are left out.
            Dim headers = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"select * from {maestra.GetHeaderTableName(BookName)} where NUM_DOC > 0 order by NUM_DOC", ConnectionString)
            ' All conditions are read in one query and split per rule in memory below, rather than
            ' with one query per rule.
            Dim details = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable($"select * from {maestra.GetDetailTableName(BookName)} where NUM_DOC > 0", ConnectionString)
            Dim result As New List(Of CLS_EmailRulersInfo)
            For Each row As DataRow In headers.Rows
                ' Val turns the stored text into a number and gives 0 for empty or non-numeric
                ' text, so such a rule has no template and is skipped when matching. An empty Id
                ' cell makes CInt throw.
                Dim info As New CLS_EmailRulersInfo With {.Id = CInt(row(FN.Id)), .IdEmailTemplate = Val(row(FN.IdEmailTemplate).ToString()),
                    .Name = row(FN.Name).ToString(), .Description = row(FN.Description).ToString(), .OperationType = Val(row(FN.OperationType).ToString())}
                ' A condition belongs to the rule whose Id equals the condition's NUM_DOC.
                For Each d As DataRow In details.Select(String.Format("NUM_DOC = {0}", info.Id))
                    info.RulerFieldName.Add(New CLS_EmailRulersInfo.RulerFieldNames With {.FieldName = d(RN.FieldName).ToString(), .FieldValue = d(RN.FieldValue).ToString()})
                Next
                result.Add(info)
            Next
            Return result
        End Function

        ''' <summary>Stores the rule (new when its Id is 0) with its conditions; returns its Id.</summary>
        Public Function Save(ByVal RuleInfo As CLS_EmailRulersInfo) As Integer
            Dim header As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(FN.IdEmailTemplate, RuleInfo.IdEmailTemplate, ModEnums.FieldType._Number),
                New CLS_FieldValues(FN.Name, RuleInfo.Name, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.Description, RuleInfo.Description, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.OperationType, RuleInfo.OperationType, ModEnums.FieldType._Number)}
            ' Each condition becomes its own detail row of two text values, kept in the list's
            ' order.
            Dim details As New List(Of List(Of CLS_FieldValues))
            For Each f In RuleInfo.RulerFieldName
                details.Add(New List(Of CLS_FieldValues) From {New CLS_FieldValues(RN.FieldName, f.FieldName, ModEnums.FieldType._Char),
                                                               New CLS_FieldValues(RN.FieldValue, f.FieldValue, ModEnums.FieldType._Char)})
            Next
            ' Only an Id above 0 updates. Otherwise the rule is inserted, and the new Id is
            ' written back into RuleInfo.
            If RuleInfo.Id > 0 Then
                Functions.UpdateinBook(BookName, header, details, RuleInfo.Id, ConnectionString)
            Else
                RuleInfo.Id = Functions.InsertinBook(BookName, header, details, ConnectionString)
            End If
            Return RuleInfo.Id
        End Function

        ''' <summary>Deletes the rule and its conditions; returns the rows deleted.</summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim n As Integer = 0
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                ' Conditions are deleted before the rule, both matched by NUM_DOC, and the two
                ' counts are added. A rule with three conditions returns 4, and an unknown Id
                ' returns 0.
                For Each table In {maestra.GetDetailTableName(BookName), maestra.GetHeaderTableName(BookName)}
                    Using cmd As New SqlCommand($"delete from {table} where NUM_DOC = @Id", cn)
                        cmd.Parameters.AddWithValue("@Id", Id)
                        n += cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            Return n
        End Function

        ''' <summary>
        ''' The mail template of the first rule, for this document's type, whose conditions all hold in the
        ''' report data ds (a condition holds when a row of table Table has the value in Field, compared
        ''' trimmed and case-insensitively). Nothing when no rule applies.
        ''' </summary>
        Public Function GetMailTemplateRuler(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal ds As DataSet) As CLS_MailTemplateInfo
            ' Without report data no condition could hold, so the rules are not read at all.
            If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return Nothing
            ' The rules are read again from the database on every call.
            For Each rule In GetEntityObject()
                ' A rule with no conditions never matches; it does not match every document.
                If rule.IdEmailTemplate <= 0 OrElse rule.RulerFieldName.Count = 0 Then Continue For
                ' An OperationType of 0 or below makes the rule apply to any document type.
                If rule.OperationType > 0 AndAlso rule.OperationType <> ComprobanteInfo.OperationType Then Continue For
                If rule.RulerFieldName.All(Function(c) Holds(c, ds)) Then
                    ' The first rule whose conditions all hold ends the search. If its template Id
                    ' is not among GetMailTemplates, the result is Nothing and later rules are not
                    ' tried.
                    Return New CLS_MailTemplateBAL With {.ConnectionString = ConnectionString}.GetMailTemplates().Find(Function(t) t.Id = rule.IdEmailTemplate)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The condition's field must be exactly "Table.Field", for example "Comprobante.Serie". No
        ''' dot, a second dot, or an unknown table or column makes the condition fail. It holds when
        ''' any row matches, comparing trimmed text while ignoring case under the current culture.
        ''' So " abc " matches "ABC", and a DBNull cell matches an empty or Nothing value.
        ''' </summary>
        Private Shared Function Holds(ByVal Condition As CLS_EmailRulersInfo.RulerFieldNames, ByVal ds As DataSet) As Boolean
            Dim parts = If(Condition.FieldName, "").Split("."c)
            If parts.Length <> 2 OrElse Not ds.Tables.Contains(parts(0)) OrElse Not ds.Tables(parts(0)).Columns.Contains(parts(1)) Then Return False
            Return ds.Tables(parts(0)).Rows.Cast(Of DataRow).Any(Function(r) String.Compare(r(parts(1)).ToString().Trim(), If(Condition.FieldValue, "").Trim(), True) = 0)
        End Function
    End Class
End Namespace
