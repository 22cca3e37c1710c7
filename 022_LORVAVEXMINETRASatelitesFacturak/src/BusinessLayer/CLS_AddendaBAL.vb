' Manages customer addenda records and turns an addenda template into XML placed inside a fiscal
' document. Record operations pass through to a data-access object, which also holds the
' connection string; the direct SQL queries and the other book objects here reuse that string. To
' build an addenda, ParseAddendaXml first gathers a DataSet from the database and the CFD entity
' through GetDataForAddenda. It then substitutes [Table.Column] placeholders in single-valued
' nodes, expands repeating sections one row at a time, and stores the result back on the addenda
' entity. MergeCfdAndAddenda then appends that text to the CFD XML and adjusts namespaces by
' receiver RFC and by the configured CFD version, while the book helpers define the stored addenda
' book and the last methods detect or strip an Addenda node.
Imports System.Xml
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.BusinessLayer.MOD_Funciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace BusinessLayer
''' <summary>
''' Holds state only through the DAO and the temp path, so the usual sequence is to create an
''' instance, set ConnectionString, then call the methods. ParseAddendaXml and MergeCfdAndAddenda
''' are Overridable, so a derived class can replace the whole fill or merge step and still reuse the
''' helpers below.
''' </summary>
Public Class CLS_AddendaBAL


#Region "BOOK"

    ''' <summary>
    ''' Book name used three ways: to find this book's header table in GetAddendaFromFile, to load
    ''' the book by name in the help-verification methods, and as the template description in
    ''' GetBookStructure. Changing it points all of them at a different stored book.
    ''' </summary>
    Public Const BookName As String = "eFact_Addendas"

#Region "Miembros de la clase"

    '/// <summary>
    '/// Objeto de acceso a datos para la tabla Cliente
    '/// </summary>
    Private m_AddendaDAL As CLS_AddendaDAO
    '/// <summary>
    '/// Ruta contenedora de los temporales de addenda de factura XML
    '/// </summary>
    Private m_TempPath As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Version stamped on the template that GetBookStructure returns; the book framework receives
    ''' it together with the field list from GetFieldCollectionStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.2.0.6"

#End Region

#Region "Propiedades"

    '/// <summary>
    '/// Cadena de conexión a la base de datos de Facturak
    '/// </summary>
    '/// <value></value>
    '/// <returns></returns>
    Public Property ConnectionString() As String
        Get
            ' No copy is kept here: the value lives in the DAO, so it must be set after
            ' construction and before any call that queries the database. GetAddendaFromFile and
            ' GetDataForAddenda hand it on to other objects and to SqlHelper.
            Return m_AddendaDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_AddendaDAL.ConnectionString = Value
        End Set
    End Property

    '/// <summary>
    '/// Ruta contenedora de los temporales de addenda de factura XML
    '/// </summary>
    '/// <value></value>
    '/// <returns></returns>
    Public Property TempPath() As String
        Get
            ' Starts as the process working directory captured when the instance is created;
            ' GetAddendaFromFile writes its temporary copies under an Addendas subfolder of this
            ' path.
            Return m_TempPath
        End Get
        Set(ByVal Value As String)
            m_TempPath = Value
        End Set
    End Property

#End Region

#Region "Constructores de la clase"

    '/// <summary>
    '/// Constructor de la clase
    '/// </summary>
    Sub New()
        ' The DAO must exist before ConnectionString is touched, because both of its accessors go
        ' straight to it.
        m_AddendaDAL = New CLS_AddendaDAO
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Insert or update by Id. An Id of 0 inserts and returns whatever the DAO's Insert returns;
    ''' any other Id updates and returns that same Id, so Id 15 yields 15 whatever row count Update
    ''' reports. Every exception, including the one for a missing entity, is written to the console
    ''' and rethrown as a plain Exception whose message starts with the method prefix, so callers
    ''' see only the message text.
    ''' </summary>
    Public Function Save(ByVal AddendaInfo As CLS_AddendaInfo) As Int32
        Try
            If Not AddendaInfo Is Nothing Then
                'Si el ID es 0 inserta, si no existe actualiza
                If 0 = AddendaInfo.Id Then
                    Return m_AddendaDAL.Insert(AddendaInfo)
                Else
                    Dim Registros As Int32 = m_AddendaDAL.Update(AddendaInfo)
                    Return AddendaInfo.Id
                End If
            Else
                ' A Nothing entity raises here; the Catch below then wraps this message with the
                ' method prefix like any other failure.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaBAL.Save: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Thin pass-throughs to the DAO with no Try block, so any exception from the data layer
    ''' reaches the caller as raised.
    ''' </summary>
    Function GetAddenda(ByVal AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
        Return m_AddendaDAL.GetAddenda(AddendaInfo)
    End Function

    Function GetAddendasTable() As DataTable
        Return m_AddendaDAL.GetAddendasTable()
    End Function

    ''' <summary>
    ''' Fetches the file stored in the AddendaXmlFile attachment field of the addenda document whose
    ''' number is AddendaInfo.Id, writes it to a temporary file and returns its text. The document's
    ''' first header row supplies CVE_ENC, the key the attachment BAL needs together with the book
    ''' id and section E. An empty string comes back when no file name is stored or no bytes are
    ''' found. It also comes back when the write or read fails, in which case the error is shown in
    ''' a message box rather than thrown.
    ''' </summary>
    Friend Function GetAddendaFromFile(ByVal AddendaInfo As CLS_AddendaInfo) As String
        Try
            Dim strResult As String = ""
            Dim BookId As Integer
            ' The book id is resolved from the header table name that BookName maps to, and
            ' GetBook then loads that book so the document can be opened by number.
            Dim TableName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA).GetHeaderTableName(BookName)
            Dim objBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book() With {.ConnectionString = Me.ConnectionString}
            BookId = objBook.GetBookId(TableName)
            Dim objBookDoc As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(objBook.GetBook(BookId))
            objBookDoc.SetNumDocto(AddendaInfo.Id)
            ' Rows(0) assumes the document has a header row; with none, the indexing error goes to
            ' the outer Catch and is rethrown.
            Dim iCveEnc As Integer = CInt(objBookDoc.dtEnc.Rows(0).Item("CVE_ENC"))
            Dim BALFileFieldBookDocument As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL() With {.ConnectionString = Me.ConnectionString}
            Dim Filename As String = BALFileFieldBookDocument.GetFileName(BookId, "E", iCveEnc, "AddendaXmlFile")
            If Not String.IsNullOrEmpty(Filename) Then
                Dim TempFileName As String
                ' The temporary folder is <TempPath>\Addendas\, created on first use so that
                ' WriteFile has a directory to write into.
                Dim TempDirectory As String = String.Format("{0}\Addendas\", Me.TempPath)
                Dim DirInfo As New System.IO.DirectoryInfo(TempDirectory)
                If Not DirInfo.Exists Then
                    DirInfo.Create()
                End If
                ' Prefixing a 14-digit yyyyMMddHHmmss stamp to the stored name keeps copies from
                ' different seconds apart; two calls in the same second for the same stored name
                ' resolve to the same path.
                TempFileName = Format(Now, "yyyyMMddHHmmss")
                TempFileName = String.Format("{0}{1}{2}", TempDirectory, TempFileName, Filename)
                Try
                    Dim arrFile As Byte() = BALFileFieldBookDocument.GetFileData(BookId, "E", iCveEnc, "AddendaXmlFile")
                    If arrFile IsNot Nothing Then
                        PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(TempFileName, arrFile)
                        ' The text read back from the file just written becomes the result;
                        ' without data the result stays empty.
                        strResult = GetFileContents(TempFileName, "")
                    End If
                Catch ex As Exception
                    ' Failures while writing or reading the temporary copy end here, so the method
                    ' still returns normally with an empty string.
                    MessageBox.Show(ex.Message)
                End Try
            End If
            Return strResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Function FindBy(ByVal AddendaInfo As CLS_AddendaInfo) As List(Of CLS_AddendaInfo)
        Return m_AddendaDAL.FindBy(AddendaInfo)
    End Function

    '/// <summary>
    '/// Obtiene el Id del documento que contiene una addenda, dado
    '/// el id del libro de addenda, el id de la operación y el id
    '/// del libro de la operación
    '/// </summary>
    '/// <param name="BookId">Id del libro donde se guarde la addenda</param>
    '/// <param name="OperationId">Id de la operacion a la que se le asocia la addenda</param>
    '/// <param name="OperationBookId">Id del libro de la operación</param>
    '/// <returns>Id del documento que contiene la addenda de la operación</returns>
    Function GetAddendaDocumentId(ByVal BookId As Int32, ByVal OperationId As Int32, ByVal OperationBookId As Int32) As Int32
        Return m_AddendaDAL.GetAddendaDocumentId(BookId, OperationId, OperationBookId)
    End Function

    '/// <summary>
    '/// Obtiene una tabla con el documento que contiene una addenda, dado
    '/// el id del libro de addenda, el id de la operación y el id
    '/// del libro de la operación
    '/// </summary>
    '/// <param name="BookId">Id del libro donde se guarde la addenda</param>
    '/// <param name="OperationId">Id de la operacion a la que se le asocia la addenda</param>
    '/// <param name="OperationBookId">Id del libro de la operación</param>
    '/// <returns>DataTable del documento que contiene la addenda de la operación</returns>
    Function GetAddendaDocumentIdTable(ByVal BookId As Int32, ByVal OperationId As Int32, ByVal OperationBookId As Int32) As DataTable
        Return m_AddendaDAL.GetAddendaDocumentIdTable(BookId, OperationId, OperationBookId)
    End Function

    Function GetAddendaTemplates() As List(Of CLS_AddendaInfo)
        Return m_AddendaDAL.GetAddendaTemplates()
    End Function

    Sub AlterTableFieldAddenda()
        m_AddendaDAL.AlterTableFieldAddenda()
    End Sub

    ''' <summary>
    ''' Links the addenda book's RFC field to the client RFC help. It gets or creates that help,
    ''' loads this book by BookName, searches its template for field RFC in section E and saves the
    ''' help id on the first match. When the field is not found nothing changes; any exception is
    ''' rethrown.
    ''' </summary>
    Public Sub VerifyClientHelpInFieldAddenda()
        Try
            Dim HelpId As Integer = CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.GetOrCreateRFCHelp()
            Dim objCLS_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim objCLS_BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            objCLS_BookInfo = objCLS_Book.GetBook(BookName)

            Dim objCLS_FieldsTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            objCLS_FieldsTemplate.FieldName = "RFC"
            objCLS_FieldsTemplate.SectionType = "E"
            objCLS_FieldsTemplate.TemplateId = objCLS_BookInfo.TemplateId

            Dim FieldsCollection As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            FieldsCollection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(objCLS_FieldsTemplate)

            If Not FieldsCollection Is Nothing AndAlso FieldsCollection.Count > 0 Then
                objCLS_FieldsTemplate = FieldsCollection(0)
                objCLS_FieldsTemplate.HelpId = HelpId
                objCLS_FieldsTemplate.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the addenda template held in AddendaInfo.Addenda with data for one operation, keeps
    ''' the parsed document in AddendaXml and writes the finished XML text back to Addenda.
    ''' PaserXmlChilds substitutes single values and leaves the five repeating section names
    ''' untouched. Each ParseXmlTable call then replaces one of those sections with one filled copy
    ''' of its row template per table row.
    ''' </summary>
    Public Overridable Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)
        Try
            ' The data is built before the template is parsed, so a database or stamp failure
            ' surfaces before any template error.
            Dim Data As DataSet = GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo), oDoc As XmlDocument, ChildAddenda As XmlNode
            oDoc = New XmlDocument

            Try
                ' A template that is not well-formed XML is reported with the parser message and
                ' the full template text, separated by line breaks.
                oDoc.LoadXml(AddendaInfo.Addenda)
            Catch ex As Exception
                Throw New Exception(String.Format("No pudo cargarse el archivo de configuracion. {0}" &
                                                  "El error: {1}{0}" &
                                                  "La configuracion: {2}", vbCrLf, ex.Message, AddendaInfo.Addenda))
            End Try
            ChildAddenda = oDoc.DocumentElement
            PaserXmlChilds(ChildAddenda, Data)
            ' Each call pairs a template element name with a DataSet table. Table lookups by name
            ' match regardless of case when only one table has that name, so ORDERS finds ORDERS
            ' and CAJA_TARIMAS finds TARIMAS. A table that does not exist, such as AddendaDetail
            ' when no addenda document was found, leaves its template element as written.
            ParseXmlTable(ChildAddenda, Data, "ORDERS", "Orders")
            ParseXmlTable(ChildAddenda, Data, "DETAILS_CODEGROUPED", "Details_CodeGrouped")
            ParseXmlTable(ChildAddenda, Data, "DETAILS", "Details")
            ParseXmlTable(ChildAddenda, Data, "AddendaDetail", "AddendaDetail")
            ParseXmlTable(ChildAddenda, Data, "CAJA_TARIMAS", "Tarimas")
            ' Runs after every section is expanded, so it sees the final Cita, FolioNotaEntrada
            ' and PedidoEmitidoProveedor content.
            VerifyPieDeCamionAddenda(ChildAddenda)
            AddendaInfo.AddendaXml = oDoc
            Dim xmlString = New System.IO.StringWriter()
            Dim xmlDoc As System.Xml.XmlWriter = New System.Xml.XmlTextWriter(xmlString)
            oDoc.WriteTo(xmlDoc)

            ' Serialized without indentation; the string replacements below work on this text and
            ' match only the exact spelling the writer produces.
            AddendaInfo.Addenda = xmlString.ToString()

            'si la empresa emisora es la del RFC indicado
            If Data.Tables("EMPRESA").Rows(0)("RFC").ToString.ToUpper = "SIT930121K30" Then
                Dim lFoliosNoCancelados As New List(Of String)

                lFoliosNoCancelados.Add("E")
                lFoliosNoCancelados.Add("F")
                lFoliosNoCancelados.Add("Q")
                lFoliosNoCancelados.Add("S")
                lFoliosNoCancelados.Add("NCE")
                lFoliosNoCancelados.Add("NCF")
                lFoliosNoCancelados.Add("NCQ")
                lFoliosNoCancelados.Add("NCS")

                ' The series is compared case-sensitively against the value stored in the Cfd
                ' table, which was trimmed when that table was built.
                If lFoliosNoCancelados.Contains(Data.Tables("CFD").Rows(0)("serie").ToString) Then
                    'si el tipo de documento no es trasladado, quitamos los nodos en cero
                    AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<OCargos>0.00</OCargos>", "")
                    AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<ISH>0.00</ISH>", "")

                    If Data.Tables("CFD").Rows(0)("serie").ToString = "E" Or Data.Tables("CFD").Rows(0)("serie").ToString = "NCE" Then
                        'solo para el ticket de efectivo quitamos el nodo de propina
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<Propina>0.00</Propina>", "")
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<TotalPagado>0.00</TotalPagado>", "")

                    End If
                End If

                If Data.Tables("CFD").Rows(0)("serie").ToString = "T" Or Data.Tables("CFD").Rows(0)("serie").ToString = "NCT" Then
                    'si es traslado tambien quitamos el nodo de ISH
                    AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<ISH>0.00</ISH>", "")
                End If
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Assembles the DataSet that the placeholders read from. It holds Empresa (first company row),
    ''' Cliente, Header and Details for the operation, EntregarA when the client exists, a one-row
    ''' Cfd table from the entity and its stamp, and then the grouped TARIMAS, DETAILS_CODEGROUPED
    ''' and ORDERS tables. When the addenda entity names an addenda book with a document for this
    ''' operation, AddendaHeader, AddendaDetail and FolioPedidoCodigo are added and the grouped
    ''' tables are rebuilt from addenda detail. The operation block is guarded, but later steps read
    ''' Header and Details without a check, so callers need to pass an operation that has a header
    ''' row.
    ''' </summary>
    Public Function GetDataForAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As DataSet
        Try
            Dim BaseDataObject As New PROCNASA.BusinessLayer.CLS_BaseDataObject
            Dim DsAddenda As New DataSet
            Dim DtTemp As DataTable

            Dim objCLS_MAESTRA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}

