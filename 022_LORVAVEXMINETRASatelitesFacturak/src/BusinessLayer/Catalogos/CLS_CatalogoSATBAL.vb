Imports System.IO
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace BusinessLayer
    ''' <summary>
    ''' What the SAT catalogue classes share: the catalogue's book (one text field per column, the
    ''' first one the key), its rows read from the SAT catalogue file (downloaded from the catalogue
    ''' folder, else the copy kept in the resources) and its help set on the template fields that
    ''' take a key of it. Written like CLS_CFDIPaisBAL.
    ''' </summary>
    Public MustInherit Class CLS_CatalogoSATBAL
        Public Const m_Version As String = "4.4.5.9"

        Protected MustOverride ReadOnly Property BookName As String
        Protected MustOverride ReadOnly Property Description As String
        ''' <summary>The book's columns, in the catalogue file's order.</summary>
        Protected MustOverride ReadOnly Property Columns As String()
        ''' <summary>The copy of the catalogue file kept in the resources.</summary>
        Protected MustOverride ReadOnly Property ResourceFile As Byte()

        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim result As New CLS_Template_Field_Collection
            For i As Integer = 0 To Columns.Length - 1
                result.Add(New CLS_Template_Fields With {
                    .Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = Columns(i), .FieldName = Columns(i),
                    .FieldType = If(i = 0, "CLAVE", "TEXTO"), .Hide = False, .Length = If(i = 0, 50, 100), .Letter = "",
                    .Read_Only = False, .SectionType = "E"c, .TabIndex = 5 + 5 * i, .Width = 112, .ActualizaChecka = True})
            Next
            Return result
        End Function

        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                Dim book As New CLS_BookInfo With {.Description = Description, .IsForModule = True, .Name = BookName, .HeaderTableName = BookName}
                Dim template As New CLS_Template With {.Description = BookName, .Fields = GetTemplateFieldCollection(), .Version = m_Version}
                Return New CLS_BookStructure(AssemblyName, book, Description, template)
            Catch ex As Exception
                Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>The catalogue's rows: the file from the SAT catalogue folder, else the resource copy.</summary>
        Public Function GetData() As DataTable
            Return ReadCatalogo(BookName & ".xlsx", ResourceFile)
        End Function

        Protected Shared Function ReadCatalogo(ExcelFileName As String, Fallback As Byte()) As DataTable
            Dim ExcelFilePath As String = Path.Combine(Environment.CurrentDirectory, ExcelFileName)
            Try
                Using wb As New WebClient
                    wb.DownloadFile(New Uri(MOD_General.gCatalogosSATWebFolder & ExcelFileName), ExcelFilePath)
                End Using
            Catch ex As Exception
                CLS_FileAccess.WriteFile(ExcelFilePath, Fallback)
            End Try
            Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(ExcelFilePath)
            If File.Exists(ExcelFilePath) Then File.Delete(ExcelFilePath)
            Return ds.Tables(0)
        End Function

        ''' <summary>Sets HelpId on the fields named FieldNames in the given section of the template of BookName.</summary>
        Protected Shared Sub SetHelp(HelpId As Integer, Book As CLS_BookInfo, Section As Char, ParamArray FieldNames As String())
            If HelpId <= 0 OrElse Book Is Nothing Then Return
            For Each name As String In FieldNames
                Dim found As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = name, .SectionType = Section, .TemplateId = Book.TemplateId})
                If found IsNot Nothing AndAlso found.Count > 0 Then
                    found(0).HelpId = HelpId
                    found(0).Save()
                End If
            Next
        End Sub

        Protected Shared Sub SetHelp(HelpId As Integer, BookName As String, Section As Char, ParamArray FieldNames As String())
            SetHelp(HelpId, New CLS_Book().GetBook(BookName), Section, FieldNames)
        End Sub

        ''' <summary>Sets the help on the fields of every series' pre-invoice book.</summary>
        Protected Shared Sub SetHelpInSeries(HelpId As Integer, Section As Char, ParamArray FieldNames As String())
            Dim bookBO As New CLS_Book
            For Each serie As CLS_SerieInfo In New CLS_SerieBAL().GetSeries()
                SetHelp(HelpId, bookBO.GetBook(serie.BookId), Section, FieldNames)
            Next
        End Sub
        ''' <summary>The help (key and description) on BookName, created once and found again by its description.</summary>
        Protected Shared Function GetOrCreateHelp(BookName As String, KeyField As String, DescField As String) As Integer
            Dim bookId As Integer = New CLS_Book().GetId(BookName)
            If bookId <= 0 Then Return 0
            Dim helps As New CLS_TAB_EST
            Dim help As New CLS_TabEstInfo With {.Description = "AYUDA-" & BookName}
            Dim found As List(Of CLS_TabEstInfo) = helps.FindBy(help)
            If found IsNot Nothing AndAlso found.Count > 0 Then Return found(0).Id
            help.Field1 = KeyField : help.Header1 = KeyField
            help.Field2 = DescField : help.Header2 = DescField
            help.Code = String.Format("AF4-{0}", bookId)
            help.TableName = Functions.GetHeaderTableName(BookName)
            Return helps.Insert(help)
        End Function

        ''' <summary>Key and description of the book's valid rows.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim table As String = New CLS_MAESTRA().GetHeaderTableName(BookName)
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select {0},{1} from {2} where NUM_DOC > 0;", Columns(0), Columns(1), table), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
    End Class
End Namespace
