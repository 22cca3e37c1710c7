' Validates CFD XML against an XSD, picks a print template for a comprobante by matching rule
' conditions against its report data set, prepares Crystal reports (QR code, database logon,
' parameters), builds export file names, regenerates non-CFDI comprobantes from their operation,
' and queries the SAT status service. Validation shares the fields _IsValid, _ResultMessage and
' Reader between IsCFDXmlValid and its event handler, which is only attached during that call.
' Print-rule selection loads rules through CLS_PrintRuleBAL and, on the first full match, the
' template through CLS_PrintTemplateBAL. Many short wrappers forward to m_ComprobanteDAO, which
' some methods here replace with a new instance before use.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Schema
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.OperationLayer
Imports LORVAVEX.MINETRA.CoreFoundation.OperationLayer.Helper
Imports LORVAVEX.MINETRA.Framework.FoundationLayer
Imports LORVAVEX.MINETRA.Framework.FoundationLayer.EntityObjects
Imports LORVAVEX.MINETRA.Framework.FoundationLayer.Helper.Factory
Imports LORVAVEX.MINETRA.Framework.SecurityLayer
Imports LORVAVEX.MINETRA.Framework.SecurityLayer.CoreService
Imports LORVAVEX.MINETRA.GENERAL_LEDGER.BusinessLayer
Imports LORVAVEX.MINETRA.GENERAL_LEDGER.BusinessLayer.Interfaces.eFacturas
Imports LORVAVEX.MINETRA.OperationLayer.CoreService
Imports LORVAVEX.MINETRA.OperationLayer.DataProcessServiceReference
Imports LORVAVEX.MINETRA.Satelites.Facturak.Core
Imports LORVAVEX.MINETRA.Satelites.Facturak.ExtraeDatos.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.ExtraeDatos.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.ExtraeDatos.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.ExtraeDatos.Helper
Imports LORVAVEX.MINETRA.Satelites.Facturak.ExtraeDatos.Helper.Files
Imports LORVAVEX.PROCNASA.CLC.BusinessLayer
Imports LORVAVEX.PROCNASA.CLC.DataAccessLayer

Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

