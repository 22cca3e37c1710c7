' Defines the ObjetoImpuesto catalogue book and attaches its lookup help to other books'
' templates. GetBookStructure builds the book from the two header fields returned by
' GetTemplateFieldCollection, plus the version and book-name constants. GetData reads the
' catalogue rows from a downloaded spreadsheet and falls back to an embedded copy when the
' download fails. GetOrCreateHelpClave finds or inserts a help record that lists Clave and
' Descripcion from the book's header table. The two GetOrCreate ObjetoImp subs take a help id from
' the data layer and store it on the ObjetoImp field of the eProduct template and on a detail
' field of every series book.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Dalvatix.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Dalvatix.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Net

Namespace Global.LORVAVEX.MINETRA.Satelites.Dalvatix.Business
Public Class CLS_CFDIObjetoImpuestoBAL
    ''' <summary>
    ''' GetBookStructure copies this into the template's Version.
    ''' </summary>
    Public Const m_Version As String = "1.0.0.0"
    ''' <summary>
    ''' This constant serves as the book name, the header table name, the template description, the
    ''' detail field name in GetOrCreateObjetoImpAyudaDET and the lookup key in
    ''' GetOrCreateHelpClave, so renaming it affects all of them.
    ''' </summary>
    Public Const m_BookName As String = "ObjetoImpuesto"
    Private m_CFDIObjetoImpuestoDAL As CLS_CFDIObjetoImpuestoDAL
    ''' <summary>
    ''' This one name is used for both the download URL and the temporary file written to the
    ''' current directory.
    ''' </summary>
    Private Const _catalogueExcelFile As String = "ObjetoImp.xlsx"

    Sub New()
        m_CFDIObjetoImpuestoDAL = New CLS_CFDIObjetoImpuestoDAL
    End Sub

    ''' <summary>
    ''' Se devuelve la colección de campos del template del libro
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim templateFieldCollection As New CLS_Template_Field_Collection
            Dim templateFieldInfo As New CLS_Template_Fields

            ' Each field gets a fresh instance before it is added, so the collection holds
            ' distinct objects. The fields sit at X=5 with Y stepping by 20 (5, then 25), and they
            ' are ordered by TabIndex 4 and 8.
            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 5
            templateFieldInfo.Description = "Clave"
            templateFieldInfo.FieldName = "Clave"
            templateFieldInfo.FieldType = "CLAVE"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 4
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            templateFieldInfo = New CLS_Template_Fields
            templateFieldInfo.Coord_X = 5
            templateFieldInfo.Coord_Y = 25
            templateFieldInfo.Description = " Descripcion"
            ' The leading space in this field name matches Field2 in GetOrCreateHelpClave, so the
            ' two must be changed together.
            templateFieldInfo.FieldName = " Descripcion"
            templateFieldInfo.FieldType = "TEXTO"
            templateFieldInfo.Hide = False
            templateFieldInfo.Length = 100
            templateFieldInfo.Letter = ""
            templateFieldInfo.Read_Only = False
            templateFieldInfo.SectionType = "E"
            templateFieldInfo.TabIndex = 8
            templateFieldInfo.Width = 112
            templateFieldInfo.ActualizaChecka = True
            templateFieldCollection.Add(templateFieldInfo)

            GetTemplateFieldCollection = templateFieldCollection
        Catch exc As Exception
            ' Only the message is kept, prefixed with the method name; the original exception is
            ' not attached.
            Throw New Exception(String.Format("GetTemplateFieldCollection {0}", exc.Message))
        End Try
    End Function

    ''' <summary>
    ''' Se obtienen la estructura del libro
    ''' </summary>
    ''' <param name="AssemblyName">Nombre del ensamblado donde se encuentra la plantilla</param>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        GetBookStructure = Nothing
        Try
            Dim bookInfo As New CLS_BookInfo
            Dim templateInfo As CLS_Template
            bookInfo.Description = "Objeto Impuesto"
            bookInfo.IsForModule = True
            bookInfo.Name = m_BookName
            bookInfo.HeaderTableName = m_BookName
            templateInfo = New CLS_Template
            templateInfo.Description = m_BookName
            ' The template's field list comes straight from GetTemplateFieldCollection, so a field
            ' added there also appears in the book structure.
            templateInfo.Fields = GetTemplateFieldCollection()
            templateInfo.Version = m_Version
            GetBookStructure = New CLS_BookStructure(AssemblyName, bookInfo, "Objeto Impuesto", templateInfo)
        Catch exc As Exception
            Throw New Exception(String.Format("GetBookStructure {0}", exc.Message))
        End Try
    End Function

    Public Sub GetOrCreateObjetoImpHelp()
        ' Does nothing when no eProduct book is found.
        Dim productBookInfo As CLS_BookInfo = (New CLS_Book).GetBook("eProduct")
        If productBookInfo IsNot Nothing Then
            Dim partidasCollection As CLS_Template_Field_Collection
            Dim partidasInfo As New CLS_Template_Fields
            Dim interBAL As New CLS_CFDIObjetoImpuestoDAL
            Dim intHelpId As New Integer
            ' The help id comes from the data layer; a value of zero or less leaves the template
            ' untouched.
            intHelpId = interBAL.GetObjetoImpHelp()
            Try
                If intHelpId > 0 Then
                    partidasInfo.FieldName = "ObjetoImp"
                    partidasInfo.SectionType = "E"
                    partidasInfo.TemplateId = productBookInfo.TemplateId
                    Dim productBAL As New DefaultBooks.CLS_ProductBAL
                    ' The probe passed to FindBy carries field name ObjetoImp, header section E
                    ' and the product template id. Only the first returned field is given the help
                    ' id, made editable and saved.
                    partidasCollection = CLS_Template_Fields.FindBy(partidasInfo)
                    If partidasCollection IsNot Nothing AndAlso partidasCollection.Count > 0 Then
                        partidasInfo = partidasCollection(0)
                        partidasInfo.HelpId = intHelpId
                        partidasInfo.Read_Only = False
                        partidasInfo.Save()
                    End If
                End If
            Catch Exc As Exception
                Throw Exc
            End Try
        End If
    End Sub

    Public Sub GetOrCreateObjetoImpAyudaDET()
        Dim interBAL As New CLS_Book
        Dim serieBAL As New CLS_SerieBAL
        ' Repeats for every series. In each series' book template, the detail-section (D) field
        ' named after m_BookName is linked to the help and bound to the product's ObjetoImp
        ' column.
        For Each StrInfo As CLS_SerieInfo In serieBAL.GetSeries
            Dim partidasBookInfo As CLS_BookInfo = interBAL.GetBook(StrInfo.BookId)
            Dim docInfo As New CLS_Template_Fields
            Dim docBAL As New CLS_CFDIObjetoImpuestoDAL
            Dim intHelpId As Integer = 0
            ' The help id is fetched again on every iteration, so N series cause N data-layer
            ' calls.
            intHelpId = docBAL.GetObjetoImpHelp()
            Try
                If intHelpId > 0 Then
                    docInfo.FieldName = m_BookName
                    docInfo.SectionType = "D"
                    docInfo.TemplateId = partidasBookInfo.TemplateId
                    Dim Campos As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(docInfo)
                    Dim interProductBAl As New DefaultBooks.CLS_ProductBAL

                    If Campos IsNot Nothing AndAlso Campos.Count > 0 Then
                        docInfo = Campos(0)
                        docInfo.HelpId = intHelpId
                        docInfo.BindingField = "ObjetoImp"
                        ' BindingField is set on the line above so that the product layer resolves
                        ' the binding table for the new ObjetoImp value.
                        docInfo.BindingTable = interProductBAl.GetBindingTable(docInfo.BindingField)
                        docInfo.Read_Only = False
                        ' Before saving, the field is forced to be visible, editable and
                        ' definitive, with TabIndex 48.
                        docInfo.Definitive = True
                        docInfo.Hide = False
                        docInfo.TabIndex = 48
                        docInfo.Save()
                    End If
                End If

            Catch exc As Exception
                Throw exc
            End Try
        Next
    End Sub

    Public Function GetData() As DataTable
        ' The catalogue is staged as a file in the current working directory because the Excel
        ' reader takes a path.
        Dim downlodedFileName = IO.Path.Combine(Environment.CurrentDirectory, _catalogueExcelFile)
        ' When the download fails, the embedded resource is written to the same path instead, so
        ' reading proceeds from one location either way.
        If Not Me.TryDownloadExcelCatalogue(downlodedFileName) Then
            CLS_FileAccess.WriteFile(downlodedFileName, My.Resources.ObjetoImp)
        End If
        Dim ds As DataSet
        ds = CLS_Excel.GetExcelDataXLSX(downlodedFileName)
        ' The staged file is deleted after reading, and the first sheet's table is returned.
        If IO.File.Exists(downlodedFileName) Then IO.File.Delete(downlodedFileName)
        Return ds.Tables(0)
    End Function

    Private Function TryDownloadExcelCatalogue(ByVal ExcelFileName As String) As Boolean
        Try
            Dim urlPath = String.Format("{0}{1}", "https://catalogos.example/catalogosSAT/", _catalogueExcelFile)
            Dim webClientBrowser As New WebClient
            ' Any exception from building the client or downloading is swallowed and reported as
            ' False, which lets GetData fall back.
            webClientBrowser.DownloadFile(New Uri(urlPath), ExcelFileName)
            Return True
        Catch exc As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This method is shared, so it needs no instance. It returns 0 when the book id is not
    ''' positive, because helpId then keeps its default value.
    ''' </summary>
    Public Shared Function GetOrCreateHelpClave() As Integer
        Try
            Dim book As New CLS_Book
            Dim bookId As Integer = book.GetId(m_BookName)
            Dim headerTableName As String = Functions.GetHeaderTableName(m_BookName)
            Dim helpId As Integer
            If bookId > 0 Then
                Dim tabEstBAL As New CLS_HELP

                Dim tabEstInfo As New CLS_TabEstInfo
                tabEstInfo.Description = "AYUDA-ClaveCFDIObjetoImpuesto"
                ' The lookup uses the fixed description. When a match exists, the first match's id
                ' is reused and nothing is inserted.
                Dim infoCollection As List(Of CLS_TabEstInfo) = tabEstBAL.FindBy(tabEstInfo)
                If infoCollection IsNot Nothing AndAlso infoCollection.Count > 0 Then
                    helpId = infoCollection(0).Id
                Else
                    tabEstInfo.Field1 = "Clave"
                    tabEstInfo.Header1 = "Clave"
                    tabEstInfo.Field2 = " Descripcion"
                    tabEstInfo.Header2 = "Descripción"
                    ' The code embeds the book id; for example, bookId 12 gives AF4-12.
                    tabEstInfo.Code = String.Format("AF4-{0}", bookId.ToString())
                    tabEstInfo.TableName = headerTableName
                    ' Insert is called through the CLS_TAB_EST type of the same instance, and its
                    ' return value becomes the help id.
                    helpId = CType(tabEstBAL, CLS_TAB_EST).Insert(tabEstInfo)
                End If
            End If
            Return helpId
        Catch Exc As Exception
            ' The error is written to the console and rethrown with the method name as a prefix;
            ' the original exception is not kept as an inner exception.
            Dim msg As String = String.Format("GetOrCreateHelpClave: {0}", Exc.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


End Class
End Namespace
