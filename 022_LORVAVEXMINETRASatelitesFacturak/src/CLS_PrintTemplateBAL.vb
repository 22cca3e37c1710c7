' A business layer over CLS_PrintTemplateDAO; most methods pass straight through to a DAO that
' shares this object's ConnectionString. Its own logic chooses insert or update on Save, caches a
' template's published report file in the system temp directory, and describes the print-template
' book's four text fields for installation.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer

''' <summary>
''' The print templates (their Crystal layout published as the file attachment "PrintTemplate"/Id),
''' through CLS_PrintTemplateDAO.
''' </summary>
Public Class CLS_PrintTemplateBAL
    ''' <summary>
    ''' The ConnectionString property reads and writes this DAO's own, so the connection lives in
    ''' one place per instance.
    ''' </summary>
    Private ReadOnly m_DAO As New CLS_PrintTemplateDAO

    Public Property ConnectionString As String
        Get
            Return m_DAO.ConnectionString
        End Get
        Set(value As String)
            m_DAO.ConnectionString = value
        End Set
    End Property

    Public Function GetPrintTemplate(TemplateId As Integer) As CLS_PrintTemplateInfo
        Return m_DAO.GetPrintTemplate(TemplateId)
    End Function

    Public Function FindBy(TemplateInfo As CLS_PrintTemplateInfo) As List(Of CLS_PrintTemplateInfo)
        Return m_DAO.FindBy(TemplateInfo)
    End Function

    ''' <summary>Inserts the template, or updates it when it has an Id.</summary>
    Public Function Save(TemplateInfo As CLS_PrintTemplateInfo) As Integer
        ' An Id of 0 or below means a new template, so Insert runs; the result is whatever the
        ' chosen DAO call returns.
        If TemplateInfo.Id > 0 Then Return m_DAO.Update(TemplateInfo)
        Return m_DAO.Insert(TemplateInfo)
    End Function

    Public Function GetPrintTemplatesTable() As DataTable
        Return m_DAO.GetPrintTemplatesTable()
    End Function

    Public Function GetPrintTemplatesWithReportTable() As DataTable
        Return m_DAO.GetTiposComprobanteTableWhitReport()
    End Function

    Public Function SaveReportLayout(TemplateInfo As CLS_PrintTemplateInfo, StreamReport As String) As Integer
        Return m_DAO.InsertReportLayout(TemplateInfo, StreamReport)
    End Function

    Public Sub AlterTableFieldTemplate()
        m_DAO.AlterTableFieldTemplate()
    End Sub

    ''' <summary>
    ''' Writes the layout published for the template to the temp folder (again when its size
    ''' changed) and returns its file name; an empty string when none is published.
    ''' </summary>
    Public Function LookForRPTPublished(PrintTemplate As CLS_PrintTemplateInfo) As String
        Dim files As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach With {.ConnectionString = ConnectionString}
        ' The attachment is looked up under "PrintTemplate" keyed by the template Id; one without
        ' a file name counts as unpublished.
        Dim attach As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = files.GetFileAttach("PrintTemplate", PrintTemplate.Id, False)
        If attach Is Nothing OrElse attach.FileName = "" Then Return ""
        Dim folder As String = MOD_General.gSystemConfig.TempDirectory
        If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
        Dim path As String = IO.Path.Combine(folder, attach.FileName)
        ' The file is rewritten only when it is absent, or when the attachment's size is known
        ' (above 0) and differs from the cached copy. For example, a 40 KB cache against a 42 KB
        ' attachment is replaced, while equal sizes keep the cached file.
        If Not IO.File.Exists(path) OrElse (attach.FileSize > 0 AndAlso New IO.FileInfo(path).Length <> attach.FileSize) Then
            CLS_FileAccess.WriteFile(path, files.GetFileData(attach.Id))
        End If
        ' Only the name is returned, not the full path; the file sits in
        ' gSystemConfig.TempDirectory.
        Return attach.FileName
    End Function

    Public Function GetPrintTemplatesBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim name As String = CStr(CLS_PrintTemplateDAO.BookName)
        ' The fields CLS_PrintTemplateDAO writes; AlterTableFieldTemplate makes Report text.
        Dim fields As New CLS_Template_Field_Collection
        Dim names As String() = {"TemplateName", "ReportType", "ReportName", "Report"}
        ' Fields are spaced 20 units apart with tab stops every 5, so Report, the fourth field,
        ' gets Y 65 and TabIndex 20. Report gets length 4000, and the others get 100.
        For i As Integer = 0 To names.Length - 1
            fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = names(i), .FieldName = names(i),
                .FieldType = "TEXTO", .Hide = False, .Length = If(names(i) = "Report", 4000, 100), .Letter = "", .Read_Only = False, .SectionType = "E"c,
                .TabIndex = 5 + 5 * i, .Width = 112, .ActualizaChecka = True})
        Next
        ' The book, its header table and the template description all take the DAO's BookName.
        Dim book As New CLS_BookInfo With {.Description = "Plantillas de impresion", .IsForModule = True, .Name = name, .HeaderTableName = name}
        Dim template As New CLS_Template With {.Description = name, .Fields = fields, .Version = "1.0.0.0"}
        Return New CLS_BookStructure(AssemblyName, book, book.Description, template)
    End Function
End Class