#Region "Validaciones"

        ''' <summary>
        ''' Reads the whole XML through a validating reader built from the given XSD text and
        ''' returns True unless the handler recorded a problem; the collected messages come back in
        ''' ResultMessage. Both strings are turned into UTF-8 byte streams before parsing.
        ''' </summary>
        Public Function IsCFDXmlValid(ByVal XSDString As String, ByVal XMLString As String, ByRef ResultMessage As String) As Boolean
            Try
                ' Reset the shared state first: the handler only sets _IsValid to False and
                ' appends to _ResultMessage, so values left from an earlier call would otherwise
                ' carry over into this result.
                _IsValid = True
                _ResultMessage = ""

                ' Reader is assigned before the schema is read because the handler reads
                ' Reader.LineNumber and LinePosition, and the handler can already fire during
                ' XmlSchema.Read below.
                Reader = New XmlTextReader(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(XMLString)))

                Dim mXsd As Stream = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(XSDString))
                Dim XSchema As New XmlSchema
                ' Problems in the XSD text itself are reported to the same handler instead of
                ' being thrown, so a faulty schema also marks the result invalid unless its
                ' message is one of the filtered undeclared-element texts.
                XSchema = XmlSchema.Read(mXsd, AddressOf ReaderSettings_ValidationEventHandler)
                Dim ReaderSettings As New XmlReaderSettings
                ReaderSettings.ValidationType = ValidationType.Schema
                ReaderSettings.Schemas.Add(XSchema)
                AddHandler ReaderSettings.ValidationEventHandler, AddressOf ReaderSettings_ValidationEventHandler

                ' Wraps the text reader rather than the string, so Reader advances together with
                ' validation and its line and position match the node being checked when an event
                ' is raised.
                Dim XmlFile As XmlReader = XmlReader.Create(Reader, ReaderSettings)

                ' Reading every node to the end is what drives validation; problems arrive through
                ' the handler, not as exceptions, because one is attached.
                While XmlFile.Read()
                    ' Just loop through the document
                End While
                XmlFile.Close()

                ResultMessage = _ResultMessage
                Return _IsValid
            Catch ex As UnauthorizedAccessException
                Throw ex
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Receives both schema and document validation events. Messages about an undeclared
        ''' element, in either the English or the Spanish runtime text, are ignored, so such
        ''' elements do not fail the check. Every other event, warning or error alike, is appended
        ''' with the current line and position and makes the result invalid.
        ''' </summary>
        Private Sub ReaderSettings_ValidationEventHandler(ByVal Sender As Object, ByVal args As System.Xml.Schema.ValidationEventArgs)
            ' InStr returns 0 when the text is absent, so the first test holds only when the
            ' English message is missing; both tests must hold for the event to count.
            If InStr(args.Message, "element is not declared") <= 0 AndAlso Not InStr(args.Message, "No se ha declarado el elemento ") > 0 Then
                _ResultMessage += String.Format("Line: {0} - Position: {1} - {2}", Reader.LineNumber, Reader.LinePosition, args.Message)
                _IsValid = False
            End If
        End Sub

#End Region

#Region "Impresion"

        ''' <summary>
        ''' Looks up the series by FolioSeries, builds the report data set through a new
        ''' CLS_ComprobanteBAL sharing this ConnectionString, and hands both to the three-argument
        ''' overload. Returns Nothing when no rule matches. Errors here are rethrown with the method
        ''' name; errors inside the overload's loop are shown there and never reach this catch.
        ''' </summary>
        Public Function GetComprobantePrintRule(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_PrintTemplateInfo
            Dim PrintTemplateInfo As CLS_PrintTemplateInfo = Nothing
            Try
                Dim ComprobanteBAL As New CLS_ComprobanteBAL With {
                    .ConnectionString = ConnectionString
                    }
                Dim SerieBAL As New CLS_SerieBAL() With {
                    .ConnectionString = ConnectionString
                    }
                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(ComprobanteInfo.FolioSeries)
                Dim ds As DataSet = ComprobanteBAL.GetReportDataSource(ComprobanteInfo, SerieInfo)
                PrintTemplateInfo = GetComprobantePrintRule(ComprobanteInfo, SerieInfo, ds)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteBAL.GetComprobantePrintRule: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return PrintTemplateInfo
        End Function

        ''' <summary>
        ''' Walks the print rules in the order GetPrintRuleList returns them and returns the
        ''' template of the first rule whose conditions all match the data set. Each condition names
        ''' a column as Table.Field plus a value, and matches when any row of that table holds that
        ''' value, compared case-insensitively. Returns Nothing with no rules, an empty data set, no
        ''' match, or an error inside the loop, which is shown in a message box.
        ''' </summary>
        Public Function GetComprobantePrintRule(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal ds As DataSet) As CLS_PrintTemplateInfo
            Dim PrintTemplateInfo As CLS_PrintTemplateInfo = Nothing
            Dim IsValid As Boolean = True
            Dim IsValidRule As Boolean = False
            Dim PrintRuleBAL As New CLS_PrintRuleBAL With {
                .ConnectionString = ConnectionString
            }
            ' Loaded before the Try, so a failure while reading the rules propagates to the caller
            ' instead of being shown in a message box.
            Dim PrintRuleList As List(Of CLS_RuleInfo) = PrintRuleBAL.GetPrintRuleList()
            Try

                If PrintRuleList IsNot Nothing AndAlso PrintRuleList.Count > 0 Then
                    If ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                        For Each PrintRuleInfo As CLS_RuleInfo In PrintRuleList
                            ' Rules without a positive TemplateId or without any conditions are
                            ' skipped entirely.
                            If PrintRuleInfo IsNot Nothing AndAlso PrintRuleInfo.TemplateId > 0 Then
                                If PrintRuleInfo.Rules IsNot Nothing AndAlso PrintRuleInfo.Rules.Count > 0 Then
                                    ' Each rule starts as matching and conditions can only turn it
                                    ' off. A rule whose conditions are all blank or not in
                                    ' Table.Field form is never turned off, so it is selected.
                                    IsValid = True
                                    For Each PrintRuleFieldsInfo As CLS_RuleInfo.CLS_RuleFieldsInfo In PrintRuleInfo.Rules
                                        IsValidRule = False
                                        ' Conditions with a blank name or value are ignored
                                        ' instead of failing the rule.
                                        If Not String.IsNullOrEmpty(PrintRuleFieldsInfo.RuleFieldName) AndAlso Not String.IsNullOrEmpty(PrintRuleFieldsInfo.RuleFieldValue) Then
                                            Dim parts As String() = Split(PrintRuleFieldsInfo.RuleFieldName, ".")
                                            ' Exactly one dot is required: "Comprobante.Serie"
                                            ' gives table Comprobante and column Serie, while
                                            ' "Serie" or "a.b.c" leave the condition out.
                                            If parts IsNot Nothing AndAlso parts.Length = 2 Then
                                                Dim TableName As String = parts(0)
                                                Dim FieldName As String = parts(1)
                                                Dim value = PrintRuleFieldsInfo.RuleFieldValue
                                                ' A missing table or column leaves IsValidRule
                                                ' False, which fails the whole rule.
                                                If ds.Tables.Contains(TableName) Then
                                                    If ds.Tables(TableName).Columns.Contains(FieldName) Then
                                                        For Each dr As DataRow In ds.Tables(TableName).Rows
                                                            ' Case-insensitive but untrimmed: rule value "a"
                                                            ' matches a cell holding "A", but not "A ". A DBNull
                                                            ' cell becomes an empty string and so never matches,
                                                            ' since blank rule values were filtered out above.
                                                            If String.Compare(dr(FieldName).ToString(), value, True) = 0 Then
                                                                IsValidRule = True
                                                                Exit For
                                                            End If
                                                        Next

                                                    End If
                                                End If
                                                IsValid = If(IsValid = False, False, IsValidRule)
                                                If IsValid = False Then
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    Next

                                    If IsValid Then
                                        Dim PrintTemplateBal As New CLS_PrintTemplateBAL With {
                                                        .ConnectionString = ConnectionString
                                                    }
                                        ' Only the first fully matching rule is used; later rules
                                        ' are never checked, even if they would also match.
                                        PrintTemplateInfo = PrintTemplateBal.GetPrintTemplate(PrintRuleInfo.TemplateId)
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("GetComprobantePrintRule: {0}", ex.Message))
            End Try
            Return PrintTemplateInfo
        End Function

        ''' <summary>
        ''' Same selection as GetComprobantePrintRule, but returns the matching rule itself with its
        ''' template in PrintTemplate. Differences: cell and rule value are both trimmed before
        ''' comparing, every condition of a rule is evaluated even after one fails, and the BAL
        ''' objects are created without this instance's ConnectionString. Errors are shown in a
        ''' message box and Nothing is returned.
        ''' </summary>
        Public Function GetComprobantePrintRuleEx(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal SerieInfo As CLS_SerieInfo, ByVal ds As DataSet) As CLS_RuleInfo
            Dim myRule As CLS_RuleInfo = Nothing
            Dim ValueToCompare As String = String.Empty
            Dim IsValidRule As Boolean = False
            Try
                Dim PrintRuleBAL As New CLS_PrintRuleBAL()
                Dim PrintRuleList As List(Of CLS_RuleInfo) = PrintRuleBAL.GetPrintRuleList()
                If PrintRuleList IsNot Nothing AndAlso PrintRuleList.Count > 0 Then
                    If ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count > 0 Then

                        For Each PrintRuleInfo As CLS_RuleInfo In PrintRuleList
                            If PrintRuleInfo IsNot Nothing AndAlso PrintRuleInfo.TemplateId > 0 Then

                                If PrintRuleInfo.Rules IsNot Nothing AndAlso PrintRuleInfo.Rules.Count > 0 Then

                                    ' Reset for each rule; a rule whose conditions are all blank
                                    ' or malformed keeps True and is chosen.
                                    IsValidRule = True
                                    For Each PrintRuleFieldsInfo As CLS_RuleInfo.CLS_RuleFieldsInfo In PrintRuleInfo.Rules
                                        Dim IsThisRuleValid As Boolean = False
                                        If Not String.IsNullOrEmpty(PrintRuleFieldsInfo.RuleFieldName) AndAlso Not String.IsNullOrEmpty(PrintRuleFieldsInfo.RuleFieldValue) Then
                                            Dim parts As String() = Split(PrintRuleFieldsInfo.RuleFieldName, ".")
                                            If parts IsNot Nothing AndAlso parts.Length = 2 Then
                                                Dim TableName As String = parts(0)
                                                Dim FieldName As String = parts(1)
                                                Dim FieldValue = PrintRuleFieldsInfo.RuleFieldValue
                                                If ds.Tables.Contains(TableName) Then
                                                    If ds.Tables(TableName).Columns.Contains(FieldName) Then
                                                        For Each dr As DataRow In ds.Tables(TableName).Rows
                                                            Dim DRValue As String = dr(FieldName).ToString()
                                                            ValueToCompare = DRValue
                                                            ' Trimming both sides lets a cell holding "A " match
                                                            ' rule value "A".
                                                            If String.Compare(DRValue.Trim(), FieldValue.Trim(), True) = 0 Then
                                                                IsThisRuleValid = True
                                                                Exit For
                                                            End If
                                                        Next

                                                    End If
                                                End If
                                                ' Keeps the rule false after its first failed
                                                ' condition while the loop continues through the
                                                ' rest.
                                                IsValidRule = If(IsValidRule = False, False, IsThisRuleValid)
                                            End If
                                        End If
                                    Next

                                    If IsValidRule Then
                                        Dim PrintTemplateBal As New CLS_PrintTemplateBAL()
                                        ' The template is stored on the rule object taken from the
                                        ' list, so the caller receives rule and template together.
                                        PrintRuleInfo.PrintTemplate = PrintTemplateBal.GetPrintTemplate(PrintRuleInfo.TemplateId)
                                        myRule = PrintRuleInfo
                                        Exit For
                                    End If

                                End If
                            End If
                        Next

                        ' IsValidRule is True here only when the loop stopped on a match; in every
                        ' other case the result is Nothing.
                        If Not IsValidRule Then
                            myRule = Nothing
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("GetComprobantePrintRule: {0}", ex.Message))
            End Try
            Return myRule
        End Function

#End Region

        ''' <summary>
        ''' Resella un comprobante para corregir información del cliente o detalle del comprobante
        ''' </summary>
        Public Function ResignComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            ' Regenerates the comprobante from its source operation and overwrites the stored
            ' record. Returns 0 without changes when OperationId is not positive or the operation
            ' is not found; versions 3.0 and 3.2 are refused with an error. Every error, including
            ' the ones thrown here, is rethrown prefixed with the method name.
            Try
                Dim ret As Integer = 0
                If ComprobanteInfo IsNot Nothing Then


                    If ComprobanteInfo.OperationId > 0 Then

                        If ComprobanteInfo.Version <> "3.0" AndAlso ComprobanteInfo.Version <> "3.2" Then
                            Dim serieBAL As New CLS_SerieBAL
                            ' The series is looked up by both series and folio number, unlike the
                            ' print-rule path, which uses the series alone.
                            Dim SerieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerieFolio(ComprobanteInfo.FolioSeries, CInt(ComprobanteInfo.FolioNumber))
                            Dim OperacionBAL As New CLS_OperacionBAL

                            Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, ComprobanteInfo.OperationId)
                            If OperacionInfo IsNot Nothing Then

                                If OperacionInfo.Id > 0 Then
                                    ' The operation receives the stored folio, invoice date and
                                    ' series, so the regenerated document keeps the original
                                    ' numbering and date.
                                    OperacionInfo.FolioNumber = ComprobanteInfo.FolioNumber
                                    OperacionInfo.InvoiceDate = ComprobanteInfo.InvoiceDate
                                    OperacionInfo.Serie = SerieInfo
                                    ' The regenerated comprobante starts fresh, so the stored
                                    ' print count, cancellation, sending, creation date and SAT
                                    ' report are copied back, and Id is copied so Update targets
                                    ' the existing record.
                                    Dim comp As CLS_ComprobanteInfo = OperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, Nothing, False, False, False)
                                    comp.Impresiones = ComprobanteInfo.Impresiones
                                    comp.IsCancelled = ComprobanteInfo.IsCancelled
                                    comp.IsSent = ComprobanteInfo.IsSent
                                    comp.CancelledOn = ComprobanteInfo.CancelledOn
                                    comp.CreatedOn = ComprobanteInfo.CreatedOn
                                    comp.SatReport = ComprobanteInfo.SatReport
                                    comp.Id = ComprobanteInfo.Id

                                    Dim comprobanteDAO As New CLS_ComprobanteDAO
                                    ' The DAO update result becomes the method's return value.
                                    ret = comprobanteDAO.Update(comp)
                                End If

                            End If
                        Else
                            Throw New Exception("No es posible resellar un CFDI")
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
                Return ret
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_ComprobanteBAL.ResignComprobante: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Takes server, database, user and password from the global PROCNASA configuration and
        ''' delegates to the three-argument overload.
        ''' </summary>
        Public Sub LoadQRCodeParameters(ByVal RPT As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ComprobanteInfo As CLS_ComprobanteInfo)

            Dim ConnectionInfo As New CLS_DatabaseConnectionInfo With {
            .Server = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Server,
            .Database = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.DbSystem,
            .UserName = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Username,
            .Password = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.Password
        }

            LoadQRCodeParameters(RPT, ComprobanteInfo, ConnectionInfo)

        End Sub

        ''' <summary>
        ''' Prepares a Crystal report for a comprobante in three steps: stores the QR code, points
        ''' the report's tables at the given database, then fills whichever known parameters the
        ''' report defines. Does nothing when ComprobanteInfo is Nothing; errors are rethrown
        ''' prefixed with the method name.
        ''' </summary>
        Public Sub LoadQRCodeParameters(ByVal RPT As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal ConnectionInfo As CLS_DatabaseConnectionInfo)
            Try
                If ComprobanteInfo IsNot Nothing Then
                    Dim QR As New CLS_QRCodeBAL With {
                            .ConnectionString = ConnectionString
                        }
                    ' The QR code is built and stored before any report setting changes, and this
                    ' happens even when ConnectionInfo is Nothing or the report has no parameters.
                    QR.BuildAndInsertQRCode(ComprobanteInfo)

                    Dim CrystalConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
                    If ConnectionInfo IsNot Nothing Then
                        With CrystalConnectionInfo
                            .ServerName = ConnectionInfo.Server
                            .DatabaseName = ConnectionInfo.Database
                            .UserID = ConnectionInfo.UserName
                            .Password = ConnectionInfo.Password
                            ' An empty user name switches to integrated Windows security instead
                            ' of a SQL logon.
                            .IntegratedSecurity = String.IsNullOrEmpty(ConnectionInfo.UserName)
                        End With

                        ' Establece todas las tablas del reporte la misma base de datos
                        For Each Tbl As CrystalDecisions.CrystalReports.Engine.Table In RPT.Database.Tables
                            ' Tables whose logon info carries no database name are left untouched.
                            If Not String.IsNullOrEmpty(Tbl.LogOnInfo.ConnectionInfo.DatabaseName) Then
                                Dim TableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = Tbl.LogOnInfo
                                TableLogonInfo.ConnectionInfo = CrystalConnectionInfo
                                ' The logon info is applied first; after the Location rewrite the
                                ' same values are also set directly on the table's logon info.
                                Tbl.ApplyLogOnInfo(TableLogonInfo)

                                ' Keeps only the part after the last dot: "OldDb.dbo.Comprobante"
                                ' gives "Comprobante". IIf evaluates both branches, but without a
                                ' dot LastIndexOf returns -1 and Substring(0) returns the whole
                                ' name, so no error arises.
                                Dim TableName As String = CStr(IIf(Tbl.Location.Contains("."), Tbl.Location.Substring(Tbl.Location.LastIndexOf(".") + 1), Tbl.Location))
                                If Tbl.Location.Contains(".") Then
                                    ' Only qualified locations are rewritten, always with the dbo
                                    ' schema, e.g. "NewDb.dbo.Comprobante"; an unqualified
                                    ' location keeps its name.
                                    Tbl.Location = String.Format("{0}.dbo.{1}", CrystalConnectionInfo.DatabaseName, TableName)
                                End If
                                Tbl.LogOnInfo.ConnectionInfo.ServerName = CrystalConnectionInfo.ServerName
                                Tbl.LogOnInfo.ConnectionInfo.UserID = CrystalConnectionInfo.UserID
                                Tbl.LogOnInfo.ConnectionInfo.Password = CrystalConnectionInfo.Password
                                Tbl.LogOnInfo.ConnectionInfo.IntegratedSecurity = String.IsNullOrEmpty(CrystalConnectionInfo.UserID)
                            End If
                        Next

                    End If

                    ' Each parameter is set only if the report declares it, so one routine serves
                    ' reports with different parameter sets. @Direction is always Sale.
                    If RPT.ParameterFields.Count > 0 Then
                        If RPT.ParameterFields("@ComprobanteId") IsNot Nothing Then
                            RPT.SetParameterValue("@ComprobanteId", ComprobanteInfo.Id)
                        End If
                        If RPT.ParameterFields("@ComprobanteBookId") IsNot Nothing Then
                            RPT.SetParameterValue("@ComprobanteBookId", ComprobanteInfo.ComprobanteBookId)
                        End If
                        If RPT.ParameterFields("@OperacionId") IsNot Nothing Then
                            RPT.SetParameterValue("@OperacionId", ComprobanteInfo.OperationId)
                        End If
                        If RPT.ParameterFields("@OperacionBookId") IsNot Nothing Then
                            RPT.SetParameterValue("@OperacionBookId", ComprobanteInfo.OperationBookId)
                        End If
                        If RPT.ParameterFields("@Direction") IsNot Nothing Then
                            RPT.SetParameterValue("@Direction", CLS_Enumerations.Direction.Sale)
                        End If
                        If RPT.ParameterFields("@ReceptorRfc") IsNot Nothing Then
                            RPT.SetParameterValue("@ReceptorRfc", ComprobanteInfo.ReceptorRfc)
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("LoadQRCodeParameters: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Obtiene la lista de comprobantes dado el folio fiscal
        ''' </summary>
        Public Function GetComprobantesEmitidos_ByFolioNumber(ByVal FolioNumber As Integer) As DataTable
            ' Replaces the shared m_ComprobanteDAO with a new instance, which later wrapper calls
            ' on this object then use.
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByFolioNumber(FolioNumber)
        End Function

        ''' <summary>
        ''' Builds the base name, without extension, for exported files. Default is RFC, underscore,
        ''' series and folio: ABC, A and 15 give "ABC_A15". A configured FormatOutputName replaces
        ''' it with variables filled from the comprobante's data, and ConservaNombreOriginal can
        ''' replace it again with the imported file name. Any error shows a message box and returns
        ''' an empty string.
        ''' </summary>
        Public Function GetComprobanteOutputFileName(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Dim FileName As String = ""
            Try


                Dim FileNameFormat As String = String.Format("{0}_{1}{2}", ComprobanteInfo.EmisorRFC, ComprobanteInfo.FolioSeries, ComprobanteInfo.FolioNumber)

                ' The general configuration is loaded on first need and kept in gGeneralConfig for
                ' later calls.
                If gGeneralConfig Is Nothing Then
                    With New CLS_GeneralConfigBAL()
                        gGeneralConfig = .LoadGeneralConfiguracion()
                    End With
                End If

                If gGeneralConfig IsNot Nothing AndAlso
                Not gGeneralConfig.FormatOutputName.Trim() = String.Empty Then
                    Dim ds As DataSet = GetComprobanteDataSource(ComprobanteInfo)
                    Dim dtOperation As DataTable = GetOperationDataTable(ComprobanteInfo.OperationBookId, ComprobanteInfo.OperationId)
                    ' The operation table is added only while the data set has no table named
                    ' Book_Header, so ReplaceVariables also sees the operation's data.
                    If dtOperation IsNot Nothing AndAlso
                    Not ds.Tables.Contains("Book_Header") Then
                        ds.Tables.Add(dtOperation)
                    End If
                    ' Variables are replaced from the data set first, then characters are removed
                    ' from the resulting name.
                    FileNameFormat = DeleteCharactersFromFile(ReplaceVariables(ds, gGeneralConfig.FormatOutputName))
                End If

                Dim dtimport As DataTable
                ' When original names are kept, the name stored at import for this UUID wins over
                ' any format above, provided an import record exists.
                If gGeneralConfig IsNot Nothing AndAlso gGeneralConfig.ConservaNombreOriginal Then
                    dtimport = BusinessLayer.Interfaces.CLS_ImportCFDBAL.GetImportCFDXMLTableByUUID(ComprobanteInfo.UUID)
                    If dtimport IsNot Nothing Then
                        If (dtimport.Rows.Count > 0) Then
                            FileNameFormat = dtimport.Rows(0).Item("FileName").ToString()
                            Dim Name As String = FileNameFormat.ToUpper
                            ' Cuts at the first ".XML", found case-insensitively by searching an
                            ' uppercased copy: "Factura_01.xml" gives "Factura_01". A stored name
                            ' without it makes Substring fail, which ends in the catch and an
                            ' empty result.
                            FileNameFormat = FileNameFormat.Substring(0, Name.IndexOf(".XML"))
                        End If
                    End If
                End If

                FileName = FileNameFormat
                Return FileName
            Catch ex As Exception
                MessageBox.Show("GetComprobanteOutputFileName: " & ex.Message)
            End Try
            Return ""

        End Function

        ''' <summary>
        ''' Asks the SAT query service for the comprobante's state and returns True for any state
        ''' except CANCELADO. Returns False when no acuse comes back or the call fails; the failure
        ''' is shown in a message box, not thrown. The security protocol is not set here, so the
        ''' current process-wide setting applies.
        ''' </summary>
        Public Function EsVigenteAnteSAT(ByVal RFCEmisor As String, ByVal RFCReceptor As String, ByVal Total As Double, ByVal UUID As String) As Boolean
            Dim ret As Boolean = False
            Try
                Using svc As New ConsultaCFDI.ConsultaCFDIServiceClient()
                    ' The query uses re = issuer RFC, rr = receiver RFC, tt = total with six
                    ' decimals, and id = UUID. For example, 1160.5 becomes "1160.500000". "&" in
                    ' an RFC is sent as "&amp;".
                    Dim ReferenciaDeCriterios As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", RFCEmisor.Replace("&", "&amp;"), RFCReceptor.Replace("&", "&amp;"), Convert.ToDecimal(Total).ToString("F6"), UUID)
                    Dim Acuse As ConsultaCFDI.Acuse = svc.Consulta(ReferenciaDeCriterios)
                    If Acuse IsNot Nothing Then
                        ' The state is trimmed and uppercased, so " Cancelado" also counts as
                        ' cancelled.
                        If Acuse.Estado.Trim().ToUpper() = "CANCELADO" Then
                            ret = False
                        Else
                            ret = True
                        End If
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Returns the SAT state trimmed and uppercased, or an empty string when no acuse comes
        ''' back; failures are rethrown prefixed with the method name instead of being shown.
        ''' </summary>
        Public Function EstatusAnteSAT(ByVal RFCEmisor As String, ByVal RFCReceptor As String, ByVal Total As Double, ByVal UUID As String) As String
            Dim ret As String = ""
            Try
                ' ServicePointManager.SecurityProtocol is process-wide, so this TLS 1.2 setting
                ' also applies to later connections, including EsVigenteAnteSAT calls.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Using svc As New ConsultaCFDI.ConsultaCFDIServiceClient()
                    ' Same query string as EsVigenteAnteSAT: issuer and receiver RFC with "&"
                    ' escaped, total with six decimals, and UUID.
                    Dim ReferenciaDeCriterios As String = String.Format("?re={0}&rr={1}&tt={2}&id={3}", RFCEmisor.Replace("&", "&amp;"), RFCReceptor.Replace("&", "&amp;"), Convert.ToDecimal(Total).ToString("F6"), UUID)
                    Dim Acuse As ConsultaCFDI.Acuse = svc.Consulta(ReferenciaDeCriterios)
                    If Acuse IsNot Nothing Then
                        ret = Acuse.Estado.Trim().ToUpper()
                    End If
                End Using
            Catch ex As Exception
                Throw New Exception("EstatusAnteSAT: " & ex.Message)
            End Try
            Return ret
        End Function

        Public Function ExtraerQRDeImagenesDePDF(fileName As String) As String
            Dim bitmapList As New List(Of Image)()

            Return ""
        End Function

        Public Function GetComprobantesHastaLaFecha(ByVal FechaCorte As Date) As DataTable
            ' Uses the existing m_ComprobanteDAO field without creating one, as do the other short
            ' wrappers that do not assign it.
            Return m_ComprobanteDAO.GetComprobantesHastaLaFecha(FechaCorte)
        End Function

        ''' <summary>
        ''' Filters defaults to an empty string; all three arguments go to the DAO unchanged.
        ''' </summary>
        Public Function GetDBTable(ByVal BookName As String, ByVal Fields As String, Optional ByVal Filters As String = "") As DataTable
            Return m_ComprobanteDAO.GetDBTable(BookName, Fields, Filters)
        End Function

        ''' <summary>
        ''' Overridable, so a derived class can replace it. Creates a fresh DAO, replacing
        ''' m_ComprobanteDAO, and rethrows errors unchanged.
        ''' </summary>
        Public Overridable Function GetComprobantesEmitidosRecPreFac(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetComprobantesEmitidosRecPreFac(Anio, Mes)
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Declared without a return type, so it returns Object, whatever the DAO call gives back.
        ''' It also replaces m_ComprobanteDAO before calling it.
        ''' </summary>
        Public Function ReconstruirPrefactura(ByVal BookID As Integer, ByVal ValorUnitario As Decimal, ByVal NoIdentificacion As String, ByVal NUMDOC As Integer)
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.ReconstruirPrefactura(BookID, ValorUnitario, NoIdentificacion, NUMDOC)
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Replaces m_ComprobanteDAO with a new instance and prefixes errors with the method name.
        ''' </summary>
        Public Function GetCresfact06(NumControl As String, BookId As Integer, SeriesFolios As String) As String
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetCresfact06(NumControl, BookId, SeriesFolios)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCresfact06: {0}", ex.Message))
            End Try
        End Function

        Public Function GetEmployeedAll() As DataTable
            Return m_ComprobanteDAO.GetEmployeedAll()
        End Function

        Public Function GetCountEmployees() As DataTable
            Return m_ComprobanteDAO.GetCountEmployees()
        End Function

        Public Function GetCatalogos() As DataTable
            Return m_ComprobanteDAO.GetCatalogos()

        End Function

        Public Function GetTopEmployeesAll(ByVal Registros As Integer) As DataTable
            Return m_ComprobanteDAO.GetTopEmployeesAll(Registros)
        End Function

        ''' <summary>
        ''' Returns 0 once the DAO call has run; a failed update raises its error.
        ''' </summary>
        Public Function MarcaEmployeeEspirit(ByVal CveTrabajador As String) As Integer
            Dim valor As Integer
            m_ComprobanteDAO.MarcaEmployeeEspirit(CveTrabajador)
            valor = 0

            Return valor
        End Function


        ''' <summary>
        ''' Returns the index of the first table with this name that has the column. Returns -1 when
        ''' none matches, and 0 on error, which cannot be told apart from a match on the first table.
        ''' </summary>
        Public Function GetIndexFromDataSet(ByVal DataSet As DataSet, ByVal TableName As String, ByVal FieldName As String) As Integer
            Try
                Dim index As Integer
                Dim ValidIndex As Integer = -1
                ' Compares names with the = operator and stops at the first table that also has
                ' the column.
                For index = 0 To DataSet.Tables.Count - 1
                    If DataSet.Tables(index).TableName = TableName Then
                        If DataSet.Tables(index).Columns.Contains(FieldName) Then
                            ValidIndex = index
                            Exit For
                        End If
                    End If
                Next
                Return ValidIndex
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Function ValidarOC(ByVal OrdenCompra As Integer) As Integer
            Return m_ComprobanteDAO.ValidarOC(OrdenCompra)
        End Function

        ''' <summary>
        ''' Uses its own local DAO, leaving m_ComprobanteDAO unchanged.
        ''' </summary>
        Public Function GetComprobantesTableEx1(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Dim ComprobanteDAO As New CLS_ComprobanteDAO
            Return ComprobanteDAO.GetComprobantesTableEx1(Book_Name, Anio, Mes)
        End Function

        ''' <summary>
        ''' Returns whatever integer the DAO update reports.
        ''' </summary>
        Public Function UpdateReferencia(ByVal uuid As String, ByVal referencia As String) As Integer
            Return m_ComprobanteDAO.UpdateReferencia(uuid, referencia)
        End Function

        ''' <summary>
        ''' The three GetXml overloads fetch stored XML by comprobante, by UUID and book, or by UUID
        ''' alone, each prefixing errors with GetXml.
        ''' </summary>
        Public Function GetXml(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Try
                Return m_ComprobanteDAO.GetXml(ComprobanteInfo)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXml(ByVal UUID As String, ByVal BookId As Integer) As String
            Try
                Return m_ComprobanteDAO.GetXml(UUID, BookId)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXml(ByVal UUID As String) As String
            Try
                Return m_ComprobanteDAO.GetXml(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXml: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' The GetXmlAcuseCancelado overloads mirror GetXml with the same lookup keys and the same
        ''' kind of error prefix, calling the DAO's GetXmlAcuseCancelado.
        ''' </summary>
        Public Function GetXmlAcuseCancelado(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
            Try
                Return m_ComprobanteDAO.GetXmlAcuseCancelado(ComprobanteInfo)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXmlAcuseCancelado(ByVal UUID As String, ByVal BookId As Integer) As String
            Try
                Return m_ComprobanteDAO.GetXmlAcuseCancelado(UUID, BookId)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        Public Function GetXmlAcuseCancelado(ByVal UUID As String) As String
            Try
                Return m_ComprobanteDAO.GetXmlAcuseCancelado(UUID)
            Catch ex As Exception
                Throw New Exception(String.Format("GetXmlAcuseCancelado: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Errors are rethrown with the method name prefixed.
        ''' </summary>
        Public Function GetAyudaPagosCancelados(ByVal RFCCliente As String) As DataTable
            Try
                Return m_ComprobanteDAO.GetAyudaPagosCancelados(RFCCliente)
            Catch ex As Exception
                Throw New Exception(String.Format("GetAyudaPagosCancelados: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Two overloads, one by year and month and one by the fini, ffin and usr strings, both
        ''' passed straight to the DAO.
        ''' </summary>
        Public Function GetComprobantesTable3(ByVal Book_Name As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Return m_ComprobanteDAO.GetComprobantesTable3(Book_Name, Anio, Mes)

        End Function

        Public Function GetComprobantesTable3(ByVal Book_Name As String, ByVal fini As String, ByVal ffin As String, ByVal usr As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesTable3(Book_Name, fini, ffin, usr)
        End Function
    End Class
End Namespace
