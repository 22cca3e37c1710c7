' Manages customer addenda definitions and turns an addenda XML template into the final addenda of
' a CFD. Persistence calls go straight to a data-access object, which also holds the connection
' string. ParseAddendaXml drives the fill: GetDataForAddenda builds a DataSet of company, client,
' document, stamp and grouped tables, then PaserXmlChilds and ParseXmlTable replace bracketed
' placeholders through PaserStringData and ParseFunction, and the filled text is written back to
' AddendaInfo.Addenda. MergeCfdAndAddenda runs afterwards; it appends that text to the CFD XML and
' applies per-RFC namespace and tag rewrites. The remaining methods define the addenda book's
' template and find or strip an existing addenda node.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports CFDLib.Bussines
Imports CFDLib.Extensions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace BusinessLayer

    ''' <summary>
    ''' Holds only the data-access object and a temp folder. ConnectionString has to be set before
    ''' any method that queries through SqlHelper or the book helpers, because those pass
    ''' Me.ConnectionString along.
    ''' </summary>
    Public Class CLS_AddendaBAL
        ''' <summary>
        ''' Name of the book that stores the addenda records. GetAddendaFromFile resolves it to a
        ''' header table name, the help-verification methods resolve it to book info, and
        ''' GetBookStructure uses it as both the book name and the template description.
        ''' </summary>
        Public Const BookName As String = "eFact_Addendas"

#Region "Members"
        ''' <summary>
        ''' Single holder of the connection string. The ConnectionString property reads and writes
        ''' it here, so replacing this object would also drop the configured connection.
        ''' </summary>
        Private m_AddendaDAL As CLS_AddendaDAO
        ''' <summary>
        ''' Base folder for files extracted by GetAddendaFromFile, which writes them under an
        ''' Addendas subfolder of it.
        ''' </summary>
        Private m_TempPath As String
        ''' <summary>
        ''' Assigned as the template version in GetBookStructure, so changing it changes the version
        ''' recorded for the addenda book template.
        ''' </summary>
        Public Const TemplateVersion As String = "4.2.0.6"
#End Region

#Region "Constructores"
        Public Sub New()
            ' The working directory is captured once here. A later change of the process directory
            ' does not move extracted files unless TempPath is set explicitly.
            m_TempPath = System.Environment.CurrentDirectory
            m_AddendaDAL = New CLS_AddendaDAO()
        End Sub

#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Has no backing field of its own. The value is stored on the DAO created in the
        ''' constructor, and every query in this class that needs a connection reads it back through
        ''' this property.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_AddendaDAL.ConnectionString
            End Get
            Set(value As String)
                m_AddendaDAL.ConnectionString = value
            End Set
        End Property

        Public Property TempPath As String
            Get
                Return m_TempPath
            End Get
            Set(value As String)
                m_TempPath = value
            End Set
        End Property
#End Region

#Region "Metodos Públicos"

        ''' <summary>
        ''' An Id of zero marks a new record, and Insert's return value is passed back as its Id.
        ''' Any other Id is updated in place and returned unchanged. A Nothing argument raises an
        ''' error. Every failure, DAO errors included, is written to the console and rethrown as a
        ''' new exception whose message is prefixed with the class and method name, so callers see
        ''' only the message text.
        ''' </summary>
        Public Function Save(AddendaInfo As CLS_AddendaInfo) As Integer
            Try
                If AddendaInfo IsNot Nothing Then
                    If AddendaInfo.Id = 0 Then
                        Return m_AddendaDAL.Insert(AddendaInfo)
                    Else
                        m_AddendaDAL.Update(AddendaInfo)
                        Return AddendaInfo.Id
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_AddendaBAL.Save: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Thin pass-through to the DAO. Lookups and table reads add no validation or wrapping
        ''' here, so DAO exceptions reach the caller as thrown.
        ''' </summary>
        Function GetAddenda(AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
            Return m_AddendaDAL.GetAddenda(AddendaInfo)
        End Function

        Function GetAddendasTable() As DataTable
            Return m_AddendaDAL.GetAddendasTable()
        End Function

        ''' <summary>
        ''' Returns the text of the XML attachment stored in the record's AddendaXmlFile header
        ''' field. It returns an empty string when the record has no attachment name, no attachment
        ''' data, or the extraction fails. The record is found through the book's header table, its
        ''' book id and the document numbered AddendaInfo.Id, whose CVE_ENC key identifies the
        ''' attachment. The attachment is copied to disk and read back rather than decoded in
        ''' memory.
        ''' </summary>
        Friend Function GetAddendaFromFile(AddendaInfo As CLS_AddendaInfo) As String
            Try
                Dim addendaXml As String = ""
                Dim cpeObj As String = New CLS_MAESTRA().GetHeaderTableName(BookName)
                Dim BookBAL As New CLS_Book() With {.ConnectionString = Me.ConnectionString}
                Dim BookId As Integer = BookBAL.GetBookId(cpeObj)
                Dim doc = New CLS_Book_Document(BookBAL.GetBook(BookId))
                doc.SetNumDocto(AddendaInfo.Id)
                ' Assumes SetNumDocto loaded at least one header row. An empty result raises here,
                ' and the outer handler rethrows it to the caller.
                Dim cveEnc As Integer = doc.dtEnc.Rows(0)("CVE_ENC")
                Dim fileAttachmentBAL = New CLS_FileFieldAttachmentBAL() With {.ConnectionString = Me.ConnectionString}
                ' Section "E" and the name AddendaXmlFile are the same section and field name that
                ' GetFieldCollectionStructure defines for the attachment field.
                Dim fileName As String = fileAttachmentBAL.GetFileName(BookId, "E", cveEnc, "AddendaXmlFile")
                Dim newFilePath As String
                If Not String.IsNullOrEmpty(fileName) Then
                    newFilePath = String.Format("{0}\Addendas\", Me.TempPath)
                    Dim dirInfo = New DirectoryInfo(newFilePath)
                    If Not dirInfo.Exists Then dirInfo.Create()
                    ' A 14-digit timestamp, running from year down to second, is prefixed to the
                    ' stored name. Repeated extractions of the same attachment therefore normally
                    ' go to separate files, but two extractions within the same second share one
                    ' path.
                    Dim prefix As String = Format(Now, "yyyyMMddHHmmss")
                    Dim newFile As String = newFilePath & prefix & fileName
                    ' Failures while fetching, writing or reading the attachment are not rethrown.
                    ' The message is shown in a dialog and the method returns addendaXml as it
                    ' stands, which is still empty because the read-back is the last step that
                    ' assigns it.
                    Try
                        Dim fileData() As Byte = fileAttachmentBAL.GetFileData(BookId, "E", cveEnc, "AddendaXmlFile")
                        If fileData IsNot Nothing Then
                            Call CLS_FileAccess.WriteFile(newFile, fileData)
                            addendaXml = GetFileContents(newFile, "")
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        Exit Try
                    End Try
                End If
                Return addendaXml
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function FindBy(AddendaInfo As CLS_AddendaInfo) As System.Collections.Generic.List(Of CLS_AddendaInfo)
            Return m_AddendaDAL.FindBy(AddendaInfo)
        End Function

        ''' <summary>
        ''' Used by GetDataForAddenda to find the document in the addenda configuration book that
        ''' belongs to a given operation. Only a positive result makes that method load the
        ''' AddendaHeader and AddendaDetail tables.
        ''' </summary>
        Public Function GetAddendaDocumentId(BookId As Integer, OperationId As Integer, OperationBookId As Integer) As Integer
            Return m_AddendaDAL.GetAddendaDocumentId(BookId, OperationId, OperationBookId)
        End Function

        Public Function GetAddendaDocumentIdTable(BookId As Integer, OperationId As Integer, OperationBookId As Integer) As DataTable
            Return m_AddendaDAL.GetAddendaDocumentIdTable(BookId, OperationId, OperationBookId)
        End Function

        Public Function GetAddendaTemplates() As List(Of CLS_AddendaInfo)
            Return m_AddendaDAL.GetAddendaTemplates
        End Function

        Public Sub AlterTableFieldAddenda()
            m_AddendaDAL.AlterTableFieldAddenda()
        End Sub

        ''' <summary>
        ''' Attaches the RFC help to the RFC header field of the addenda book template.
        ''' GetOrCreateRFCHelp supplies the help id first. The template field is then looked up by
        ''' name, section and template id, and only the first match is changed and saved. When no
        ''' field matches, nothing is written and no error is raised.
        ''' </summary>
        Public Sub VerifyClientHelpInFieldAddenda()
            Try
                Dim RfcHelpId As Integer = DefaultBooks.Client.GetOrCreateRFCHelp
                Dim BookInfo As CLS_BookInfo = (New CLS_Book).GetBook(BookName)
                Dim fields = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "RFC", .SectionType = "E", .TemplateId = BookInfo.TemplateId})

                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    Dim Field As CLS_Template_Fields = fields(0)
                    Field.HelpId = RfcHelpId
                    Field.Save()
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Sub

#End Region

