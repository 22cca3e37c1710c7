' Manages invoice series and their folio ranges. Most public methods pass straight through to a
' CLS_SerieDAO that holds the connection string. Save finds or creates the capture book for a
' series, then merges the series with any stored one through ExisteSerie and inserts or updates
' it. SendFoliosRequest and CreateResponseSerieFile write folio XML files. The SerialKey written
' by CreateResponseSerieFile is checked later by IsValidSerialKey, field by field, in the same
' dash-separated order. The remaining methods check folios against the SAT list, track how many
' folios are used, and build the "eFact_Folios" book with its help and filter entries.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports System.Text
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports IO = System.IO
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports System.Convert
Imports SpreadsheetGear

Namespace BusinessLayer
Public Class CLS_SerieBAL
    ''' <summary>
    ''' Created in the constructor and used by every delegating method. The connection string lives
    ''' only here, so ConnectionString must be set on this object before Save or any DAO call that
    ''' needs a specific database.
    ''' </summary>
    Private m_SerieDAO As CLS_SerieDAO

    ''' <summary>
    ''' Reads and writes the DAO's own property and keeps no copy. Save passes this value to
    ''' CLS_Book and CreateBook, so it also decides where the series book is looked up and created.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_SerieDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_SerieDAO.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' The single recipient placed in the sTo array by SendFoliosRequest.
    ''' </summary>
    Private Const LorvavexRequestFoliosMail As String = "solicitudes@proveedor.example"
    ''' <summary>
    ''' Stamped as the Version of the template that GetSeriesBookStructure builds.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.0.3"

    Public Sub New()
        m_SerieDAO = New CLS_SerieDAO
    End Sub

    ''' <summary>
    ''' IsValidSerialKey reads column 0 of each returned row as a stored key when it checks for keys
    ''' that were already used.
    ''' </summary>
    Public Function VerifyIfExistSerialKey(ByVal SerialKey As String) As DataTable
        Return m_SerieDAO.VerifyIfExistSerialKey(SerialKey)
    End Function
    ''' <summary>
    ''' Finds or creates the capture book for the series and stores its id in SerieInfo.BookId. It
    ''' then inserts the series, or updates it when a series with the same name exists. Returns the
    ''' DAO's Insert or Update result. CreateNewBook forces a new book without a template and skips
    ''' the prompt.
    ''' </summary>
    Public Function Save(ByVal SerieInfo As CLS_SerieInfo, Optional ByVal CreateNewBook As Boolean = False) As Integer
        Try
            Dim lngBookId As Integer = 0
            Dim strBookName As String
            If Not SerieInfo.IsRetencion Then
                ' An ordinary series named "A" gets the book name "eFact_SA09". Every retention
                ' series shares the single "Retencion_Captura" book.
                strBookName = String.Format("eFact_S{0}{1}", SerieInfo.Serie, "09")
            Else
                strBookName = "Retencion_Captura"
            End If
            Dim TemplateBAL As CLS_Template
            Dim book As CLS_Book = New CLS_Book() With {.ConnectionString = ConnectionString}
            ' GetBook gives Nothing when no book has that name, and lngBookId then stays 0.
            Dim booExist As CLS_BookInfo = book.GetBook(strBookName)
            If Not booExist Is Nothing Then
                lngBookId = booExist.Id
            End If
            ' A new book is created only when none exists. An existing book is reused as it
            ' stands, and the Egreso field changes below are not applied to it again.
            If lngBookId <= 0 Then
                ' The first column of the first row in this table is later used as the template
                ' id, so an empty table means there is no template to offer.
                Dim dt As DataTable = m_SerieDAO.GetSimpleSeriesTemplateTable()
                ' With no template rows, or when the caller forces it, the book is created without
                ' a template and the user is not asked.
                If dt.Rows.Count <= 0 Or CreateNewBook Then
                    lngBookId = CreateBook(strBookName, String.Format("Prefacturas Serie {0}", SerieInfo.Serie), True, , 370, ConnectionString)
                ElseIf MessageBox.Show("Desea utilizar una plantilla nueva para esta serie?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    lngBookId = CreateBook(strBookName, String.Format("Prefacturas Serie {0}", SerieInfo.Serie), True, , 370, ConnectionString)
                Else
                    ' Answering No builds a Facturas-type CLS_Template from the stored template
                    ' id. It is passed to CreateBook in place of the numeric argument used in the
                    ' other two branches.
                    TemplateBAL = New CLS_Template()
                    TemplateBAL.Id = dt.Rows(0)(0)
                    TemplateBAL.TemplateType = CLS_TemplateInfo.eType.Facturas
                    lngBookId = CreateBook(strBookName, String.Format("Prefacturas Serie {0}", SerieInfo.Serie), True, TemplateBAL, , ConnectionString)
                End If
                ' When CreateBook gives 0 or less, BookId is left as it was and the field setup is
                ' skipped. The series is still saved below.
                If lngBookId > 0 Then
                    SerieInfo.BookId = lngBookId
                    Dim OperacionDAO As New CLS_OperacionDAO
                    ' Runs against the new book's name right after creation, before its fields are
                    ' changed.
                    OperacionDAO.CheckFields(strBookName)
                    Dim TipoComprobanteBAL As New Satelites.Facturak.BusinessLayer.CLS_TipoComprobanteBAL
                    ' The series' OperationType is mapped to a comprobante type. Only an Egreso
                    ' result changes the template fields.
                    Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                    If TipoComprobanteInfo.TipoCfd = TypeCFD.Egreso Then
                        Dim BookBal As New CLS_Book
                        ' The book is reloaded by id because its TemplateId is needed to find its
                        ' fields.
                        Dim FacturasBook = BookBal.GetBook(lngBookId)
                        If Not FacturasBook Is Nothing Then
                            ' The header ("E") field SerieFactura is hidden and made optional. A
                            ' Nothing or empty result from FindBy leaves it untouched.
                            Dim FieldsCol = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = "SerieFactura", .SectionType = "E", .TemplateId = FacturasBook.TemplateId})
                            If Not FieldsCol Is Nothing Then
                                If FieldsCol.Count > 0 Then
                                    Dim fld As CLS_Template_Fields = FieldsCol(0)
                                    fld.Hide = True
                                    fld.isMandatory = False
                                    fld.Save()
                                End If
                            End If
                            ' NumeroFactura gets the same hidden, optional treatment, and its
                            ' Letter is also reassigned to "HA".
                            Dim FieldsCol2 = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = "NumeroFactura", .SectionType = "E", .TemplateId = FacturasBook.TemplateId})
                            If Not FieldsCol2 Is Nothing Then
                                If FieldsCol2.Count > 0 Then
                                    Dim fld As CLS_Template_Fields = FieldsCol2(0)
                                    fld.Letter = "HA"
                                    fld.Hide = True
                                    fld.isMandatory = False
                                    fld.Save()
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' An existing book only has its id copied onto the series.
                SerieInfo.BookId = lngBookId
            End If

            ' ExisteSerie does more than test. When a stored series exists, it overwrites Id,
            ' BookId, NextFolio and Folios on SerieInfo, so the BookId set above is replaced by
            ' the stored one. Update then receives the merged object.
            If Not ExisteSerie(SerieInfo) Then
                ' Assigning to the function name stores the insert result, which the final Return
                ' Save sends back.
                Save = m_SerieDAO.Insert(SerieInfo)
            Else
                Return m_SerieDAO.Update(SerieInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Save
    End Function

    ''' <summary>
    ''' Looks up a series by its name through the DAO's current connection.
    ''' </summary>
    Public Function GetSeriesBySerie(ByVal SerieName As String) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieBySerie(SerieName)
    End Function
    ''' <summary>
    ''' Hands an explicit connection string to the DAO for this one lookup instead of relying on the
    ''' ConnectionString property.
    ''' </summary>
    Public Function GetSeriesBySerie(ByVal SerieName As String, ByVal connectionString_ As String) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieBySerie(SerieName, connectionString_)
    End Function

    Public Sub UpdateGeneraISHFieldFromTable()
        m_SerieDAO.UpdateGeneraISHFieldFromTable()
    End Sub

    Public Sub DeleteUnnecessaryFieldsFromTemplate()
        m_SerieDAO.DeleteUnnecessaryFieldsFromTemplate()
    End Sub

    ''' <summary>
    ''' Runs the lookup on the caller's command and transaction, so it takes part in that unit of
    ''' work.
    ''' </summary>
    Public Function GetSeriesBySerieWithTransact(ByVal SerieName As String, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieBySerie(SerieName, CLS_SqlCommandWithTransaction)
    End Function
    ''' <summary>
    ''' Finds a series by name together with a folio number. GetSerieByCodeClient resolves every
    ''' series through this same DAO call.
    ''' </summary>
    Public Function GetSeriesBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As Integer) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieBySerieFolio(SerieName, FolioNumber)
    End Function

    ''' <summary>
    ''' Picks a series name from the global SucursalPrefix and a number taken from the first two
    ''' characters of CodeClient. It then loads that series with FolioNumber. Ingreso documents use
    ''' invoice series and every other TypeCFD uses the credit-note list. Returns Nothing when the
    ''' prefix is not listed or the number falls in no range.
    ''' </summary>
    Public Function GetSerieByCodeClient(ByVal CodeClient As String, ByVal TypeDocument As TypeCFD, ByVal FolioNumber As Integer) As CLS_SerieInfo
        Try
            Dim Sucursal As Integer
            Dim SerieInfo As CLS_SerieInfo = Nothing

            ' Val reads leading digits and gives 0 when there are none. "35A9" gives 35 and "AB12"
            ' gives 0, which lands in the first range. Two characters cap the value at 99, so
            ' bounds of 99 never exclude a code.
            Sucursal = Val(Mid(CodeClient, 1, 2))
            If TypeDocument = TypeCFD.Ingreso Then
                Select Case gSystemConfig.SucursalPrefix
                    ' With prefix "MTY", code "35..." gives 35 and series "MTYS", and "72..."
                    ' gives "MTYF".
                    Case "MTY"
                        If (Sucursal >= 0 And Sucursal <= 29) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("MTYP", FolioNumber)
                        ElseIf (Sucursal >= 30 And Sucursal <= 49) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("MTYS", FolioNumber)
                        ElseIf (Sucursal >= 50) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("MTYF", FolioNumber)
                        End If
                    Case "BAJ"
                        ' Under "BAJ" the split falls between 30 and 31, not between 29 and 30 as
                        ' for "MTY" and "LAG".
                        If (Sucursal >= 0 And Sucursal <= 30) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("BAJP", FolioNumber)
                        ElseIf (Sucursal >= 31 And Sucursal <= 99) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("BAF", FolioNumber)
                        End If
                    Case "LAG"
                        If (Sucursal >= 0 And Sucursal <= 29) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("LAGP", FolioNumber)
                        ElseIf (Sucursal >= 30 And Sucursal <= 49) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("LAGS", FolioNumber)
                        ElseIf (Sucursal >= 50) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("LAF", FolioNumber)
                        End If
                    ' "PSU" has a single series for all codes. It has no entry in the credit-note
                    ' branch, so non-Ingreso documents under that prefix get Nothing.
                    Case "PSU"
                        If (Sucursal >= 0 And Sucursal <= 99) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("PSU", FolioNumber)
                        End If
                End Select
            Else
                ' Uses the same ranges as the Ingreso branch but different series names, so a
                ' change to a range must be made in both branches.
                Select Case gSystemConfig.SucursalPrefix
                    Case "MTY"
                        If (Sucursal >= 0 And Sucursal <= 29) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCMP", FolioNumber)
                        ElseIf (Sucursal >= 30 And Sucursal <= 49) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCMS", FolioNumber)
                        ElseIf (Sucursal >= 50) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCMF", FolioNumber)
                        End If
                    Case "BAJ"
                        If (Sucursal >= 0 And Sucursal <= 30) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCBP", FolioNumber)
                        ElseIf (Sucursal >= 31 And Sucursal <= 99) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NDBF", FolioNumber)
                        End If
                    Case "LAG"
                        If (Sucursal >= 0 And Sucursal <= 29) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCLP", FolioNumber)
                        ElseIf (Sucursal >= 30 And Sucursal <= 49) Then
                            SerieInfo = m_SerieDAO.GetSerieBySerieFolio("NCLS", FolioNumber)
                        ElseIf (Sucursal >= 50) Then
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
    ''' Gives the DAO's full list of series. GetSerieByBookId and GetMontosNotasByUUIDCFDIRelacional
    ''' build on this list.
    ''' </summary>
    Public Function GetSeries() As List(Of CLS_SerieInfo)
        Return m_SerieDAO.GetSeries()
    End Function
    ''' <summary>
    ''' Scans every series for a matching BookId. When several share a book, the last one in list
    ''' order wins. Any exception, including one from the DAO, gives Nothing instead of being
    ''' rethrown.
    ''' </summary>
    Public Function GetSerieByBookId(ByVal BookId As Integer) As CLS_SerieInfo
        Try
            Dim Serie As CLS_SerieInfo = Nothing
            Dim SerieList As New List(Of CLS_SerieInfo)
            SerieList = m_SerieDAO.GetSeries()
            For Each SerieForLoop In SerieList
                If SerieForLoop.BookId = BookId Then
                    Serie = SerieForLoop
                End If
            Next
            If Not Serie Is Nothing Then
                Return Serie
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gives the DAO's list of series for comprobantes, passed back unchanged.
    ''' </summary>
    Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)
        Return m_SerieDAO.GetSeriesComprobantes()
    End Function
    ''' <summary>
    ''' Loads one series by its Id. GetPorcentajeFoliosConsumidos uses this call to reload each
    ''' listed series.
    ''' </summary>
    Public Function GetSerie(ByVal Id As Integer) As CLS_SerieInfo
        Return m_SerieDAO.GetSerie(Id)
    End Function
    ''' <summary>
    ''' Runs the lookup on the caller's transaction. FolioNumber is a String here, and Re_Timbrar is
    ''' forwarded unchanged.
    ''' </summary>
    Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Re_Timbrar As Boolean = False) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieFolio(SerieName, FolioNumber, Transaction, Re_Timbrar)
    End Function

    ''' <summary>
    ''' Same lookup without a transaction. The DAO receives the same Re_Timbrar flag.
    ''' </summary>
    Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, Optional ByVal Re_Timbrar As Boolean = False) As CLS_SerieInfo
        Return m_SerieDAO.GetSerieFolio(SerieName, FolioNumber, Re_Timbrar)
    End Function
    Public Function GetSeriesTable() As DataTable
        Return m_SerieDAO.GetSeriesTable()
    End Function
    ''' <summary>
    ''' Restarts the project's series only when CLS_Project reports that a backup can be done with
    ''' the CONFIG credentials. Otherwise the function ends without a Return statement and gives
    ''' Integer's default, 0.
    ''' </summary>
    Public Function RestartSeries() As Integer
        Try

            'Verificar si el proyecto ha sido salvado
            Dim ProjectBAL As New CLS_Project
            ' The server, user, password and the three database names all come from the global
            ' CONFIG, not from this object's ConnectionString.
            If ProjectBAL.BackupCanBeDone(CONFIG.Server, CONFIG.Username, CONFIG.Password, CONFIG.DbSystem, CONFIG.DbPass, CONFIG.DbEstuder) Then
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
    ''' Despite its name, this gives the SAT folio listing from GetFoliosListadoSAT.
    ''' </summary>
    Public Function GetSeriesListadoTable() As DataTable
        Return m_SerieDAO.GetFoliosListadoSAT()
    End Function

    ''' <summary>
    ''' Advances the series' next folio through the DAO and gives back the DAO's integer result.
    ''' </summary>
    Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Return m_SerieDAO.SetNextFolio(SerieInfo)
    End Function
    ''' <summary>
    ''' Same advance, but it runs on the caller's transaction, so it commits or rolls back with the
    ''' surrounding work.
    ''' </summary>
    Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
        Return m_SerieDAO.SetNextFolio(SerieInfo, CLS_SQLCommandWithTransaction)
    End Function
    Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
        Return m_SerieDAO.GetSeriesReciboNET()
    End Function
    ''' <summary>
    ''' Takes NextFolio as a Long. The transactional variant below takes an Integer, so values above
    ''' Integer.MaxValue can only go through this overload.
    ''' </summary>
    Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
        Return m_SerieDAO.SetNextFolioTo(SerieInfo, NextFolio)
    End Function

    ''' <summary>
    ''' Sets the next folio inside the caller's transaction. NextFolio is an Integer here.
    ''' </summary>
    Public Function SetNextFolioToWithTransact(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Integer, ByVal CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
        Return m_SerieDAO.SetNextFolioTo(SerieInfo, NextFolio, CLS_SQLCommandWithTransaction)
    End Function

    ''' <summary>
    ''' Writes a folio request XML file to the temp directory and mails the request details. The
    ''' file path goes into the array passed as the CC argument. The file is then deleted and 1 is
    ''' returned. A Nothing SerieInfo writes nothing and gives the Integer default, 0.
    ''' </summary>
    Public Function SendFoliosRequest(ByVal SerieInfo As CLS_SerieInfo) As Integer
        Try
            If Not SerieInfo Is Nothing Then
                ' Every dash is stripped from the whole path, the directory included. Temp
                ' directory "C:\Tmp\" and RFC "AB-12" give "C:\Tmp\AB12Request.lf". The directory
                ' must end with a separator because the parts are joined directly.
                Dim FileName As String = Replace(gSystemConfig.TempDirectory + SerieInfo.Rfc + "Request.lf", "-", "")
                Dim ConfigBAL As New CLS_ClientConfiguration
                ' Supplies the SMTP server, port, login, password and SSL flag for the message
                ' below.
                Dim cfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = ConfigBAL.GetConfig

                Dim sTo As String() = {LorvavexRequestFoliosMail}
                Dim sCC As String() = {FileName}
                ' The directory is created, when missing, before the StreamWriter opens the file,
                ' because StreamWriter cannot create folders.
                If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                    IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                End If

                Dim bal As New DefaultBooks.CLS_CompaniaBAL
                ' Only RazonSocial is used, in the mail body.
                Dim comp As DefaultBooks.CLS_CompaniaInfo = bal.GetCompaniaInfo()

                Dim RequestFoliosXml As New StringBuilder
                RequestFoliosXml.Append("<?xml version = ""1.0"" encoding = ""UTF-8""?>")
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.Append("<Folios xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">")
                RequestFoliosXml.AppendLine()
                ' Only the RFC is XML-escaped and trimmed. Serie, SerialKey and the numbers are
                ' inserted as they are.
                RequestFoliosXml.AppendFormat("  <RFC>{0}</RFC>", CLS_Xml.XMLScape(SerieInfo.Rfc.ToString().Trim()))
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.AppendFormat("  <Serie>{0}</Serie>", SerieInfo.Serie)
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.AppendFormat("  <ApprovalNumber>{0}</ApprovalNumber>", SerieInfo.ApprovalNumber.ToString())
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.AppendFormat("  <ApprovalYear>{0}</ApprovalYear>", SerieInfo.ApprovalYear.ToString())
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.AppendFormat("  <FirstFolio>{0}</FirstFolio>", SerieInfo.FirstFolio.ToString())
                RequestFoliosXml.AppendLine()
                ' NextFolio is written with FirstFolio, so a request always states that numbering
                ' starts at the first folio of the range.
                RequestFoliosXml.AppendFormat("  <NextFolio>{0}</NextFolio>", SerieInfo.FirstFolio)
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.AppendFormat("  <LastFolio>{0}</LastFolio>", SerieInfo.LastFolio)
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.AppendFormat("  <SerialKey>{0}</SerialKey>", SerieInfo.SerialKey)
                RequestFoliosXml.AppendLine()
                RequestFoliosXml.Append("</Folios>")
                ' StreamWriter writes UTF-8 by default, which matches the encoding declared in the
                ' XML header. WriteLine receives the StringBuilder's text.
                Dim sw As New IO.StreamWriter(FileName)
                sw.WriteLine(RequestFoliosXml)
                sw.Close()
                Try

                    Dim cuerpo2 As New StringBuilder
                    ' The body uses <BR> tags for line breaks next to vbNewLine, so it reads
                    ' correctly as HTML or as plain text.
                    cuerpo2.AppendLine(String.Format("Solicitud de Folios para facturación electrónica @Facturak:{0} <BR>", vbNewLine))
                    cuerpo2.AppendLine(String.Format("Razón Social: {0} {1} <BR>", comp.RazonSocial, vbNewLine))
                    cuerpo2.AppendLine(String.Format("RFC: {0} {1} <BR>", SerieInfo.Rfc, vbNewLine))
                    cuerpo2.AppendLine(String.Format("Nombre de la Serie: {0} {1} <BR>", SerieInfo.Serie, vbNewLine))
                    cuerpo2.AppendLine(String.Format("Año de Aprobación: {0} {1} <BR>", SerieInfo.ApprovalYear, vbNewLine))
                    cuerpo2.AppendLine(String.Format("Número de Aprobación: {0} {1} <BR>", SerieInfo.ApprovalNumber, vbNewLine))
                    cuerpo2.AppendLine(String.Format("Folio Inicial: {0} {1} <BR>", SerieInfo.FirstFolio, vbNewLine))
                    cuerpo2.AppendLine(String.Format("Folio Final: {0} {1} <BR>", SerieInfo.LastFolio, vbNewLine))
                    CLS_Email.SendEmailMessage(cfg.SmtpServer, cfg.SmtpPort, cfg.SmtpLogin, cfg.SmtpPass, "notificaciones@proveedor.example", "Facturak", sTo, "Solicitud de Folios", cuerpo2.ToString, False, True, sCC, cfg.SmtpSSL)
                Catch ex As Exception
                    ' A send failure is rethrown with a Spanish retry message around the original
                    ' text. The temp file is left on disk because the delete below is never
                    ' reached.
                    Throw New Exception("Problemas al intentar envio de su solicitud. Intente de nuevo por favor [" + ex.Message + "]")
                End Try

                'Eliminando archivo Request.lf
                Try
                    ' Failures while deleting are ignored, so a file that stays behind does not
                    ' stop the method from returning 1.
                    IO.File.Delete(FileName)
                Catch ex As Exception

                End Try

                Return 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the response folio file, whose SerialKey the receiving side checks in
    ''' IsValidSerialKey. The encoded key is also stored on SerieInfo.SerialKey, so the caller sees
    ''' it. idLicencia and idProyecto default to 0 when omitted. Returns 1 when written, or 0 for a
    ''' Nothing SerieInfo.
    ''' </summary>
    Public Shared Function CreateResponseSerieFile(ByVal FileName As String, ByVal SerieInfo As CLS_SerieInfo, Optional ByVal idLicencia As Integer = Nothing, Optional ByVal idProyecto As Integer = Nothing, Optional ByVal FinalPath As String = "") As Integer
        Try
            Dim dash As Char = "-"

            If Not SerieInfo Is Nothing Then
                If Not String.IsNullOrEmpty(FinalPath) Then
                    ' Dashes are removed after the combine, so the folder part also loses them.
                    ' FinalPath "C:\Out" with "AB-1.lf" gives "C:\Out\AB1.lf".
                    FileName = IO.Path.Combine(FinalPath, FileName).Replace("-", "")
                    If Not IO.Directory.Exists(FinalPath) Then
                        IO.Directory.CreateDirectory(FinalPath)
                    End If
                Else
                    ' Without FinalPath the name is appended directly to TempDirectory, which
                    ' therefore has to end with a path separator.
                    FileName = Replace(String.Format("{0}{1}", gSystemConfig.TempDirectory, FileName), "-", "")
                    If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                End If

                'crear cadena codificada para obtener llave
                Dim SerialKey As String = Funciones.Codifica_(SerieInfo.Rfc + dash + SerieInfo.Serie + dash + SerieInfo.ApprovalNumber.ToString() + dash + SerieInfo.ApprovalYear.ToString() + dash + SerieInfo.FirstFolio.ToString() + dash + SerieInfo.LastFolio.ToString() + dash + idLicencia.ToString() + dash + idProyecto.ToString())
                SerieInfo.SerialKey = SerialKey
                SerialKey = Funciones.Decodifica_(SerialKey)
                Dim ResponseSerie As New StringBuilder
                ResponseSerie.Append("<?xml version = ""1.0"" encoding = ""UTF-8""?>")
                ResponseSerie.AppendLine()
                ResponseSerie.Append("<Folios xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">")
                ResponseSerie.AppendLine()
                ' The RFC is escaped but not trimmed, unlike in the request file, while Serie is
                ' trimmed here.
                ResponseSerie.AppendFormat("  <RFC>{0}</RFC>", CLS_Xml.XMLScape(SerieInfo.Rfc))
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <Serie>{0}</Serie>", SerieInfo.Serie.Trim())
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <ApprovalNumber>{0}</ApprovalNumber>", SerieInfo.ApprovalNumber.ToString())
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <ApprovalYear>{0}</ApprovalYear>", SerieInfo.ApprovalYear.ToString())
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <FirstFolio>{0}</FirstFolio>", SerieInfo.FirstFolio.ToString())
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <NextFolio>{0}</NextFolio>", SerieInfo.FirstFolio)
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <LastFolio>{0}</LastFolio>", SerieInfo.LastFolio)
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <SerialKey>{0}</SerialKey>", SerieInfo.SerialKey)
                ResponseSerie.AppendLine()
                ' The license and project ids are written both in clear and inside the key.
                ' IsValidSerialKey compares only the copies inside the key.
                ResponseSerie.AppendFormat("  <IdLicencia>{0}</IdLicencia>", idLicencia)
                ResponseSerie.AppendLine()
                ResponseSerie.AppendFormat("  <IdProyecto>{0}</IdProyecto>", idProyecto)
                ResponseSerie.AppendLine()
                ResponseSerie.Append("</Folios>")
                Dim sw As New IO.StreamWriter(FileName)
                sw.WriteLine(ResponseSerie)
                sw.Close()

                Return 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Throws when the key was already used, and throws when the key's project differs from the
    ''' local one. Returns False on other field mismatches and True when every token agrees with the
    ''' series and the local license.
    ''' </summary>
    Public Function IsValidSerialKey(ByVal SerieInfo As CLS_SerieInfo) As Boolean

        Dim codificacion As String = ""
        Try
            'Verificar si el SerialKey existe en la tabla de Folios para saber si ya se ha utilizado.
            For Each row As DataRow In VerifyIfExistSerialKey(SerieInfo.SerialKey).Rows
                codificacion = row.Item(0) 'Obteniendo el serialkey

                Try
                    ' Stored rows whose value is literally "ABCD" are skipped and never decoded.
                    If Not codificacion = "ABCD" Then
                        Dim serial_bd As String = Funciones.Decodifica_(codificacion)
                        Dim serial_file As String = Funciones.Decodifica_(SerieInfo.SerialKey)

                        If String.Compare(serial_bd, serial_file) = 0 Then
                            Throw New Exception("Este archivo .lf ya ha sido activado, favor de contactar a su distribuidor.")
                        End If
                    End If
                Catch ex As Exception
                    ' Every exception in this block is rethrown with a second Spanish line added,
                    ' including the already-activated one and any decoding error.
                    Throw New Exception(ex.Message & vbNewLine & "Este archivo de folios no es valido o ha sido modificado, Favor de contactar a su distribuidor.")
                End Try
            Next

            ' For this literal RFC the approval number, serie and last folio are overwritten with
            ' fixed values. The key is accepted without being decoded or checked against the
            ' license.
            If SerieInfo.Rfc = "AAA010101AAA" Then
                SerieInfo.ApprovalNumber = 1234
                SerieInfo.Serie = "AAA"
                SerieInfo.LastFolio = 500
                Return True
            End If


            Dim dash As Char = "-"
            ' Decodes the key and splits it on dashes. A key made by CreateResponseSerieFile
            ' yields 8 tokens.
            Dim token() As String = Funciones.Decodifica_(SerieInfo.SerialKey).Split(dash)
            If token.Length < 7 Then
                Return False
            End If

            Dim LicenseBal As New CLS_LocalLicense()
            Dim serverLicense As New CLS_LocalLicenseInfo()

            ' The local license supplies the ids for token 6 (LicenseId) and token 7 (ProjectId).
            serverLicense = LicenseBal.GetEntityObject()

            If (token.Length > 0) Then
                ' Tokens are trimmed but the series' numeric fields are compared through plain
                ' ToString. A series with LastFolio 500 needs token 5 to be exactly "500".
                If Not token(0).Trim = SerieInfo.Rfc.Trim Then
                    Return False
                End If
                If Not token(1).Trim = SerieInfo.Serie.Trim Then
                    Return False
                End If
                If Not token(2).Trim = SerieInfo.ApprovalNumber.ToString Then
                    Return False
                End If
                If Not token(3).Trim = SerieInfo.ApprovalYear.ToString Then
                    Return False
                End If
                If Not token(4).Trim = SerieInfo.FirstFolio.ToString Then
                    Return False
                End If
                If Not token(5).Trim = SerieInfo.LastFolio.ToString Then
                    Return False
                End If
                ' A license mismatch shows a message box with both ids before giving False, so
                ' this path needs a UI.
                If Not token(6).Trim = serverLicense.LicenseId.ToString Then
                    MessageBox.Show("Error:   idLicenciaArchivo=" & token(6).Trim & "  LocalLicenseId=" & serverLicense.LicenseId.ToString)
                    Return False
                End If
                ' A project mismatch throws instead of giving False. The catch below passes the
                ' exception on to the caller.
                If Not token(7).Trim = serverLicense.ProjectId Then
                    Throw New Exception($"La licencia se generó para el proyecto con código [{token(7).Trim()}] y el código del proyecto actual es [{serverLicense.ProjectId}]")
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
    ''' Loads the stored series with the same name. When it exists, its Id, BookId and NextFolio
    ''' replace the incoming values, and its folio list replaces Folios. The incoming first folio is
    ''' then appended, so Update sees the old folios plus the new one. When none exists, Id is reset
    ''' to 0.
    ''' </summary>
    Private Function ExisteSerie(ByRef SerieInfo As CLS_SerieInfo) As Boolean
        Try
            Dim serie As CLS_SerieInfo = m_SerieDAO.GetSerieBySerie(SerieInfo.Serie)
            If Not serie Is Nothing Then
                Dim folio As CLS_FoliosInfo
                ' Read before Folios is overwritten, so the new folio is not lost. The incoming
                ' series must hold at least one folio entry whenever a stored series exists.
                folio = SerieInfo.Folios(0)
                SerieInfo.Id = serie.Id
                SerieInfo.BookId = serie.BookId
                SerieInfo.NextFolio = serie.NextFolio
                SerieInfo.Folios = serie.Folios
                SerieInfo.Folios.Add(folio)
                Return True
            Else
                SerieInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Loads the downloaded SAT folio file at completeLocalPath into database tables through the
    ''' Shared DAO method, so this object's connection string is not passed along.
    ''' </summary>
    Public Function CreateFoliosSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
        Return CLS_SerieDAO.CreateFolioSATDatabaseTables(completeLocalPath)
    End Function


    ''' <summary>
    ''' Gives an empty string when some SAT row for this RFC, approval number, year and serie has a
    ''' folio range that includes the folio. Otherwise it gives a Spanish message naming the first
    ''' check that failed, or the failure of the last row examined.
    ''' </summary>
    Public Function FoliosAreValidForSAT(ByVal emisorRFC As String, _
                                    ByVal numAprobac As String, _
                                    ByVal anioAprobac As String, _
                                    ByVal serie As String, _
                                    ByVal folio As Integer) As String

        Dim errString As String = ""
        Dim foliosdt As DataTable = m_SerieDAO.GetFoliosSATbyRFC(emisorRFC)
        If Not foliosdt Is Nothing AndAlso foliosdt.Rows.Count > 0 Then
            Dim rows() As DataRow

            ' Single quotes are doubled because DataTable.Select uses quoted string literals. A
            ' serie such as O'X becomes 'O''X' inside the filter.
            Dim filter As String = String.Format("RFC='{0}' and NoAprobacion='{1}' and AnoAprobacion='{2}' and Serie='{3}'", _
                                            emisorRFC.Trim().Replace("'", "''"), _
                                            numAprobac.Trim().Replace("'", "''"), _
                                            anioAprobac.Trim().Replace("'", "''"), _
                                            serie.Trim().Replace("'", "''"))
            rows = foliosdt.Select(filter)
            If Not rows Is Nothing AndAlso rows.Length > 0 Then
                ' The filter compared the trimmed year, but this comparison uses anioAprobac
                ' untrimmed. An input of " 2010" matches rows in the filter and still gets the
                ' year message here.
                If rows(0)("AnoAprobacion").ToString().Trim() = anioAprobac Then
                    For I As Integer = 0 To rows.Length - 1
                        If rows(I)("Serie").ToString().Trim() = serie.Trim Then
                            ' Both bounds are inclusive. For a range of 1 to 500, folio 500 passes
                            ' and 501 gives the out-of-range message. A later row whose range fits
                            ' can still return "" after an earlier row set the message.
                            If Val(rows(I)("FolioInicial").ToString()) <= folio And Val(rows(I)("FolioFinal").ToString()) >= folio Then
                                Return ""
                            Else
                                errString = "El Folio está fuera del Rango Folios de este RFC que tiene en el SAT."
                            End If
                        Else
                            errString = "La Serie no concuerda con el Número de Aprobación de los Folios de este RFC que tiene en el SAT."
                        End If
                    Next
                Else
                    errString = "El Año de Aprobación no concuerda con el Número de Aprobación de los Folios de este RFC que tiene en el SAT."
                End If
            Else
                errString = "No se encontró ese Número de Aprobación en los Folios de este RFC que tiene en el SAT."
            End If
        Else
            errString = "Este RFC no tiene dado de alta ningunos Folios en el SAT."
        End If
        Return errString
    End Function
    ''' <summary>
    ''' Downloads the SAT folio file over FTP into an "eFactTMP" folder under the process's current
    ''' directory, passing empty credentials. It then loads the file into SQL with
    ''' CreateFoliosSATDatabaseTables. Gives True on success and throws otherwise.
    ''' </summary>
    Public Function DownloadFoliosFromSAT() As Boolean
        Try
            ' Environment.CurrentDirectory is the process's working directory, which need not be
            ' the executable's folder.
            Dim currpath As String = String.Format("{0}\", Environment.CurrentDirectory)
            Dim tmpFoldoer As String = "eFactTMP\"
            Dim fullLocalFolder As String = currpath.Trim() + tmpFoldoer.Trim()
            If Not IO.Directory.Exists(fullLocalFolder) Then
                IO.Directory.CreateDirectory(fullLocalFolder)
            End If

            Dim ftpPath As String = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/foliosCFD.txt"
            Dim localPath As String = String.Format("{0}FoliosFCD.txt", fullLocalFolder)
            CLS_FTP.DownLoadFile(ftpPath, localPath, "", "")

            Try
                Me.CreateFoliosSATDatabaseTables(localPath)
            Catch ex As Exception
                ' A load failure is wrapped here and then wrapped again by the outer catch with
                ' the method prefix. The caller's message therefore carries both texts.
                Throw New Exception(String.Format("No fue posible cargar la informacion a SQL. El servidor regresó el siguient error: {0}", ex.Message))
            End Try

            Return True
        Catch ex As Exception
            Dim err As String = String.Format("CLS_SerieBAL.DownloadFoliosFromSAT: {0}", ex.Message)
            ' Every failure is also written to the console before the new exception is thrown.
            Console.WriteLine(err)
            Throw New Exception(err)
        End Try
    End Function
    ''' <summary>
    ''' Reports, through the DAO, whether the SAT folio table is present. Callers can check this
    ''' before running FoliosAreValidForSAT.
    ''' </summary>
    Public Function SatFoliosTableExists() As Boolean
        Return m_SerieDAO.SatFoliosTableExists()
    End Function

    ''' <summary>
    ''' The proxy's ActiveService must be set from FacturakServiceActive before FoliosIsValid is
    ''' called. The service's answer string is passed back unchanged.
    ''' </summary>
    Public Function ValidateFoliosWebService(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
        Dim FServiceBal As New CLS_FacturakServiceProxy
        FServiceBal.ActiveService = FServiceBal.FacturakServiceActive()
        Return FServiceBal.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
    End Function

    ''' <summary>
    ''' Sends a low-folio warning when NextFolio is over 80 percent of LastFolio. It sends at most
    ''' once per calendar day, tracked by the date in the Facturak/Folios/CantidadFolios project
    ''' variable. Gives True only after the mail is sent and the date is saved. Below the threshold,
    ''' on the same day, or after any swallowed exception, it gives False.
    ''' </summary>
    Public Function NotifyCantidadFolios(ByVal NextFolio As Long, ByVal SerieInfo As CLS_SerieInfo, ByVal GeneralCfg As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo) As Boolean
        Dim Porciento As Long
        ' The Double quotient is rounded to even when stored in a Long. 80.5 becomes 80 and sends
        ' nothing, while 80.6 becomes 81. With LastFolio 500 and NextFolio 410 the result is 82,
        ' and the mail says 90 folios remain. A LastFolio of 0 gives an infinite or NaN quotient,
        ' and the conversion throws.
        Porciento = ((NextFolio / SerieInfo.LastFolio) * 100)
        If Porciento > 80 Then
            Dim VariableBal As New InternalBooks.CLS_ProjectVariableBAL
            Dim Variable As InternalBooks.CLS_ProjectVariableInfo = VariableBal.GetProjectVariable("Facturak", "Folios", "CantidadFolios")
            Dim FechaEnvio As Date
            If Not Variable Is Nothing Then
                ' Only the date part is kept, so the time of the last send does not matter when
                ' comparing with today.
                FechaEnvio = New Date(Variable.FechaValue.Year, Variable.FechaValue.Month, Variable.FechaValue.Day)
            End If


            If Variable Is Nothing OrElse Not Date.Compare(FechaEnvio, New Date(Now.Year, Now.Month, Now.Day)) = 0 Then
                Try
                    'Agregando Razon social de la empresa.
                    Dim CompaniaBal As New DefaultBooks.CLS_CompaniaBAL()
                    Dim comp As DefaultBooks.CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()

                    'Primero msg. al Admin con copia a soporte.
                    Dim aToEmail(1) As String
                    aToEmail(0) = GeneralCfg.AdministratorEmail
                    aToEmail(1) = "soporte@proveedor.example"
                    ' The SMTP login doubles as the sender address.
                    CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, _
                                                GeneralCfg.SmtpPort, _
                                                GeneralCfg.SmtpLogin, _
                                                GeneralCfg.SmtpPass, _
                                                GeneralCfg.SmtpLogin, _
                                                "FACTURAK", _
                                                aToEmail, _
                                                String.Format("Folios {0}", comp.NombreComercial), _
                                                String.Format("IMPORTANTE: Unicamente le restan {0} folios. Considere la solicitud de mas folios ya que de lo contrario se puede quedar sin folios.", SerieInfo.LastFolio - NextFolio), _
                                                True, _
                                                True, _
                                                Nothing, _
                                                GeneralCfg.SmtpSSL)

                    If Variable Is Nothing Then
                        Variable = New InternalBooks.CLS_ProjectVariableInfo
                        With Variable
                            .ProgramName = "Facturak"
                            .SectionName = "Folios"
                            .VariableName = "CantidadFolios"
                            .ValueType = "FECHA"
                        End With
                    End If
                    ' Now is stored as the last send date, so later calls on the same day skip the
                    ' mail.
                    Variable.FechaValue = Now
                    VariableBal.Save(Variable)
                    Return True
                Catch ex As Exception
                End Try
            End If
        End If


    End Function

    ''' <summary>
    ''' Gives a Hashtable of consumed-folio percentages, loading the global general configuration
    ''' first when it is missing. Under CFDI 3.2 or 3.3 it holds at most one entry, under the
    ''' empty-string key, from the purchased-folio counter. Otherwise it holds one entry per series
    ''' name.
    ''' </summary>
    Public Function GetPorcentajeFoliosConsumidos() As Hashtable
        Dim mh As New Hashtable

        'Se guarda el valor general de la configuracion
        If IsNothing(gGeneralConfig) Then
            gGeneralConfig = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion
        End If

        If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 Or _
            gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
            Dim FoliosControlBal As New CLS_FoliosControlBAL
            Dim FoliosControlInfo As New CLS_FoliosControlInfo()
            Dim ResultPct As Double

            FoliosControlInfo = FoliosControlBal.GetEntityObject()
            If FoliosControlInfo.FoliosComprados > 0 Then
                ' With 1000 purchased and 333 used, 33300 / 1000 gives 33.3, which is truncated to
                ' 33. Nothing is added when no folios were bought, which avoids dividing by zero.
                ResultPct = Math.Truncate((FoliosControlInfo.FolioConsumidos * 100) / FoliosControlInfo.FoliosComprados)
                mh.Add("", ResultPct)
            End If
        Else
            Dim series As List(Of CLS_SerieInfo) = m_SerieDAO.GetSeries()
            If series IsNot Nothing AndAlso series.Count > 0 Then
                For Each SerieForLoop As CLS_SerieInfo In series
                    ' Each series is reloaded by Id, and the reloaded FirstFolio, NextFolio and
                    ' LastFolio feed the arithmetic.
                    SerieForLoop = m_SerieDAO.GetSerie(SerieForLoop.Id)
                    ' For First 1, Last 501 and Next 126, the total is 500 and 125 are used, which
                    ' gives 25. A series whose first and last folio are equal is skipped to avoid
                    ' dividing by zero.
                    Dim TotalFolios As Integer = SerieForLoop.LastFolio - SerieForLoop.FirstFolio
                    Dim FoliosConsumidos As Integer = SerieForLoop.NextFolio - SerieForLoop.FirstFolio
                    If TotalFolios <> 0 Then
                        ' Storing the Double in an Integer already rounds it to even, so 12.5
                        ' gives 12 and 12.6 gives 13 before Truncate runs.
                        Dim Porciento As Integer = ((FoliosConsumidos * 100) / TotalFolios)
                        ' Hashtable.Add throws ArgumentException on a duplicate key, so two series
                        ' with the same name stop the method.
                        mh.Add(SerieForLoop.Serie, Math.Truncate(Porciento))
                    End If
                Next
            End If
        End If
        Return mh
    End Function

    ''' <summary>
    ''' Describes the "eFact_Folios" module book. Header ("E") fields hold RFC, operation type,
    ''' serie, next folio, active, book id and flags. Detail ("D") fields hold approval data, the
    ''' folio range, the serial key and the folio XML. Returns it as a CLS_BookStructure under the
    ''' given assembly name, with a template at TemplateVersion.
    ''' </summary>
    Public Function GetSeriesBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim InvoicesBook As CLS_BookInfo
            Dim FieldsCol As CLS_Template_Field_Collection
            Dim Fl As CLS_Template_Fields

            Dim DescriptionBook As String = "Book para almacenar los datos de las series y los folios."

            InvoicesBook = New CLS_BookInfo
            InvoicesBook.ActualFolio = 1
            InvoicesBook.InitialFolio = 1
            InvoicesBook.LastUser = gUsuario.Login
            InvoicesBook.Name = "eFact_Folios"
            InvoicesBook.Description = "Series/Folios"
            InvoicesBook.Status = CLS_BookInfo.eStatus.Open
            InvoicesBook.IsForModule = True
            ' ModuleName comes from the resources and not from the _AssemblyName argument, which
            ' is used only for the returned structure.
            InvoicesBook.ModuleName = My.Resources.Resources.AssemblyName
            FieldsCol = New CLS_Template_Field_Collection()

            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "RFC"
                .Documentation = "RFC usado para esta serie"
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Tipo Operacion:"
                .Documentation = "Tipo de operacion de la serie"
                ' The help filter from GetOrCreateFiltroSeriesFacturacion selects on this field,
                ' so renaming it breaks that filter.
                .FieldName = "OperationType"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 20
                ' Numeric fields get column letters A to H in order. Text and yes/no fields keep
                ' an empty Letter or none.
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 112
            End With
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Serie"
                .Documentation = "Serie"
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Sig. Folio"
                .Documentation = "Siguente Folio a utilizar"
                .FieldName = "NextFolio"
                .FieldType = "NUMERO"
                ' NextFolio, Active, BookId and the detail numeric fields set no Length, so they
                ' keep whatever default CLS_Template_Fields has.
                .isMandatory = True
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 112
            End With
            FieldsCol.Add(Fl)
            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Es para Retenciones"
                .Documentation = "Indica si la serie será para retenciones"
                ' The retention help filter selects on this field through isnull(IsRetencion,0)=1.
                .FieldName = "IsRetencion"
                .FieldType = "SINO"
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 29
                .Width = 112
            End With
            FieldsCol.Add(Fl)
            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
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
                ' OmitirFactura is the only field with a DefaultValue, 0, and the only one that
                ' sets no Width.
                .DefaultValue = 0
            End With
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 20
                .Coord_Y = 85
                .Description = "Numero Aprovacion"
                .Documentation = "Numero de aprovacion SAT"
                .FieldName = "ApprovalNumber"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Letter = "E"
                .Read_Only = False
                .SectionType = "D"
                ' ApprovalNumber shares TabIndex 31 with OmitirFactura, which sits in the other
                ' section.
                .TabIndex = 31
                .Width = 112
            End With
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)

            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)



            Fl = New CLS_Template_Fields
            With Fl
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Serial Key"
                .Documentation = "Llave de activacion de la serie"
                .FieldName = "SerialKey"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 45
                .Width = 400
            End With
            FieldsCol.Add(Fl)


            Fl = New CLS_Template_Fields
            With Fl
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
            FieldsCol.Add(Fl)

            ' The template's Description is the book name, so it is "eFact_Folios".
            Dim Template As New CLS_Template() With {.Description = InvoicesBook.Name,
                                                    .Fields = FieldsCol,
                                                    .Version = TemplateVersion}
            Return New CLS_BookStructure(_AssemblyName, InvoicesBook, DescriptionBook, Template)
        Catch ex As Exception
            ' Failures get a method prefix, are echoed to the console, and are rethrown as a new
            ' exception.
            Dim Err As String = "eFact.GetSeriesBookStructure: " & ex.Message
            Console.WriteLine(Err)
            Throw New Exception(Err)
        End Try
    End Function

    ''' <summary>
    ''' Gives the id of the help entry "AYUDA-SeriesRetenciones", creating it on first use over the
    ''' eFact_Folios header table. The new entry uses the retention filter. Returns 0 when that book
    ''' does not exist. A book id of 12 gives the code "AF4-12".
    ''' </summary>
    Public Function GetOrCreateSeriesRetencionesHelp() As Integer
        Dim BookId As Integer = New CLS_Book().GetId("eFact_Folios")
        Dim MaestraDal As New CLS_MAESTRA
        Dim TableName As String = MaestraDal.GetHeaderTableName("eFact_Folios")
        Dim AyudaId As Integer = 0

        If BookId > 0 Then
            Dim AyudaBal As New CLS_HELP
            Dim tabwork As New CLS_TabEstInfo() With {.Description = "AYUDA-SeriesRetenciones"}
            Dim AyudaCol As List(Of CLS_TabEstInfo) = AyudaBal.FindBy(tabwork)
            If Not AyudaCol Is Nothing AndAlso AyudaCol.Count > 0 Then
                AyudaId = AyudaCol(0).Id
            Else
                tabwork.Field1 = "Series"
                tabwork.Code = String.Format("AF4-{0}", BookId)
                tabwork.Header1 = "Serie"
                tabwork.TableName = TableName
                ' Getting or creating the filter happens before Insert, so the new help entry
                ' always carries a valid filter id.
                tabwork.FilterId = GetOrCreateFiltroSeriesRetenciones()
                tabwork.Id = AyudaBal.Insert(tabwork)
                AyudaId = tabwork.Id
            End If
        End If

        Return AyudaId
    End Function
    ''' <summary>
    ''' Gives the id of the filter "Solo Series Retenciones", creating it with one detail line when
    ''' absent. TemplateId is read before the search, so the eFact_Folios book must exist even when
    ''' the filter already exists.
    ''' </summary>
    Public Function GetOrCreateFiltroSeriesRetenciones() As Integer
        Try

            Dim TemplateId As Integer = New CLS_Book().GetBook("eFact_Folios").TemplateId
            Dim FiltroBal As New InternalBooks.CLS_TemplateFilters
            FiltroBal.FilterDescription = "Solo Series Retenciones"
            Dim FiltroCol As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(FiltroBal)
            If Not FiltroCol Is Nothing AndAlso FiltroCol.Count > 0 Then
                Return FiltroCol(0).FilterId
            Else
                FiltroBal.FilterDescription = "Solo Series Retenciones"
                FiltroBal.TemplateId = TemplateId
                ' isnull turns a null IsRetencion into 0, so only series explicitly set to 1 and
                ' with num_doc above 0 are kept.
                FiltroBal.FilterSelection = "isnull(IsRetencion,0)=1 and num_doc > 0"

                Dim Detalle As New CLS_TemplateFilters_Detail
                Detalle.VariableName = "@ftro1"
                Detalle.Concatena = "Y"
                Detalle.FieldName = "IsRetencion"
                Detalle.FieldDescription = "Sólo Series de Retenciones"
                Detalle.FieldBookType = "NUMERO"
                Detalle.SectionType = "E"
                Detalle.Operator = "="
                Detalle.DefValue = "1"
                FiltroBal.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                FiltroBal.FilterCollection.Add(Detalle)

                ' Save gives the new filter's id, which callers store as the help entry's
                ' FilterId.
                Return FiltroBal.Save()

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as the retention help, but for the description "AYUDA-SeriesFacturacion", so
    ''' both entries can coexist. Both get the same "AF4-{BookId}" code and differ only in
    ''' description and filter.
    ''' </summary>
    Public Function GetHelpSerie() As Integer
        Dim BookId As Integer = New CLS_Book().GetId("eFact_Folios")
        Dim MaestraDal As New CLS_MAESTRA
        Dim TableName As String = MaestraDal.GetHeaderTableName("eFact_Folios")
        Dim AyudaId As Integer = 0

        If BookId > 0 Then
            Dim AyudaBal As New CLS_HELP
            Dim tabwork As New CLS_TabEstInfo() With {.Description = "AYUDA-SeriesFacturacion"}
            Dim AyudaCol As List(Of CLS_TabEstInfo) = AyudaBal.FindBy(tabwork)
            If Not AyudaCol Is Nothing AndAlso AyudaCol.Count > 0 Then
                AyudaId = AyudaCol(0).Id
            Else
                tabwork.Field1 = "Series"
                tabwork.Code = String.Format("AF4-{0}", BookId)
                tabwork.Header1 = "Serie"
                tabwork.TableName = TableName
                tabwork.FilterId = GetOrCreateFiltroSeriesFacturacion()
                tabwork.Id = AyudaBal.Insert(tabwork)
                AyudaId = tabwork.Id
            End If
        End If

        Return AyudaId
    End Function
    ''' <summary>
    ''' Gives the id of the filter "Solo Series Facturas", creating it when absent. As with the
    ''' retention filter, the eFact_Folios book must exist before the lookup because its TemplateId
    ''' is read first.
    ''' </summary>
    Public Function GetOrCreateFiltroSeriesFacturacion() As Integer
        Try

            Dim TemplateId As Integer = New CLS_Book().GetBook("eFact_Folios").TemplateId
            Dim FiltroBal As New InternalBooks.CLS_TemplateFilters
            FiltroBal.FilterDescription = "Solo Series Facturas"
            Dim FiltroCol As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(FiltroBal)
            If Not FiltroCol Is Nothing AndAlso FiltroCol.Count > 0 Then
                Return FiltroCol(0).FilterId
            Else
                FiltroBal.FilterDescription = "Solo Series Facturas"
                FiltroBal.TemplateId = TemplateId
                ' Keeps series whose OperationType equals 1 and whose num_doc is above 0. The
                ' detail line repeats the OperationType test as a parameter with default "1".
                FiltroBal.FilterSelection = "OperationType = 1 and num_doc > 0"

                Dim Detalle As New CLS_TemplateFilters_Detail
                Detalle.VariableName = "@ftro1"
                Detalle.Concatena = "Y"
                Detalle.FieldName = "OperationType"
                Detalle.FieldDescription = "Sólo Series de Facturas"
                Detalle.FieldBookType = "NUMERO"
                Detalle.SectionType = "E"
                Detalle.Operator = "="
                Detalle.DefValue = "1"
                FiltroBal.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                FiltroBal.FilterCollection.Add(Detalle)

                Return FiltroBal.Save()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Gives the DAO's query fragment for credit-note series as a string, for callers to place
    ''' inside a larger query.
    ''' </summary>
    Public Function GetSeriesNotasCreditoQueryPart() As String
        Return m_SerieDAO.GetSeriesNotasCreditoQueryPart()
    End Function

    ''' <summary>
    ''' Gives the DAO's table of PAG series.
    ''' </summary>
    Public Function GetSeriesPAG() As DataTable
        Return m_SerieDAO.GetSeriesPAG()
    End Function

    ''' <summary>
    ''' Sums, across every Egreso series, the amounts the DAO reports for notes related to the given
    ''' UUID. Gives 0 when there are no series.
    ''' </summary>
    Public Function GetMontosNotasByUUIDCFDIRelacional(ByVal UUIDCFDIRelacional As String) As Decimal
        ' The list comes from a new CLS_SerieBAL whose ConnectionString is never set. The value
        ' set on this instance only affects the per-series sums below.
        Dim SerieCollection As List(Of CLS_SerieInfo) = New CLS_SerieBAL().GetSeries()
        If Not SerieCollection Is Nothing AndAlso SerieCollection.Count > 0 Then
            Dim SerieBal As New CLS_SerieBAL
            Dim TotalDescontadoNotas As Decimal = 0.0
            ' The index runs from 1 to Count and subtracts 1 on each access, so every element from
            ' 0 to Count-1 is visited once.
            For SerieIndex As Integer = 1 To SerieCollection.Count
                If SerieCollection(SerieIndex - 1).OperationType = TypeCFD.Egreso Then
                    TotalDescontadoNotas = TotalDescontadoNotas + m_SerieDAO.GetMontosNotasByUUIDCFDIRelacional(SerieCollection(SerieIndex - 1), UUIDCFDIRelacional)
                End If
            Next
            Return TotalDescontadoNotas
        End If
        Return 0.0
    End Function


    ''' <summary>
    ''' Passes the default view, book and operation type to the DAO and gives back its integer
    ''' result.
    ''' </summary>
    Public Function CreateViewSerie(ByVal DefaultView As String, ByVal BookInfo As CLS_BookInfo, ByVal OperationType As Integer) As Integer
        Return m_SerieDAO.CreateViewSerie(DefaultView, BookInfo, OperationType)
    End Function

    ''' <summary>
    ''' Finds the subset with DefaultSubsetCode for the book, or creates it with the given title and
    ''' filter, depending on the DAO.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset(ByVal BookId As Integer, ByVal DefaultSubsetCode As String, ByVal Title As String, ByVal FilterId As Integer) As InternalBooks.CLS_SubsetInfo
        Return m_SerieDAO.GetOrCreateDefaultSubset(BookId, DefaultSubsetCode, Title, FilterId)
    End Function
End Class
End Namespace