#Region "Agregando Datos de la empresa"
            Dim TableNameTmp As String = objCLS_MAESTRA.GetHeaderTableName("eFact_CompanyInfo")
            ' Every query here keeps only rows with num_doc above zero; top 1 limits the company
            ' table to at most one row, which placeholders read as row 0.
            Dim SQLSelect As String = String.Format("select top 1 * from {0} where (num_doc>0);", TableNameTmp)
            DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQLSelect, ConnectionString)
            DtTemp.TableName = "Empresa"
            DsAddenda.Tables.Add(DtTemp)
#End Region

            If Not OperacionInfo Is Nothing Then

#Region "Agregando Datos del cliente"
                TableNameTmp = objCLS_MAESTRA.GetHeaderTableName("eClient")
                ' The RFC is embedded as a string literal with its single quotes doubled, so O'X
                ' becomes O''X. An RFC with no client row leaves Cliente empty, and that empty
                ' table later skips the EntregarA lookup.
                SQLSelect = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');",
                                          TableNameTmp, "RFC", Replace(OperacionInfo.Receptor.Rfc, "'", "''"))
                DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQLSelect, ConnectionString)
                DtTemp.TableName = "Cliente"
                DsAddenda.Tables.Add(DtTemp)
#End Region


                ' Header and detail rows come from the operation book's own tables, both filtered
                ' by NUM_DOC equal to the operation Id, which is written as a quoted literal.
                TableNameTmp = objCLS_MAESTRA.GetHeaderTableName(OperacionInfo.BookId)
                SQLSelect = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", _
                                          TableNameTmp, "NUM_DOC", OperacionInfo.Id)
                DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQLSelect, ConnectionString)
                DtTemp.TableName = "Header"
                DsAddenda.Tables.Add(DtTemp)

                TableNameTmp = objCLS_MAESTRA.GetDetailTableName(OperacionInfo.BookId)
                SQLSelect = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", _
                                                      TableNameTmp, "NUM_DOC", OperacionInfo.Id)
                DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQLSelect, ConnectionString)
                DtTemp.TableName = "Details"
                DsAddenda.Tables.Add(DtTemp)

            End If

            '#Region "Agregando Datos de la empresa de transporte"
            If DsAddenda.Tables("Cliente") IsNot Nothing AndAlso DsAddenda.Tables("Cliente").Rows.Count > 0 Then
                ' Delivery data is looked up only when a client row exists, matching the client's
                ' trimmed RFC and the header's EntregarAClave. This reads Header row 0 and its
                ' EntregarAClave column.
                TableNameTmp = objCLS_MAESTRA.GetHeaderTableName("efact_DeliveryInfo")
                Dim sbSQL As New Text.StringBuilder(String.Format("select * from {0} where num_doc>0 and {1}='{2}' ",
                                                                  TableNameTmp, "RFC", DsAddenda.Tables("Cliente").Rows(0)("RFC").ToString.Trim.Replace("'", "''")))
                sbSQL.Append(String.Format("and {0}='{1}';", "Clave", DsAddenda.Tables("Header").Rows(0)("EntregarAClave").ToString.Trim.Replace("'", "''")))
                DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sbSQL.ToString, ConnectionString)
                DtTemp.TableName = "EntregarA"
                DsAddenda.Tables.Add(DtTemp)
            End If
            '#End Region

            '#Region "Agregando Datos del comprobante"
            '--Certificado Número, Sello Digital , Número de aprobación , Año de Aprobación
            DtTemp = New DataTable("Cfd")
            ' One-row table built from the CFD entity rather than from the database; IsCancelled
            ' is not assigned here and stays DBNull. PaserStringData skips the currency conversion
            ' for this table, so its numbers print as formatted.
            DtTemp.Columns.Add("CertificadoNumero", GetType(String))
            DtTemp.Columns.Add("SelloDigital", GetType(String))
            DtTemp.Columns.Add("NumeroAprobacion", GetType(Int32))
            DtTemp.Columns.Add("AnioAprobacion", GetType(Int32))
            DtTemp.Columns.Add("Serie", GetType(String))
            DtTemp.Columns.Add("Folio", GetType(Int32))
            DtTemp.Columns.Add("Fecha", GetType(Date))
            DtTemp.Columns.Add("IsCancelled", GetType(Boolean))
            DtTemp.Columns.Add("CadenaOriginal", GetType(String))
            DtTemp.Columns.Add("UUID", GetType(String))
            DtTemp.Columns.Add("FechaTimbrado", GetType(String))
            DtTemp.Columns.Add("NoCertificadoSAT", GetType(String))
            DtTemp.Columns.Add("SelloCFD", GetType(String))
            DtTemp.Columns.Add("SelloSAT", GetType(String))
            Dim RowNewTmp As DataRow = DtTemp.NewRow
            RowNewTmp("CertificadoNumero") = CfdInfo.NoCertificado.Trim()
            RowNewTmp("SelloDigital") = CfdInfo.Sello.Trim()
            RowNewTmp("NumeroAprobacion") = CfdInfo.ApprovalNumber
            RowNewTmp("AnioAprobacion") = CfdInfo.ApprovalYear
            RowNewTmp("Serie") = CfdInfo.Serie.Trim()
            RowNewTmp("Folio") = CfdInfo.Folio
            RowNewTmp("Fecha") = CfdInfo.Fecha
            RowNewTmp("CadenaOriginal") = CfdInfo.CadenaOriginal.Trim()

            Dim ComprobanteBal As New CFDLib.Bussines.FacturaHandler
            ' The stamp is parsed from CfdInfo.CFDXML and stored back on CfdInfo, so the caller's
            ' entity changes as a side effect; its values fill the last five columns.
            CfdInfo.TimbreFiscalDigital = ComprobanteBal.GetTimbreFiscalDigital(CfdInfo.CFDXML)

            RowNewTmp("UUID") = CfdInfo.TimbreFiscalDigital.UUID
            RowNewTmp("FechaTimbrado") = CfdInfo.TimbreFiscalDigital.FechaTimbrado.ToString
            RowNewTmp("NoCertificadoSAT") = CfdInfo.TimbreFiscalDigital.noCertificadoSAT
            RowNewTmp("SelloCFD") = CfdInfo.TimbreFiscalDigital.selloCFD
            RowNewTmp("SelloSAT") = CfdInfo.TimbreFiscalDigital.selloSAT

            DtTemp.Rows.Add(RowNewTmp)
            DsAddenda.Tables.Add(DtTemp)
            '#End Region