#Region "Nuevo manejo de Addendas"
        ''' <summary>
        ''' Procesa el documento XML de addenda, sustituyendo los valores que tenga a partir de los 
        ''' datos CFD.
        ''' </summary>
        ''' <param name="CfdInfo"></param>
        ''' <param name="OperacionInfo"></param>
        ''' <param name="AddendaInfo"></param>
        ''' <remarks></remarks>
        Public Overridable Sub ParseAddendaXml(CfdInfo As CFDLib.Entities.CfdEntity, OperacionInfo As CLS_OperacionInfo, AddendaInfo As CLS_AddendaInfo)
            ' The order matters. The data has to exist before substitution. PaserXmlChilds fills
            ' every placeholder except those inside the iterative sections it skips, and
            ' ParseXmlTable then expands each of those sections once per row of its table.
            Try
                'Leer los datos necesarios para crear la addenda
                Dim DataForAddenda As DataSet = GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)

                'Cargar el xml original de la addenda
                Dim AddendaXML As New System.Xml.XmlDocument
                Try
                    ' The stored template must be well-formed XML. A parse error is rethrown with
                    ' the complete template text embedded in the message.
                    AddendaXML.LoadXml(AddendaInfo.Addenda)
                Catch ex As Exception
                    Throw New Exception(String.Format("No pudo cargarse el archivo de configuracion. {0}El error: {1}{0}La configuracion: {2}", Microsoft.VisualBasic.vbCrLf, ex.Message, AddendaInfo.Addenda))
                End Try
                'Localizar el nodo raiz
                Dim Node As Xml.XmlNode = AddendaXML.DocumentElement

                '-> Reemplazar los valores
                PaserXmlChilds(Node, DataForAddenda)
                'Reemplazar o crear los nodos que se usan para los arreglos iterativos.
                ParseXmlTable(Node, DataForAddenda, "ORDERS", "Orders")
                ' Each call expands only the first element with that name anywhere in the
                ' document, because ParseXmlTable searches with a descendant XPath. ORDERS runs
                ' first, so a DETAILS_CODEGROUPED section nested in an order row template is
                ' expanded only in the first generated order copy.
                ParseXmlTable(Node, DataForAddenda, "DETAILS_CODEGROUPED", "Details_CodeGrouped")
                ParseXmlTable(Node, DataForAddenda, "DETAILS", "Details")
                ParseXmlTable(Node, DataForAddenda, "AddendaDetail", "AddendaDetail")
                ' Section names and table names differ in case and sometimes in spelling; for
                ' example, CAJA_TARIMAS is filled from the TARIMAS table. Lookups succeed because
                ' DataSet table names match regardless of case when only one table has that name.
                ' A section whose table is absent is left as it is, placeholders included.
                ParseXmlTable(Node, DataForAddenda, "CAJA_TARIMAS", "Tarimas")

                ' Runs after all substitution because its Cita and FolioNotaEntrada checks read
                ' the filled-in text, not the placeholders.
                VerifyPieDeCamionAddenda(Node)

                'Asignar el objeto resultante a la información de la addenda 
                'y actualizar el campo texto que va a almacenar el contenido de la addenda final
                AddendaInfo.AddendaXml = AddendaXML
                ' The filled document is kept both as an XmlDocument and as a string that
                ' overwrites the original template text. A second run on the same object therefore
                ' finds only already filled text.
                Dim SW As IO.StringWriter = New IO.StringWriter
                Dim XW As XmlTextWriter = New XmlTextWriter(SW)
                AddendaXML.WriteTo(XW)
                AddendaInfo.Addenda = SW.ToString

                ' Company-specific cleanup on the serialized string. For certain series,
                ' zero-amount elements are removed by exact text match, so only an element written
                ' exactly with the value 0.00 disappears. For example, series NCE drops zero
                ' OCargos, ISH, Propina and TotalPagado; series Q drops only zero OCargos and ISH;
                ' series T drops only zero ISH.
                If DataForAddenda.Tables("EMPRESA").Rows(0)("RFC").ToString.ToUpper = "SIT930121K30" Then 'valido el RFC de la empresa
                    'Series para las que se debe ocultar la tasa de OC
                    Dim SeriesOculta As New List(Of String)(New String() {"E", "F", "Q", "S", "NCE", "NCF", "NCQ", "NCS"})
                    'Ocultar el OCargos
                    If SeriesOculta.Contains(DataForAddenda.Tables("CFD").Rows(0)("serie").ToString) Then
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<OCargos>0.00</OCargos>", "")
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<ISH>0.00</ISH>", "")

                        If DataForAddenda.Tables("CFD").Rows(0)("serie").ToString = "E" Or DataForAddenda.Tables("CFD").Rows(0)("serie").ToString = "NCE" Then
                            AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<Propina>0.00</Propina>", "")
                            AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<TotalPagado>0.00</TotalPagado>", "")
                        End If
                    End If
                    'Series para las que se debe ocultar la tasa de ISH
                    If DataForAddenda.Tables("CFD").Rows(0)("serie").ToString = "T" Or DataForAddenda.Tables("CFD").Rows(0)("serie").ToString = "NCT" Then
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("<ISH>0.00</ISH>", "")
                    End If
                End If



            Catch ex As Exception
                Throw ex
            End Try
        End Sub


        ''' <summary>
        ''' Lee y organiza en estructuras de datos los valores que se utilizan en la 
        ''' configuración generica de addendas
        ''' </summary>
        ''' <param name="CfdInfo"></param>
        ''' <param name="OperacionInfo"></param>
        ''' <param name="AddendaInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDataForAddenda(CfdInfo As CFDLib.Entities.CfdEntity, OperacionInfo As CLS_OperacionInfo, AddendaInfo As CLS_AddendaInfo) As DataSet
            Dim Dummy As New CLS_BaseDataObject
            Try
                ' Tables read by placeholders are Empresa, Cliente, Header, Details, EntregarA,
                ' Cfd, TARIMAS, DETAILS_CODEGROUPED and ORDERS. AddendaHeader, AddendaDetail and
                ' FolioPedidoCodigo are added when an addenda-book document exists. Header and
                ' Details are only queried when OperacionInfo is supplied, yet derived columns are
                ' added to them unconditionally below, so OperacionInfo must not be Nothing.
                Dim Result As New DataSet
                Dim CPEDal As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim strSQL As String
                Dim MiDataTable As DataTable
                Dim Row As DataRow

                'Obtener los datos que se requieran de la empresa
                strSQL = CPEDal.GetHeaderTableName("eFact_CompanyInfo")
                ' Only the first company row with a positive document number is taken. An empty
                ' result still yields an Empresa table, but ParseAddendaXml later reads its first
                ' row and fails there.
                MiDataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where (num_doc>0);", strSQL), Me.ConnectionString)
                MiDataTable.TableName = "Empresa"
                Result.Tables.Add(MiDataTable)
                If OperacionInfo IsNot Nothing Then
                    'Obtener los datos que se requieran del Cliente
                    strSQL = CPEDal.GetHeaderTableName("eClient")
                    ' Client rows are matched by the receiver's RFC. Single quotes are doubled so
                    ' the value stays inside the SQL string literal. Several clients may match,
                    ' and later code reads only the first.
                    MiDataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", strSQL, "RFC", Replace(OperacionInfo.Receptor.Rfc, "'", "''")), Me.ConnectionString)
                    MiDataTable.TableName = "Cliente"
                    Result.Tables.Add(MiDataTable)

                    'Obtener los datos que se requieran del Documento Padre, para este caso solo lo requiero para obtener la fecha 
                    'de vencimiento
                    strSQL = CPEDal.GetHeaderTableName(OperacionInfo.BookId)
                    ' The operation's own book supplies the header and detail tables. Both are
                    ' filtered by NUM_DOC equal to the operation id, and their table names are
                    ' resolved from the book id at run time.
                    MiDataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", strSQL, "NUM_DOC", OperacionInfo.Id), Me.ConnectionString)
                    MiDataTable.TableName = "Header"
                    Result.Tables.Add(MiDataTable)

                    'Obtengo los datos del detalle del CPE
                    strSQL = CPEDal.GetDetailTableName(OperacionInfo.BookId)
                    MiDataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", strSQL, "NUM_DOC", OperacionInfo.Id), Me.ConnectionString)
                    MiDataTable.TableName = "Details"
                    Result.Tables.Add(MiDataTable)
                End If

                'Ontener los datos de entrega a
                If Result.Tables("Cliente") IsNot Nothing AndAlso Result.Tables("Cliente").Rows.Count > 0 Then
                    ' Delivery data is looked up only when a client was found. The query uses the
                    ' first client's RFC and the Clave held in the header's EntregarAClave column,
                    ' which requires at least one Header row.
                    strSQL = CPEDal.GetHeaderTableName("efact_DeliveryInfo")
                    Dim whr As New Text.StringBuilder(String.Format("select * from {0} where num_doc>0 and {1}='{2}' ", strSQL, "RFC", Replace(Result.Tables("Cliente").Rows(0)("RFC").ToString.Trim, "'", "''")))
                    whr.Append(String.Format("and {0}='{1}';", "Clave", Replace(Result.Tables("Header").Rows(0)("EntregarAClave").ToString.Trim, "'", "''")))
                    MiDataTable = SqlHelper.ExecuteDatatable(whr.ToString, Me.ConnectionString)
                    MiDataTable.TableName = "EntregarA"
                    Result.Tables.Add(MiDataTable)
                End If

                'Agregar tabla con informacion del CFD
                MiDataTable = New DataTable("Cfd")
                MiDataTable.Columns.Add("CertificadoNumero", GetType(String))
                MiDataTable.Columns.Add("SelloDigital", GetType(String))
                MiDataTable.Columns.Add("NumeroAprobacion", GetType(Integer))
                MiDataTable.Columns.Add("AnioAprobacion", GetType(Integer))
                MiDataTable.Columns.Add("Serie", GetType(String))
                MiDataTable.Columns.Add("Folio", GetType(Integer))
                MiDataTable.Columns.Add("Fecha", GetType(DateTime))
                MiDataTable.Columns.Add("IsCancelled", GetType(Boolean))
                MiDataTable.Columns.Add("CadenaOriginal", GetType(String))
                'Complemento CFD
                MiDataTable.Columns.Add("UUID", GetType(String))
                MiDataTable.Columns.Add("FechaTimbrado", GetType(String))
                MiDataTable.Columns.Add("NoCertificadoSAT", GetType(String))
                MiDataTable.Columns.Add("SelloCFD", GetType(String))
                MiDataTable.Columns.Add("SelloSAT", GetType(String))

                Row = MiDataTable.NewRow
                Row("CertificadoNumero") = CfdInfo.NoCertificado.Trim
                Row("SelloDigital") = CfdInfo.Sello.Trim
                Row("NumeroAprobacion") = CfdInfo.ApprovalNumber
                Row("AnioAprobacion") = CfdInfo.ApprovalYear
                Row("Serie") = CfdInfo.Serie.Trim
                Row("Folio") = CfdInfo.Folio
                Row("Fecha") = CfdInfo.Fecha
                Row("CadenaOriginal") = CfdInfo.CadenaOriginal.Trim
                'llenar la datatable con la info del complemento CFD
                Dim fh As New FacturaHandler
                ' Parses the stamp out of CfdInfo.CFDXML and stores it back on CfdInfo. The
                ' caller's entity is therefore modified as a side effect of gathering addenda
                ' data.
                CfdInfo.TimbreFiscalDigital = fh.GetTimbreFiscalDigital(CfdInfo.CFDXML)
                Row("UUID") = CfdInfo.TimbreFiscalDigital.UUID
                Row("FechaTimbrado") = CfdInfo.TimbreFiscalDigital.FechaTimbrado.ToString
                Row("NoCertificadoSAT") = CfdInfo.TimbreFiscalDigital.noCertificadoSAT
                Row("SelloCFD") = CfdInfo.TimbreFiscalDigital.selloCFD
                Row("SelloSAT") = CfdInfo.TimbreFiscalDigital.selloSAT
                MiDataTable.Rows.Add(Row)
                Result.Tables.Add(MiDataTable)


                'Agregar columnas mágicas a la información de DataTables que se utilizarán como parte de la addenda
                '  a).-En Header se agregan las siguientes columnas:
                '       fCount, fItems, fCountLines, LETTERAMOUNT
                Result.Tables("HEADER").Columns.Add("fCOUNT", GetType(Integer))
                Result.Tables("HEADER").Columns.Add("fITEMS", GetType(Double))
                Result.Tables("HEADER").Columns.Add("fCOUNtLINES", GetType(Integer)) 'columna mágica para el # de líneas por página, es acumulado
                Result.Tables("HEADER").Columns.Add("LETTERAMOUNT", GetType(String))
                '
                '  b).-En Detalles se agregan las siguientes columnas:
                '       fIndex
                Result.Tables("DETAILS").Columns.Add("fINDEX", GetType(Integer))

                'Llenar columnas de Header
                Result.Tables("HEADER").Rows(0)("fCOUNT") = 0           'número de partidas
                Result.Tables("HEADER").Rows(0)("fITEMS") = 0           'total de items
                ' Amount in words of the header's TOTALAPAGAR value. The header must contain that
                ' column and a first row.
                Result.Tables("HEADER").Rows(0)("LETTERAMOUNT") = NumeroALetra(Result.Tables("HEADER").Rows(0)("TOTALAPAGAR")) 'Convertir total a pagar a letra

                'Llenar columnas de Detalle
                'Llenar los totales según la información de detalle
                If Result.Tables("DETAILS") IsNot Nothing Then
                    ' Rows flagged ExcluirDelCFD = "1" are neither numbered nor counted, and
                    ' fINDEX keeps the original position, so numbering can have gaps. Example:
                    ' three rows with Cantidad 2, 5 and 3, the second excluded, give fINDEX 1,
                    ' DBNull and 3, fCOUNT 2 and fITEMS 5.
                    For It As Integer = 0 To Result.Tables("DETAILS").Rows.Count - 1
                        If Result.Tables("DETAILS").Rows(It)("ExcluirDelCFD").ToString <> "1" Then
                            Result.Tables("DETAILS").Rows(It)("fINDEX") = It + 1                    'Llenar columna con el índex del detalle
                            Result.Tables("HEADER").Rows(0)("fCOUNT") += 1                          'Contador de partidas
                            Result.Tables("HEADER").Rows(0)("fITEMS") += Result.Tables("DETAILS").Rows(It)("Cantidad")            'Contador de items
                        End If
                    Next
                End If

                ' Line count is 16, plus 7 per counted detail, plus 8. Two counted details give 16
                ' + 14 + 8 = 38.
                Result.Tables("HEADER").Rows(0)("fCOUNtLINES") = 16 + (7 * Result.Tables("HEADER").Rows(0)("fCOUNT")) + 8

                'Agregar tabla de tarimas para la addenda
                'crear la nueva estructura de datos para las tarimas
                '#NoCajaTarimaDet, #CodBarraCajaDet, #SucDistribDet
                '--> usar el número de la tarima como campo clave
                MiDataTable = New DataTable("TARIMAS")
                MiDataTable.Columns.Add("fINDEX", GetType(Integer))
                MiDataTable.Columns.Add("fCOUNT", GetType(Integer))
                MiDataTable.Columns.Add("NoCajaTarimaDet", GetType(String))
                MiDataTable.Columns.Add("CodBarraCajaDet", GetType(String))
                MiDataTable.Columns.Add("SucDistribDet", GetType(String))

                Dim IndexTarima As Integer = 1
                Dim Filter As String
                Dim strNoCajaTarimaDet As String
                Dim strSucDistribDet As String
                Dim rows() As DataRow
                'Verificar que existe la columna buscada
                If Result.Tables("DETAILS") IsNot Nothing AndAlso Result.Tables("DETAILS").Rows.Count > 0 AndAlso Result.Tables("DETAILS").Columns.Contains("NoCajaTarimaDet") Then
                    'Agrupar los No. de cajadet
                    For n As Integer = 0 To Result.Tables("DETAILS").Rows.Count - 1
                        strNoCajaTarimaDet = Result.Tables("DETAILS").Rows(n)("NoCajaTarimaDet").ToString.Trim
                        strSucDistribDet = Result.Tables("DETAILS").Rows(n)("SucDistribDet").ToString.Trim
                        ' Both values are escaped by doubling single quotes, because
                        ' DataTable.Select parses the filter as an expression with quoted string
                        ' literals.
                        Filter = String.Format("{0} and {1}", String.Format("{0} = '{1}'", "NoCajaTarimaDet", Replace(strNoCajaTarimaDet, "'", "''")), String.Format("{0} = '{1}'", "SucDistribDet", Replace(strSucDistribDet, "'", "''"))) 'Para evitar numero duplicados
                        rows = MiDataTable.Select(Filter, "", DataViewRowState.CurrentRows)
                        If rows IsNot Nothing AndAlso rows.Length > 0 Then
                            Row = rows(0)
                            Row("fCOUNT") += 1
                        Else
                            Row = MiDataTable.NewRow
                            Row("fINDEX") = IndexTarima
                            Row("fCount") = 1
                            Row("NoCajaTarimaDet") = strNoCajaTarimaDet
                            Row("CodBarraCajaDet") = Result.Tables("DETAILS").Rows(n)("CodBarraCajaDet").ToString.Trim
                            Row("SucDistribDet") = Result.Tables("DETAILS").Rows(n)("SucDistribDet").ToString.Trim
                            MiDataTable.Rows.Add(Row)
                            IndexTarima += 1
                        End If
                    Next
                End If

                ' Added even when empty, so the CAJA_TARIMAS section is always processed. An empty
                ' table makes ParseXmlTable remove the section without producing any rows.
                Result.Tables.Add(MiDataTable)

                ' DETAILS_CODEGROUPED keeps one row per ClaveProducto. The first row of a product
                ' is copied whole, and later rows add into every Double column except
                ' ValorUnitario, treating DBNull as zero. Columns of other types keep the first
                ' row's values. Example: two rows of one product with Double Cantidad 2 and 3
                ' become one row with Cantidad 5. Excluded rows are grouped as well.
                MiDataTable = Result.Tables("DETAILS").Clone
                MiDataTable.TableName = "DETAILS_CODEGROUPED"
                'Recopilar los datos  del detalle por Modelo
                For n As Integer = 0 To Result.Tables("DETAILS").Rows.Count - 1
                    Dim ClaveProducto As String = Result.Tables("DETAILS").Rows(n)("ClaveProducto").ToString.Trim
                    'Buscar en el Datatable de arreglo iterativo
                    Filter = String.Format("{0} = '{1}'", "ClaveProducto", Replace(ClaveProducto, "'", "''"))
                    rows = MiDataTable.Select(Filter, "", DataViewRowState.CurrentRows)
                    If rows IsNot Nothing AndAlso rows.Length > 0 Then
                        Row = rows(0)
                        For Each Col As DataColumn In MiDataTable.Columns
                            If Col.DataType.Equals(GetType(Double)) AndAlso Col.ColumnName.Trim.ToUpper <> "ValorUnitario".Trim.ToUpper Then
                                Row(Col.ColumnName) = IIf(IsDBNull(Row(Col.ColumnName)), 0, Row(Col.ColumnName)) + IIf(IsDBNull(Result.Tables("DETAILS").Rows(n)(Col.ColumnName)), 0, Result.Tables("DETAILS").Rows(n)(Col.ColumnName))
                            End If
                        Next
                    Else
                        Row = MiDataTable.NewRow
                        For Each Col As DataColumn In MiDataTable.Columns
                            Row(Col.ColumnName) = Result.Tables("DETAILS").Rows(n)(Col.ColumnName)
                        Next
                        MiDataTable.Rows.Add(Row)
                    End If
                Next
                'Renumerar las partidas 
                Dim Tot As Integer = MiDataTable.Rows.Count
                For n As Integer = 1 To Tot
                    MiDataTable.Rows(n - 1).Item("fIndex") = n
                Next
                Result.Tables.Add(MiDataTable)

                'Agregar tabla de folios de orden de compra
                MiDataTable = New DataTable("ORDERS")
                MiDataTable.Columns.Add("fINDEX", GetType(Integer))
                MiDataTable.Columns.Add("fCOUNT", GetType(Integer))
                MiDataTable.Columns.Add("FolioPedido", GetType(String))
                'Agrupar los No. de pedido 
                Dim NombreColumna As String = "FolioPedido"

                ' For this license code the folio values are read from ObservacionesDET instead.
                ' They are still stored in the FolioPedido column of ORDERS, so templates keep the
                ' same placeholder.
                If CONFIG.LicenseCode = "257" Then
                    NombreColumna = "ObservacionesDET"
                End If

                Dim IndexOrder As Integer = 1
                'Verificar que existe la columna buscada
                If Result.Tables("DETAILS_CODEGROUPED") IsNot Nothing AndAlso Result.Tables("DETAILS_CODEGROUPED").Rows.Count > 0 AndAlso Result.Tables("DETAILS_CODEGROUPED").Columns.Contains(NombreColumna) Then
                    For n As Integer = 0 To Result.Tables("DETAILS_CODEGROUPED").Rows.Count - 1
                        Dim FolioPedido As String = Result.Tables("DETAILS_CODEGROUPED").Rows(n)(NombreColumna).ToString.Trim
                        'Buscar en el Datatable de arreglo iterativo
                        rows = MiDataTable.Select(String.Format("FolioPedido = '{0}'", Replace(FolioPedido, "'", "''")), "", DataViewRowState.CurrentRows)
                        If rows IsNot Nothing AndAlso rows.Length > 0 Then
                            Row = rows(0)
                            Row("fCOUNT") += 1
                        Else
                            Row = MiDataTable.NewRow
                            Row("fINDEX") = IndexOrder
                            Row("fCount") = 1
                            Row("FolioPedido") = FolioPedido
                            MiDataTable.Rows.Add(Row)
                            IndexOrder += 1
                        End If
                    Next
                End If
                Result.Tables.Add(MiDataTable)

                'Obtener los datos de la tabla de configuracion de addenda
                If AddendaInfo.AddendaBookId > 0 Then
                    Dim AddendaDocId As Integer = GetAddendaDocumentId(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)
                    If AddendaDocId > 0 Then
                        'Obtener la tabla de encabezado
                        strSQL = CPEDal.GetHeaderTableName(AddendaInfo.AddendaBookId)
                        MiDataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", strSQL, "num_doc", AddendaDocId), Me.ConnectionString)
                        MiDataTable.TableName = "AddendaHeader"
                        Result.Tables.Add(MiDataTable)

                        'Obtiene la tabla de detalles
                        strSQL = CPEDal.GetDetailTableName(AddendaInfo.AddendaBookId)
                        MiDataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and({1}='{2}');", strSQL, "num_doc", AddendaDocId), Me.ConnectionString)
                        MiDataTable.TableName = "AddendaDetail"
                        Result.Tables.Add(MiDataTable)

                        'Agregar columnas mágicas a la información de DataTables que se utilizarán como parte de la addenda
                        '  a).-En Header se agregan las siguientes columnas:
                        '       fCount, fItems, LETTERAMOUNT
                        Result.Tables("AddendaHeader").Columns.Add("fCOUNT", GetType(Integer))
                        Result.Tables("AddendaHeader").Columns.Add("fITEMS", GetType(Double))
                        Result.Tables("AddendaHeader").Columns.Add("LETTERAMOUNT", GetType(String))
                        '
                        '  b).-En Detalles se agregan las siguientes columnas:
                        '       fIndex
                        Result.Tables("AddendaDetail").Columns.Add("fINDEX", GetType(Integer))

                        'Llenar columnas de Header
                        Result.Tables("AddendaHeader").Rows(0)("fCOUNT") = 0           'número de partidas
                        Result.Tables("AddendaHeader").Rows(0)("fITEMS") = 0           'total de items
                        Result.Tables("AddendaHeader").Rows(0)("LETTERAMOUNT") = NumeroALetra(Result.Tables("HEADER").Rows(0)("TOTALAPAGAR")) 'Convertir total a pagar a letra

                        'Llenar columnas de Detalle
                        'Llenar los totales según la información de detalle
                        If Result.Tables("AddendaDetail") IsNot Nothing Then
                            ' Unlike the main details, no row is excluded here. Every addenda
                            ' detail gets fINDEX equal to its position plus one and is counted.
                            ' fITEMS sums CantidadUnidadCompra only when that column exists and
                            ' otherwise stays 0.
                            For It As Integer = 0 To Result.Tables("AddendaDetail").Rows.Count - 1
                                'Llenar columna con el índex del aDetalle
                                Result.Tables("AddendaDetail").Rows(It)("fINDEX") = It + 1
                                'Contador de partidas
                                Result.Tables("AddendaHeader").Rows(0)("fCOUNT") += 1
                                'Contador de items
                                If Result.Tables("AddendaDetail").Columns.Contains("CantidadUnidadCompra") Then
                                    Result.Tables("AddendaHeader").Rows(0)("fITEMS") += Result.Tables("AddendaDetail").Rows(It)("CantidadUnidadCompra")
                                End If
                            Next
                        End If

                        'Rellenar la tabla de tarimas con los datos del detalle de la addenda
                        '#NoCajaTarimaDet, #CodBarraCajaDet, #SucDistribDet
                        '--> usar el número de la tarima como campo clave
                        IndexTarima = 1
                        MiDataTable = Result.Tables("TARIMAS")
                        MiDataTable.Clear()
                        'Verificar que existe la columna buscada
                        If Result.Tables("AddendaDetail") IsNot Nothing AndAlso Result.Tables("AddendaDetail").Rows.Count > 0 AndAlso Result.Tables("AddendaDetail").Columns.Contains("NumeroCajaTarima") Then
                            'Agrupar los No. de cajadet
                            For n As Integer = 0 To Result.Tables("AddendaDetail").Rows.Count - 1
                                strNoCajaTarimaDet = Result.Tables("AddendaDetail").Rows(n)("NumeroCajaTarima").ToString.Trim
                                strSucDistribDet = Result.Tables("AddendaDetail").Rows(n)("SucursalDistribuir").ToString.Trim
                                Filter = String.Format("{0} and {1}", String.Format("{0} = '{1}'", "NoCajaTarimaDet", Replace(strNoCajaTarimaDet, "'", "''")), String.Format("{0} = '{1}'", "SucDistribDet", Replace(strSucDistribDet, "'", "''"))) 'Para evitar numero duplicados
                                rows = MiDataTable.Select(Filter, "", DataViewRowState.CurrentRows)
                                If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                    Row = rows(0)
                                    Row("fCOUNT") += 1
                                Else
                                    Row = MiDataTable.NewRow
                                    Row("fINDEX") = IndexTarima
                                    Row("fCount") = 1
                                    Row("NoCajaTarimaDet") = strNoCajaTarimaDet
                                    Row("CodBarraCajaDet") = Result.Tables("AddendaDetail").Rows(n)("NumeroCajaTarima").ToString.Trim
                                    Row("SucDistribDet") = Result.Tables("AddendaDetail").Rows(n)("SucursalDistribuir").ToString.Trim
                                    MiDataTable.Rows.Add(Row)
                                    IndexTarima += 1
                                End If
                            Next
                        End If
                        'Eliminar la tabla de codigos agrupados para que sea re-creada en el siguiente paso
                        Result.Tables.Remove("DETAILS_CODEGROUPED")
                        '--------------------------------------------------------------------
                        'Generar nueva tabla, DETAILS_CODEGROUPED
                        'Crear nueva tabla para el detalle agrupado -> DETAILS_CODEGROUPED
                        MiDataTable = Result.Tables("AddendaDetail").Clone
                        MiDataTable.TableName = "DETAILS_CODEGROUPED"
                        'Recopilar los datos  del detalle por Codigo
                        '  SI se agregan lineas de ofertas estas deberán afectar a la misma línea.
                        '                                             NO se permite el codigo_camb
                        If Result.Tables("AddendaDetail").Columns.Contains("Codigo") Then
                            For n As Integer = 0 To Result.Tables("AddendaDetail").Rows.Count - 1
                                Dim Codigo As String = Result.Tables("AddendaDetail").Rows(n)("Codigo").ToString.Trim
                                'Buscar en el Datatable de arreglo iterativo
                                Filter = String.Format("{0} = '{1}'", "Codigo", Replace(Codigo, "'", "''"))
                                rows = MiDataTable.Select(Filter, "", DataViewRowState.CurrentRows)
                                If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                    Row = rows(0)
                                    For Each Col As DataColumn In MiDataTable.Columns
                                        ' Summation mirrors the main grouping, except that
                                        ' CostoNetoUnidadCompra is the Double column kept from the
                                        ' first row instead of being summed.
                                        If Col.DataType.Equals(GetType(Double)) AndAlso Col.ColumnName.Trim.ToUpper <> "CostoNetoUnidadCompra".Trim.ToUpper Then
                                            Row(Col.ColumnName) = IIf(IsDBNull(Row(Col.ColumnName)), 0, Row(Col.ColumnName)) + IIf(IsDBNull(Result.Tables("AddendaDetail").Rows(n)(Col.ColumnName)), 0, Result.Tables("AddendaDetail").Rows(n)(Col.ColumnName))
                                        End If
                                    Next
                                Else
                                    Row = MiDataTable.NewRow
                                    For Each Col As DataColumn In MiDataTable.Columns
                                        Row(Col.ColumnName) = Result.Tables("AddendaDetail").Rows(n)(Col.ColumnName)
                                    Next
                                    MiDataTable.Rows.Add(Row)
                                End If
                            Next
                            'Renumerar las partidas 
                            Dim Total As Integer = MiDataTable.Rows.Count
                            For n As Integer = 1 To Total
                                ' Relies on the fINDEX column added to AddendaDetail above, which
                                ' the clone carries over. Numbering follows the first appearance
                                ' of each Codigo.
                                MiDataTable.Rows(n - 1).Item("fIndex") = n
                            Next
                            Result.Tables.Add(MiDataTable)
                        End If

                        'Agrupa una tabla. Apoyandnos en la tabla del detalle de addendas filtradas
                        MiDataTable = New DataTable("FolioPedidoCodigo")
                        MiDataTable.Columns.Add("FolioPedido", GetType(String))
                        MiDataTable.Columns.Add("Codigo", GetType(String))

                        If Result.Tables("AddendaDetail").Rows.Count > 0 AndAlso Result.Tables("AddendaDetail").Columns.Contains("FolioPedido") Then
                            For Each fila As DataRow In Result.Tables("AddendaDetail").Rows
                                Dim folioPedido As String = fila("FolioPedido").ToString.Trim
                                Dim codigo As String = fila("Codigo").ToString.Trim
                                Dim coincidencias() As DataRow = MiDataTable.Select(String.Format("FolioPedido = '{0}' and Codigo = '{1}'", Replace(folioPedido, "'", "''"), Replace(codigo, "'", "''")), "", DataViewRowState.CurrentRows)

                                If coincidencias Is Nothing OrElse coincidencias.Length <= 0 Then
                                    Dim nuevaFila As DataRow = MiDataTable.NewRow
                                    nuevaFila("FolioPedido") = folioPedido
                                    nuevaFila("Codigo") = codigo
                                    MiDataTable.Rows.Add(nuevaFila)
                                End If
                            Next
                            Result.Tables.Add(MiDataTable)
                        End If

                        'Agregar detalle de addendas - Orden de Compra
                        MiDataTable = Result.Tables("ORDERS")
                        MiDataTable.Clear()
                        'Agrupar los No. de pedido 
                        'RECERTIFICIAR utilizar la lógica vieja, con la columna FOLIOPEDIDO
                        NombreColumna = "FolioPedido"
                        IndexOrder = 1
                        'Verificar que existe la columna buscada
                        If Result.Tables("FolioPedidoCodigo") IsNot Nothing AndAlso Result.Tables("FolioPedidoCodigo").Rows.Count > 0 AndAlso Result.Tables("FolioPedidoCodigo").Columns.Contains(NombreColumna) Then
                            For n As Integer = 0 To Result.Tables("FolioPedidoCodigo").Rows.Count - 1
                                Dim FolioPedido As String = Result.Tables("FolioPedidoCodigo").Rows(n)(NombreColumna).ToString.Trim
                                'Buscar en el Datatable de arreglo iterativo
                                rows = MiDataTable.Select(String.Format("FolioPedido = '{0}'", Replace(FolioPedido, "'", "''")), "", DataViewRowState.CurrentRows)
                                If rows IsNot Nothing AndAlso rows.Length > 0 Then
                                    Row = rows(0)
                                    Row("fCOUNT") += 1
                                Else
                                    Row = MiDataTable.NewRow
                                    Row("fINDEX") = IndexOrder
                                    Row("fCount") = 1
                                    Row("FolioPedido") = FolioPedido
                                    MiDataTable.Rows.Add(Row)
                                    IndexOrder += 1
                                End If
                            Next
                        End If
                    End If
                End If

                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' mueve los valores desde una tabla determinada a los nodos existentes en el Xml
        ''' - si dos(2) nodos tienen el mismo nombre debe de llevar la posición complementaria
        '''   Ej. <cRow>
        '''           <valor ele="1" />
        '''           <Codigo ele="2" />
        '''           <Precio ele="12" />
        '''       </cRow>
        '''       <cRow>
        '''           <valor ele="1" />
        '''           <Codigo ele="2" />
        '''           <Precio ele="12" />
        '''       </cRow>
        '''   El Xml que se entrega en este segmento contiene el segmento RLCdv con dos(2) lineas.
        '''   Se debe verificar que dentro de la tabla de detalle de factura se genere un registro por cada fila que existe en el Xml
        ''' </summary>
        ''' <param name="Node">Nodo Xml que se debe procesar</param>
        ''' <param name="Data">Dataset que contiene la información que se debe utilizar para rellenar los datos del Node</param>
        ''' <remarks></remarks>
        Public Sub PaserXmlChilds(Node As XmlNode, Data As DataSet)
            ' Walks the node, its attributes and its descendants, replacing any text that contains
            ' both bracket characters with the result of PaserStringData. Element nodes have no
            ' Value, so content substitutions happen on their text child nodes during the
            ' recursion. Data is only read, never changed here.
            If Node IsNot Nothing Then
                'Reemplazar los atributos del Node
                Dim s As String = Node.Value
                If s IsNot Nothing AndAlso s.Trim.Contains("[") AndAlso s.Trim.Contains("]") Then
                    Dim strAux As String = PaserStringData(s, Data)
                    Node.Value = strAux
                End If

                'Verificar si tiene datos que sustituir en los atributos
                If Node.Attributes IsNot Nothing Then
                    For Each x As XmlAttribute In Node.Attributes
                        s = x.Value
                        If s IsNot Nothing AndAlso s.Trim.Contains("[") AndAlso s.Trim.Contains("]") Then
                            Dim strAux As String = PaserStringData(s, Data)
                            x.Value = strAux
                        End If
                    Next
                End If

                'Buscar los nodos hijos
                Dim MyChlds As XmlNodeList = Node.ChildNodes
                If MyChlds IsNot Nothing AndAlso MyChlds.Count > 0 Then
                    'Hacer el paseo por los nodos
                    For Each ChildNode As XmlNode In MyChlds
                        ' The five iterative section names are compared in upper case and skipped,
                        ' so their placeholders survive for ParseXmlTable. That method fills a
                        ' clone of each section's first child once per row by calling back into
                        ' this method, and a section nested inside another stays skipped in those
                        ' clones.
                        If ChildNode.Name.ToUpper <> "DETAILS" AndAlso ChildNode.Name.ToUpper <> "ORDERS" AndAlso ChildNode.Name.ToUpper <> "CAJA_TARIMAS" AndAlso ChildNode.Name.ToUpper <> "DETAILS_CODEGROUPED" AndAlso ChildNode.Name.ToUpper <> "ADDENDADETAIL" Then
                            PaserXmlChilds(ChildNode, Data)
                        End If
                    Next
                End If
            End If
        End Sub


        ''' <summary>
        ''' Expands a repeating section. The first element named NodeName in the whole document is
        ''' the container, and its first child is the row template. For each row, the table is
        ''' temporarily reduced to that single row, so every placeholder, which always reads row 0,
        ''' resolves to the current row. The filled clone is inserted before the container, the
        ''' container is removed, and the table rows are restored. A missing table or container
        ''' leaves the document unchanged.
        ''' </summary>
        Public Sub ParseXmlTable(Node As XmlNode, Data As DataSet, NodeName As String, TableName As String)
            If Data.Tables.Contains(TableName) AndAlso Data.Tables(TableName) IsNot Nothing Then
                Dim ParentNode As XmlNode = Node.SelectSingleNode(String.Format("//{0}", NodeName))
                'Tengo que leer la informacion del xml los nodos que me interesa sustituir
                If ParentNode IsNot Nothing Then
                    Dim NodeMaster As XmlNode = ParentNode.Clone
                    'Vamos a asumir que el primer detalle será el que debo de actualizar 
                    Dim padre As XmlNode = ParentNode.ParentNode
                    Dim MiDataTable As DataTable = Data.Tables(TableName)
                    Dim MyNewTable As DataTable
                    If TableName.ToLower.Trim = "details" Then
                        'Si es la tabla de detalles filtrar en detalle por lineas con importe a ocultar
                        Dim FilteredRows() As DataRow = MiDataTable.Copy().Select(String.Format("(ExcluirDelCFD<>{0} or ExcluirDelCFD is {1})", "1", "null"))
                        If FilteredRows.Length > 0 Then
                            MyNewTable = FilteredRows.CopyToDataTable()
                        Else
                            MyNewTable = MiDataTable.Clone
                        End If
                    Else
                        ' A copy is iterated because the loop below clears and refills the live
                        ' table on every row.
                        MyNewTable = MiDataTable.Copy
                    End If
                    For Each NewRow As DataRow In MyNewTable.Rows
                        ' Other tables in Data stay complete during each row, so a row template
                        ' can mix per-row placeholders with document-level ones.
                        Data.Tables(TableName).Rows.Clear()
                        Data.Tables(TableName).ImportRow(NewRow)
                        'Ejecutar el proceso efectuado en la funcion
                        Dim detailNode As XmlNode = NodeMaster.FirstChild.Clone
                        PaserXmlChilds(detailNode, Data)
                        padre.InsertBefore(detailNode, ParentNode)
                    Next
                    'atención. Eliminar el nodo con los <Detail>, si incluimos mas datos iterativos 
                    'cambiar el nombre del nodo de la addenda por variable.
                    padre.RemoveChild(ParentNode)

                    'Volver a dejar el datatable con la información original
                    Data.Tables(TableName).Rows.Clear()

                    For Each NewRow As DataRow In MyNewTable.Rows
                        Data.Tables(TableName).ImportRow(NewRow)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' los siguientes elementos sólo aplicarán si existe información tanto en la cita de recepción de mercancia como en la
        ''' nota de entrada que el cliente solicita como elemento de pago del pedido
        ''' </summary>
        ''' <param name="Node"></param>
        ''' <remarks></remarks>
        Private Sub VerifyPieDeCamionAddenda(Node As XmlNode)
            ' Keeps only one of the two receipt references. When Cita holds a positive integer,
            ' FolioNotaEntrada and PedidoEmitidoProveedor are removed and Cita stays; otherwise a
            ' non-empty FolioNotaEntrada causes Cita to be removed. Example: Cita 15 with a note
            ' folio removes the note and the supplier order; Cita 0 with a note folio removes
            ' Cita. A numeric Cita too large for Integer raises an overflow, which is rethrown
            ' with this method's prefix.
            Try
                If Node IsNot Nothing Then
                    'El node deberá de existir <Cita> y <FolioNotaEntrada> para su continuidad
                    'Si cita y folionota entrada <> vacios permitir la escritura del pedido del proveedor.
                    Dim NodoCita As XmlNode = Nothing
                    Dim NodoNotaEntrada As XmlNode = Nothing
                    Dim NodoPedidoProveedor As XmlNode = Nothing

                    ' Only the first Cita and the first FolioNotaEntrada anywhere in the addenda
                    ' are examined, because both lookups are descendant searches from the root.
                    ' Further occurrences are never checked or removed.
                    NodoCita = Node.SelectSingleNode("//Cita")
                    NodoNotaEntrada = Node.SelectSingleNode("//FolioNotaEntrada")

                    If NodoCita IsNot Nothing AndAlso Not String.IsNullOrEmpty(NodoCita.InnerText) AndAlso IsNumeric(NodoCita.InnerText) AndAlso CType(NodoCita.InnerText, Integer) > 0 Then
                        'Existe una cita y debe de existir una Nota de entrada
                        NodoNotaEntrada = Node.SelectSingleNode("//FolioNotaEntrada")
                        NodoPedidoProveedor = Node.SelectSingleNode("//PedidoEmitidoProveedor")
                        If NodoNotaEntrada IsNot Nothing Then NodoNotaEntrada.ParentNode.RemoveChild(NodoNotaEntrada)
                        If NodoPedidoProveedor IsNot Nothing Then NodoPedidoProveedor.ParentNode.RemoveChild(NodoPedidoProveedor)
                        NodoNotaEntrada = Nothing
                    End If

                    ' NodoNotaEntrada is cleared when the previous block detached it, so the Cita
                    ' is kept in that case.
                    If NodoNotaEntrada IsNot Nothing AndAlso Not String.IsNullOrEmpty(NodoNotaEntrada.InnerText) Then
                        'Existe la nota de entrada, por ende debe de existir una cita
                        NodoCita = Node.SelectSingleNode("//Cita")
                        If NodoCita IsNot Nothing Then NodoCita.ParentNode.RemoveChild(NodoCita)
                    End If
                End If

            Catch ex As Exception
                Dim Message As String = String.Format("CLS_operacionBAL_lorvavex.VerifyPieDeCamionAddenda: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Sub

        ''' <summary>
        ''' For particular customer RFCs, extends the CFD root's xsi:schemaLocation and inserts a
        ''' namespace declaration just before that attribute. Each appended pair starts with a
        ''' space, so the attribute stays a space-separated list of namespace and location entries.
        ''' RFCs are trimmed before comparison here, while most checks in MergeCfdAndAddenda compare
        ''' the untrimmed value. The branches that append to the value need the attribute to exist
        ''' on the document.
        ''' </summary>
        Private Sub SchemaAtribute(Document As XmlDocument, AddendaInfo As CLS_AddendaInfo)
            Dim schemaAttr As XmlAttribute = (New CLS_XML).GetDocumentAttribute(Document, "xsi:schemaLocation")

            If AddendaInfo.Rfc.Trim = "CSU090415RC2" Then
                schemaAttr.Value &= " http://www.tiendasneto.com/ap addenda_prov.xsd"

                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:ap")
                schemaAttrB.Value = "http://www.tiendasneto.com/ap"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            ' Four RFCs share one namespace and schema pair, which is appended once whichever of
            ' them matches.
            If AddendaInfo.Rfc.Trim = "IJD840224QD2" Or AddendaInfo.Rfc.Trim = "SAJ991215FTA" Or AddendaInfo.Rfc.Trim = "JDC960417VA1" Or AddendaInfo.Rfc.Trim = "MJD960223MV9" Then
                schemaAttr.Value &= " http://www.buzone.com.mx/XSD/AddendaJohnDeere/A http://www.buzone.com.mx/XSD/AddendaJohnDeere/A/Addenda.xsd"

                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:ext")
                schemaAttrB.Value = "http://www.buzone.com.mx/XSD/AddendaJohnDeere/A"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            If AddendaInfo.Rfc.Trim = "ATP991015NQ3" Then
                schemaAttr.Value &= " http://www.axosnet.com/ns/addenda/amrec http://www.axosnet.com/schema/xsd/Addenda_AMREC_v2.0.xsd"

                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:amrec")
                schemaAttrB.Value = "http://www.axosnet.com/ns/addenda/amrec"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            ' These two RFCs only receive a namespace declaration; the schemaLocation value is
            ' left as it was.
            If AddendaInfo.Rfc.Trim = "EMI790601FN5" Then
                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:if")
                schemaAttrB.Value = "https://www.interfactura.com/Schemas/Documentos"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            If AddendaInfo.Rfc.Trim = "COP920428Q20" Then
                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:ns3")
                schemaAttrB.Value = "https://www.interfactura.com/Schemas/Documentos"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            If AddendaInfo.Rfc.Trim = "OFU910626UQ0" Then
                schemaAttr.Value &= " http://proveedores.alsuper.com/CFD http://proveedores.alsuper.com/addenda/1.xsd"

                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:alsuper")
                schemaAttrB.Value = "http://proveedores.alsuper.com/CFD"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            If AddendaInfo.Rfc.Trim = "ETN9102079WA" Then
                schemaAttr.Value &= " http://fe.redcitec.com.mx/cfd/Addendaxsd http://fe.redcitec.com.mx/cfd/Addendaxsd/AddendaIAMSA.xsd"

                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:xs")
                schemaAttrB.Value = "http://fe.redcitec.com.mx/cfd/Addendaxsd"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

            If AddendaInfo.Rfc.Trim = "SME000125CK8" Then
                schemaAttr.Value &= " https://webapps2.sanmina-sci.com/partners-access https://webapps2.sanmina-sci.com/partners-access/addenda-sanmina.xsd"

                Dim schemaAttrB As XmlNode
                schemaAttrB = Document.CreateAttribute("xmlns:SANMINA")
                schemaAttrB.Value = "https://webapps2.sanmina-sci.com/partners-access"
                Document.DocumentElement.Attributes.InsertBefore(schemaAttrB, schemaAttr)
            End If

        End Sub

        ''' <summary>
        ''' Reemplaza los valores del string de origen con la información que se obtiene del Dataset
        ''' </summary>
        ''' <param name="ValueString">String/info que se debe procesar en la funcion</param>
        ''' <param name="Data">Dataset con los valores que se utilizarán para rellenar los datos dentro del string de trabajo.</param>
        ''' <returns>Devuelve el string ya procesado con los datos de la factura.</returns>
        ''' <remarks></remarks>
        Public Function PaserStringData(ValueString As String, Data As DataSet) As String
            ' Resolves each [Table.Column] or [Table.Column(format)] placeholder against row 0 of
            ' the named table and substitutes the result. Example: [Header.Fecha(dd/MM/yyyy)]
            ' gives table Header, column Fecha and format dd/MM/yyyy, applied through Format. A
            ' failing placeholder becomes its own text followed by ::CampoInvalido inside
            ' brackets, while the others are still filled. An error outside a single placeholder,
            ' such as a missing Header table or Paridad column, makes the whole result [ERROR
            ' FIELD].
            Dim Result As String = ""
            Try
                Dim TableName As String = ""
                Dim ColumnName As String = ""
                Dim FormatString As String = ""
                Dim listFields As New List(Of FieldValue)
                Dim iFunctionMark As Integer = 0

                Dim MyString As String = ValueString
                ' Each pass takes the first bracket pair of the remaining text, then keeps only
                ' the text after the closing bracket. A closing bracket before the opening one
                ' makes the extraction length negative and turns the whole call into [ERROR
                ' FIELD]; a closing bracket at the very start ends the loop.
                Do While MyString.Length > 0
                    Dim CampoFormato As New FieldValue
                    Dim PosFinal As Integer
                    Dim PosCorchete As Integer = MyString.IndexOf("[")
                    PosFinal = MyString.IndexOf("]")
                    ' The currency marker is searched in the whole remaining text, not only in
                    ' this placeholder. A (*) or ($) anywhere later in the string therefore
                    ' enables conversion for every earlier numeric placeholder as well. InStr is
                    ' 1-based and returns 0 when the marker is absent.
                    iFunctionMark = InStr(MyString, "(*)")
                    If iFunctionMark <= 0 Then iFunctionMark = InStr(MyString, "($)")

                    If PosCorchete >= 0 AndAlso PosFinal > 0 Then
                        'Encontré un corchete valido y hay contenido...
                        Dim CampoTabla As String = MyString.Substring(PosCorchete + 1, PosFinal - (PosCorchete + 1))
                        Dim PosPunto As Integer = CampoTabla.IndexOf("(")
                        Dim PosParen As Integer = CampoTabla.IndexOf(")")

                        FormatString = ""
                        Try
                            TableName = CampoTabla.Substring(0, CampoTabla.IndexOf(".")).Trim
                            If PosPunto < 0 AndAlso PosParen < 0 Then
                                'Buscar si existe un punto que delimite el formato que se va a aplicar
                                ColumnName = CampoTabla.Substring(CampoTabla.IndexOf(".") + 1).Trim
                            Else
                                ' With a format, the column name ends at the opening parenthesis
                                ' and the format runs up to the first closing parenthesis, so a
                                ' format cannot itself contain a closing parenthesis.
                                ColumnName = CampoTabla.Substring(CampoTabla.IndexOf(".") + 1, PosPunto - (CampoTabla.IndexOf(".") + 1)).Trim
                                FormatString = CampoTabla.Substring(PosPunto + 1, PosParen - (PosPunto + 1))
                            End If
                            'Buscar en la tabla
                            CampoFormato.FieldName = $"[{CampoTabla}]"

                            ' $ and * only mark the value for conversion and are treated as no
                            ' format. FormatString is cleared so the conversion below falls back
                            ' to its default pattern.
                            If FormatString = String.Empty Or FormatString = "$" Or FormatString = "*" Then
                                CampoFormato.rg = Data.Tables(TableName).Rows(0)(ColumnName).ToString.Trim
                                CampoFormato.FieldType = Data.Tables(TableName).Rows(0)(ColumnName).GetType()
                                FormatString = ""
                            ElseIf Mid(FormatString, 1, 1) = "@" Then
                                CampoFormato.rg = ParseFunction(Data.Tables(TableName).Rows(0)(ColumnName).ToString.Trim, FormatString)
                                CampoFormato.FieldType = Data.Tables(TableName).Rows(0)(ColumnName).GetType()
                            Else
                                CampoFormato.rg = Format(Data.Tables(TableName).Rows(0)(ColumnName).ToString.Trim, FormatString)
                                CampoFormato.rg = Format(Data.Tables(TableName).Rows(0)(ColumnName), FormatString)
                                CampoFormato.FieldType = Data.Tables(TableName).Rows(0)(ColumnName).GetType()
                            End If
                        Catch ex As Exception
                            CampoFormato.FieldName = $"[{CampoTabla}]"
                            CampoFormato.rg = $"[{CampoTabla}::CampoInvalido]"
                            CampoFormato.FieldType = CampoFormato.rg.GetType()
                        Finally
                            ' Exchange rate from the first Header row. Val gives 0 for non-numeric
                            ' text, so conversion only happens for rates above 1. Example:
                            ' [Header.Total($)] on a Double column holding 1850, with Paridad
                            ' 18.5, becomes 100.00; the same field without a marker stays 1850.
                            ' Values whose type is not Int32, Double or String, such as Decimal,
                            ' are never converted.
                            Dim EquivaleEnDOlares As Double = Val(Data.Tables("Header").Rows(0)("Paridad").ToString())
                            Dim Agregado As Boolean = False
                            If TableName <> "Cfd" Then
                                If CampoFormato.FieldType.Name = "Int32" OrElse CampoFormato.FieldType.Name = "Double" OrElse CampoFormato.FieldType.Name = "String" Then
                                    If IsNumeric(CampoFormato.rg) AndAlso EquivaleEnDOlares > 1 AndAlso iFunctionMark > 0 Then
                                        CampoFormato.rg = (CDbl(CampoFormato.rg) / EquivaleEnDOlares).ToString(IIf(FormatString = String.Empty, "#######0.00", FormatString))
                                        'el resultado de la operación regresa al string original
                                        listFields.Add(CampoFormato)
                                        Agregado = True
                                    End If
                                End If
                            End If

                            ' Each placeholder is recorded exactly once, converted or not,
                            ' including the invalid-field marker after a failure.
                            If Not Agregado Then listFields.Add(CampoFormato)
                        End Try
                        MyString = MyString.Substring(PosFinal + 1)
                    Else
                        'No encontré mas corchetes a procesar... salir del Ciclo
                        MyString = ""
                    End If
                Loop

                'Sustituir todas los datos reconocidos en el String de parametro para buscar,.
                For Each CampoFormato As FieldValue In listFields
                    ' String.Replace changes every occurrence, so a placeholder used twice is
                    ' filled in both places from its first record. The Trim that follows removes
                    ' surrounding whitespace from the whole value.
                    ValueString = ValueString.Replace(CampoFormato.FieldName, CampoFormato.rg)
                Next
                Result = ValueString.Trim
            Catch ex As Exception
                Result = "[ERROR FIELD]"
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Appends the filled addenda text to the CFD XML, then rewrites the serialized result into
        ''' the tag and namespace forms expected for the CFD version and the receiving customer. An
        ''' empty addenda leaves CfdInfo.CFDXML untouched. After serialization every adjustment is a
        ''' plain text replacement, so each search text must match exactly the attribute order and
        ''' quoting that XmlTextWriter produced.
        ''' </summary>
        Public Overridable Sub MergeCfdAndAddenda(CfdInfo As CFDLib.Entities.CfdEntity, Addenda As CLS_AddendaInfo)
            Try
                If Addenda.Addenda.Trim <> String.Empty Then
                    Dim CfdXmlDoc As New XmlDocument
                    CfdXmlDoc.LoadXml(CfdInfo.CFDXML.Trim)
                    Dim ParentNode As XmlNode = CfdXmlDoc.DocumentElement
                    Dim Fragment As XmlDocumentFragment
                    Dim XW As XmlTextWriter
                    Dim SW As StringWriter
                    ' For CFD versions 3.0 and 3.2, an addenda whose AddendaComplemento evaluates
                    ' to 1 goes inside the first cfdi:Complemento element. In every other case, or
                    ' when no such element exists, it is appended to the root.
                    If (CfdInfo.Version = "3.0" Or CfdInfo.Version = "3.2") AndAlso Val(Addenda.AddendaComplemento) = 1 Then
                        Dim Complementos As XmlNodeList = CfdXmlDoc.GetElementsByTagName("cfdi:Complemento")
                        If Complementos IsNot Nothing AndAlso Complementos.Count > 0 Then
                            ParentNode = Complementos(0)
                        End If
                    End If
                    Fragment = CfdXmlDoc.CreateDocumentFragment
                    ' The addenda text is parsed as a fragment of the CFD document. Its unprefixed
                    ' elements carry an empty namespace, which serialization can write out as
                    ' xmlns="", and the replacements below handle that form.
                    Fragment.InnerXml = Addenda.Addenda.Trim
                    ParentNode.AppendChild(Fragment)
                    SchemaAtribute(CfdXmlDoc, Addenda)
                    SW = New StringWriter
                    XW = New XmlTextWriter(SW)
                    CfdXmlDoc.WriteTo(XW)
                    ' The general configuration is loaded into the shared module variable only if
                    ' nothing loaded it earlier. Its CFDVersion decides the tag prefixes below.
                    If MOD_General.gGeneralConfig Is Nothing Then
                        MOD_General.gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                    End If
                    CfdInfo.CFDXML = SW.ToString
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:amrec=""http://www.axosnet.com/ns/addenda/amrec""", "Addenda")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:ns3=""https://www.interfactura.com/Schemas/Documentos""", "Addenda")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:xs=""http://fe.redcitec.com.mx/cfd/Addendaxsd""", "Addenda")
                    ' Example: the serialized <Addenda xmlns=""> becomes <cfdi:Addenda> for
                    ' CFDVersion 1 or 3. For 4 or 5 it becomes <Addenda> here and is prefixed by
                    ' the general rewrites further down; for other versions it stays <Addenda>.
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda xmlns="""">", CStr(IIf(MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3, "<cfdi:Addenda>", "<Addenda>")))
                    ' Per-customer text fixes strip namespace and schemaLocation attributes that
                    ' serialization repeated on the addenda's root element. Both attribute orders
                    ' are replaced because either may be written. These comparisons are exact and
                    ' case-sensitive, except the one that uses String.Compare with ignoreCase.
                    If Addenda.Rfc = "CSU090415RC2" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ap:ap xmlns:ap=""http://www.tiendasneto.com/ap"" schemaLocation=""http://www.tiendasneto.com/ap addenda_prov.xsd"" ", "ap:ap ")
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ap:ap schemaLocation=""http://www.tiendasneto.com/ap addenda_prov.xsd"" xmlns:ap=""http://www.tiendasneto.com/ap"" ", "ap:ap ")
                    End If
                    If Addenda.Rfc = "IJD840224QD2" Or Addenda.Rfc = "SAJ991215FTA" Or Addenda.Rfc = "JDC960417VA1" Or Addenda.Rfc = "MJD960223MV9" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ext:addendaJohnDeere xmlns:ext=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A"" schemaLocation=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A http://www.buzone.com.mx/XSD/AddendaJohnDeere/A/Addenda.xsd""", "ext:addendaJohnDeere")
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("ext:addendaJohnDeere schemaLocation=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A http://www.buzone.com.mx/XSD/AddendaJohnDeere/A/Addenda.xsd"" xmlns:ext=""http://www.buzone.com.mx/XSD/AddendaJohnDeere/A""", "ext:addendaJohnDeere")
                    End If
                    If String.Compare(Addenda.Rfc, "ANE140618P37", True) = 0 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:xsi=""http://www.amazon.com.mx/AmazonAddenda http://repository.edicomnet.com/schemas/mx/cfd/addenda/AmazonAddenda.xsd""", "")
                    End If
                    If Addenda.Rfc = "EUM000707DQ2" Then
                        ' This case adds rather than removes: the namespace declaration is
                        ' expanded with an xsi:schemaLocation attribute.
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:eu=""http://factura.envasesuniversales.com/addenda/eu""", "xmlns:eu=""http://factura.envasesuniversales.com/addenda/eu"" xsi:schemaLocation=""http://factura.envasesuniversales.com/addenda/eu http://factura.envasesuniversales.com/addenda/eu/EU_Addenda.xsd""")
                    End If
                    If Addenda.Rfc = "DLI931201MI9" Then
                        ' Drops the detallista namespace declaration and an empty default
                        ' namespace from the serialized complement opening tag.
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Complemento xmlns:detallista=""http://www.sat.gob.mx/detallista"" xmlns=""""", "Complemento")
                    End If
                    If Addenda.Rfc = "SIH9511279T7" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Complemento xmlns:detallista=""http://www.sat.gob.mx/detallista""", "Complemento")
                    End If
                    If Addenda.Rfc = "OFU910626UQ0" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Addenda xmlns:alsuper=""http://proveedores.alsuper.com/CFD""", "Addenda")
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda xmlns="""">", CStr(IIf(MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3, "<cfdi:Addenda>", "<Addenda>")))
                    End If
                    If Addenda.Rfc = "MME9710313Z4" OrElse Addenda.Rfc = "LEI870520PG8" OrElse Addenda.Rfc = "ICO890608CK8" OrElse Addenda.Rfc = "MAM940701FS0" OrElse Addenda.Rfc = "MAB911203RR7" OrElse Addenda.Rfc = "EXI860227BX0" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("schemaLocation=""http://recepcionfe.mabempresa.com/cfd/addenda/v1 http://recepcionfe.mabempresa.com/cfd/addenda/v1/mabev1.xsd""", "xsi:schemaLocation=""http://recepcionfe.mabempresa.com/cfd/addenda/v1 http://recepcionfe.mabempresa.com/cfd/addenda/v1/mabev1.xsd""")
                    End If
                    If Addenda.Rfc = "BSM970519DU8" Then
                        ' Rewrites the joined attribute name xmlns:xsischemaLocation into
                        ' xsi:schemaLocation.
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:xsischemaLocation=", "xsi:schemaLocation=")
                    End If
                    If Addenda.Rfc = "LCM061222S74" Then
                        ' Adds schemaLocation, xsi and default namespace declarations to this
                        ' customer's root element, which is matched only in its attribute-free
                        ' form.
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Lowes>", "<Lowes xsi:schemaLocation=""www.colabora.com/Facturacion/addenda/AddendaLowesv1.0.xsd"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns=""www.colabora.com"">")
                    End If
                    If Addenda.Rfc = "SME000125CK8" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("SANMINA:AP xmlns:SANMINA=""https://webapps2.sanmina-sci.com/partners-access""", "SANMINA:AP")
                    End If
                    If Addenda.Rfc = "KFA920108ST8" Then
                        ' Prefixes this customer's elements with cfdi. The <Pedido replacement
                        ' matches any opening tag whose name starts with that text.
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Klyns>", "<cfdi:Klyns>")
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Klyns>", "</cfdi:Klyns>")
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Pedido", "<cfdi:Pedido")
                    End If
                    ' General prefixing for CFDVersion 1, 3, 4 and 5. Searching both <Addenda> and
                    ' <Addenda followed by a space covers the tag with and without attributes.
                    ' Tags already written as <cfdi:Addenda or <cfdi:Complemento do not contain
                    ' the searched text, so the prefix is never doubled.
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda>", "<cfdi:Addenda>")
                    End If
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Addenda ", "<cfdi:Addenda ")
                    End If
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Addenda>", "</cfdi:Addenda>")
                    End If
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Complemento", "<cfdi:Complemento")
                    End If
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Complemento>", "</cfdi:Complemento>")
                    End If
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 AndAlso Addenda.Rfc = "DLI931201MI9" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("<Complemento>", "<cfdi:Complemento>")
                    End If
                    If MOD_General.gGeneralConfig.CFDVersion = 1 OrElse MOD_General.gGeneralConfig.CFDVersion = 3 OrElse MOD_General.gGeneralConfig.CFDVersion = 4 OrElse MOD_General.gGeneralConfig.CFDVersion = 5 AndAlso Addenda.Rfc = "DLI931201MI9" Then
                        CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("</Complemento>", "</cfdi:Complemento>")
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        Private Function ParseFunction(value As String, parameters As String) As String
            Dim Result As String
            Try
                Dim params() = parameters.Split(",")
                Select Case Mid(params(0), 2).ToUpper
                    Case "MID"
                        Result = Mid(value, params(1), params(2))
                    Case "PADR"
                        Result = value.PadRight(params(1), CType(CType(params(2).ToString.Replace("'", ""), String), Char))
                    Case "PADL"
                        Result = value.PadLeft(params(1), CType(CType(params(2).ToString.Replace("'", ""), String), Char))
                    Case Else
                        Result = value
                End Select
            Catch ex As Exception
                Result = "[ERROR FUNTION]"
            End Try
            Return Result
        End Function
