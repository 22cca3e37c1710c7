' Refreshes a stored blacklist of taxpayer identifiers from five spreadsheets downloaded over
' HTTP, and describes the book and template that hold that list. Save reads the schema of the
' book's header table, fills an empty in-memory table with one row per spreadsheet entry tagged
' with a source type from 1 to 5, then has the data-access object truncate, bulk insert and
' post-process the stored list. GetBookStructure and GetFieldCollectionStructure build the book
' definition and its three-field template. GetListanegra and RFCExists pass queries straight to
' the same data-access object that ConnectionString configures. ConnectionString must be set
' before Save or any lookup, since Save builds its own connections from it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.Data.SqlClient
Imports System.IO
Imports ClosedXML.Excel 'DESCARGA
Imports System.Net 'DESCARGA

Namespace BusinessLayer
    ''' <summary>
    ''' Each instance owns one data-access object, and ConnectionString reads and writes that
    ''' object's setting rather than a field of its own, so a value set here also reaches
    ''' GetListanegra and RFCExists.
    ''' </summary>
    Public Class CLS_ListanegraBAL
        ''' <summary>
        ''' BookName is the key Save uses to look up both the header table name and the book id, and
        ''' GetBookStructure uses it as the book and template name.
        ''' </summary>
        Public Const BookName As String = "Listanegra"
        Private m_ListanegraDAL As CLS_ListanegraDAO
        Private m_TempPath As String

        ''' <summary>
        ''' Stamped on the template built by GetBookStructure as its Version.
        ''' </summary>
        Public Const TemplateVersion As String = "4.4.6.0"
        Public Property ConnectionString() As String
            Get
                Return Me.m_ListanegraDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.m_ListanegraDAL.ConnectionString = value
            End Set
        End Property
        Public Property TempPath As String
            Get
                Return m_TempPath
            End Get
            Set(ByVal value As String)
                m_TempPath = value
            End Set
        End Property
        ''' <summary>
        ''' TempPath takes the process working directory at construction time, and later changes to
        ''' that directory do not move it.
        ''' </summary>
        Public Sub New()
            m_TempPath = System.Environment.CurrentDirectory
            m_ListanegraDAL = New CLS_ListanegraDAO()
        End Sub

        ''' <summary>
        ''' Returns 1 on success. Any failure, including a network or parse error in one of the five
        ''' downloads, surfaces as a new Exception whose message starts with the method name.
        ''' </summary>
        Public Function Save() As Integer
            Try

                Dim objBook As CLS_MAESTRA = New CLS_MAESTRA With {.ConnectionString = ConnectionString} 'LISTANEGRA
                ' The physical table name comes from the book catalog by BookName, so the query
                ' below targets whatever table that book maps to.
                Dim strTableName As String = objBook.GetHeaderTableName(BookName) 'LISTANEGRA

                Dim strQuery = $"select * from {strTableName} where num_doc >= 0"
                ' The book's Id is held as a String here, and every new row copies it into
                ' CVE_BLOQ.
                Dim intIdBook As String = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName).Id
                ' Today's date, turned into a String in the current culture.
                Dim fechaAlta As String = Date.Today
                Dim objLista As New CLS_ListanegraDAO() With {.ConnectionString = ConnectionString} 'LISTANEGRA

                ' The adapter uses the ConnectionString property, as the book lookup above does.
                Dim cmdDA = New SqlDataAdapter(strQuery, ConnectionString) 'LISTANEGRA

                ' The builder derives insert, delete and update commands from the select's schema,
                ' using bracket quoting so names with spaces or reserved words still parse. The
                ' cloned commands stay attached to the adapter after the builder is disposed.
                Using cmdB = New SqlCommandBuilder(cmdDA)
                    cmdB.QuotePrefix = "["
                    cmdB.QuoteSuffix = "]"
                    cmdDA.InsertCommand = cmdB.GetInsertCommand(True).Clone 'LISTANEGRA
                    cmdDA.DeleteCommand = cmdB.GetDeleteCommand(True).Clone
                    cmdDA.UpdateCommand = cmdB.GetUpdateCommand(True).Clone

                    Dim dtSearch = New DataTable("Search") 'LISTANEGRA
                    ' Fill followed by Clear leaves dtSearch with the table's columns but no rows,
                    ' so the column names written below must match the database columns.
                    cmdDA.Fill(dtSearch)
                    dtSearch.Clear()

                    ''descarga
                    Dim url69Incumplidos As String = My.Settings.SiatSatUrl & "PTSC/consultapdc/articulo69/inc_fm_todos/fis_mor/efed/TODAS/globalIncumplidos.xlsx"
                    Dim url69Localizados As String = My.Settings.SiatSatUrl & "PTSC/consultapdc/articulo69/gral_no_localizados/fis_mor/efed/TODAS/globalNoLocalizados.xlsx"
                    Dim url69bPresuntos As String = My.Settings.SiatSatUrl & "PTSC/consultapdc/articulo69b/presuntos/fis_mor/TODAS/globalPresuntos.xlsx"
                    Dim url69bDefinitivos As String = My.Settings.SiatSatUrl & "PTSC/consultapdc/articulo69b/definitivos/fis_mor/TODAS/globalDefinitivos.xlsx"
                    Dim url69bDesvirtuados As String = My.Settings.SiatSatUrl & "PTSC/consultapdc/articulo69b/desvirtuaron/fis_mor/TODAS/globalDesvirtuaron.xlsx"
                    ' These two variables are shared by all five loops and are overwritten on
                    ' every kept row.
                    Dim rfcDescarga As String = ""
                    Dim nombreDescarga As String = ""

                    '69 Descarga Contribuyentes que Incumplen
                    Using wc As New WebClient(), ms As New MemoryStream(wc.DownloadData(url69Incumplidos)), workbookDescarga As New XLWorkbook(ms)
                        ' Only the first worksheet is read. The table spans from the first to the
                        ' last used cell, so blank margins above or to the left of the data are
                        ' ignored.
                        Dim worksheetDescarga = workbookDescarga.Worksheet(1)
                        Dim DescargaTable As IXLTable = worksheetDescarga.Range(worksheetDescarga.FirstCellUsed.Address, worksheetDescarga.LastCellUsed.Address).CreateTable

                        For Each row As IXLRangeRow In DescargaTable.Rows()
                            ' A row is kept only when column 1 is non-empty and is not the literal
                            ' header text RFC. Column 2 is taken as the name, and rows from this
                            ' workbook get Tipo 1.
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfcDescarga = CType(row.Cell(1).Value, String) 'conversion a tipo String asignando el valor de la columna 1 (RFC) rfc
                                nombreDescarga = CType(row.Cell(2).Value, String) 'conversion a tipo String asignando el valor de la columna 2 (NOMBRE)
                                Dim dr As DataRow = dtSearch.NewRow
                                dr("CVE_BLOQ") = intIdBook
                                ' Every downloaded row gets NUM_DOC 0, today's date and the fixed
                                ' user LORVAVEX, whatever its source.
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = fechaAlta
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfcDescarga
                                dr("Nombre") = nombreDescarga
                                dr("Tipo") = "1"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next

                    End Using

                    '69 Descarga No localizados

                    Using wc As New WebClient(), ms As New MemoryStream(wc.DownloadData(url69Localizados)), workbookDescarga As New XLWorkbook(ms)
                        ' Same reading as the first workbook, but rows from the not-located list
                        ' are tagged Tipo 2.
                        Dim worksheetDescarga = workbookDescarga.Worksheet(1)
                        Dim DescargaTable As IXLTable = worksheetDescarga.Range(worksheetDescarga.FirstCellUsed.Address, worksheetDescarga.LastCellUsed.Address).CreateTable

                        For Each row As IXLRangeRow In DescargaTable.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfcDescarga = CType(row.Cell(1).Value, String) 'conversion a tipo String asignando el valor de la columna 1 (RFC) rfc
                                nombreDescarga = CType(row.Cell(2).Value, String) 'conversion a tipo String asignando el valor de la columna 2 (NOMBRE)
                                Dim dr As DataRow = dtSearch.NewRow
                                dr("CVE_BLOQ") = intIdBook
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = fechaAlta
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfcDescarga
                                dr("Nombre") = nombreDescarga
                                dr("Tipo") = "2"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using

                    '69B Descarga Contribuyentes Presuntos
                    Using wc As New WebClient(), ms As New MemoryStream(wc.DownloadData(url69bPresuntos)), workbookDescarga As New XLWorkbook(ms)
                        ' Same reading again. For example, a row in this workbook with XYZ in
                        ' column 1 and ABC in column 2 is added as RFC XYZ, Nombre ABC, Tipo 3.
                        Dim worksheetDescarga = workbookDescarga.Worksheet(1)
                        Dim DescargaTable As IXLTable = worksheetDescarga.Range(worksheetDescarga.FirstCellUsed.Address, worksheetDescarga.LastCellUsed.Address).CreateTable

                        For Each row As IXLRangeRow In DescargaTable.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfcDescarga = CType(row.Cell(1).Value, String) 'conversion a tipo String asignando el valor de la columna 1 (RFC) rfc
                                nombreDescarga = CType(row.Cell(2).Value, String) 'conversion a tipo String asignando el valor de la columna 2 (NOMBRE)
                                Dim dr As DataRow = dtSearch.NewRow
                                dr("CVE_BLOQ") = intIdBook
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = fechaAlta
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfcDescarga
                                dr("Nombre") = nombreDescarga
                                dr("Tipo") = "3"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using

                    '69B Descarga Contribuyentes Definitivos

                    Using wc As New WebClient(), ms As New MemoryStream(wc.DownloadData(url69bDefinitivos)), workbookDescarga As New XLWorkbook(ms)
                        ' Rows from the definitive-list workbook are tagged Tipo 4, with the same
                        ' filtering of blank and header rows.
                        Dim worksheetDescarga = workbookDescarga.Worksheet(1)
                        Dim DescargaTable As IXLTable = worksheetDescarga.Range(worksheetDescarga.FirstCellUsed.Address, worksheetDescarga.LastCellUsed.Address).CreateTable

                        For Each row As IXLRangeRow In DescargaTable.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfcDescarga = CType(row.Cell(1).Value, String) 'conversion a tipo String asignando el valor de la columna 1 (RFC) rfc
                                nombreDescarga = CType(row.Cell(2).Value, String) 'conversion a tipo String asignando el valor de la columna 2 (NOMBRE)
                                Dim dr As DataRow = dtSearch.NewRow
                                dr("CVE_BLOQ") = intIdBook
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = fechaAlta
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfcDescarga
                                dr("Nombre") = nombreDescarga
                                dr("Tipo") = "4"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using


                    '69B Descarga Contribuyentes Desvirtuados

                    Using wc As New WebClient(), ms As New MemoryStream(wc.DownloadData(url69bDesvirtuados)), workbookDescarga As New XLWorkbook(ms)
                        ' Rows from this last workbook are tagged Tipo 5. An identifier that
                        ' appears in several workbooks becomes several rows, one per Tipo, because
                        ' nothing here removes duplicates.
                        Dim worksheetDescarga = workbookDescarga.Worksheet(1)
                        Dim DescargaTable As IXLTable = worksheetDescarga.Range(worksheetDescarga.FirstCellUsed.Address, worksheetDescarga.LastCellUsed.Address).CreateTable

                        For Each row As IXLRangeRow In DescargaTable.Rows()
                            If row.Cell(1).Value <> "" AndAlso row.Cell(1).Value <> "RFC" Then
                                rfcDescarga = CType(row.Cell(1).Value, String) 'conversion a tipo String asignando el valor de la columna 1 (RFC) rfc
                                nombreDescarga = CType(row.Cell(2).Value, String) 'conversion a tipo String asignando el valor de la columna 2 (NOMBRE)
                                Dim dr As DataRow = dtSearch.NewRow
                                dr("CVE_BLOQ") = intIdBook
                                dr("NUM_DOC") = 0
                                dr("FHA_ALTA") = fechaAlta
                                dr("USUARIO") = "LORVAVEX"
                                dr("RFC") = rfcDescarga
                                dr("Nombre") = nombreDescarga
                                dr("Tipo") = "5"
                                dtSearch.Rows.Add(dr)
                            End If
                        Next
                    End Using

                    ' The list is emptied and rows reach the database only here, after all five
                    ' files have been read, so a failed download or parse keeps the stored list.
                    objLista.TruncateLista()
                    ' BulkIns receives every row gathered from the five workbooks in a single
                    ' call, after the truncate. UpdateBulk runs only after that insert has
                    ' returned.
                    objLista.BulkIns(dtSearch)
                    objLista.UpdateBulk()
                End Using

                Return 1

            Catch ex As Exception

                ' The message is written to the console and rethrown as a plain Exception prefixed
                ' with the method name, the same pattern used by the other methods here.
                Dim msg As String = $"CLS_ListanegraBAL.Save: {ex.Message}"

                Console.WriteLine(msg)

                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Save writes Tipo values 1 to 5, one per downloaded source. Any filtering by TipoLista
        ''' happens in the data layer.
        ''' </summary>
        Public Function GetListanegra(TipoLista As Integer) As List(Of CLS_ListanegraInfo)
            Return m_ListanegraDAL.GetListanegra(TipoLista)
        End Function

        ''' <summary>
        ''' Returns whatever integer the data layer's ExistsRFC produces, and the lookup itself
        ''' happens there.
        ''' </summary>
        Public Function RFCExists(ByVal RFC As String) As Integer 'LISTA NEGRA

            Return m_ListanegraDAL.ExistsRFC(RFC)

        End Function

        ''' <summary>
        ''' Shared, so GetBookStructure can call it without an instance. It builds three text fields
        ''' stacked at Coord_Y 20, 40 and 60, with TabIndex 5, 10 and 15, so tabbing follows the
        ''' same top-to-bottom order.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            Try

                Dim result As CLS_Template_Field_Collection = New CLS_Template_Field_Collection()
                Dim field As New CLS_Template_Fields

                With field
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "RFC"
                    .Documentation = "RFC"
                    .FieldName = "RFC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 20
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 150
                    ' RFC and Nombre get BaseField 1 and 2. Tipo sets no BaseField and keeps
                    ' whatever default the field class gives it.
                    .BaseField = 1
                End With
                result.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Nombre"
                    .Documentation = "Nombre Comercial"
                    .FieldName = "Nombre"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    ' Nombre allows up to 1000 characters and is the widest field, at 500.
                    .Length = 1000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 500
                    .BaseField = 2
                End With
                result.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "Tipo"
                    .Documentation = "Tipo de lista"
                    ' Tipo holds the values 1 to 5 that Save writes, one per downloaded source.
                    .FieldName = "Tipo"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 20
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 112
                End With
                result.Add(field)


                Return result

            Catch ex As Exception
                Dim msg As String = $"CLS_ListanegraBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Combines a new active book, whose folio counters both start at 1, with a template named
        ''' after BookName. The template's fields come from GetFieldCollectionStructure and its
        ''' version is TemplateVersion.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim MasterDescription = "Book para almacenar listas negras."

                'definiendo estructura del libro
                Dim MasterBook As New CLS_BookInfo
                With MasterBook
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' The login is read from the global user when the structure is built, not when
                    ' the book is later used.
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "ListaNegra"
                    .Status = CLS_BookInfo.eStatus.ACTIVE
                End With

                'definiendo estructura del templete
                Dim MasterTemplate As New CLS_Template
                With MasterTemplate
                    .Description = BookName
                    .Fields = GetFieldCollectionStructure()
                    .Version = TemplateVersion
                End With

                Return New CLS_BookStructure(AssemblyName, MasterBook, MasterDescription, MasterTemplate)
            Catch ex As Exception
                Dim msg As String = $"CLS_ListanegraBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

    End Class
End Namespace
