' Manages invoice series and their folio ranges. It creates or reuses the eBOOK book that holds a
' series' documents and inserts or updates the series record. It also issues and checks encoded
' serial keys, mails folio requests, checks folios against a downloaded SAT list and reports how
' much of each range is used. Almost all data access goes through the one CLS_SerieDAO in
' m_SerieDAO, whose connection string is exposed through ConnectionString. CreateResponseSerieFile
' encodes the series fields joined by hyphens into SerialKey, and IsValidSerialKey decodes and
' splits a key in that same field order. The help and filter methods for the eFact_Folios book
' search by description first and create a record only when none exists, so repeated calls return
' the same ids.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Utilities
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder

Namespace BusinessLayer

    ''' <summary>
    ''' Business-layer front for series records. Most members forward straight to m_SerieDAO, while
    ''' Save, GetSerieByCodeClient, the serial-key methods and the folio checks add their own logic
    ''' on top.
    ''' </summary>
    Public Class CLS_SerieBAL
        ''' <summary>
        ''' Created once in the constructor and never replaced, so every call on one instance shares
        ''' the same DAO and whatever connection string was set on it.
        ''' </summary>
        Private m_SerieDAO As DataLayer.CLS_SerieDAO


        ''' <summary>
        ''' Holds no value of its own: reads and writes pass through to m_SerieDAO, so a value set
        ''' here is the one the DAO uses afterwards. Save also hands it to the book lookup and to
        ''' book creation.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_SerieDAO.ConnectionString
            End Get
            Set(value As String)
                m_SerieDAO.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' The DAO starts without a connection string from this class; a value set through
        ''' ConnectionString applies only to calls made after it is set.
        ''' </summary>
        Public Sub New()
            m_SerieDAO = New DataLayer.CLS_SerieDAO
        End Sub

        ''' <summary>
        ''' Returns the DAO's rows for stored keys matching the given key; IsValidSerialKey reads
        ''' the first column of each row as a stored key.
        ''' </summary>
        Public Function VerifyIfExistSerialKey(SerialKey As String) As DataTable
            Return m_SerieDAO.VerifyIfExistSerialKey(SerialKey)
        End Function

        ''' <summary>
        ''' Stamped as the Version of the template built in GetSeriesBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "4.4.0.3"
        ''' <summary>
        ''' Ensures the series has a book for its documents, then writes the series row. Returns
        ''' whatever the DAO's Insert or Update returns, and rethrows any exception. When a book
        ''' must be created and a template already exists, the user is asked through a Yes/No
        ''' message box, so this path needs a context where a dialog can be shown.
        ''' </summary>
        Public Function Save(SerieInfo As CLS_SerieInfo, Optional CreateNewBook As Boolean = False) As Integer

            ' BookId stays 0 when no book is found by name, and any value of 0 or below is what
            ' triggers book creation below.
            Dim IntRes, BookId As Integer

            BookId = 0

            Try
                'Creamos el book si es necesario
                Dim BookName As String
                ' Normal series get their own book named from the serie, e.g. Serie "A" gives
                ' "eFact_SA09". Every retention series shares the single "Retencion_Captura" book.
                If (Not SerieInfo.IsRetencion) Then
                    BookName = String.Format("eFact_S{0}09", SerieInfo.Serie)
                Else
                    BookName = "Retencion_Captura"
                End If

                Dim Bk As New eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

                ' A Nothing result leaves BookId at 0, which sends control into the creation
                ' branch.
                Dim bInfo As eBook.EntityObjects.CLS_BookInfo = Bk.GetBook(BookName)

                If (Not bInfo Is Nothing) Then
                    BookId = bInfo.Id

                End If

                If BookId <= 0 Then

                    ' Rows in this table decide whether an existing template can be offered; the
                    ' first column of its first row is used as the template id further down.
                    Dim dt As DataTable = m_SerieDAO.GetSimpleSeriesTemplateTable

                    ' With no template rows, or when the caller passes CreateNewBook, a book with
                    ' a new template is created without asking the user.
                    If dt.Rows.Count <= 0 OrElse CreateNewBook Then
                        BookId = MOD_Funciones.CreateBook(BookName, String.Format("Prefacturas Serie {0}", SerieInfo.Serie), True, False, 370, ConnectionString)
                    Else
                        ' Otherwise the user chooses: Yes creates a book with a new template, No
                        ' builds the book on the existing template from the table.
                        If System.Windows.Forms.MessageBox.Show("Desea utilizar una plantilla nueva para esta serie?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            BookId = MOD_Funciones.CreateBook(BookName, String.Format("Prefacturas Serie {0}", SerieInfo.Serie), True, False, 370, ConnectionString)
                        Else
                            'Cargando la Plantilla CFDI
                            Dim tem As New eBook.BusinessLayer.CLS_Template
                            With tem
                                ' The template id comes from row 0, column 0 of the template
                                ' table, and the type is set to TimBook before the template is
                                ' passed to CreateBook.
                                .Id = dt.Rows(0)(0)
                                .TemplateType = eBOOK.EntityObjects.CLS_TemplateInfo.eType.TimBook
                            End With

                            BookId = MOD_Funciones.CreateBook(BookName, String.Format("Prefacturas Serie {0}", SerieInfo.Serie), True, tem, False, ConnectionString)
                        End If

                    End If

                    ' This block runs only when creation returned a positive id. On failure
                    ' SerieInfo.BookId is left as it was, and the code still goes on to insert or
                    ' update the series.
                    If BookId > 0 Then

                        SerieInfo.BookId = BookId

                        'Agregando los campos que tiene disponible el book de Facturas


                        Dim oOperacionDAO As New CLS_OperacionDAO
                        ' CheckFields runs only on this new-book path; a book that was found by
                        ' name skips it and the Egreso changes below.
                        oOperacionDAO.CheckFields(BookName)

                        Dim objTipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                        ' The series' OperationType selects a receipt type, and only Egreso series
                        ' get the template field changes below.
                        Dim objTipoComprobante = objTipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                        If objTipoComprobante.TipoCfd = TypeCFD.Egreso Then

                            Dim objBook = New eBook.BusinessLayer.CLS_Book()
                            Dim objBookInfo = objBook.GetBook(BookId)
                            If Not objBookInfo Is Nothing Then
                                ' Two header fields are changed the same way. A pattern object
                                ' with field name, section "E" and template id is passed to
                                ' FindBy, and only the first match is edited and saved.
                                Dim objTemplateFields As eBook.BusinessLayer.CLS_Template_Fields = Nothing
                                Dim objTemplateFieldsCol As eBOOK.BusinessLayer.CLS_Template_Field_Collection = Nothing

                                objTemplateFields = New eBook.BusinessLayer.CLS_Template_Fields()
                                With objTemplateFields
                                    .FieldName = "SerieFactura"
                                    .SectionType = "E"
                                    .TemplateId = objBookInfo.TemplateId
                                End With
                                ' If FindBy returns Nothing or an empty collection, that field is
                                ' left untouched and the next one is tried.
                                objTemplateFieldsCol = eBook.BusinessLayer.CLS_Template_Fields.FindBy(objTemplateFields)
                                If Not objTemplateFieldsCol Is Nothing AndAlso objTemplateFieldsCol.Count > 0 Then
                                    objTemplateFields = objTemplateFieldsCol(0)
                                    ' SerieFactura is hidden and no longer mandatory, so documents
                                    ' in an Egreso book can be saved without it.
                                    objTemplateFields.Hide = True
                                    objTemplateFields.isMandatory = False
                                    objTemplateFields.Save()
                                End If

                                objTemplateFields = New eBook.BusinessLayer.CLS_Template_Fields()
                                With objTemplateFields
                                    .FieldName = "NumeroFactura"
                                    .SectionType = "E"
                                    .TemplateId = objBookInfo.TemplateId
                                End With
                                objTemplateFieldsCol = eBook.BusinessLayer.CLS_Template_Fields.FindBy(objTemplateFields)
                                If Not objTemplateFieldsCol Is Nothing AndAlso objTemplateFieldsCol.Count > 0 Then
                                    objTemplateFields = objTemplateFieldsCol(0)
                                    ' NumeroFactura additionally has its Letter set to "HA" before
                                    ' it is hidden and made optional.
                                    objTemplateFields.Letter = "HA"
                                    objTemplateFields.Hide = True
                                    objTemplateFields.isMandatory = False
                                    objTemplateFields.Save()
                                End If
                            End If
                        End If
                    End If
                Else

                    ' An existing book is reused as it is: only its id is copied to the series,
                    ' with no field checks or template changes.
                    SerieInfo.BookId = BookId

                End If

                'Revisa que no exista ya una serie para insertar el folio de otra manera actualizar la serie con el nuevo folio
                If Not ExisteSerie(SerieInfo) Then
                    ' Reached only when ExisteSerie found no stored series with this name, after
                    ' it set SerieInfo.Id to 0. In the update branch, ExisteSerie has already
                    ' copied the stored Id, BookId and NextFolio and appended the new folio range
                    ' to the stored list, so earlier ranges are kept. That copied BookId replaces
                    ' the one set above.
                    IntRes = m_SerieDAO.Insert(SerieInfo)
                Else
                    'Actualiza los datos de la Serie con el nuevo Folio
                    IntRes = m_SerieDAO.Update(SerieInfo)
                End If

                ' IntRes is the DAO's insert or update result, passed back unchanged.
                Return IntRes
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Looks up one series by name on the DAO's current connection. The next overload takes an
        ''' explicit connection string, and GetSeriesBySerieWithTransact runs on a caller's
        ''' transaction object.
        ''' </summary>
        Public Function GetSeriesBySerie(SerieName As String) As CLS_SerieInfo
            Return m_SerieDAO.GetSerieBySerie(SerieName)
        End Function

        Public Function GetSeriesBySerie(SerieName As String, connectionString_ As String) As CLS_SerieInfo
            Return m_SerieDAO.GetSerieBySerie(SerieName, connectionString_)
        End Function


        ''' <summary>
        ''' Both maintenance calls take no arguments and return nothing; what they change is decided
        ''' entirely in the DAO.
        ''' </summary>
        Public Sub UpdateGeneraISHFieldFromTable()
            m_SerieDAO.UpdateGeneraISHFieldFromTable()
        End Sub

        Public Sub DeleteUnnecessaryFieldsFromTemplate()
            m_SerieDAO.DeleteUnnecessaryFieldsFromTemplate()
        End Sub

        Public Function GetSeriesBySerieWithTransact(SerieName As String, CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As CLS_SerieInfo
            Return m_SerieDAO.GetSerieBySerie(SerieName, CLS_SqlCommandWithTransaction)
        End Function

        ''' <summary>
        ''' Finds a series by name and folio number. GetSerieByCodeClient uses the same DAO call
        ''' with a series name it works out itself.
        ''' </summary>
        Public Function GetSeriesBySerieFolio(SerieName As String, FolioNumber As Integer) As CLS_SerieInfo
            Return m_SerieDAO.GetSerieBySerieFolio(SerieName, FolioNumber)
        End Function


        ''' <summary>
        ''' Picks a series name from the branch prefix in the global configuration, the document
        ''' type and the first two characters of the client code, then fetches that series for the
        ''' folio. Returns Nothing when no prefix or range matches.
        ''' </summary>
        Public Function GetSerieByCodeClient(CodeClient As String, TypeDocument As TypeCFD, FolioNumber As Integer) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Try

                ' Val reads the leading digits of those two characters, so "35ABC" gives 35 and
                ' "7X" gives 7. A code that starts with letters gives 0, which falls in the lowest
                ' range.
                Dim TwoFirstNumbers As Integer = Val(Mid(CodeClient, 1, 2))
                ' Ingreso documents use the invoice series, and every other type goes to the Else
                ' branch and uses the note series; e.g. MTY with 35 gives MTYS here but NCMS
                ' there.
                If TypeDocument = TypeCFD.Ingreso Then
                    Select Case MOD_General.gSystemConfig.SucursalPrefix
                        Case "MTY"
                            ' For MTY and LAG the ranges are 0-29, 30-49 and 50 or more. BAJ
                            ' splits into 0-30 and 31-99, and PSU maps 0-99 to a single series.
                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 29 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("MTYP", FolioNumber)
                            ElseIf TwoFirstNumbers >= 30 And TwoFirstNumbers <= 49 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("MTYS", FolioNumber)
                            ElseIf TwoFirstNumbers >= 50 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("MTYF", FolioNumber)
                            End If

                        Case "BAJ"
                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 30 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("BAJP", FolioNumber)
                            ElseIf TwoFirstNumbers >= 31 And TwoFirstNumbers <= 99 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("BAF", FolioNumber)
                            End If
                        Case "LAG"
                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 29 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("LAGP", FolioNumber)
                            ElseIf TwoFirstNumbers >= 30 And TwoFirstNumbers <= 49 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("LAGS", FolioNumber)
                            ElseIf TwoFirstNumbers >= 50 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("LAF", FolioNumber)
                            End If
                        ' PSU appears only in the Ingreso branch. For other document types with
                        ' that prefix, or for any prefix not listed, SerieInfo stays Nothing.
                        Case "PSU"
                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 99 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("PSU", FolioNumber)
                            End If
                    End Select
                Else
                    Select Case MOD_General.gSystemConfig.SucursalPrefix
                        Case "MTY"

                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 29 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCMP", FolioNumber)
                            ElseIf TwoFirstNumbers >= 30 And TwoFirstNumbers <= 49 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCMS", FolioNumber)
                            ElseIf TwoFirstNumbers >= 50 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCMF", FolioNumber)
                            End If

                        Case "BAJ"

                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 30 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCBP", FolioNumber)
                            ElseIf TwoFirstNumbers >= 31 And TwoFirstNumbers <= 99 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NDBF", FolioNumber)
                            End If
                        Case "LAG"
                            If TwoFirstNumbers >= 0 And TwoFirstNumbers <= 29 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCLP", FolioNumber)
                            ElseIf TwoFirstNumbers >= 30 And TwoFirstNumbers <= 49 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCLS", FolioNumber)
                            ElseIf TwoFirstNumbers >= 50 Then
                                SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCLF", FolioNumber)
                            End If
                    End Select
                End If

                Return SerieInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Returns the DAO's full series list; GetSerieByBookId, GetPorcentajeFoliosConsumidos and
        ''' GetMontosNotasByUUIDCFDIRelacional all start from a list like this.
        ''' </summary>
        Public Function GetSeries() As List(Of CLS_SerieInfo)
            Return m_SerieDAO.GetSeries()
        End Function

        ''' <summary>
        ''' Loads every series and scans them, keeping the last one whose BookId matches, or Nothing
        ''' when none matches. Any exception is swallowed and also yields Nothing, so a failed read
        ''' looks the same as a missing series.
        ''' </summary>
        Public Function GetSerieByBookId(BookId As Integer) As CLS_SerieInfo
            Try
                Dim SerieInfo As CLS_SerieInfo = Nothing
                Dim lst As New List(Of CLS_SerieInfo)
                lst = m_SerieDAO.GetSeries()

                For Each item In lst
                    If item.BookId = BookId Then
                        SerieInfo = item
                    End If
                Next

                If SerieInfo Is Nothing Then
                    Return Nothing
                Else
                    Return SerieInfo
                End If
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)
            Return m_SerieDAO.GetSeriesComprobantes()
        End Function
        Public Function GetSerie(Id As Integer) As CLS_SerieInfo
            Return m_SerieDAO.GetSerie(Id)
        End Function
        ''' <summary>
        ''' Lets the folio lookup run on the caller's transaction object. Re_Timbrar is passed
        ''' through unchanged, and the overload below does the same without a transaction.
        ''' </summary>
        Public Function GetSerieFolio(SerieName As String, FolioNumber As String, Transaction As CLS_SqlCommandWithTransaction, Optional Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Return m_SerieDAO.GetSerieFolio(SerieName, FolioNumber, Transaction, Re_Timbrar)
        End Function

        Public Function GetSerieFolio(SerieName As String, FolioNumber As String, Optional Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Return m_SerieDAO.GetSerieFolio(SerieName, FolioNumber, Re_Timbrar)
        End Function


        Public Function GetSeriesTable() As DataTable
            Return m_SerieDAO.GetSeriesTable()
        End Function

        ''' <summary>
        ''' Restarts the project data only when BackupCanBeDone accepts the server, login and
        ''' database settings from the global configuration. Otherwise nothing is restarted and the
        ''' function returns 0, the default for an Integer function that reaches no Return.
        ''' </summary>
        Public Function RestartSeries() As Integer
            Try
                Dim prjBAL As New Chk_Net.BusinessLayer.CLS_Project
                If prjBAL.BackupCanBeDone(PROCNASA.GLOBAL.CONFIG.Server, PROCNASA.GLOBAL.CONFIG.Username, PROCNASA.GLOBAL.CONFIG.Password, PROCNASA.GLOBAL.CONFIG.DbSystem, PROCNASA.GLOBAL.CONFIG.DbPass, PROCNASA.GLOBAL.CONFIG.DbEstuder) Then

                    Try

                    Catch ex As Exception

                    End Try


                    'Reiniciando el Proyecto
                    Return m_SerieDAO.RestartProject()
                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetSeriesDetailsTable() As DataTable
            Return m_SerieDAO.GetSeriesDetailsTable()
        End Function

        ''' <summary>
        ''' Despite its name, returns the DAO's SAT folio listing from GetFoliosListadoSAT.
        ''' </summary>
        Public Function GetSeriesListadoTable() As DataTable
            Return m_SerieDAO.GetFoliosListadoSAT
        End Function

        ''' <summary>
        ''' Forwards to the DAO. The second overload passes the caller's transaction object along,
        ''' so the folio change is made on that command.
        ''' </summary>
        Public Function SetNextFolio(SerieInfo As CLS_SerieInfo) As Integer
            Return m_SerieDAO.SetNextFolio(SerieInfo)
        End Function

        Public Function SetNextFolio(SerieInfo As CLS_SerieInfo, CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
            Return m_SerieDAO.SetNextFolio(SerieInfo, CLS_SQLCommandWithTransaction)
        End Function

        Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
            Return m_SerieDAO.GetSeriesReciboNET
        End Function

        ''' <summary>
        ''' Sets the next folio to an explicit value. This overload takes a Long, while the
        ''' transaction version below takes an Integer.
        ''' </summary>
        Public Function SetNextFolioTo(SerieInfo As CLS_SerieInfo, NextFolio As Long) As Integer
            Return m_SerieDAO.SetNextFolioTo(SerieInfo, NextFolio)
        End Function

        Public Function SetNextFolioToWithTransact(SerieInfo As CLS_SerieInfo, NextFolio As Integer, CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
            Return m_SerieDAO.SetNextFolioTo(SerieInfo, NextFolio, CLS_SQLCommandWithTransaction)
        End Function

        ''' <summary>
        ''' Recipient of the folio request message built in SendFoliosRequest.
        ''' </summary>
        Private Const LorvavexRequestFoliosMail = "solicitudes@folios.example"
        ''' <summary>
        ''' Writes the series data to an XML request file, mails it as an attachment with a summary
        ''' in the body, and then deletes the file. Returns 1 after sending, and 0 when SerieInfo is
        ''' Nothing.
        ''' </summary>
        Public Function SendFoliosRequest(SerieInfo As CLS_SerieInfo) As Integer
            Try
                If Not SerieInfo Is Nothing Then

                    Dim NumberSended As Integer

                    ' The path is the temp directory, then the RFC, then "Request.lf". Every
                    ' hyphen in the full path is then removed, including any in the directory
                    ' part.
                    Dim LocalPath As String = MOD_General.gSystemConfig.TempDirectory + SerieInfo.Rfc.ToString + "Request.lf"
                    LocalPath = Replace(LocalPath, "-", "")

                    Dim To_() As String = {LorvavexRequestFoliosMail}
                    Dim FileAttached() As String = {LocalPath}

                    'Aqui deberia por el correo y contraseña del SAAS
                    Dim CLS_ClientConfiguration As New Estuder.BusinessLayer.CLS_ClientConfiguration
                    ' The SMTP server, port, login, password and SSL flag used for the send all
                    ' come from this client configuration.
                    Dim ConfigInfo As Estuder.EntityObjects.CLS_EstuderConfigurationInfo = CLS_ClientConfiguration.GetConfig


                    'Buscando el directorio Temporal
                    If Not IO.Directory.Exists(MOD_General.gSystemConfig.TempDirectory) Then
                        IO.Directory.CreateDirectory(MOD_General.gSystemConfig.TempDirectory)
                    End If

                    'Sacando los datos de la empresa
                    Dim objCompaniaBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                    ' Only RazonSocial from this record is used, in the mail body.
                    Dim objCompaniaInfo As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = objCompaniaBAL.GetCompaniaInfo

                    Dim Mensaje As New StringBuilder
                    Mensaje.Append("<?xml version = ""1.0"" encoding = ""UTF-8""?>")
                    Mensaje.AppendLine()
                    Mensaje.Append("<Folios xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">")
                    Mensaje.AppendLine()
                    ' Only the RFC is passed through XMLScape; the other values are inserted into
                    ' the XML as they are.
                    Mensaje.AppendFormat("  <RFC>{0}</RFC>", PROCNASA.BusinessLayer.CLS_Xml.XMLScape(SerieInfo.Rfc.ToString.Trim))
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <Serie>{0}</Serie>", SerieInfo.Serie)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <ApprovalNumber>{0}</ApprovalNumber>", SerieInfo.ApprovalNumber.ToString)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <ApprovalYear>{0}</ApprovalYear>", SerieInfo.ApprovalYear.ToString)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <FirstFolio>{0}</FirstFolio>", SerieInfo.FirstFolio.ToString)
                    Mensaje.AppendLine()
                    ' The NextFolio element is filled with FirstFolio, so the request always
                    ' describes the range as unused from its first folio.
                    Mensaje.AppendFormat("  <NextFolio>{0}</NextFolio>", SerieInfo.FirstFolio)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <LastFolio>{0}</LastFolio>", SerieInfo.LastFolio)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <SerialKey>{0}</SerialKey>", SerieInfo.SerialKey)
                    Mensaje.AppendLine()
                    Mensaje.Append("</Folios>")

                    ' StreamWriter with only a path writes UTF-8, which agrees with the
                    ' declaration at the top of the text.
                    Dim SW As New IO.StreamWriter(LocalPath)
                    SW.WriteLine(Mensaje)
                    SW.Close()

                    'Recorrido para mandar el correo y el archivo adjunto
                    Try
                        Dim strMensaje As New StringBuilder
                        ' The body is HTML-like text: each line ends with "<BR>", with a newline
                        ' inserted just before it.
                        strMensaje.AppendLine(String.Format("Solicitud de Folios para facturación electrónica @Facturak:{0} <BR>", vbNewLine))
                        strMensaje.AppendLine(String.Format("Razón Social: {0} {1} <BR>", objCompaniaInfo.RazonSocial, vbNewLine))
                        strMensaje.AppendLine(String.Format("RFC: {0} {1} <BR>", SerieInfo.Rfc, vbNewLine))
                        strMensaje.AppendLine(String.Format("Nombre de la Serie: {0} {1} <BR>", SerieInfo.Serie, vbNewLine))
                        strMensaje.AppendLine(String.Format("Año de Aprobación: {0} {1} <BR>", SerieInfo.ApprovalYear, vbNewLine))
                        strMensaje.AppendLine(String.Format("Número de Aprobación: {0} {1} <BR>", SerieInfo.ApprovalNumber, vbNewLine))
                        strMensaje.AppendLine(String.Format("Folio Inicial: {0} {1} <BR>", SerieInfo.FirstFolio, vbNewLine))
                        strMensaje.AppendLine(String.Format("Folio Final: {0} {1} <BR>", SerieInfo.LastFolio, vbNewLine))

                        ' If the send fails, the catch below rethrows a user message that includes
                        ' the original text. In that case the delete is never reached, so the
                        ' request file stays in the temp directory.
                        NumberSended = PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(ConfigInfo.SmtpServer, ConfigInfo.SmtpPort, ConfigInfo.SmtpLogin, ConfigInfo.SmtpPass, "avisos@folios.example", "Facturak", To_, "Solicitud de Folios", strMensaje.ToString, False, True, FileAttached, ConfigInfo.SmtpSSL)

                    Catch ex As Exception
                        Throw New Exception("Problemas al intentar envio de su solicitud. Intente de nuevo por favor [" + ex.Message + "]")
                    End Try

                    Try
                        ' Deletion errors are ignored, so a request that was sent still returns 1.
                        IO.File.Delete(LocalPath)
                    Catch ex As Exception

                    End Try

                    Return 1

                End If

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds the activation key for a series and writes it, together with the series fields,
        ''' to an XML file. Being Shared, it needs no DAO, but it changes the caller's object by
        ''' setting SerieInfo.SerialKey. Returns 1 after writing, and 0 when SerieInfo is Nothing.
        ''' </summary>
        Public Shared Function CreateResponseSerieFile(FileName As String, SerieInfo As CLS_SerieInfo, Optional idLicencia As Int32 = 0, Optional idProyecto As Int32 = 0, Optional FinalPath As String = "") As Integer

            Dim cSep As Char = "-"

            Try
                If Not SerieInfo Is Nothing Then

                    ' With FinalPath the file goes there; otherwise it goes into the configured
                    ' temp directory. In both cases hyphens are stripped from the whole combined
                    ' path, not just the file name.
                    If String.IsNullOrEmpty(FinalPath) = False Then
                        FileName = IO.Path.Combine(FinalPath, FileName).Replace("-", "")
                        If IO.Directory.Exists(FinalPath) = False Then
                            IO.Directory.CreateDirectory(FinalPath)
                        End If

                    Else
                        FileName = Replace(String.Format("{0}{1}", MOD_General.gSystemConfig.TempDirectory, FileName), "-", "")
                        If Not IO.Directory.Exists(MOD_General.gSystemConfig.TempDirectory) Then
                            IO.Directory.CreateDirectory(MOD_General.gSystemConfig.TempDirectory)
                        End If
                    End If
                    ' Fields are joined with "-" in this order: RFC, serie, approval number,
                    ' approval year, first folio, last folio, license id, project id. E.g. RFC R,
                    ' serie A, approval 5, year Y, folios 1 to 500, license 7 and project 9 give
                    ' "R-A-5-Y-1-500-7-9". IsValidSerialKey splits on the same character by
                    ' position, so none of these values may contain a hyphen.
                    Dim S1 As String = SerieInfo.Rfc + cSep + SerieInfo.Serie + cSep + SerieInfo.ApprovalNumber.ToString + cSep + SerieInfo.ApprovalYear.ToString + cSep + SerieInfo.FirstFolio.ToString + cSep + SerieInfo.LastFolio.ToString + cSep + idLicencia.ToString + cSep + idProyecto.ToString
                    ' This encoded text is what becomes SerialKey and is written to the file.
                    ' IsValidSerialKey relies on Decodifica_ turning it back into the joined
                    ' fields.
                    Dim encriptado As String = PROCNASA.Funciones.Codifica_(S1)
                    SerieInfo.SerialKey = encriptado

                    Dim decriptado As String = PROCNASA.Funciones.Decodifica_(encriptado)

                    Dim Mensaje As New StringBuilder
                    Mensaje.Append("<?xml version = ""1.0"" encoding = ""UTF-8""?>")
                    Mensaje.AppendLine()
                    Mensaje.Append("<Folios xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">")
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <RFC>{0}</RFC>", PROCNASA.BusinessLayer.CLS_Xml.XMLScape(SerieInfo.Rfc))
                    Mensaje.AppendLine()
                    ' Unlike the request file, the serie is trimmed here, and the license and
                    ' project ids get their own elements.
                    Mensaje.AppendFormat("  <Serie>{0}</Serie>", SerieInfo.Serie.Trim())
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <ApprovalNumber>{0}</ApprovalNumber>", SerieInfo.ApprovalNumber.ToString)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <ApprovalYear>{0}</ApprovalYear>", SerieInfo.ApprovalYear.ToString)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <FirstFolio>{0}</FirstFolio>", SerieInfo.FirstFolio.ToString)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <NextFolio>{0}</NextFolio>", SerieInfo.FirstFolio)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <LastFolio>{0}</LastFolio>", SerieInfo.LastFolio)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <SerialKey>{0}</SerialKey>", SerieInfo.SerialKey)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <IdLicencia>{0}</IdLicencia>", idLicencia)
                    Mensaje.AppendLine()
                    Mensaje.AppendFormat("  <IdProyecto>{0}</IdProyecto>", idProyecto)
                    Mensaje.AppendLine()
                    Mensaje.Append("</Folios>")
                    Dim SW As New IO.StreamWriter(FileName)
                    SW.WriteLine(Mensaje)
                    SW.Close()
                    Return 1
                End If
            Catch ex As Exception
                Throw ex

            End Try
        End Function


        ''' <summary>
        ''' Rejects a key already stored in the database, then decodes the series key and compares
        ''' each field with SerieInfo and with the local license. Returns False on a field mismatch
        ''' or a short key. Throws on a repeated key, on a key that cannot be decoded, or on a
        ''' project mismatch. Returns True when all fields agree.
        ''' </summary>
        Public Function IsValidSerialKey(SerieInfo As CLS_SerieInfo) As Boolean
            Dim sSerialKeyDEC As String
            Dim sb() As String
            Dim cSep As Char = "-"
            Dim SerialKeyFromDB As String = ""
            Try

                ' Each candidate row is decoded and compared with the decoded incoming key, so a
                ' match is judged on the joined field text.
                Dim dt As DataTable = VerifyIfExistSerialKey(SerieInfo.SerialKey)
                For Each row As DataRow In dt.Rows
                    SerialKeyFromDB = row(0)

                    Try
                        ' Rows holding the literal "ABCD" are skipped without decoding.
                        If SerialKeyFromDB = "ABCD" Then
                            Continue For
                        End If

                        Dim SerialKeyFromDB_dec As String = PROCNASA.Funciones.Decodifica_(SerialKeyFromDB)
                        Dim SerialKey_dec As String = PROCNASA.Funciones.Decodifica_(SerieInfo.SerialKey)

                        Dim r As Integer = String.Compare(SerialKeyFromDB_dec, SerialKey_dec)
                        If r = 0 Then
                            ' This exception is caught just below and rethrown with the general
                            ' invalid-file text appended. A decoding failure of either key
                            ' produces the same combined message.
                            Throw New Exception("Este archivo .lf ya ha sido activado, favor de contactar a su distribuidor.")
                        End If
                    Catch ex As Exception
                        Throw New Exception(String.Format("{0}{1}Este archivo de folios no es valido o ha sido modificado, Favor de contactar a su distribuidor.", ex.Message, vbNewLine))
                    End Try

                Next


                ' For this fixed RFC the key is never decoded: the approval number, serie and last
                ' folio are overwritten with fixed values, and True is returned at once.
                If SerieInfo.Rfc = "AAA010101AAA" Then
                    SerieInfo.ApprovalNumber = 1234
                    SerieInfo.Serie = "AAA"
                    SerieInfo.LastFolio = 500
                    Return True
                End If


                sSerialKeyDEC = SerieInfo.SerialKey
                sSerialKeyDEC = PROCNASA.Funciones.Decodifica_(sSerialKeyDEC)
                sb = sSerialKeyDEC.Split(cSep)

                ' A key from CreateResponseSerieFile splits into eight parts; fewer than seven
                ' fails here, before the license record is read.
                If sb.Length < 7 Then
                    Return False
                End If

                Dim ChkNetBal As New Chk_Net.BusinessLayer.CLS_LocalLicense
                Dim ChkNetInfo As New Chk_Net.EntityObjects.CLS_LocalLicenseInfo
                ' This installation's license id and project id come from the local license record
                ' and are compared with parts 6 and 7.
                ChkNetInfo = ChkNetBal.GetEntityObject

                If sb.Length > 0 Then

                    ' RFC's
                    If sb(0).Trim <> SerieInfo.Rfc.Trim Then
                        Return False
                    End If

                    ' Serie
                    If sb(1).Trim <> SerieInfo.Serie.Trim Then
                        Return False
                    End If

                    'ApprovalNumber
                    If sb(2).Trim <> SerieInfo.ApprovalNumber.ToString Then
                        Return False
                    End If

                    'ApprovalYear
                    If sb(3).Trim <> SerieInfo.ApprovalYear.ToString Then
                        Return False
                    End If

                    'FirstFolio
                    If sb(4).Trim <> SerieInfo.FirstFolio.ToString Then
                        Return False
                    End If

                    'LastFolio
                    If sb(5).Trim <> SerieInfo.LastFolio.ToString Then
                        Return False
                    End If

                    'IdLicencia
                    If sb(6).Trim <> ChkNetInfo.LicenseId.ToString Then
                        ' A license mismatch first shows a message box with both ids, then returns
                        ' False.
                        MessageBox.Show("Error:   idLicenciaArchivo=" + sb(6).Trim + "  LocalLicenseId=" + ChkNetInfo.LicenseId.ToString)
                        Return False
                    End If

                    'IdProyecto
                    If sb(7).Trim <> ChkNetInfo.ProjectId Then
                        ' A project mismatch throws instead of returning False, with both project
                        ' codes in the message.
                        Throw New Exception(String.Format("La licencia se generó para el proyecto con código [{0}] y el código del proyecto actual es [{1}]", sb(7).Trim, ChkNetInfo.ProjectId))
                    End If

                Else
                    Return False
                End If

                Return True

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' SerieInfo is ByRef and is changed in place. When the name is stored, it takes the stored
        ''' Id, BookId, NextFolio and folio list, and the first entry of its own Folios is appended
        ''' to that list, so it must hold at least one folio. When the name is not stored, Id
        ''' becomes 0.
        ''' </summary>
        Private Function ExisteSerie(ByRef SerieInfo As CLS_SerieInfo) As Boolean
            Try
                Dim SerieInfoFinal As CLS_SerieInfo = m_SerieDAO.GetSerieBySerie(SerieInfo.Serie)

                If SerieInfoFinal Is Nothing Then
                    SerieInfo.Id = 0
                    Return False
                Else
                    ' The incoming folio is read before Folios is replaced; once the stored list
                    ' is assigned, the caller's own entry would no longer be reachable.
                    Dim folio As CLS_FoliosInfo = SerieInfo.Folios(0)
                    SerieInfo.Id = SerieInfoFinal.Id
                    SerieInfo.BookId = SerieInfoFinal.BookId
                    SerieInfo.NextFolio = SerieInfoFinal.NextFolio
                    SerieInfo.Folios = SerieInfoFinal.Folios
                    SerieInfo.Folios.Add(folio)
                    Return True
                End If


            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Forwards the path of the downloaded SAT text file to the DAO's shared loader.
        ''' </summary>
        Public Function CreateFoliosSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
            Return CLS_SerieDAO.CreateFolioSATDatabaseTables(completeLocalPath)
        End Function

        ''' <summary>
        ''' Returns an empty string when a stored SAT row for this RFC, approval number, year and
        ''' serie covers the folio. Otherwise returns a Spanish message describing the mismatch.
        ''' </summary>
        Public Function FoliosAreValidForSAT(ByVal emisorRFC As String,
                                             ByVal numAprobac As String,
                                             ByVal anioAprobac As String,
                                             ByVal serie As String,
                                             ByVal folio As Int32) As String
            FoliosAreValidForSAT = ""
            ' Rows are loaded for the RFC first, so that "no folios for this RFC" gives a
            ' different message from a missing approval number.
            Dim folioTable = m_SerieDAO.GetFoliosSATbyRFC(emisorRFC)
            If folioTable IsNot Nothing AndAlso folioTable.Rows.Count > 0 Then
                Dim foliosRows() As DataRow = Nothing
                ' The DataTable.Select filter matches all four trimmed values as text inside
                ' single quotes.
                Dim filterExpression = String.Format("RFC='{0}' and NoAprobacion='{1}' and AnoAprobacion='{2}' and Serie='{3}'", emisorRFC.Trim, numAprobac.Trim, anioAprobac.Trim, serie.Trim)
                foliosRows = folioTable.Select(filterExpression)
                If foliosRows IsNot Nothing AndAlso foliosRows.Length > 0 Then
                    ' The first matching row's year is checked again, this time against
                    ' anioAprobac as passed in, without trimming.
                    If foliosRows(0)("AnoAprobacion").ToString.Trim = anioAprobac Then
                        ' Rows are checked in order, and the first one whose range holds the folio
                        ' returns "". If none does, the result is the message set by the last row
                        ' checked. E.g. with ranges 1-100 and 101-200 and folio 150, the first row
                        ' sets the out-of-range text and the second returns "".
                        For i = 0 To foliosRows.Length - 1
                            If foliosRows(i)("Serie").ToString.Trim = serie.Trim Then
                                ' Range bounds are read with Val, so non-numeric text counts as 0;
                                ' both bounds are inclusive.
                                If Val(foliosRows(i)("FolioInicial").ToString) <= folio And Val(foliosRows(i)("FolioFinal").ToString) >= folio Then

                                    Return "" 'ok todo es correcto
                                Else
                                    FoliosAreValidForSAT = "El Folio está fuera del Rango Folios de este RFC que tiene en el SAT."
                                End If
                            Else
                                FoliosAreValidForSAT = "La Serie no concuerda con el Número de Aprobación de los Folios de este RFC que tiene en el SAT."
                            End If
                        Next
                    Else
                        FoliosAreValidForSAT = "El Año de Aprobación no concuerda con el Número de Aprobación de los Folios de este RFC que tiene en el SAT."
                    End If
                Else
                    FoliosAreValidForSAT = "No se encontró ese Número de Aprobación en los Folios de este RFC que tiene en el SAT."
                End If
            Else
                FoliosAreValidForSAT = "Este RFC no tiene dado de alta ningunos Folios en el SAT."
            End If
        End Function

        ''' <summary>
        ''' Downloads the SAT folio list over FTP into an eFactTMP folder under the working
        ''' directory and loads it into SQL through CreateFoliosSATDatabaseTables. Returns True on
        ''' success. Any failure is written to the console and rethrown with the method name as a
        ''' prefix.
        ''' </summary>
        Public Function DownloadFoliosFromSAT() As Boolean
            Try

                ' Built from Environment.CurrentDirectory, so the folder follows whatever working
                ' directory the process has at call time.
                Dim path = String.Format("{0}\", Environment.CurrentDirectory)
                Dim relative = "eFactTMP\"
                Dim localPath As String = path.Trim + relative.Trim

                If Not IO.Directory.Exists(localPath) Then
                    IO.Directory.CreateDirectory(localPath)
                End If

                Dim remoteFTPPath As String = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/foliosCFD.txt"
                Dim completeLocalPath As String = String.Format("{0}FoliosFCD.txt", localPath)

                ' Empty user and password strings are passed for the download.
                CLS_FTP.DownLoadFile(remoteFTPPath, completeLocalPath, "", "")

                'Creando las tablas SQL en base al archivo txt
                Try

                    CreateFoliosSATDatabaseTables(completeLocalPath)

                Catch ex As Exception
                    ' Load errors get their own message here, which the outer catch then wraps
                    ' again with the method name.
                    Throw New Exception(String.Format("No fue posible cargar la informacion a SQL. El servidor regresó el siguient error: {0}", ex.Message))
                End Try

                Return True

            Catch ex As Exception
                Dim errMsg = String.Format("CLS_SerieBAL.DownloadFoliosFromSAT: {0}", ex.Message)
                Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
        End Function

        ''' <summary>
        ''' Whether the SAT folio table is present is decided by the DAO; nothing is cached in this
        ''' class.
        ''' </summary>
        Public Function SatFoliosTableExists() As Boolean
            Return m_SerieDAO.SatFoliosTableExists
        End Function


        ''' <summary>
        ''' Asks the remote service proxy for a folio check and returns its string result unchanged.
        ''' ActiveService is set from the proxy's own FacturakServiceActive value before the call.
        ''' </summary>
        Public Function ValidateFoliosWebService(emisorRFC As String, numAprobac As String, anioAprobac As String, serie As String, ByVal folio As String) As String
            Dim lorvavexService As New CLS_FacturakServiceProxy
            lorvavexService.ActiveService = lorvavexService.FacturakServiceActive

            Return lorvavexService.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
        End Function

        ''' <summary>
        ''' Sends a warning mail when more than 80 percent of the series is used, at most once per
        ''' calendar day. Returns True only after a mail is sent and the date is saved. Every other
        ''' path, including a swallowed send error, returns False.
        ''' </summary>
        Public Function NotifyCantidadFolios(NextFolio As Long, SerieInfo As CLS_SerieInfo, GeneralCfg As Estuder.EntityObjects.CLS_EstuderConfigurationInfo) As Boolean
            'Primero calculando el porcentaje de folios usados
            Dim PorcFoliosUsado As Long = (NextFolio / SerieInfo.LastFolio) * 100
            If PorcFoliosUsado > 80 Then

                Dim DateOfMesg As Date
                'Verificando la ultima vez que se mando la notificacion a la empresa
                Dim oProjectVariableBAL As New eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
                ' The day of the last warning is kept in a date project variable identified by
                ' these three names.
                Dim pVar As eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo = oProjectVariableBAL.GetProjectVariable("Facturak", "Folios", "CantidadFolios")

                If Not pVar Is Nothing Then
                    ' Only the date part is kept, so the comparison below ignores the time of day.
                    DateOfMesg = New Date(pVar.FechaValue.Year, pVar.FechaValue.Month, pVar.FechaValue.Day)
                End If
                ' Sends when no warning was ever recorded, or when the last one was on a different
                ' day from today.
                If pVar Is Nothing OrElse Not DateOfMesg = New Date(Now.Year, Now.Month, Now.Day) Then

                    Try

                        'Sacando los datos de la empresa
                        Dim objCompaniaBAL As New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                        Dim objCompaniaInfo As eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = objCompaniaBAL.GetCompaniaInfo

                        ' Recipients are the administrator address from the configuration plus a
                        ' fixed support address; the sender is the SMTP login.
                        Dim strTo() As String = {GeneralCfg.AdministratorEmail, "soporte@folios.example"}
                        ' The body gives the remaining count as LastFolio minus NextFolio, e.g.
                        ' 500 - 450 gives 50.
                        PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, GeneralCfg.SmtpLogin, "FACTURAK", strTo, String.Format("Folios {0}", objCompaniaInfo.NombreComercial), String.Format("IMPORTANTE: Unicamente le restan {0} folios. Considere la solicitud de mas folios ya que de lo contrario se puede quedar sin folios.", SerieInfo.LastFolio - NextFolio), True, True, Nothing, GeneralCfg.SmtpSSL)

                        If pVar Is Nothing Then
                            ' On the first warning the variable is created with these names and
                            ' type FECHA; it is then stamped with Now and saved.
                            pVar = New eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo With {.ProgramName = "Facturak", .SectionName = "Folios", .VariableName = "CantidadFolios", .ValueType = "FECHA"}
                        End If
                        pVar.FechaValue = Now
                        oProjectVariableBAL.Save(pVar)

                        Return True

                    Catch ex As Exception

                    End Try


                End If

            End If

        End Function


        ''' <summary>
        ''' Builds a table of percentage used, truncated to whole numbers. For the CFDI versions it
        ''' holds one entry under the empty-string key, taken from the purchased and consumed
        ''' counters. For other versions it holds one entry per series name.
        ''' </summary>
        Public Function GetPorcentajeFoliosConsumidos() As Hashtable
            Dim Table As New Hashtable
            ' The general configuration is loaded into the shared global only when it has not been
            ' loaded yet.
            If IsNothing(MOD_General.gGeneralConfig) Then
                MOD_General.gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion
            End If

            If MOD_General.gGeneralConfig.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI Or MOD_General.gGeneralConfig.CFDVersion = eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Then
                Dim oFoliosControlBAL As New CLS_FoliosControlBAL
                Dim oFoliosControlInfo As New CLS_FoliosControlInfo
                oFoliosControlInfo = oFoliosControlBAL.GetEntityObject

                ' With no purchased folios nothing is added and the table comes back empty. E.g.
                ' 37 consumed of 150 purchased gives 3700/150 = 24.67, truncated to 24.
                If oFoliosControlInfo.FoliosComprados > 0 Then
                    Dim PorcFolios As Double = Math.Truncate(oFoliosControlInfo.FolioConsumidos * 100 / oFoliosControlInfo.FoliosComprados)
                    Table.Add("", PorcFolios)
                End If
            Else
                Dim Series As List(Of CLS_SerieInfo) = m_SerieDAO.GetSeries
                If Not Series Is Nothing AndAlso Series.Count > 0 Then
                    For Each item In Series
                        ' Each series is reloaded by Id before its folio numbers are read.
                        item = m_SerieDAO.GetSerie(item.Id)
                        ' E.g. FirstFolio 1, LastFolio 501 and NextFolio 126 give 125 used of 500,
                        ' which is 25. A series whose LastFolio equals its FirstFolio is skipped
                        ' because the total would be 0. Hashtable.Add throws if two series share a
                        ' name.
                        Dim CantTotal As Integer = item.LastFolio - item.FirstFolio
                        Dim CantUsados As Integer = item.NextFolio - item.FirstFolio

                        If CantTotal <> 0 Then
                            Table.Add(item.Serie, Math.Truncate((CantUsados * 100) / CantTotal))
                        End If
                    Next
                End If
            End If

            Return Table
        End Function

#Region "eBOOK"

        ''' <summary>
        ''' Describes the eFact_Folios book that stores series: its settings, its header ("E")
        ''' fields, its detail ("D") fields and a template stamped with TemplateVersion. It only
        ''' builds the structure object and saves nothing. Errors are written to the console and
        ''' rethrown with a prefix.
        ''' </summary>
        Public Function GetSeriesBookStructure(ByVal _AssemblyName As String) As eBOOK.BusinessLayer.CLS_BookStructure

            Try
                Dim Description As String = "Book para almacenar los datos de las series y los folios."
                'Armando la definición del Book
                Dim BkInf As New eBook.EntityObjects.CLS_BookInfo
                With BkInf
                    ' A new book starts its folio counter at 1, is active, and is tied to this
                    ' module through IsForModule and ModuleName.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = "eFact_Folios"
                    .Description = "Series/Folios"
                    .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Active
                    .IsForModule = True
                    .ModuleName = My.Resources.AssemblyName
                End With

                'Creación de campos del template
                Dim fields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
                Dim FldInfo As eBook.BusinessLayer.CLS_Template_Fields

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "RFC"
                    .Documentation = "RFC usado para esta serie"
                    ' These FieldName values are the column names other code uses, such as
                    ' IsRetencion and OperationType in the filters further down.
                    .FieldName = "RFC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 20
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Tipo Operacion:"
                    .Documentation = "Tipo de operacion de la serie"
                    .FieldName = "OperationType"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 20
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Serie"
                    .Documentation = "Serie"
                    ' "Series" is also the column that both series helps show as Field1.
                    .FieldName = "Series"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Sig. Folio"
                    .Documentation = "Siguente Folio a utilizar"
                    .FieldName = "NextFolio"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Activo"
                    .Documentation = "Indica si la serie esta activa"
                    .FieldName = "Active"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "BookId"
                    .Documentation = "Indica el numero de book asignado a la serie"
                    .FieldName = "BookId"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "D"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Es para Retenciones"
                    .Documentation = "Indica si la serie será para retenciones"
                    .FieldName = "IsRetencion"
                    .FieldType = "SINO"
                    .isMandatory = True
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Timbra Factura?"
                    .Documentation = "Indica si la factura será sellada"
                    .FieldName = "TimbraFactura"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Omitir Factura?"
                    .Documentation = "Indica si la factura podra ser Omitida al generar factura"
                    .FieldName = "OmitirFactura"
                    .FieldType = "SINO"
                    .isMandatory = True
                    .Length = 10
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 31
                    ' OmitirFactura gets a default value of 0 and, unlike the other fields, no
                    ' Width.
                    .DefaultValue = 0
                End With
                fields.Add(FldInfo)


                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 20
                    .Coord_Y = 85
                    .Description = "Numero Aprovacion"
                    .Documentation = "Numero de aprovacion SAT"
                    .FieldName = "ApprovalNumber"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "E"
                    .Read_Only = False
                    ' From here on the fields belong to section "D": approval number and year, the
                    ' folio range, the serial key and the activation file.
                    .SectionType = "D"
                    .TabIndex = 31
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Año Aprobacion"
                    .Documentation = "Año de aporbacion de la serie"
                    .FieldName = "ApprovalYear"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "F"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 32
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Folio Inicial"
                    .Documentation = "Indica el primer folio de la serie"
                    .FieldName = "FirstFolio"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "G"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 35
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Folio Final"
                    .Documentation = "Indica el ultimo folio de la serie"
                    .FieldName = "LastFolio"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Letter = "H"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 40
                    .Width = 112
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Serial Key"
                    .Documentation = "Llave de activacion de la serie"
                    .FieldName = "SerialKey"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    ' The key and file fields are long text (500 and 1000 characters) and wider
                    ' than the others.
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 45
                    .Width = 400
                End With
                fields.Add(FldInfo)

                FldInfo = New eBook.BusinessLayer.CLS_Template_Fields
                With FldInfo
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Archivo Folios"
                    .Documentation = "Archivo de Activacion de Folios"
                    .FieldName = "XmlFolios"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 1000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 50
                    .Width = 400
                End With
                fields.Add(FldInfo)

                Dim Template As New eBOOK.BusinessLayer.CLS_Template
                With Template
                    .Description = BkInf.Name
                    .Fields = fields
                    .Version = TemplateVersion
                End With

                ' _AssemblyName and the description are passed into the returned structure
                ' together with the book and the template.
                Dim bookstructure As New eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, BkInf, Description, Template)

                Return bookstructure

            Catch ex As Exception
                Dim ErrMsg As String = String.Format("eFact.GetSeriesBookStructure: {0}", ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Function
#End Region

        ''' <summary>
        ''' Esta función crea el Help de Series solo para Retenciones
        ''' </summary>
        Public Function GetOrCreateSeriesRetencionesHelp() As Integer
            ' Returns 0 when the eFact_Folios book does not exist; the header table name is read
            ' up front for a new help record.
            Dim oBook As eBOOK.BusinessLayer.CLS_Book = New eBOOK.BusinessLayer.CLS_Book()
            Dim BookId As Integer = oBook.GetId("eFact_Folios")
            Dim oMaestra As eBOOK.DataLayer.CLS_MAESTRA = New eBOOK.DataLayer.CLS_MAESTRA()
            Dim FolioNameTable As String = oMaestra.GetHeaderTableName("eFact_Folios")
            Dim helpId = 0

            If BookId > 0 Then
                Dim oHelpDAL As eBook.DataLayer.CLS_HELP = New eBook.DataLayer.CLS_HELP()
                Dim oHelpInfo = New eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-SeriesRetenciones"}
                ' The help is looked up by its description, so a second call reuses the first
                ' record instead of inserting another.
                Dim lstHelps = oHelpDAL.FindBy(oHelpInfo)
                If Not lstHelps Is Nothing AndAlso lstHelps.Count > 0 Then
                    helpId = lstHelps(0).Id
                Else
                    oHelpInfo.Field1 = "Series"
                    ' The code is built from the book id in the same way as in GetHelpSerie, so
                    ' both helps carry the same code and differ only in description and filter.
                    oHelpInfo.Code = String.Format("AF4-{0}", BookId)
                    oHelpInfo.Header1 = "Serie"

                    oHelpInfo.TableName = FolioNameTable
                    ' The filter is obtained or created first, so that its id can be stored on the
                    ' new help.
                    oHelpInfo.FilterId = GetOrCreateFiltroSeriesRetenciones()
                    oHelpInfo.Id = oHelpDAL.Insert(oHelpInfo)
                    helpId = oHelpInfo.Id
                End If
            End If

            Return helpId
        End Function

        ''' <summary>
        ''' Crea el Filtro Solo Series tipo Retención
        ''' </summary>
        Public Function GetOrCreateFiltroSeriesRetenciones() As Integer
            ' Needs the eFact_Folios book: if GetBook returns Nothing, reading TemplateId throws,
            ' and the exception is rethrown.
            Try
                Dim FilterId As Integer = 0

                Dim oBook As New eBOOK.BusinessLayer.CLS_Book
                Dim oBookInfo As eBook.EntityObjects.CLS_BookInfo = oBook.GetBook("eFact_Folios")
                Dim TemplateId As Integer = oBookInfo.TemplateId
                Dim oFilters As New eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters() With {
                    .FilterDescription = "Solo Series Retenciones"
                }
                ' The lookup uses the description only, so the first filter with that text is
                ' reused whatever its template.
                Dim lst = eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(oFilters)
                If Not lst Is Nothing AndAlso lst.Count > 0 Then
                    FilterId = lst.Item(0).FilterId
                Else
                    oFilters.FilterDescription = "Solo Series Retenciones"
                    oFilters.TemplateId = TemplateId
                    ' The selection keeps rows flagged as retention (null counts as 0) with
                    ' num_doc above 0. The detail row below describes the same IsRetencion = 1
                    ' condition.
                    oFilters.FilterSelection = "isnull(IsRetencion,0)=1 and num_doc > 0"

                    Dim oFieldsFilter = New eBook.BusinessLayer.CLS_TemplateFilters_Detail() With {
                    .VariableName = "@ftro1",
                    .Concatena = "Y",
                    .FieldName = "IsRetencion",
                    .FieldDescription = "Sólo Series de Retenciones",
                    .FieldBookType = "NUMERO",
                    .SectionType = "E",
                    .Operator = "=",
                    .DefValue = "1"
                }
                    oFilters.FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                    oFilters.FilterCollection.Add(oFieldsFilter)
                    ' Save returns the new filter id, which becomes the return value.
                    FilterId = oFilters.Save()
                End If

                Return FilterId
            Catch ex As Exception
                Throw ex
            End Try
        End Function


        ''' <summary>
        ''' Esta función crea el Help de Series solo Facturación y Notas de Crédito
        ''' </summary>
        Public Function GetHelpSerie() As Integer
            ' Same flow as GetOrCreateSeriesRetencionesHelp, with its own description and the
            ' invoice-series filter.
            Dim oBook As eBOOK.BusinessLayer.CLS_Book = New eBOOK.BusinessLayer.CLS_Book()
            Dim BookId As Integer = oBook.GetId("eFact_Folios")
            Dim oMaestra As eBOOK.DataLayer.CLS_MAESTRA = New eBOOK.DataLayer.CLS_MAESTRA()
            Dim FolioNameTable As String = oMaestra.GetHeaderTableName("eFact_Folios")
            Dim helpId = 0

            If BookId > 0 Then
                Dim oHelpDAL As eBook.DataLayer.CLS_HELP = New eBook.DataLayer.CLS_HELP()
                Dim oHelpInfo = New eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-SeriesFacturacion"}
                Dim lstHelps = oHelpDAL.FindBy(oHelpInfo)
                If Not lstHelps Is Nothing AndAlso lstHelps.Count > 0 Then
                    helpId = lstHelps(0).Id
                Else
                    oHelpInfo.Field1 = "Series"
                    oHelpInfo.Code = String.Format("AF4-{0}", BookId)
                    oHelpInfo.Header1 = "Serie"

                    oHelpInfo.TableName = FolioNameTable
                    oHelpInfo.FilterId = GetOrCreateFiltroSeriesFacturacion()
                    oHelpInfo.Id = oHelpDAL.Insert(oHelpInfo)
                    helpId = oHelpInfo.Id
                End If
            End If

            Return helpId
        End Function

        ''' <summary>
        ''' Crea el Filtro Solo Series tipo Facturación
        ''' </summary>
        Public Function GetOrCreateFiltroSeriesFacturacion() As Integer
            Try
                Dim FilterId As Integer = 0

                Dim oBook As New eBOOK.BusinessLayer.CLS_Book
                Dim oBookInfo As eBook.EntityObjects.CLS_BookInfo = oBook.GetBook("eFact_Folios")
                Dim TemplateId As Integer = oBookInfo.TemplateId
                Dim oFilters As New eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters() With {
                    .FilterDescription = "Solo Series Facturas"
                }
                Dim lst = eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(oFilters)
                If Not lst Is Nothing AndAlso lst.Count > 0 Then
                    FilterId = lst.Item(0).FilterId
                Else
                    oFilters.FilterDescription = "Solo Series Facturas"
                    oFilters.TemplateId = TemplateId
                    ' Keeps series with OperationType 1 and num_doc above 0; the detail row states
                    ' the same condition on OperationType.
                    oFilters.FilterSelection = "OperationType = 1 and num_doc > 0"

                    Dim oFieldsFilter = New eBook.BusinessLayer.CLS_TemplateFilters_Detail() With {
                    .VariableName = "@ftro1",
                    .Concatena = "Y",
                    .FieldName = "OperationType",
                    .FieldDescription = "Sólo Series de Facturas",
                    .FieldBookType = "NUMERO",
                    .SectionType = "E",
                    .Operator = "=",
                    .DefValue = "1"
                }
                    oFilters.FilterCollection = New List(Of eBook.BusinessLayer.CLS_TemplateFilters_Detail)
                    oFilters.FilterCollection.Add(oFieldsFilter)
                    FilterId = oFilters.Save()
                End If

                Return FilterId
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetSeriesNotasCreditoQueryPart() As String
            Return m_SerieDAO.GetSeriesNotasCreditoQueryPart()
        End Function
        Public Function GetSeriesPAG() As DataTable
            Return m_SerieDAO.GetSeriesPAG
        End Function

        ''' <summary>
        ''' Sums, over every series whose OperationType is Egreso, the amounts the DAO reports for
        ''' notes linked to the given related UUID. Returns 0 when there are no series.
        ''' </summary>
        Public Function GetMontosNotasByUUIDCFDIRelacional(ByVal UUIDCFDIRelacional As String) As Decimal
            Dim _Total As Decimal

            ' The series list comes from a new CLS_SerieBAL with its own DAO, while the per-series
            ' amounts are read through this instance's m_SerieDAO.
            Dim Series As List(Of CLS_SerieInfo) = New CLS_SerieBAL().GetSeries
            If Not Series Is Nothing AndAlso Series.Count > 0 Then
                Dim FacturaBAL As New CLS_SerieBAL
                Dim MontoTotal As Decimal = 0

                ' The loop runs from 1 to Count and indexes with i - 1, so each series is visited
                ' exactly once.
                For i As Integer = 1 To Series.Count
                    If Series(i - 1).OperationType = TypeCFD.Egreso Then
                        MontoTotal += m_SerieDAO.GetMontosNotasByUUIDCFDIRelacional(Series(i - 1), UUIDCFDIRelacional)
                    End If
                Next

                _Total = MontoTotal
            Else
                _Total = 0
            End If

            Return _Total

        End Function

        ''' <summary>
        ''' Forwards view creation for the book and operation type to the DAO and returns its
        ''' integer result.
        ''' </summary>
        Public Function CreateViewSerie(ByVal DefaultView As String, ByVal BookInfo As eBook.EntityObjects.CLS_BookInfo, ByVal OperationType As Integer) As Integer
            Return m_SerieDAO.CreateViewSerie(DefaultView, BookInfo, OperationType)
        End Function

        ''' <summary>
        ''' Returns the subset the DAO finds or creates for this book, code, title and filter.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset(BookId As Integer, DefaultSubsetCode As String, Title As String, FilterId As Integer) As eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Return m_SerieDAO.GetOrCreateDefaultSubset(BookId, DefaultSubsetCode, Title, FilterId)
        End Function

    End Class
End Namespace
