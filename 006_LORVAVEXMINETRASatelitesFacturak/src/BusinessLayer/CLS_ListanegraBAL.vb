' Rebuilds a list table from five downloaded spreadsheets, and exposes the read, lookup and
' template-definition calls that go with it. Save looks up the header table for BookName and the
' book id. It fills a DataTable from that table only to obtain its columns, then adds one row per
' spreadsheet data row and tags each source with a Tipo from "1" to "5" in download order. When
' all five files are parsed, it has a second DAO truncate the table, bulk insert the rows and run
' its update step, in that order. GetListanegra and RFCExists pass straight through to
' m_ListanegraDAL, which also holds the connection string. GetFieldCollectionStructure builds the
' three template fields that GetBookStructure packs, with the book info and TemplateVersion, into
' a book structure.
Imports ADODB
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net
Imports System.Reflection
Imports ClosedXML.Excel
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
    Public Class CLS_ListanegraBAL
        ''' <summary>
        ''' Key for the header-table lookup and the book id in Save, and the name given to both the
        ''' book and its template in GetBookStructure.
        ''' </summary>
        Public Const BookName As String = "Listanegra"

#Region "Attributes"

        ''' <summary>
        ''' Created in the constructor and used by the pass-through reads; Save does its writes
        ''' through its own DAO, which gets a copy of the same connection string.
        ''' </summary>
        Private m_ListanegraDAL As DataLayer.CLS_ListanegraDAO
        ''' <summary>
        ''' Defaults to the process's current directory at construction until a caller sets
        ''' TempPath.
        ''' </summary>
        Private m_TempPath As String

#End Region