#Region "Agregando Campos Calculados de totales y items"
            '-- Agregando campo calculado fCOUNT para contar los detalles 
            DsAddenda.Tables("HEADER").Columns.Add("fCOUNT", GetType(Int32))
            ' fITEMS sums Cantidad over the included detail lines. Both fITEMS and fCOUNT are set
            ' to 0 below so that the += steps have a number to add to.
            DsAddenda.Tables("HEADER").Columns.Add("fITEMS", GetType(Double))
            ' fCOUNtLINES is set after the loop to 16 + 7 × fCOUNT + 8, so two included lines give
            ' 38.
            DsAddenda.Tables("HEADER").Columns.Add("fCOUNtLINES", GetType(Int32))

            '-- Obteniendo el monton total en letra
            DsAddenda.Tables("HEADER").Columns.Add("LETTERAMOUNT", GetType(String))

            '-- Agregando campo calculado fINDEX para ayudar a contar las lineas del detalle impreso
            DsAddenda.Tables("DETAILS").Columns.Add("fINDEX", GetType(Int32))

            DsAddenda.Tables("HEADER").Rows(0).Item("fCOUNT") = 0
            DsAddenda.Tables("HEADER").Rows(0).Item("fITEMS") = 0
            ' LETTERAMOUNT is the header's TOTALAPAGAR spelled out by NumeroALetra; this needs
            ' Header row 0 and that column.
            DsAddenda.Tables("HEADER").Rows(0).Item("LETTERAMOUNT") = CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(DsAddenda.Tables("HEADER").Rows(0)("TOTALAPAGAR"))

            If DsAddenda.Tables("DETAILS") IsNot Nothing Then
                For I As Integer = 0 To DsAddenda.Tables("DETAILS").Rows.Count - 1
                    ' Lines whose ExcluirDelCFD reads "1" get no fINDEX and are not counted.
                    ' fINDEX keeps the line's position rather than a running count, so flags 0,1,0
                    ' give fINDEX 1, DBNull, 3 and fCOUNT 2.
                    If Not DsAddenda.Tables("DETAILS").Rows(I)("ExcluirDelCFD").ToString = "1" Then

                        DsAddenda.Tables("DETAILS").Rows(I)("fINDEX") = I + 1
                        DsAddenda.Tables("HEADER").Rows(0).Item("fCOUNT") += 1
                        DsAddenda.Tables("HEADER").Rows(0).Item("fITEMS") += DsAddenda.Tables("DETAILS").Rows(I).Item("Cantidad")
                    End If
                Next
            End If

            '-- Sumatoria de lineas de detalle segun las lineas en blanco
            DsAddenda.Tables("HEADER").Rows(0).Item("fCOUNtLINES") = 16 + (7 * DsAddenda.Tables("HEADER").Rows(0).Item("fCOUNT")) + 8

#End Region


#Region "Agrupando las cajas tarimas"

            ' Groups detail lines by their NoCajaTarimaDet and SucDistribDet pair. Each new pair
            ' gets the next fINDEX and fCOUNT 1, later lines with the same pair add 1, and the
            ' barcode comes from the first line seen. Lines (A,1),(A,1),(B,1) give A/1 with count
            ' 2 and index 1, then B/1 with count 1 and index 2. Unlike the totals above, excluded
            ' lines are grouped too; the table is added even when empty, so its template section
            ' is then removed with no copies.
            DtTemp = New DataTable("TARIMAS")
            DtTemp.Columns.Add("fINDEX", GetType(Int32))
            DtTemp.Columns.Add("fCOUNT", GetType(Int32))
            DtTemp.Columns.Add("NoCajaTarimaDet", GetType(String))
            DtTemp.Columns.Add("CodBarraCajaDet", GetType(String))
            DtTemp.Columns.Add("SucDistribDet", GetType(String))
            Dim lIndex As Integer = 1

            If DsAddenda.Tables("DETAILS") IsNot Nothing AndAlso DsAddenda.Tables("DETAILS").Rows.Count > 0 AndAlso DsAddenda.Tables("DETAILS").Columns.Contains("NoCajaTarimaDet") Then
                For I As Integer = 0 To DsAddenda.Tables("DETAILS").Rows.Count - 1
                    Dim NoCajaTarima As String = DsAddenda.Tables("DETAILS").Rows(I)("NoCajaTarimaDet").ToString.Trim
                    Dim SucDeliver As String = DsAddenda.Tables("DETAILS").Rows(I)("SucDistribDet").ToString.Trim
                    Dim SQLFilter As String = String.Format("{0} and {1}",
                                                            String.Format("{0} = '{1}'", "NoCajaTarimaDet", Replace(NoCajaTarima, "'", "''")),
                                                            String.Format("{0} = '{1}'", "SucDistribDet", Replace(SucDeliver, "'", "''")))

                    ' DataTable.Select takes a filter expression, so the values are quoted with
                    ' doubled single quotes; only current rows are searched.
                    Dim drRows As DataRow() = DtTemp.Select(SQLFilter, "", DataViewRowState.CurrentRows)
                    If Not drRows Is Nothing AndAlso drRows.Length > 0 Then
                        drRows(0)("fCOUNT") += 1
                    Else
                        'si no existe 
                        RowNewTmp = DtTemp.NewRow
                        RowNewTmp("fINDEX") = lIndex
                        RowNewTmp("fCount") = 1
                        RowNewTmp("NoCajaTarimaDet") = NoCajaTarima
                        RowNewTmp("CodBarraCajaDet") = DsAddenda.Tables("DETAILS").Rows(I)("CodBarraCajaDet").ToString.Trim
                        RowNewTmp("SucDistribDet") = DsAddenda.Tables("DETAILS").Rows(I)("SucDistribDet").ToString.Trim
                        DtTemp.Rows.Add(RowNewTmp)
                        lIndex += 1
                    End If
                Next
            End If
            DsAddenda.Tables.Add(DtTemp)

#End Region

#Region "Agrupando los detalles por CodigoCode"
            'Creamos una nueva tabla DETAILS_CODEGROUPED,
            DtTemp = DsAddenda.Tables("DETAILS").Clone
            ' Clone copies the Details schema without rows. Lines are merged by trimmed
            ' ClaveProducto: the first line's values are copied whole, each later line adds its
            ' Double columns except ValorUnitario, and DBNull counts as 0. Other columns keep the
            ' first line's values, so two lines of one product with Cantidad 2 and 3 at
            ' ValorUnitario 10 become one row with Cantidad 5 and ValorUnitario 10. Details must
            ' have a ClaveProducto column for this step.
            DtTemp.TableName = "DETAILS_CODEGROUPED"
            'y por cada registro de DETAILS
            For i As Integer = 0 To DsAddenda.Tables("DETAILS").Rows.Count - 1
                'Obtenemos el CodigoCode 
                Dim ClaveProducto As String = DsAddenda.Tables("DETAILS").Rows(i).Item("ClaveProducto").ToString.Trim
                'y verificamos si ya existe en la tabla DETAILS_CODEGROUPED
                Dim drExist() As DataRow = DtTemp.Select(String.Format("{0} = '{1}'", "ClaveProducto", Replace(ClaveProducto, "'", "''")), "", DataViewRowState.CurrentRows)
                If Not drExist Is Nothing AndAlso drExist.Length > 0 Then
                    'si existe
                    'recorre cada columna de la tabla DETAILS_CODEGROUPED
                    RowNewTmp = drExist(0)
                    For Each col As DataColumn In DtTemp.Columns
                        'verifica el tipo de dato de la columna actual
                        If GetType(Double).Equals(col.DataType) Then
                            'si es tipo double
                            If col.ColumnName.Trim.ToUpper <> "ValorUnitario".Trim.ToUpper Then
                                'y no es el campo ValorUnitario, le suma el valor correspondiente a la columna del detalle original(DETAILS)
                                'actualizando los totales en el registro ya existente en la DETAILS_CODEGROUPED
                                RowNewTmp(col.ColumnName) = IIf(IsDBNull(RowNewTmp(col.ColumnName)), 0, RowNewTmp(col.ColumnName)) +
                                                          IIf(IsDBNull(DsAddenda.Tables("DETAILS").Rows(i)(col.ColumnName)), 0, DsAddenda.Tables("DETAILS").Rows(i)(col.ColumnName))
                            End If
                        End If
                    Next
                Else
                    'no existe el registro en la DETAILS_CODEGROUPED
                    'crea un registro nuevo
                    RowNewTmp = DtTemp.NewRow
                    'con el valor de cada columna, segun la DETAILS
                    For Each col As DataColumn In DtTemp.Columns
                        ' The column names are the same on both sides because the table is a clone
                        ' of Details.
                        RowNewTmp(col.ColumnName) = DsAddenda.Tables("DETAILS").Rows(i)(col.ColumnName)
                    Next
                    'y lo agrega a la tabla
                    DtTemp.Rows.Add(RowNewTmp)
                End If
            Next

            ' fINDEX copied from Details is overwritten with a 1-based position; otherwise merged
            ' rows would carry the first line's number or DBNull.
            Dim lCount = DtTemp.Rows.Count
            For lIndex = 1 To lCount
                DtTemp.Rows(lIndex - 1)("fIndex") = lIndex
            Next

            DsAddenda.Tables.Add(DtTemp)


#End Region

