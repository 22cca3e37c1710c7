' Helper of the LORVAVEX.MINETRA.CoreFoundation stand-in (no framework type): finds and stores the template field rows
' (dbDOC_CVE02) behind CLS_DOC_GRL01 (text fields), CLS_Doc_Num03 (numeric fields) and CLS_DOC_CVE02 (key fields).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Friend Module TemplateFieldRows
        ''' <summary>The fields of this kind in the template, by name and, when given, section.</summary>
        Friend Function Find(templateId As Integer, name As String, section As String, kind As String) As List(Of CLS_Template_Fields)
            Dim tpl As New CLS_Template
            tpl.Load(templateId, "")
            Return tpl.Fields.Where(Function(f) UCase(f.FieldType) = kind AndAlso
                                        (String.IsNullOrEmpty(name) OrElse String.Equals(f.FieldName, name, StringComparison.OrdinalIgnoreCase)) AndAlso
                                        (String.IsNullOrEmpty(section) OrElse f.SectionType = section(0))).ToList()
        End Function

        ''' <summary>Stores the field in the template and returns its id.</summary>
        Friend Function Insert(templateId As Integer, f As CLS_Template_Fields) As Integer
            EnsureCatalog("")
            Dim tpl As New CLS_Template With {.Id = templateId}
            tpl.InsertField(f, "")
            Return f.Id
        End Function

        Friend Function Flag(v As String) As Boolean
            Return v IsNot Nothing AndAlso (v.Trim() = "1" OrElse v.Trim().Equals("Si", StringComparison.OrdinalIgnoreCase))
        End Function
    End Module
End Namespace