#Region "Properties"

        ''' <summary>
        ''' Stored only on m_ListanegraDAL. Save passes this value to the header-table lookup,
        ''' its own DAO and its adapter.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ListanegraDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_ListanegraDAL.ConnectionString = value
            End Set
        End Property
        Public Property TempPath() As String
            Get
                Return m_TempPath
            End Get
            Set(ByVal value As String)
                m_TempPath = value
            End Set
        End Property

        ''' <summary>
        ''' Stamped onto the template in GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "4.4.6.0"

#End Region

#Region "Methods"

        ''' <summary>
        ''' The connection string lives on the DAO created here, so ConnectionString must be set
        ''' after construction and before Save or any read.
        ''' </summary>
        Public Sub New()
            m_TempPath = Environment.CurrentDirectory
            m_ListanegraDAL = New DataLayer.CLS_ListanegraDAO()
        End Sub

        ''' <summary>
        ''' Replaces the whole list on every call and returns 1 on success. The table is truncated
        ''' only after all downloads are parsed, so a failed download or parse leaves the existing
        ''' rows in place, and the error is rethrown with the method name prefixed.
        ''' </summary>
        Public Function Save() As Integer
            Try

                Dim clsMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The table is resolved at run time from the book name, so the select below
                ' targets whatever table is registered for this book.
                Dim TableName As String = clsMaestra.GetHeaderTableName(BookName)

                ' The select is used to build the adapter's commands and the row schema; any rows
                ' it loads are cleared before use.
                Dim vSQLSelect As String = String.Format("select * from {0} where num_doc >= 0", TableName)
                ' Book id written into CVE_BLOQ on every new row.
                Dim CVE_BLOQ As String = New CLS_Book().GetBook(BookName).Id
                ' Today's date, taken as the short date string. Every row from
                ' this run gets the same FHA_ALTA.
                Dim FHA_ALTA As String = Date.Today
                ' Performs the truncate, bulk insert and update at the end of the method.
                Dim DAL As New DataLayer.CLS_ListanegraDAO With {.ConnectionString = ConnectionString}
                Dim MyAdapter As New SqlDataAdapter(vSQLSelect, ConnectionString)
                ' The builder derives insert, delete and update commands from the select; bracket
                ' quoting lets column names with spaces or reserved words pass through.
                Using MyBuilder As SqlCommandBuilder = New SqlCommandBuilder(MyAdapter)
                    MyBuilder.QuotePrefix = "["
                    MyBuilder.QuoteSuffix = "]"
                    ' GetXCommand(True) names parameters after source columns, and Clone gives the
                    ' adapter copies that do not depend on the builder, which is disposed when the
                    ' Using ends.
                    MyAdapter.InsertCommand = MyBuilder.GetInsertCommand(True).Clone
                    MyAdapter.DeleteCommand = MyBuilder.GetDeleteCommand(True).Clone
                    MyAdapter.UpdateCommand = MyBuilder.GetUpdateCommand(True).Clone
                    Dim dtSearch As New DataTable("Search")
                    ' Fill gives dtSearch the destination table's columns; Clear then drops the
                    ' loaded rows and keeps the columns, so NewRow matches the table and only
                    ' downloaded rows reach BulkIns.
                    MyAdapter.Fill(dtSearch)
                    dtSearch.Clear()
                    Dim Url1 As String = "https://siat.sat.gob.mx/PTSC/consultapdc/articulo69/inc_fm_todos/fis_mor/efed/TODAS/globalIncumplidos.xlsx"
                    Dim Url2 As String = "https://siat.sat.gob.mx/PTSC/consultapdc/articulo69/gral_no_localizados/fis_mor/efed/TODAS/globalNoLocalizados.xlsx"
                    Dim Url3 As String = "https://siat.sat.gob.mx/PTSC/consultapdc/articulo69b/presuntos/fis_mor/TODAS/globalPresuntos.xlsx"
                    Dim Url4 As String = "https://siat.sat.gob.mx/PTSC/consultapdc/articulo69b/definitivos/fis_mor/TODAS/globalDefinitivos.xlsx"
                    Dim Url5 As String = "https://siat.sat.gob.mx/PTSC/consultapdc/articulo69b/desvirtuaron/fis_mor/TODAS/globalDesvirtuaron.xlsx"
                    ' Shared by all five blocks and overwritten on every accepted row.
                    Dim rfc As String = ""
                    Dim Nombre As String = ""
                    ' Downloads the whole file into memory, opens the first worksheet and makes a
                    ' table spanning the first to the last used cell. A sheet with no used cells
                    ' fails here and aborts Save before any truncation.
                    Using client As New WebClient(), stream As New MemoryStream(client.DownloadData(Url1)), workbook As New XLWorkbook(stream)
                        Dim sh = workbook.Worksheet(1)
                        Dim rango = sh.Range(sh.FirstCellUsed().Address, sh.LastCellUsed().Address)
                        Dim table = rango.CreateTable()
                        For Each row As IXLRangeRow In table.Rows()
                            ' A row is kept only if column 1 is non-empty and not the literal
                            ' "RFC". For example, a header row reading "RFC" is skipped, and a row
                            ' with a blank first cell is skipped even when column 2 holds a name.
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                ' Only columns 1 and 2 are read, as RFC and Nombre; any other
                                ' columns in the sheet are ignored.
                                rfc = row.Cell(1).Value
                                Nombre = row.Cell(2).Value
                                Dim dr As DataRow = dtSearch.NewRow()
                                dr("CVE_BLOQ") = CVE_BLOQ
                                ' Every row gets NUM_DOC 0, which the num_doc >= 0 filter of the
                                ' select also accepts.
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = FHA_ALTA
                                ' Fixed user value on every inserted row, regardless of who runs
                                ' Save.
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfc
                                dr("Nombre") = Nombre
                                ' "1" marks rows from the first download; the following blocks use
                                ' "2" to "5" in the same way.
                                dr("Tipo") = "1"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using
                    ' Same parsing as the first block, but rows are tagged Tipo "2".
                    Using client As New WebClient(), stream As New MemoryStream(client.DownloadData(Url2)), workbook As New XLWorkbook(stream)
                        Dim sh = workbook.Worksheet(1)
                        Dim rango = sh.Range(sh.FirstCellUsed().Address, sh.LastCellUsed().Address)
                        Dim table = rango.CreateTable()
                        For Each row As IXLRangeRow In table.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfc = row.Cell(1).Value
                                Nombre = row.Cell(2).Value
                                Dim dr As DataRow = dtSearch.NewRow()
                                dr("CVE_BLOQ") = CVE_BLOQ
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = FHA_ALTA
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfc
                                dr("Nombre") = Nombre
                                dr("Tipo") = "2"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using
                    ' Same parsing; rows from this file are tagged Tipo "3".
                    Using client As New WebClient(), stream As New MemoryStream(client.DownloadData(Url3)), workbook As New XLWorkbook(stream)
                        Dim sh = workbook.Worksheet(1)
                        Dim rango = sh.Range(sh.FirstCellUsed().Address, sh.LastCellUsed().Address)
                        Dim table = rango.CreateTable()
                        For Each row As IXLRangeRow In table.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfc = row.Cell(1).Value
                                Nombre = row.Cell(2).Value
                                Dim dr As DataRow = dtSearch.NewRow()
                                dr("CVE_BLOQ") = CVE_BLOQ
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = FHA_ALTA
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfc
                                dr("Nombre") = Nombre
                                dr("Tipo") = "3"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using
                    ' Same parsing; rows from this file are tagged Tipo "4".
                    Using client As New WebClient(), stream As New MemoryStream(client.DownloadData(Url4)), workbook As New XLWorkbook(stream)
                        Dim sh = workbook.Worksheet(1)
                        Dim rango = sh.Range(sh.FirstCellUsed().Address, sh.LastCellUsed().Address)
                        Dim table = rango.CreateTable()
                        For Each row As IXLRangeRow In table.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfc = row.Cell(1).Value
                                Nombre = row.Cell(2).Value
                                Dim dr As DataRow = dtSearch.NewRow()
                                dr("CVE_BLOQ") = CVE_BLOQ
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = FHA_ALTA
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfc
                                dr("Nombre") = Nombre
                                dr("Tipo") = "4"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using
                    ' Last download, tagged Tipo "5". An RFC listed in several files is added once
                    ' per file, with different Tipo values.
                    Using client As New WebClient(), stream As New MemoryStream(client.DownloadData(Url5)), workbook As New XLWorkbook(stream)
                        Dim sh = workbook.Worksheet(1)
                        Dim rango = sh.Range(sh.FirstCellUsed().Address, sh.LastCellUsed().Address)
                        Dim table = rango.CreateTable()
                        For Each row As IXLRangeRow In table.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfc = row.Cell(1).Value
                                Nombre = row.Cell(2).Value
                                Dim dr As DataRow = dtSearch.NewRow()
                                dr("CVE_BLOQ") = CVE_BLOQ
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = FHA_ALTA
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfc
                                dr("Nombre") = Nombre
                                dr("Tipo") = "5"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using
                    ' Truncation happens only here, so an exception from BulkIns or UpdateBulk
                    ' reaches the Catch after the old rows are already gone.
                    DAL.TruncateLista()
                    DAL.BulkIns(dtSearch)
                    DAL.UpdateBulk()
                End Using
                ' Set only when every step completes; every failure path throws instead of
                ' returning.
                Save = 1
            Catch ex As Exception
                ' Only the original message is kept in the new exception, which is written to the
                ' console first.
                Dim errMsg As String = $"CLS_ListanegraBAL.Save: {ex.Message}"
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Function

        ''' <summary>
        ''' Uses m_ListanegraDAL, so it reads through whatever ConnectionString was last set.
        ''' </summary>
        Public Function GetListanegra(TipoLista As Integer) As List(Of EntityObjects.CLS_ListanegraInfo)
            Return m_ListanegraDAL.GetListanegra(TipoLista)
        End Function

        ''' <summary>
        ''' Returns the DAO's ExistsRFC result unchanged.
        ''' </summary>
        Public Function RFCExists(RFC As String) As Integer
            Return m_ListanegraDAL.ExistsRFC(RFC)
        End Function