#Region "Agrupando las ordenes de compra"
            ' Counts order folios over the product-grouped rows, so fCOUNT is the number of
            ' distinct products per folio rather than of detail lines. Grouped rows X and Y both
            ' under folio P1 give one ORDERS row P1 with count 2. A product that appears under two
            ' folios is counted only under the folio of its first line, since the grouped row
            ' keeps that line's values.
            DtTemp = New DataTable("ORDERS")
            DtTemp.Columns.Add("fINDEX", GetType(Int32))
            DtTemp.Columns.Add("fCOUNT", GetType(Int32))
            DtTemp.Columns.Add("FolioPedido", GetType(String))

            'Para la licencia 257 no se agrupa por FolioPedido, sino por ObservacionesDET
            Dim FolioPedidoId As String = "FolioPedido"
            ' Under this one license code the key column switches to ObservacionesDET, but its
            ' values are still stored in the FolioPedido column, so templates keep using that
            ' column name.
            If PROCNASA.GLOBAL.CONFIG.LicenseCode = "257" Then FolioPedidoId = "ObservacionesDET"

            lIndex = 1
            If DsAddenda.Tables("DETAILS_CODEGROUPED") IsNot Nothing AndAlso DsAddenda.Tables("DETAILS_CODEGROUPED").Rows.Count > 0 AndAlso DsAddenda.Tables("DETAILS_CODEGROUPED").Columns.Contains(FolioPedidoId) Then
                For I As Integer = 0 To DsAddenda.Tables("DETAILS_CODEGROUPED").Rows.Count - 1
                    Dim FolioPedido As String = DsAddenda.Tables("DETAILS_CODEGROUPED").Rows(I)(FolioPedidoId).ToString.Trim
                    Dim drRows As DataRow() = DtTemp.Select(String.Format("FolioPedido = '{0}'", Replace(FolioPedido, "'", "''")), "", DataViewRowState.CurrentRows)
                    If Not drRows Is Nothing AndAlso drRows.Length > 0 Then
                        drRows(0)("fCOUNT") += 1
                    Else
                        'si no existe 
                        RowNewTmp = DtTemp.NewRow
                        RowNewTmp("fINDEX") = lIndex
                        RowNewTmp("fCount") = 1
                        RowNewTmp("FolioPedido") = FolioPedido
                        DtTemp.Rows.Add(RowNewTmp)
                        lIndex += 1
                    End If
                Next
            End If
            DsAddenda.Tables.Add(DtTemp)
#End Region

#Region "Agrupando las cajas tarimas de la addenda"

            ' Runs only when the addenda entity names an addenda book, and uses the operation's Id
            ' and book, so OperacionInfo must not be Nothing here. When a linked document exists,
            ' the grouped tables built above are replaced with versions built from its detail
            ' rows.
            If AddendaInfo.AddendaBookId > 0 Then
                ' Se obtiene el DocId con la funcion GetAddendaDocumentId
                ' que retorna el Id del Documento que contiene la addenda
                Dim AddendaId = GetAddendaDocumentId(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)

                If AddendaId > 0 Then
                    ' Con el DocId de la addenda obtenida se seleccionan los datos del documento
                    TableNameTmp = objCLS_MAESTRA.GetHeaderTableName(AddendaInfo.AddendaBookId)
                    SQLSelect = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');",
                              TableNameTmp, "num_doc", AddendaId)
                    DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQLSelect, ConnectionString)
                    DtTemp.TableName = "AddendaHeader"
                    DsAddenda.Tables.Add(DtTemp)

                    TableNameTmp = objCLS_MAESTRA.GetDetailTableName(AddendaInfo.AddendaBookId)
                    SQLSelect = String.Format("select * from {0} where (num_doc>0)and({1}='{2}');",
                                              TableNameTmp, "num_doc", AddendaId)
                    DtTemp = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(SQLSelect, ConnectionString)
                    DtTemp.TableName = "AddendaDetail"
                    DsAddenda.Tables.Add(DtTemp)

                    '-- Agregando campo calculado fCOUNT para contar los detalles 
                    DsAddenda.Tables("AddendaHeader").Columns.Add("fCOUNT", GetType(Int32))
                    DsAddenda.Tables("AddendaHeader").Columns.Add("fITEMS", GetType(Double))

                    '-- Obteniendo el monton total en letra
                    DsAddenda.Tables("AddendaHeader").Columns.Add("LETTERAMOUNT", GetType(String))

                    '-- Agregando campo calculado fINDEX para ayudar a contar las lineas del detalle impreso
                    DsAddenda.Tables("AddendaDetail").Columns.Add("fINDEX", GetType(Int32))

                    DsAddenda.Tables("AddendaHeader").Rows(0).Item("fCOUNT") = 0
                    DsAddenda.Tables("AddendaHeader").Rows(0).Item("fITEMS") = 0
                    ' AddendaHeader's LETTERAMOUNT is spelled from the operation Header total, not
                    ' from an addenda header column; AddendaHeader must have a row.
                    DsAddenda.Tables("AddendaHeader").Rows(0).Item("LETTERAMOUNT") = CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(DsAddenda.Tables("HEADER").Rows(0)("TOTALAPAGAR"))

                    Dim index As Int32

                    ' Every addenda detail row is numbered and counted, with no exclusion flag
                    ' here; fITEMS adds CantidadUnidadCompra only when that column exists.
                    If DsAddenda.Tables("AddendaDetail") IsNot Nothing Then
                        For index = 0 To DsAddenda.Tables("AddendaDetail").Rows.Count - 1
                            DsAddenda.Tables("AddendaDetail").Rows(index)("fINDEX") = index + 1
                            DsAddenda.Tables("AddendaHeader").Rows(0).Item("fCOUNT") += 1


                            If DsAddenda.Tables("AddendaDetail").Columns.Contains("CantidadUnidadCompra") Then
                                DsAddenda.Tables("AddendaHeader").Rows(0).Item("fITEMS") += DsAddenda.Tables("AddendaDetail").Rows(index).Item("CantidadUnidadCompra")
                            End If
                        Next
                    End If
#Region "Agrupando las tarimas"

                    ' TARIMAS is emptied before the guard, so an addenda detail without
                    ' NumeroCajaTarima leaves it with no rows. Rows are regrouped by
                    ' NumeroCajaTarima and SucursalDistribuir but stored under the Details column
                    ' names, so the same template placeholders work. CodBarraCajaDet is filled
                    ' from NumeroCajaTarima as well.
                    lIndex = 1
                    DtTemp = DsAddenda.Tables("TARIMAS")
                    DtTemp.Clear()
                    If DsAddenda.Tables("AddendaDetail") IsNot Nothing AndAlso DsAddenda.Tables("AddendaDetail").Rows.Count > 0 AndAlso DsAddenda.Tables("AddendaDetail").Columns.Contains("NumeroCajaTarima") Then
                        For I As Integer = 0 To DsAddenda.Tables("AddendaDetail").Rows.Count - 1
                            Dim NoCajaTarima As String = DsAddenda.Tables("AddendaDetail").Rows(I)("NumeroCajaTarima").ToString.Trim
                            Dim SucDeliver As String = DsAddenda.Tables("AddendaDetail").Rows(I)("SucursalDistribuir").ToString.Trim
                            Dim SQLFilter As String = String.Format("{0} and {1}",
                                                                    String.Format("{0} = '{1}'", "NoCajaTarimaDet", Replace(NoCajaTarima, "'", "''")),
                                                                    String.Format("{0} = '{1}'", "SucDistribDet", Replace(SucDeliver, "'", "''")))

                            Dim drRows As DataRow() = DtTemp.Select(SQLFilter, "", DataViewRowState.CurrentRows)
                            If Not drRows Is Nothing AndAlso drRows.Length > 0 Then
                                drRows(0)("fCOUNT") += 1
                            Else
                                'si no existe 
                                RowNewTmp = DtTemp.NewRow
                                RowNewTmp("fINDEX") = lIndex
                                RowNewTmp("fCount") = 1
                                RowNewTmp("NoCajaTarimaDet") = NoCajaTarima
                                RowNewTmp("CodBarraCajaDet") = DsAddenda.Tables("AddendaDetail").Rows(I)("NumeroCajaTarima").ToString.Trim
                                RowNewTmp("SucDistribDet") = DsAddenda.Tables("AddendaDetail").Rows(I)("SucursalDistribuir").ToString.Trim
                                DtTemp.Rows.Add(RowNewTmp)
                                lIndex += 1
                            End If
                        Next
                    End If
#End Region

#Region "Agrupando los detalles por CodigoCode"
                    'Eliminamos la tabla DETAILS_CODEGROUPED de la Addenda
                    DsAddenda.Tables.Remove("DETAILS_CODEGROUPED")

                    'Creamos una nueva tabla DETAILS_CODEGROUPED,
                    DtTemp = DsAddenda.Tables("AddendaDetail").Clone
                    ' The product grouping is rebuilt from addenda detail, keyed by trimmed Codigo
                    ' and summing the Double columns other than CostoNetoUnidadCompra. When
                    ' AddendaDetail has no Codigo column the new table is not added. After the
                    ' removal above, DETAILS_CODEGROUPED is then absent, and its template section
                    ' stays as written because neither parse pass fills it.
                    DtTemp.TableName = "DETAILS_CODEGROUPED"
                    'y por cada registro de AddendaDetail
                    If DsAddenda.Tables("AddendaDetail").Columns.Contains("Codigo") Then
                        For i As Integer = 0 To DsAddenda.Tables("AddendaDetail").Rows.Count - 1
                            'Obtenemos el CodigoCode 
                            Dim Codigo As String = DsAddenda.Tables("AddendaDetail").Rows(i).Item("Codigo").ToString.Trim
                            'y verificamos si ya existe en la tabla DETAILS_CODEGROUPED
                            Dim drExist() As DataRow = DtTemp.Select(String.Format("{0} = '{1}'", "Codigo", Replace(Codigo, "'", "''")), "", DataViewRowState.CurrentRows)
                            If Not drExist Is Nothing AndAlso drExist.Length > 0 Then
                                'si existe
                                'recorre cada columna de la tabla DETAILS_CODEGROUPED
                                RowNewTmp = drExist(0)
                                For Each col As DataColumn In DtTemp.Columns
                                    'verifica el tipo de dato de la columna actual
                                    If GetType(Double).Equals(col.DataType) Then
                                        'si es tipo double
                                        If col.ColumnName.Trim.ToUpper <> "CostoNetoUnidadCompra".Trim.ToUpper Then
                                            'y no es el campo CostoNetoUnidadCompra, le suma el valor correspondiente a la columna del detalle original(AddendaDetail)
                                            'actualizando los totales en el registro ya existente en la DETAILS_CODEGROUPED
                                            RowNewTmp(col.ColumnName) = IIf(IsDBNull(RowNewTmp(col.ColumnName)), 0, RowNewTmp(col.ColumnName)) +
                                                                      IIf(IsDBNull(DsAddenda.Tables("AddendaDetail").Rows(i)(col.ColumnName)), 0, DsAddenda.Tables("AddendaDetail").Rows(i)(col.ColumnName))
                                        End If
                                    End If
                                Next
                            Else
                                'no existe el registro en la DETAILS_CODEGROUPED
                                'crea un registro nuevo
                                RowNewTmp = DtTemp.NewRow
                                'con el valor de cada columna, segun la AddendaDetail
                                For Each col As DataColumn In DtTemp.Columns
                                    RowNewTmp(col.ColumnName) = DsAddenda.Tables("AddendaDetail").Rows(i)(col.ColumnName)
                                Next
                                'y lo agrega a la tabla
                                DtTemp.Rows.Add(RowNewTmp)
                            End If
                        Next

                        ' Index here is the same variable as index declared above, since Visual
                        ' Basic names are not case-sensitive.
                        Dim Count = DtTemp.Rows.Count
                        For Index = 1 To Count
                            DtTemp.Rows(Index - 1)("fIndex") = Index
                        Next
                        DsAddenda.Tables.Add(DtTemp)

                    End If
