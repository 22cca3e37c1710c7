' Describes the "ObjetoImpuesto" catalogue book and links its lookup help into other books'
' templates. GetBookStructure combines the book info with the header fields from
' GetTemplateFieldCollection. GetOrCreateHelpClave finds or inserts the help record that lists the
' catalogue's Clave and " Descripcion" columns. The two GetOrCreate subs read a help id from the
' DAL and attach it to an existing field: the "ObjetoImp" header field of "eProduct", and the
' detail field of each series book. GetData loads the catalogue rows from a workbook, downloaded
' when possible and otherwise taken from the embedded resource.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace Business
Public Class CLS_CFDIObjetoImpuestoBAL
    Public Const m_Version As String = "1.0.0.0"
    Public Const m_BookName As String = "ObjetoImpuesto"
    Dim m_CFDIObjetoImpuestoDAL As CLS_CFDIObjetoImpuestoDAL
    ''' <summary>
    ''' Used both as the local temporary file name and as the last part of the download URL.
    ''' </summary>
    Const _catalogueExcelFile As String = "ObjetoImp.xlsx"

    Public Sub New()
        m_CFDIObjetoImpuestoDAL = New CLS_CFDIObjetoImpuestoDAL

    End Sub

    ''' <summary>
    ''' Builds the two header ("E") fields, Clave at Y 5 and " Descripcion" at Y 25. The leading
    ''' space in " Descripcion" matches Field2 in GetOrCreateHelpClave, so the two names must change
    ''' together. Failures are rethrown with only the prefixed message.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim result As CLS_Template_Field_Collection
        Dim child As CLS_Template_Fields
        Try
            result = New CLS_Template_Field_Collection
            child = New CLS_Template_Fields
            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 5
            child.Description = "Clave"
            child.FieldName = "Clave"
            child.FieldType = "CLAVE"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 4
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)
            child = New CLS_Template_Fields
            child.Coord_X = 5
            child.Coord_Y = 25
            child.Description = " Descripcion"
            child.FieldName = " Descripcion"
            child.FieldType = "TEXTO"
            child.Hide = False
            child.Length = 100
            child.Letter = ""
            child.Read_Only = False
            child.SectionType = "E"c
            child.TabIndex = 8
            child.Width = 112
            child.ActualizaChecka = True
            result.Add(child)


        Catch ex As Exception
            Throw New Exception(String.Format("GetTemplateFieldCollection {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds a book whose name and header table are both m_BookName, with a template stamped with
    ''' m_Version. A failure from GetTemplateFieldCollection arrives already prefixed and gets a
    ''' second prefix.
    ''' </summary>
    Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim result As CLS_BookStructure = Nothing
        Try

            Dim book As New CLS_BookInfo
            With book

                .Description = "Objeto Impuesto"
                .IsForModule = True
                .Name = m_BookName
                .HeaderTableName = m_BookName
            End With


            Dim template As New CLS_Template
            With template
                .Description = m_BookName
                .Fields = GetTemplateFieldCollection()
                .Version = m_Version
            End With


            result = New CLS_BookStructure(AssemblyName, book, "Objeto Impuesto", template)
        Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure {0}", ex.Message))
        End Try

        Return result
    End Function


    Sub GetOrCreateObjetoImpHelp()
        Dim bookBO As New CLS_Book
        Dim book As CLS_BookInfo
        book = bookBO.GetBook("eProduct")
        If book Is Nothing Then
            Return
        End If
        Dim field As New CLS_Template_Fields
        Dim DAL As New CLS_CFDIObjetoImpuestoDAL
        Dim helpId As Integer = 0
        ' A help id of zero or less means there is no help record, and no field is touched.
        helpId = DAL.GetObjetoImpHelp()
        Try
            If helpId <= 0 Then
                Return
            Else
                field.FieldName = "ObjetoImp"
                field.SectionType = "E"c
                field.TemplateId = book.TemplateId
                Dim bl As New DefaultBooks.CLS_ProductBAL
                ' The search key is the field name, section "E" and the product template id. Only
                ' the first match is made editable, given the help id and saved.
                Dim fieldBO As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(field)
                If fieldBO IsNot Nothing AndAlso fieldBO.Count > 0 Then
                    field = fieldBO(0)
                    field.HelpId = helpId
                    field.Read_Only = False
                    field.Save()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Does the same linking for the detail ("D") section of every series book, where the field is
    ''' named after m_BookName rather than "ObjetoImp".
    ''' </summary>
    Sub GetOrCreateObjetoImpAyudaDET()
        Dim bookBO As New CLS_Book
        Dim bookInfoList As New CLS_SerieBAL
        For Each bookInfo As CLS_SerieInfo In bookInfoList.GetSeries()

            Dim book As CLS_BookInfo
            book = bookBO.GetBook(bookInfo.BookId)

            Dim field As New CLS_Template_Fields
            Dim DAL As New CLS_CFDIObjetoImpuestoDAL

            Dim helpId As Integer = 0
            helpId = DAL.GetObjetoImpHelp()

            Try
                If helpId <= 0 Then
                    Continue For
                Else
                    field.FieldName = m_BookName
                    field.SectionType = "D"c
                    field.TemplateId = book.TemplateId
                    Dim fieldBO As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(field)
                    Dim bl As New DefaultBooks.CLS_ProductBAL
                    If fieldBO IsNot Nothing AndAlso fieldBO.Count > 0 Then
                        field = fieldBO(0)
                        field.HelpId = helpId
                        ' Binds the field to the product's "ObjetoImp" column, with the owning
                        ' table supplied by the product BAL. It also makes the field visible,
                        ' editable and definitive at tab index 48.
                        field.BindingField = "ObjetoImp"
                        field.BindingTable = bl.GetBindingTable(field.BindingField)
                        field.Read_Only = False
                        field.Definitive = True
                        field.Hide = False
                        field.TabIndex = 48
                        field.Save()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        Next

    End Sub

    Public Function GetData() As DataTable

        Dim ExcelFileName = Path.Combine(Environment.CurrentDirectory, _catalogueExcelFile)
        Dim R As Boolean = TryDownloadExcelCatalogue(ExcelFileName)
        If Not R Then
            ' When the download fails, the embedded resource is written to the same path, so the
            ' read below always has a file. The file is deleted after reading.
            CLS_FileAccess.WriteFile(ExcelFileName, My.Resources.ObjetoImp)
        End If
        Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(ExcelFileName)
        If File.Exists(ExcelFileName) Then
            File.Delete(ExcelFileName)
        End If
        Return ds.Tables(0)

    End Function

    Private Function TryDownloadExcelCatalogue(ByVal ExcelFileName As String) As Boolean
        Try
            ' Folder and file name are joined with no separator, so gCatalogosSATWebFolder must
            ' end with one.
            Dim webpage As String = String.Format("{0}{1}", MOD_General.gCatalogosSATWebFolder, _catalogueExcelFile)
            Dim wb As New WebClient

            wb.DownloadFile(New Uri(webpage), ExcelFileName)

            Return True
        Catch ex As Exception

            ' Every exception becomes False, so GetData falls back to the resource.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of this catalogue's help record, creating it on first use. Returns 0 when the
    ''' "ObjetoImpuesto" book is not registered.
    ''' </summary>
    Public Shared Function GetOrCreateHelpClave() As Integer


        Try
            Dim bookBO As New CLS_Book
            Dim bookId As Integer = bookBO.GetId(m_BookName)
            Dim tableName As String = Functions.GetHeaderTableName(m_BookName)
            If bookId > 0 Then
                Dim TAB_ESTDAL As New CLS_HELP
                Dim TAB_ESTBO As New CLS_TabEstInfo
                ' The description is the lookup key, and the same object is inserted below. The
                ' created record therefore carries it, so later calls find it instead of inserting
                ' a duplicate.
                TAB_ESTBO.Description = "AYUDA-ClaveCFDIObjetoImpuesto"
                Dim retList As List(Of CLS_TabEstInfo) = TAB_ESTDAL.FindBy(TAB_ESTBO)
                If retList IsNot Nothing AndAlso retList.Count > 0 Then
                    Return retList(0).Id
                Else
                    TAB_ESTBO.Field1 = "Clave"
                    TAB_ESTBO.Header1 = "Clave"

                    TAB_ESTBO.Field2 = " Descripcion"
                    TAB_ESTBO.Header2 = "Descripción"
                    ' Code is "AF4-" followed by the book id; for example, book 12 gives "AF4-12".
                    TAB_ESTBO.Code = String.Format("AF4-{0}", bookId.ToString)
                    TAB_ESTBO.TableName = tableName
                    ' Insert's return value is handed back as the help id.
                    Return DirectCast(TAB_ESTDAL, CLS_TAB_EST).Insert(TAB_ESTBO)

                End If
            End If
        Catch ex As Exception
            Dim exStr As String = String.Format("GetOrCreateHelpClave: {0}", ex.Message)
            Console.WriteLine(exStr)
            Throw New Exception(exStr)
        End Try

        Return 0
    End Function
End Class
End Namespace