#End Region

#Region "Métodos obsoletos, no hay seguridad en su uso"

#Region "Construccion de la estructura dentro del Book Facturak"
        ''' <summary>
        ''' Regresa la estructura "genérica" para poder configurar una addenda
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
            ' Defines nine header fields (section E) of the addenda book template, with captions,
            ' types, sizes and screen positions. Three names are looked up by other methods here:
            ' AddendaXmlFile by GetAddendaFromFile, RFC by VerifyClientHelpInFieldAddenda and
            ' AddendaType by VerifyHelpInFieldAddendaType. Renaming any of them breaks those
            ' lookups.
            Try
                Dim fields As New CLS_Template_Field_Collection
                Dim tmpField As CLS_Template_Fields

                tmpField = New CLS_Template_Fields()
                With tmpField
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
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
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
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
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
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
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
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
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
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
                    .Coord_X = 0
                    .Coord_Y = 120
                    ' A default of 0 matches the check in GetDataForAddenda, which loads
                    ' addenda-book tables only when AddendaBookId is positive.
                    .DefaultValue = "0"
                    .Description = "Book Addenda :"
                    .Documentation = "Book donde se configura la addenda."
                    .FieldName = "AddendaBookId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                End With
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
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
                fields.Add(tmpField)

                tmpField = New CLS_Template_Fields
                With tmpField
                    .Coord_X = 0
                    .Coord_Y = 200
                    .DefaultValue = "0"
                    .Description = "Es Addenda/Complemento :"
                    ' MergeCfdAndAddenda places the addenda inside the complement only when
                    ' AddendaComplemento evaluates to 1 and the CFD version is 3.0 or 3.2.
                    .Documentation = "Si es addenda normal = 0, addenda complemento incluida en la cadena original = 1"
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
                fields.Add(tmpField)


                tmpField = New CLS_Template_Fields
                With tmpField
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
                fields.Add(tmpField)

                Return fields
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_AddendaBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Packages the addenda book definition: an active book named BookName whose folios start
        ''' at 1, with a template built from GetFieldCollectionStructure and stamped with
        ''' TemplateVersion. LastUser is read from the global gUsuario, which must already be set.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                Dim BKDescripcion As String = "Book para almacenar la relación de addendas con los clientes."
                Dim BKInfo As New CLS_BookInfo

                With BKInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "Addendas"
                    .Status = CLS_BookInfo.eStatus.Active
                End With

                Dim Template As New CLS_Template
                Template.Description = BookName
                Template.Fields = GetFieldCollectionStructure()
                Template.Version = TemplateVersion

                Dim BKStructure As New CLS_BookStructure(AssemblyName, BKInfo, BKDescripcion, Template)

                Return BKStructure
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_AddendaBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Mirrors VerifyClientHelpInFieldAddenda for the AddendaType field. The help id and the
        ''' book are fetched before the Try, and only the first matching field is updated and saved.
        ''' </summary>
        Public Sub VerifyHelpInFieldAddendaType()
            Dim AddendaTypeHelpId As Integer = CLS_AddendaTypeBAL.GetAddendaTypeHelpConfiguration
            Dim BookInfo As CLS_BookInfo = (New CLS_Book).GetBook(BookName)
            Dim FieldToSearch As New CLS_Template_Fields
            Try
                FieldToSearch.FieldName = "AddendaType"
                FieldToSearch.SectionType = "E"
                FieldToSearch.TemplateId = BookInfo.TemplateId
                Dim fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldToSearch)
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    FieldToSearch = fields.Item(0)
                    FieldToSearch.HelpId = AddendaTypeHelpId
                    FieldToSearch.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Returns True only when GetAddendaNode finds a non-empty addenda directly under the root.
        ''' Empty or malformed XML raises an exception instead of returning False.
        ''' </summary>
        Public Function CFDXMLAlreadyHasAddenda(CFDXML As String) As Boolean
            Try
                Dim node As XmlNode = GetAddendaNode(CFDXML)
                Return (node IsNot Nothing)
            Catch ex As Exception
                Dim Message As String = String.Format("CLS_AddendaBAL.InstallBackgroundImage: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns the first direct child of the root whose name contains Addenda and which has
        ''' child nodes. Example: an empty &lt;cfdi:Addenda/&gt; is ignored and yields Nothing,
        ''' while &lt;cfdi:Addenda&gt;&lt;x/&gt;&lt;/cfdi:Addenda&gt; is returned. An addenda placed
        ''' under the complement is not found. The node belongs to a document parsed here, not to
        ''' any caller's document.
        ''' </summary>
        Public Function GetAddendaNode(CFDXML As String) As XmlNode
            Dim Result As XmlNode = Nothing
            Try
                If Not String.IsNullOrEmpty(CFDXML) Then
                    'Validar que el carácter en Antigüedad sea correcto
                    CFDXML = CFDXML.Replace("Antigüedad", "Antiguedad")
                    Dim _xmlDoc As New System.Xml.XmlDocument
                    Try
                        _xmlDoc.LoadXml(CFDXML)
                    Catch ex As Exception
                        ' The parser's message is replaced by a fixed one, which the outer handler
                        ' then prefixes with the method name.
                        Throw New Exception("GetAddendaNode: Error al intentar cargar el XML...")
                    End Try
                    If _xmlDoc IsNot Nothing AndAlso _xmlDoc.DocumentElement IsNot Nothing Then
                        Dim _xmlNode As XmlNode = _xmlDoc.DocumentElement
                        If _xmlNode IsNot Nothing AndAlso _xmlNode.ChildNodes IsNot Nothing AndAlso _xmlNode.ChildNodes.Count > 0 Then
                            For Each _node As XmlNode In _xmlNode.ChildNodes
                                If InStr(_node.Name, "Addenda") > 0 AndAlso _node.HasChildNodes Then
                                    Result = _node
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
            Return Result
        End Function

        ''' <summary>
        ''' Borra los datos de la addenda de un CFD
        ''' </summary>
        ''' <param name="ComprobanteInfo"></param>
        ''' <returns></returns>
        ''' <remarks>this method is just for execute one time. It shouldn't be used by the news versions.</remarks>
        Public Function RemoveAddendaNode(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            ' Removes the node found by GetAddendaNode from its parent, writes the re-serialized
            ' XML back into ComprobanteInfo.CFDXML and returns True. When no addenda is found, the
            ' method reaches its end without a Return and yields False, leaving CFDXML unchanged.
            ' Because the XML comes from GetAddendaNode's own parse, the rewritten text also
            ' carries that method's character replacement.
            Try
                If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                    Dim _addenda = GetAddendaNode(ComprobanteInfo.CFDXML)
                    If _addenda IsNot Nothing Then
                        Dim _comp As XmlNode, _xmlDoc As XmlDocument
                        _comp = _addenda.ParentNode
                        _xmlDoc = _comp.OwnerDocument
                        _comp.RemoveChild(_addenda)
                        Dim _sw As New StringWriter
                        Dim _xw As New XmlTextWriter(_sw)
                        _xmlDoc.WriteTo(_xw)
                        ComprobanteInfo.CFDXML = _sw.ToString
                        Return True
                    End If
                Else
                    ' Nothing or empty XML is treated as an error rather than a False result, and
                    ' the message is rewrapped below with the method prefix.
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