#End Region

#Region "Agrupando las ordenes de compra"

                    ' Collects the distinct FolioPedido and Codigo pairs from addenda detail; a
                    ' repeated pair falls into the empty Then branch and is skipped. The table is
                    ' added only when there are rows and a FolioPedido column, and the loop also
                    ' reads Codigo.
                    DtTemp = New DataTable("FolioPedidoCodigo")
                    DtTemp.Columns.Add("FolioPedido", GetType(String))
                    DtTemp.Columns.Add("Codigo", GetType(String))

                    If DsAddenda.Tables("AddendaDetail").Rows.Count > 0 AndAlso DsAddenda.Tables("AddendaDetail").Columns.Contains("FolioPedido") Then
                        For Each drAddendaDetail As DataRow In DsAddenda.Tables("AddendaDetail").Rows
                            Dim strFolioPedido As String = drAddendaDetail("FolioPedido").ToString.Trim
                            Dim strCodigo As String = drAddendaDetail("Codigo").ToString.Trim
                            Dim drExist() As DataRow = DtTemp.Select(String.Format("FolioPedido = '{0}' and Codigo = '{1}'", Replace(strFolioPedido, "'", "''"), Replace(strCodigo, "'", "''")), "", DataViewRowState.CurrentRows)
                            If Not drExist Is Nothing AndAlso drExist.Length > 0 Then
                            Else
                                Dim dr As DataRow = DtTemp.NewRow()
                                dr("FolioPedido") = strFolioPedido
                                dr("Codigo") = strCodigo
                                DtTemp.Rows.Add(dr)
                            End If
                        Next

                        DsAddenda.Tables.Add(DtTemp)

                    End If
                    ' ORDERS is cleared and refilled from those pairs with the key reset to
                    ' FolioPedido, so the license-specific column choice does not apply here.
                    ' fCOUNT becomes the number of distinct codes per folio: pairs (P1,X), (P1,Y),
                    ' (P2,X) give P1 with count 2 and index 1, then P2 with count 1 and index 2.
                    ' Without FolioPedidoCodigo, ORDERS stays empty.
                    DtTemp = DsAddenda.Tables("ORDERS")
                    DtTemp.Clear()
                    FolioPedidoId = "FolioPedido"

                    index = 1
                    If DsAddenda.Tables("FolioPedidoCodigo") IsNot Nothing AndAlso DsAddenda.Tables("FolioPedidoCodigo").Rows.Count > 0 AndAlso DsAddenda.Tables("FolioPedidoCodigo").Columns.Contains(FolioPedidoId) Then
                        For I As Integer = 0 To DsAddenda.Tables("FolioPedidoCodigo").Rows.Count - 1
                            Dim FolioPedido As String = DsAddenda.Tables("FolioPedidoCodigo").Rows(I)(FolioPedidoId).ToString.Trim
                            Dim drRows As DataRow() = DtTemp.Select(String.Format("FolioPedido = '{0}'", Replace(FolioPedido, "'", "''")), "", DataViewRowState.CurrentRows)
                            If Not drRows Is Nothing AndAlso drRows.Length > 0 Then
                                drRows(0)("fCOUNT") += 1
                            Else
                                'si no existe 
                                RowNewTmp = DtTemp.NewRow
                                RowNewTmp("fINDEX") = index
                                RowNewTmp("fCount") = 1
                                RowNewTmp("FolioPedido") = FolioPedido
                                DtTemp.Rows.Add(RowNewTmp)
                                index += 1
                            End If
                        Next
                    End If
#End Region
                End If
            End If