#End Region

#Region "Structure"

        ''' <summary>
        ''' Shared and stateless; each call builds a new collection. The fields stack vertically
        ''' with Coord_Y 20, 40, 60 and tab in the same order with TabIndex 5, 10, 15.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim Fields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim Field As CLS_Template_Fields
                'Fields Administration
                '###########################################################################
                'RFC
                Field = New CLS_Template_Fields
                Field.Coord_X = 0
                Field.Coord_Y = 20
                Field.Description = "RFC"
                Field.Documentation = "RFC"
                Field.FieldName = "RFC"
                Field.FieldType = "TEXTO"
                Field.isMandatory = True
                ' Matches the 20-character width used for Tipo; Nombre allows 1000.
                Field.Length = 20
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = eSectionsType.Details
                Field.TabIndex = 5
                Field.Width = 150
                ' BaseField is numbered 1 for RFC and 2 for Nombre; the Tipo field below is given
                ' no BaseField.
                Field.BaseField = 1
                Fields.Add(Field)

                'Nombre comercial
                Field = New CLS_Template_Fields
                Field.Coord_X = 0
                Field.Coord_Y = 40
                Field.Description = "Nombre"
                Field.Documentation = "Nombre Comercial"
                Field.FieldName = "Nombre"
                Field.FieldType = "TEXTO"
                Field.isMandatory = True
                Field.Length = 1000
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = eSectionsType.Details
                Field.TabIndex = 10
                Field.Width = 500
                Field.BaseField = 2
                Fields.Add(Field)

                'Tipo de lista
                Field = New CLS_Template_Fields
                Field.Coord_X = 0
                Field.Coord_Y = 60
                Field.Description = "Tipo"
                Field.Documentation = "Tipo de lista"
                Field.FieldName = "Tipo"
                Field.FieldType = "TEXTO"
                Field.isMandatory = True
                Field.Length = 20
                Field.Letter = ""
                Field.Read_Only = False
                Field.SectionType = eSectionsType.Details
                Field.TabIndex = 15
                Field.Width = 112
                ' Tipo is stored as text, which matches the "1" to "5" strings written by Save.
                Fields.Add(Field)
                Return Fields
            Catch ex As Exception
                Dim errMsg As String = $"CLS_ListanegraBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Function

        ''' <summary>
        ''' Builds a new book that starts at folio 1, with the template from
        ''' GetFieldCollectionStructure and the caller's assembly name.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim BookDescription As String = "Book para almacenar listas negras."
                Dim Template As CoreFoundation.eBook.BusinessLayer.CLS_Template

                Dim Book As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                Book = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                Book.ActualFolio = 1
                Book.InitialFolio = 1
                ' Taken from the global session user when this method runs.
                Book.LastUser = PROCNASA.GLOBAL.gUsuario.Login
                Book.Name = BookName
                Book.Description = "ListaNegra"
                Book.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo

                Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template()
                Template.Description = BookName
                ' Reuses the shared builder so the template's fields are the same ones
                ' GetFieldCollectionStructure returns.
                Template.Fields = GetFieldCollectionStructure()
                Template.Version = TemplateVersion

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Book, BookDescription, Template)
            Catch ex As Exception
                Dim errMsg As String = $"CLS_ListanegraBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Function

#End Region

    End Class
End Namespace