#End Region

            Return DsAddenda

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Recursive single-value fill. A node's Value is set for text and attribute nodes, so an
    ''' element's text is replaced when the recursion reaches its text child. A value holding both [
    ''' and ] goes through PaserStringData, which returns the string with its tokens replaced, or
    ''' [ERROR FIELD] when parsing fails.
    ''' </summary>
    Public Sub PaserXmlChilds(ByVal Node As XmlNode, ByVal Data As DataSet)
        '-- Recorremos todos los nodos buscando si contiene campos a ser sustituidos por sus valores
        Dim MyChildList As XmlNodeList
        Dim tempValue As String
        If Not Node Is Nothing Then
            'verifica el valor del nodo actual (si no es un nodo que contenga texto, el valor debe ser string.empty)
            tempValue = Node.Value
            'si contiene texto
            If Not tempValue Is Nothing AndAlso tempValue.Trim.Contains("[") AndAlso tempValue.Trim.Contains("]") Then
                'se verifica que los nodos cumplan con el formato [table.column] o [table.column(formato)]
                Dim FieldString As String = PaserStringData(tempValue, Data)
                'y si es así, se reemplazan los valores de los campos en el nodo actual
                Node.Value = FieldString
            End If

            'si el nodo actual tiene atributos corre el ciclo para verificarlos
            If Not Node.Attributes Is Nothing Then
                Dim At As XmlAttribute
                For Each At In Node.Attributes
                    tempValue = At.Value
                    If Not tempValue Is Nothing AndAlso tempValue.Trim.Contains("[") AndAlso tempValue.Trim.Contains("]") Then
                        Dim FieldString As String = PaserStringData(tempValue, Data)
                        'asignamos el valor del campo al nodo actual
                        At.Value = FieldString
                    End If
                Next
            End If

            '-- recorre los childs hasta encontrar otro texto
            'obtenemos los hijos del nodo actual
            MyChildList = Node.ChildNodes
            'si el nodo actual tiene hijos corre el ciclo para recorrerlos
            If Not MyChildList Is Nothing AndAlso MyChildList.Count > 0 Then
                'para cada nodo hijo diferente de los detalles se buscan campos para reemplazar
                For Each MyChild As XmlNode In MyChildList
                    ' Names are compared in upper case, so a section named Details or orders is
                    ' skipped too; a prefixed name such as x:DETAILS does not match and is filled
                    ' here instead. The skipped sections are expanded later by ParseXmlTable.
                    If MyChild.Name.ToUpper <> "DETAILS" AndAlso
                        MyChild.Name.ToUpper <> "ORDERS" AndAlso
                        MyChild.Name.ToUpper <> "CAJA_TARIMAS" AndAlso
                        MyChild.Name.ToUpper <> "DETAILS_CODEGROUPED" AndAlso
                        MyChild.Name.ToUpper <> "ADDENDADETAIL" Then
                        PaserXmlChilds(MyChild, Data)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the first element named NodeName with one filled copy of its first child per row of
    ''' TableName. The path starts with //, so the search covers the whole document, not only the
    ''' descendants of Node. During each pass the table holds just the current row, because
    ''' PaserStringData reads row 0. With template
    ''' &lt;DETAILS&gt;&lt;Linea&gt;[Details.Cantidad]&lt;/Linea&gt;&lt;/DETAILS&gt; and three
    ''' included rows, three &lt;Linea&gt; elements take the place of &lt;DETAILS&gt;; further
    ''' children of the section are dropped, and zero rows simply remove it.
    ''' </summary>
    Public Sub ParseXmlTable(ByVal Node As XmlNode, ByVal Data As DataSet, ByVal NodeName As String, ByVal TableName As String)
        If Data.Tables.Contains(TableName) AndAlso Data.Tables(TableName) IsNot Nothing Then
            'Busca el nodo con el nombre <NodeName>
            Dim CurrentNode As XmlNode = Node.SelectSingleNode(String.Format("//{0}", NodeName))
            'si lo encontro, prosigue...
            If Not CurrentNode Is Nothing Then
                'clona el componente hijo del noodo <NodeName>
                Dim child As XmlNode = CurrentNode.Clone
                'me guardo la referencia al padre del nodo <NodeName>
                Dim Parent As XmlNode = CurrentNode.ParentNode
                'Guardamos una referencia del objeto Datatable de la tabla <TableName>
                Dim currentDataTable As DataTable = Data.Tables(TableName)
                'inicializamos una tabla temporal que sirve para obtener qué elementos se repetirán segun el Datatable
                Dim tmpdatatable As DataTable
                'ponemos una condición para la tabla detalle (DETAILS) y sólo tomaremos para crecer las addendas las
                'líneas que no han sido marcadas como excluidas (ExcluirDelCFD <> 1)
                If TableName.ToLower.Trim = "details" Then
                    ' Excluded detail lines (ExcluirDelCFD = 1) produce no copy, and a null flag
                    ' counts as included. With no line left the table stays empty, since
                    ' CopyToDataTable throws on an empty row set.
                    Dim drIncluded As DataRow() = Data.Tables(TableName).Copy.Select(String.Format("(ExcluirDelCFD<>{0} or ExcluirDelCFD is {1})", "1", "null"))
                    tmpdatatable = If(drIncluded.Length > 0, drIncluded.CopyToDataTable, Data.Tables(TableName).Clone)
                Else
                    'si es cualquier otro, se tomaran todos los registros del datatable
                    tmpdatatable = Data.Tables(TableName).Copy
                End If
                'para cada registro del datatable, crearemos un detalle (addenda) por separado
                For Each rw As DataRow In tmpdatatable.Rows
                    'ingresamos el detalle <rw> al datatable <TableName>
                    Data.Tables(TableName).Rows.Clear()
                    ' ImportRow copies the values into the now-empty table, while the row objects
                    ' stay in the temporary copy, so clearing loses nothing. The section must have
                    ' a first child to clone; by default XmlDocument drops whitespace-only text,
                    ' so that child is normally the row template.
                    Data.Tables(TableName).ImportRow(rw)
                    'clonamos el preplanted <child>
                    Dim ChildComponent As XmlNode = child.FirstChild.Clone()
                    'asignamos los valores de los campos del registro actual al nodo <ChildComponent>
                    PaserXmlChilds(ChildComponent, Data)
                    'agregamos el nodo <ChildComponent> al padre del nodo <child> original que está en el template
                    Parent.InsertBefore(ChildComponent, CurrentNode)
                Next
                'removemos el nodo <NodeName> del template
                Parent.RemoveChild(CurrentNode)

                'al Data.Tables(Tablename), le volvemos a insertar todos los registros de tmpdatatable
                Data.Tables(TableName).Rows.Clear()
                ' The table is refilled from the temporary copy, so after a Details pass it holds
                ' only the included lines.
                For Each rw As DataRow In tmpdatatable.Rows
                    Data.Tables(TableName).ImportRow(rw)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps at most one of Cita and FolioNotaEntrada when either has content. A Cita whose text is
    ''' a positive number removes the first FolioNotaEntrada and PedidoEmitidoProveedor elements;
    ''' otherwise a non-empty FolioNotaEntrada removes Cita. So Cita 12 removes the other two, Cita
    ''' 0 with FolioNotaEntrada A5 removes Cita, and both empty remove nothing. Errors are written
    ''' to the console and rethrown with a message prefix.
    ''' </summary>
    Private Sub VerifyPieDeCamionAddenda(ByVal Node As XmlNode)
        Try
            If Not Node Is Nothing Then
                Dim xmlAttribute As XmlNode = Nothing
                Dim xmlAttributeSuc As XmlNode = Nothing
                Dim xmlAttributePed As XmlNode = Nothing
                xmlAttribute = Node.SelectSingleNode("//Cita")
                xmlAttributeSuc = Node.SelectSingleNode("//FolioNotaEntrada")
                If Not xmlAttribute Is Nothing AndAlso Not String.IsNullOrEmpty(xmlAttribute.InnerText) AndAlso IsNumeric(xmlAttribute.InnerText) AndAlso CInt(xmlAttribute.InnerText) > 0 Then
                    xmlAttributeSuc = Node.SelectSingleNode("//FolioNotaEntrada")
                    xmlAttributePed = Node.SelectSingleNode("//PedidoEmitidoProveedor")
                    If Not xmlAttributeSuc Is Nothing Then
                        xmlAttributeSuc.ParentNode.RemoveChild(xmlAttributeSuc)
                        ' Clearing the reference stops the second block from also removing Cita.
                        xmlAttributeSuc = Nothing
                    End If
                    If Not xmlAttributePed Is Nothing Then
                        xmlAttributePed.ParentNode.RemoveChild(xmlAttributePed)
                    End If
                End If
                If Not xmlAttributeSuc Is Nothing AndAlso Not String.IsNullOrEmpty(xmlAttributeSuc.InnerText) Then
                    xmlAttribute = Node.SelectSingleNode("//Cita")
                    If Not xmlAttribute Is Nothing Then
                        xmlAttribute.ParentNode.RemoveChild(xmlAttribute)
                    End If
                End If
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_operacionBAL_lorvavex.VerifyPieDeCamionAddenda: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds namespace information to the merged document's root for certain receiver RFCs taken
    ''' from AddendaInfo.Rfc after trimming. Most branches append a fixed namespace and
    ''' schema-location pair to the root's xsi:schemaLocation attribute and insert the matching
    ''' xmlns declaration just before it; two branches only insert the declaration. The appending
    ''' branches change that attribute's value directly, so the root must carry it.
    ''' MergeCfdAndAddenda later strips some of these declarations from the serialized Addenda text.
    ''' </summary>
    Private Sub SchemaAtribute(ByVal Document As XmlDocument, ByVal AddendaInfo As CLS_AddendaInfo)
        Dim xmlBal As New PROCNASA.BusinessLayer.CLS_Xml
        Dim xmlAttribute As XmlAttribute = xmlBal.GetDocumentAttribute(Document, "xsi:schemaLocation")
        If AddendaInfo.Rfc.Trim() = "CSU090415RC2" Then
            Dim xmlAttributeCurrent As XmlAttribute
            xmlAttributeCurrent = xmlAttribute
            xmlAttribute.Value = xmlAttributeCurrent.Value & " http://www.tiendasneto.com/ap addenda_prov.xsd"

            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:ap")
            xmlAttributeKeep.Value = "http://www.tiendasneto.com/ap"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "IJD840224QD2" Or AddendaInfo.Rfc.Trim() = "SAJ991215FTA" Or AddendaInfo.Rfc.Trim() = "JDC960417VA1" Or AddendaInfo.Rfc.Trim() = "MJD960223MV9" Then
            Dim xmlAttributeCurrent As XmlAttribute
            xmlAttributeCurrent = xmlAttribute
            xmlAttribute.Value = xmlAttributeCurrent.Value & " http://www.buzone.com.mx/XSD/AddendaJohnDeere/A http://www.buzone.com.mx/XSD/AddendaJohnDeere/A/Addenda.xsd"

            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:ext")
            xmlAttributeKeep.Value = "http://www.buzone.com.mx/XSD/AddendaJohnDeere/A"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "ATP991015NQ3" Then
            Dim xmlAttributeCurrent As XmlAttribute
            xmlAttributeCurrent = xmlAttribute
            xmlAttribute.Value = xmlAttributeCurrent.Value & " http://www.axosnet.com/ns/addenda/amrec http://www.axosnet.com/schema/xsd/Addenda_AMREC_v2.0.xsd"

            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:amrec")
            xmlAttributeKeep.Value = "http://www.axosnet.com/ns/addenda/amrec"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "EMI790601FN5" Then
            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:if")
            xmlAttributeKeep.Value = "https://www.interfactura.com/Schemas/Documentos"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "COP920428Q20" Then
            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:ns3")
            xmlAttributeKeep.Value = "https://www.interfactura.com/Schemas/Documentos"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "OFU910626UQ0" Then
            Dim xmlAttributeCurrent As XmlAttribute
            xmlAttributeCurrent = xmlAttribute
            xmlAttribute.Value = xmlAttributeCurrent.Value & " http://proveedores.alsuper.com/CFD http://proveedores.alsuper.com/addenda/1.xsd"

            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:alsuper")
            xmlAttributeKeep.Value = "http://proveedores.alsuper.com/CFD"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "ETN9102079WA" Then
            Dim xmlAttributeCurrent As XmlAttribute
            xmlAttributeCurrent = xmlAttribute
            xmlAttribute.Value = xmlAttributeCurrent.Value & " http://fe.redcitec.com.mx/cfd/Addendaxsd http://fe.redcitec.com.mx/cfd/Addendaxsd/AddendaIAMSA.xsd"

            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:xs")
            xmlAttributeKeep.Value = "http://fe.redcitec.com.mx/cfd/Addendaxsd"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If

        If AddendaInfo.Rfc.Trim() = "SME000125CK8" Then
            Dim xmlAttributeCurrent As XmlAttribute
            xmlAttributeCurrent = xmlAttribute
            xmlAttribute.Value = xmlAttributeCurrent.Value & " https://webapps2.sanmina-sci.com/partners-access https://webapps2.sanmina-sci.com/partners-access/addenda-sanmina.xsd"

            Dim xmlAttributeKeep As XmlNode = Document.CreateAttribute("xmlns:SANMINA")
            xmlAttributeKeep.Value = "https://webapps2.sanmina-sci.com/partners-access"
            Document.DocumentElement.Attributes.InsertBefore(xmlAttributeKeep, xmlAttribute)
        End If
    End Sub

    ''' <summary>
    ''' Replaces each [Table.Column] or [Table.Column(format)] token in ValueString with the value
    ''' in row 0 of that table and returns the trimmed result. Tokens are found left to right and
    ''' collected, then replaced in the original string at the end; Replace handles every
    ''' occurrence, so a repeated token resolves once. A lookup or format failure turns only that
    ''' token into [Token::CampoInvalido]. A failure outside the inner Try, such as a missing Header
    ''' table or a ] before the first [, makes the whole result [ERROR FIELD].
    ''' </summary>
    Public Function PaserStringData(ByVal ValueString As String, ByVal Data As DataSet) As String
        Dim Result As String
        Try
            Dim TempValue As String
            Dim Sql_Table As String = ""
            Dim Sql_column As String
            Dim Sql_Format As String
            Dim FieldList As New List(Of PROCNASA.BusinessLayer.CLS_BaseDataObject.FieldValue)
            Dim FieldValue As PROCNASA.BusinessLayer.CLS_BaseDataObject.FieldValue
            Dim TextTmp As String = ValueString
            Dim iStartPos As Integer
            Dim istartFormat As Integer
            Dim iEndPos As Integer
            Dim FieldName As String
            Dim iFindTotal As Integer = 0
            Dim Paridad As Double
            Dim NumericFormat As String = ""

            Dim CrFormat As String
            While TextTmp.Length > 0
                FieldValue = New PROCNASA.BusinessLayer.CLS_BaseDataObject.FieldValue
                'Buscamos el corchete de apertura, que sera el inicio del campo
                iStartPos = TextTmp.IndexOf("[")
                'Buscamos el corchete de cierre, que sera el final del campo
                iEndPos = TextTmp.IndexOf("]")
                'Buscamos la marca (*) o ($) que indica la conversion por paridad
                iFindTotal = InStr(TextTmp, "(*)")
                ' The conversion marker is searched for in the whole remaining text, not just the
                ' current token, so in "[Header.A] [Header.B(*)]" the value of A is converted as
                ' well.
                If (iFindTotal <= 0) Then iFindTotal = InStr(TextTmp, "($)")
                'Si se encontraron ambos corchetes se procesa el campo
                If iStartPos >= 0 AndAlso iEndPos > 0 Then
                    ' The token text sits between the brackets: for [Details.Cantidad(#,##0.00)]
                    ' the table is Details, the column is Cantidad and the format is #,##0.00.
                    FieldName = TextTmp.Substring(iStartPos + 1, (iEndPos - iStartPos) - 1)
                    istartFormat = FieldName.IndexOf("(")
                    Dim iEndFormat As Int32 = FieldName.IndexOf(")")
                    Sql_Format = ""
                    Try
                        Sql_Table = FieldName.Substring(0, FieldName.IndexOf(".")).Trim
                        If istartFormat < 0 AndAlso iEndFormat < 0 Then
                            Sql_column = FieldName.Substring(FieldName.IndexOf(".") + 1).Trim
                        Else
                            Sql_column = FieldName.Substring(FieldName.IndexOf(".") + 1, (istartFormat - (FieldName.IndexOf(".") + 1))).Trim
                            Sql_Format = FieldName.Substring(istartFormat + 1, (iEndFormat - (istartFormat + 1)))
                        End If
                        FieldValue.FieldName = String.Format("[{0}]", FieldName)
                        ' An empty, $ or * format gives the raw trimmed text. $ and * only mark
                        ' the token for conversion, and Sql_Format is cleared so that the
                        ' conversion uses its default pattern. A format starting with @ calls
                        ' ParseFunction, and anything else goes to the Visual Basic Format
                        ' function.
                        If (Sql_Format = String.Empty Or Sql_Format = "$" Or Sql_Format = "*") Then
                            FieldValue.FieldValue = Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column).ToString.Trim
                            FieldValue.FieldType = Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column).GetType()

                            Sql_Format = ""
                        ElseIf Mid(Sql_Format, 1, 1) = "@" Then
                            FieldValue.FieldValue = ParseFunction(Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column).ToString.Trim, Sql_Format)
                            FieldValue.FieldType = Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column).GetType()
                        Else
                            FieldValue.FieldValue = Format(Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column).ToString.Trim, Sql_Format)
                            ' Formatting the typed field object lets numeric and date patterns
                            ' apply to the value itself.
                            FieldValue.FieldValue = Format(Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column), Sql_Format)
                            FieldValue.FieldType = Data.Tables.Item(Sql_Table).Rows(0).Item(Sql_column).GetType()
                        End If
                    Catch ex As Exception
                        FieldValue.FieldName = String.Format("[{0}]", FieldName)
                        FieldValue.FieldValue = String.Format("[{0}::CampoInvalido]", FieldName)
                        FieldValue.FieldType = FieldValue.FieldValue.GetType
                    Finally

                        ' Runs after both success and failure. A value is divided by
                        ' Header.Paridad only when the table is not Cfd, the field is an Int32,
                        ' Double or String holding a number, Paridad is above 1 and a (*) or ($)
                        ' marker was found. [Header.Total($)] with Total 1000 and Paridad 20
                        ' becomes 50.00 through the default pattern #######0.00. DBNull values,
                        ' and any value when Paridad is 1, pass through unchanged.
                        Dim qrHeader As DataTable
                        qrHeader = Data.Tables("Header")
                        Paridad = Val(qrHeader.Rows(0)("Paridad").ToString)

                        ' En tablas CFD los campos numericos no requiren cambiar de formato de la moneda. Los signos puntuacion se asignan con Sql_Format
                        If Sql_Table <> "Cfd" AndAlso ((FieldValue.FieldType.Name = "Int32" OrElse FieldValue.FieldType.Name = "Double" OrElse FieldValue.FieldType.Name = "String") AndAlso IsNumeric(FieldValue.FieldValue)) AndAlso Paridad > 1 AndAlso iFindTotal > 0 Then
                            FieldValue.FieldValue = (CDbl(FieldValue.FieldValue) / Paridad).ToString(IIf(Sql_Format = String.Empty, "#######0.00", Sql_Format))
                            FieldList.Add(FieldValue)
                        Else
                            FieldList.Add(FieldValue)
                        End If
                    End Try

                    ' Scanning resumes after the closing bracket; text without a further bracket
                    ' pair ends the loop.
                    TextTmp = TextTmp.Substring(iEndPos + 1)
                Else
                    TextTmp = ""
                End If
            End While
            '-- realizamos el replace de los campos --'
            For Each FieldValue In FieldList
                ValueString = ValueString.Replace(FieldValue.FieldName, FieldValue.FieldValue)
            Next
            Result = ValueString.Trim
        Catch ex As Exception
            Result = "[ERROR FIELD]"
        End Try
        Return Result
    End Function

    '/// <summary>
    '/// Combina el CFDXML con su addenda
    '/// </summary>
    '/// <param name="CfdInfo">Parámetro cfd con el XML</param>
    '/// <param name="Addenda">Addenda creada en XML</param>
    Public Overridable Sub MergeCfdAndAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal Addenda As CLS_AddendaInfo)
        ' Appends AddendaInfo.Addenda to the CFD XML and rewrites CfdInfo.CFDXML; an empty or
        ' blank addenda leaves it unchanged. The fragment goes under the root, or under the first
        ' cfdi:Complemento for versions 3.0 and 3.2 when AddendaComplemento parses to 1. After
        ' SchemaAtribute adjusts the root, the document is serialized and then patched as text.
        ' Each Replace below therefore matches only the exact attribute order and quoting that the
        ' writer produced.
        Try
            If Not (Addenda.Addenda.Trim = String.Empty) Then
                Dim objDoc As New XmlDocument

                objDoc.LoadXml(CfdInfo.CFDXML.Trim)

                '-- Se crea el fragmento de la addenda
                Dim objRoot As XmlNode = objDoc.DocumentElement
                If (CfdInfo.Version = "3.0" Or CfdInfo.Version = "3.2") AndAlso Val(Addenda.AddendaComplemento) = 1 Then
                    ' GetElementsByTagName matches the qualified name, so only a Complemento
                    ' written with the cfdi prefix is found; without one, the addenda goes under
                    ' the root.
                    Dim objChilds As XmlNodeList = objDoc.GetElementsByTagName("cfdi:Complemento")
                    If objChilds IsNot Nothing AndAlso objChilds.Count > 0 Then
                        objRoot = objChilds(0)
                    End If
                End If

                Dim objFragment As XmlDocumentFragment = objDoc.CreateDocumentFragment()
                ' Parsing the addenda text as a fragment accepts several top-level elements;
                ' malformed text throws and reaches the caller through the rethrow.
                objFragment.InnerXml = Addenda.Addenda.Trim
                '-- Se agrega el fragmento que contiene la addenda
                objRoot.AppendChild(objFragment)

                SchemaAtribute(objDoc, Addenda)

                Dim writer As New System.IO.StringWriter()
                Dim xmlNewDoc As New Xml.XmlTextWriter(writer)
                objDoc.WriteTo(xmlNewDoc)

                ' The general configuration is a shared global loaded on first use; it decides
                ' below whether the Addenda and Complemento tags get the cfdi: prefix.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = (New CLS_GeneralConfigBAL()).LoadGeneralConfiguracion()
                End If

                CfdInfo.CFDXML = writer.ToString
                ' These replacements strip the listed namespace declarations when they appear on
                ' the Addenda start tag.
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:amrec=""http://www.axosnet.com/ns/addenda/amrec""", "Addenda")
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:ns3=""https://www.interfactura.com/Schemas/Documentos""", "Addenda")
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:xs=""http://fe.redcitec.com.mx/cfd/Addendaxsd""", "Addenda")
                ' An Addenda start tag carrying an empty default namespace becomes <cfdi:Addenda>
                ' for CFDI and CFDI32 configurations and plain <Addenda> otherwise. IIf evaluates
                ' both branches, which has no effect here because both are constants.
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda xmlns="""">", IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32, "<cfdi:Addenda>", "<Addenda>"))

                ' Receiver-specific clean-up on the addenda element; both orders of the two
                ' attributes are matched, since Replace needs the exact text.
                If Addenda.Rfc = "CSU090415RC2" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ap:ap xmlns:ap=""http://www.tiendasneto.com/ap"" schemaLocation=""http://www.tiendasneto.com/ap addenda_prov.xsd"" ", "ap:ap ")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ap:ap schemaLocation=""http://www.tiendasneto.com/ap addenda_prov.xsd"" xmlns:ap=""http://www.tiendasneto.com/ap"" ", "ap:ap ")
                End If

                If Addenda.Rfc = "IJD840224QD2" Or Addenda.Rfc = "SAJ991215FTA" Or Addenda.Rfc = "JDC960417VA1" Or Addenda.Rfc = "MJD960223MV9" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ext:addendaJohnDeere xmlns:ext=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A"" schemaLocation=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A http://www.buzone.com.mx/XSD/AddendaJohnDeere/A/Addenda.xsd""", "ext:addendaJohnDeere")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ext:addendaJohnDeere schemaLocation=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A http://www.buzone.com.mx/XSD/AddendaJohnDeere/A/Addenda.xsd"" xmlns:ext=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A""", "ext:addendaJohnDeere")
                End If

                ' This RFC is compared case-insensitively, unlike the = tests around it, and the
                ' matching attribute text is removed entirely.
                If String.Compare(Addenda.Rfc, "ANE140618P37", True) = 0 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:xsi=""http://www.amazon.com.mx/AmazonAddenda http://repository.edicomnet.com/schemas/mx/cfd/addenda/AmazonAddenda.xsd""", "")
                End If

                If Addenda.Rfc = "EUM000707DQ2" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:eu=""http://factura.envasesuniversales.com/addenda/eu""", "xmlns:eu=""http://factura.envasesuniversales.com/addenda/eu"" xsi:schemaLocation=""http://factura.envasesuniversales.com/addenda/eu http://factura.envasesuniversales.com/addenda/eu/EU_Addenda.xsd""")
                End If

                If Addenda.Rfc = "DLI931201MI9" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Complemento xmlns:detallista=""http://www.sat.gob.mx/detallista"" xmlns=""""", "Complemento")
                End If

                If Addenda.Rfc = "SIH9511279T7" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Complemento xmlns:detallista=""http://www.sat.gob.mx/detallista""", "Complemento")
                End If

                If Addenda.Rfc = "OFU910626UQ0" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:alsuper=""http://proveedores.alsuper.com/CFD""", "Addenda")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda xmlns="""">", IIf(gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI Or gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32, "<cfdi:Addenda>", "<Addenda>"))
                End If

                ' Not over a chain of <> tests is true when the RFC equals any of the five listed
                ' values, and the OrElse adds a sixth. For those receivers, a bare schemaLocation
                ' attribute for one addenda schema gets its xsi: prefix.
                If Not (Addenda.Rfc <> "MME9710313Z4" _
                       AndAlso Addenda.Rfc <> "LEI870520PG8" _
                       AndAlso Addenda.Rfc <> "ICO890608CK8" _
                       AndAlso Addenda.Rfc <> "MAM940701FS0" _
                       AndAlso Addenda.Rfc <> "MAB911203RR7") _
                    OrElse Addenda.Rfc = "EXI860227BX0" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("schemaLocation=""http://recepcionfe.mabempresa.com/cfd/addenda/v1 http://recepcionfe.mabempresa.com/cfd/addenda/v1/mabev1.xsd""", "xsi:schemaLocation=""http://recepcionfe.mabempresa.com/cfd/addenda/v1 http://recepcionfe.mabempresa.com/cfd/addenda/v1/mabev1.xsd""")
                End If

                If Addenda.Rfc = "BSM970519DU8" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:xsischemaLocation=", "xsi:schemaLocation=")
                End If

                If Addenda.Rfc = "LCM061222S74" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Lowes>", "<Lowes xsi:schemaLocation=""www.colabora.com/Facturacion/addenda/AddendaLowesv1.0.xsd"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns=""www.colabora.com"">")
                End If

                If Addenda.Rfc = "SME000125CK8" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("SANMINA:AP xmlns:SANMINA=""https://webapps2.sanmina-sci.com/partners-access""", "SANMINA:AP")
                End If

                ' For this receiver, its addenda elements are moved into the cfdi prefix by
                ' renaming start and end tags; "<Pedido" also catches longer names that begin with
                ' Pedido.
                If Addenda.Rfc = "KFA920108ST8" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Klyns>", "<cfdi:Klyns>")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Klyns>", "</cfdi:Klyns>")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Pedido", "<cfdi:Pedido")
                End If

                ' Each of these conditions is true for CFDI, CFDI32, CFDI33 or CFDI40. The passes
                ' add cfdi: to Addenda start and end tags and to Complemento start tags. An
                ' already prefixed tag does not contain the searched text, so these passes do not
                ' double the prefix.
                If Not (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) _
                    OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda>", "<cfdi:Addenda>")
                End If
                If Not (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) _
                    OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda ", "<cfdi:Addenda ")
                End If
                If Not (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) _
                    OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Addenda>", "</cfdi:Addenda>")
                End If
                If Not (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) _
                    OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Complemento", "<cfdi:Complemento")
                End If
                ' AndAlso binds tighter than OrElse, so this reads as CFDI, CFDI32 or CFDI33,
                ' OrElse CFDI40 together with the listed RFC; the closing-tag pass below follows
                ' the same rule.
                If Not (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) _
                    OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) _
                    AndAlso (Addenda.Rfc = "DLI931201MI9") Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Complemento>", "<cfdi:Complemento>")
                End If
                If Not (gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI32 _
                       AndAlso gGeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33) _
                    OrElse (gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) _
                    AndAlso (Addenda.Rfc = "DLI931201MI9") Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Complemento>", "</cfdi:Complemento>")
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#Region "ShellFunciones"

    Private Function ParseFunction(ByVal value As String, ByVal parameters As String) As String
        Try
            Dim Params() = parameters.Split(",")

            Select Case Mid(Params(0), 2).ToUpper
                Case "MID"
                    Return Mid(value, CInt(Params(1)), CInt(Params(2)))
                Case "PADR"
                    Return value.PadRight(CInt(Params(1)), CChar(Params(2).ToString.Replace("'", "")))

                Case "PADL"
                    Return value.PadLeft(CInt(Params(1)), CChar(Params(2).ToString.Replace("'", "")))
                Case Else
                    Return value
            End Select


        Catch ex As Exception
            Return "[ERROR FUNTION]"
        End Try
    End Function

#End Region
#End Region
#End Region

#Region "BOOK Methods"

    '/// <summary>
    '/// Crea una collección de campos de cliente
    '/// </summary>
    '/// <returns>Colección con los campos de éste libro</returns>
    Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

        ' Defines the nine section-E fields of the addenda book's template, each with position,
        ' label, type and size. The field names are the ones other methods here look up: RFC for
        ' the client help, AddendaType for the type help and AddendaXmlFile for the stored
        ' template file. AddendaBookId, AddendaViewId, AddendaComplemento and IsAddendaGeneral
        ' default to 0. Errors are rewrapped with a method prefix.
        Try
            Dim FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim objCLS_Template_Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "RFC :"
                .Documentation = "RFC del Cliente"
                .FieldName = "RFC"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 20
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 150
                .BaseField = 1
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Nombre: "
                .Documentation = "Nombre Comercial del Cliente"
                .FieldName = "NombreComercial"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 60
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 500
                .BaseField = 2
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Tipo Comprobante: "
                .Documentation = "Tipo de Comprobante que se utilizará para la addenda."
                .FieldName = "TipoComprobante"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Addenda [Xml] :"
                .Documentation = "Archivo Addenda del Cliente"
                .FieldName = "AddendaXmlFile"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 500
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "Tipo Addenda :"
                .Documentation = "Tipo de addenda utilizada para el cliente."
                .FieldName = "AddendaType"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 25
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 120
                .DefaultValue = "0"
                .Description = "Book Addenda :"
                .Documentation = "Book donde se configura la addenda."
                ' GetDataForAddenda reads this value: above 0, it triggers the lookup of the
                ' linked addenda document.
                .FieldName = "AddendaBookId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 30
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 140
                .DefaultValue = "0"
                .Description = "Vista Addenda :"
                .Documentation = "Vista que se utilizará para desplegar la captura de datos para esta addenda."
                .FieldName = "AddendaViewId"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 200
                .DefaultValue = "0"
                .Description = "Es Addenda/Complemento :"
                .Documentation = "Si es addenda normal = 0, addenda complemento incluida en la cadena original = 1"
                ' MergeCfdAndAddenda reads this value: 1 places the addenda under cfdi:Complemento
                ' for versions 3.0 and 3.2.
                .FieldName = "AddendaComplemento"
                .FieldType = "NUMERO"
                .isMandatory = False
                .Length = 50
                .Letter = "D"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 35
                .Width = 50
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            objCLS_Template_Fields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With objCLS_Template_Fields
                .Coord_X = 0
                .Coord_Y = 220
                .DefaultValue = "0"
                .Description = "Es Addenda/General :"
                .Documentation = "Si es addenda normal = 0, addenda general incluida en todos los XML generados = 1"
                .FieldName = "IsAddendaGeneral"
                .FieldType = "SINO"
                .isMandatory = False
                .Length = 50
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 40
                .Width = 50
            End With
            FieldCollection.Add(objCLS_Template_Fields)

            Return FieldCollection
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaBAL.GetFieldCollection: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try

    End Function

    '/// <summary>
    '/// Crea una instancia del libro de addendas
    '/// </summary>
    '/// <param name="AssemblyName"></param>
    '/// <returns></returns>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

        ' Packages the book metadata and its template for the book framework. The book starts at
        ' folio 1, is active and records the current global user as last user, and its template
        ' carries the field list and TemplateVersion. A missing global user surfaces as an
        ' exception rewrapped with the method prefix.
        Try
            Dim objCLS_Template As CoreFoundation.eBook.BusinessLayer.CLS_Template
            Dim objCLS_BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            Dim Description As String = "Book para almacenar la relación de addendas con los clientes."

            objCLS_BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()

            With objCLS_BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                .Name = BookName
                .Description = "Addendas"
                .Status = (CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active)
            End With

            objCLS_Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template

            With objCLS_Template
                .Description = BookName
                .Fields = GetFieldCollectionStructure()
                .Version = TemplateVersion
            End With

            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, objCLS_BookInfo, Description, objCLS_Template)
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaBAL.GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        
    End Function

#End Region

#Region "BOOK HELP CONFIGURATION"

    '/// <summary>
    '/// Verifica que exista la ayuda del tipo de addenda
    '/// </summary>
    '/// <returns></returns>
    '/// <remarks></remarks>
    Public Sub VerifyHelpInFieldAddendaType()
        ' Same pattern as VerifyClientHelpInFieldAddenda, applied to the AddendaType field with
        ' the help configured by CLS_AddendaTypeBAL. The help and book lookups run before the Try,
        ' so their exceptions propagate directly, with the same effect as the rethrow.
        Dim HelpId As Integer
        Dim FieldsCollection As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

        HelpId = CLS_AddendaTypeBAL.GetAddendaTypeHelpConfiguration()

        Dim objCLS_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim objCLS_BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        objCLS_BookInfo = objCLS_Book.GetBook(BookName)

        Dim objCLS_FieldsTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

        Try
            With objCLS_FieldsTemplate
                .FieldName = "AddendaType"
                .SectionType = "E"
                .TemplateId = objCLS_BookInfo.TemplateId
            End With

            FieldsCollection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(objCLS_FieldsTemplate)

            If Not FieldsCollection Is Nothing AndAlso FieldsCollection.Count > 0 Then
                objCLS_FieldsTemplate = FieldsCollection(0)
                With objCLS_FieldsTemplate
                    .HelpId = HelpId
                    .Save()
                End With
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#End Region

#Region "Métodos para el manejo de Addendas en los documentos Fiscales XML"

    '/// <summary>
    '/// Verifica si un XML ya ha sido cargado con un Addenda
    '/// </summary>
    '/// <param name="CFDXML">String con el contenido del XML a revisar</param>
    '/// <returns>Si ya contiene una Addenda, regresa un valor <b>True</b>, de lo contrario regresará <b>False</b></returns>
    '/// <remarks></remarks>
    Public Function CFDXMLAlreadyHasAddenda(ByVal CFDXML As String) As Boolean
        ' True when GetAddendaNode finds a non-empty addenda child of the root. An empty or
        ' unparsable XML string does not yield False: GetAddendaNode throws and the error is
        ' rewrapped once more here.
        Try
            Dim Node As XmlNode = GetAddendaNode(CFDXML)

            If Not Node Is Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaBAL.InstallBackgroundImage: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    '/// <summary>
    '/// Regresa el Nodo Addenda del XML EFx
    '/// </summary>
    '/// <param name="CFDXML">String que contiene el XML</param>
    '/// <returns>Nodo Addenda</returns>
    '/// <remarks>El XML debe estar habilitado para ser analizado por las rutinas de lectura de nodos XML</remarks>
    Public Function GetAddendaNode(ByVal CFDXML As String) As XmlNode
        ' Parses the XML and returns the first direct child of the root whose name contains
        ' Addenda and that has child nodes. The match is case-sensitive, so cfdi:Addenda matches,
        ' while an empty <cfdi:Addenda/> is ignored and Nothing is returned. The node belongs to a
        ' new document, not to the caller's string. An empty input, unparsable XML or a root
        ' without children throws, with messages stacked by the inner Throw and the outer rewrap.
        Dim Nodo As XmlNode = Nothing
        Try
            'la siguiente llamada contiene una función de eliminación de caracteres que bloquean el parseo de la Addenda XML
            If Not String.IsNullOrEmpty(CFDXML) Then
                ' The replaced spelling stays in the parsed document, so RemoveAddendaNode, which
                ' serializes that document, writes the unaccented word back into the comprobante.
                CFDXML = CFDXML.Replace("Antigüedad", "Antiguedad")
                Dim doc As New XmlDocument
                Try
                    doc.LoadXml(CFDXML)
                Catch ex As Exception
                    Throw New Exception("GetAddendaNode: Error al intentar cargar el XML...")
                End Try
                If Not doc Is Nothing AndAlso Not doc.DocumentElement Is Nothing Then
                    Dim xmlNode As XmlNode = doc.DocumentElement
                    If Not xmlNode Is Nothing AndAlso xmlNode.ChildNodes IsNot Nothing AndAlso xmlNode.ChildNodes.Count > 0 Then
                        For Each ChlNode As XmlNode In xmlNode.ChildNodes
                            If InStr(ChlNode.Name, "Addenda") > 0 AndAlso ChlNode.HasChildNodes Then
                                Nodo = ChlNode
                                Exit For
                            End If
                        Next
                    Else
                        Throw New Exception("El XML no es válido.")
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaBAL.GetAddendaNode: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return Nodo
    End Function

    ''' <summary>
    ''' Removes the addenda node found by GetAddendaNode, stores the reserialized XML in
    ''' ComprobanteInfo.CFDXML and returns True. When no addenda node is found, the function reaches
    ''' its end and returns the Boolean default, False, leaving CFDXML as it was. A missing
    ''' comprobante or empty XML throws.
    ''' </summary>
    Public Function RemoveAddendaNode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            Dim Nodo As XmlNode

            If Not ComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                Nodo = GetAddendaNode(ComprobanteInfo.CFDXML)

                If Not Nodo Is Nothing Then
                    Dim Parent As XmlNode = Nodo.ParentNode
                    Dim Document As XmlDocument = Parent.OwnerDocument

                    Parent.RemoveChild(Nodo)

                    Dim writer As New System.IO.StringWriter()
                    Dim xmlNewDoc As New Xml.XmlTextWriter(writer)

                    Document.WriteTo(xmlNewDoc)

                    ComprobanteInfo.CFDXML = writer.ToString

                    Return True
                End If
            Else
                Throw New Exception("El comprobante no tiene Contenido.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

#End Region

End Class
End Namespace
