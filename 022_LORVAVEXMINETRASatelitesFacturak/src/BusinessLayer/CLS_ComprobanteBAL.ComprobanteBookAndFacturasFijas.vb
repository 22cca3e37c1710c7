' Prepares the database books and report template that comprobantes (CFDs) depend on, and turns
' stored comprobantes back into editable operations. The book methods check or create the main
' comprobantes book, the received-CFD book "eFact_ReceivedCFD" and twelve monthly books named from
' CLS_ComprobanteDAO.BookName, the year and a two-digit month. VerifyComprobanteBook ties these
' together by running for the current and the next year. The copy and send methods share one
' pattern: load the comprobante, find its series book, import the operation into a
' CLS_Book_Document, clear the header's stamping and folio fields, then save. The FacturasFijas
' variants also drop non-recurring products and adjust the header totals.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.Cryptography.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataLayer
Imports LORVAVEX.PROCNASA.EntityObjects

Namespace BusinessLayer

Partial Public Class CLS_ComprobanteBAL

    ''' <summary>
    ''' Returns the file name (not the full path) of the Crystal Reports template to use, after
    ''' making sure a copy exists in gSystemConfig.TempDirectory. Returns an empty string when
    ''' OperationType is zero or negative, or when the attached file still does not exist after
    ''' writing.
    ''' </summary>
    Public Function LookForRPTPublished(ComprobanteInfo As CLS_ComprobanteInfo) As String
        Dim rptFilePath As String = ""
        Dim fileData As Byte()

        Try
            ' Sets the default result, so any path that reaches the end without a Return yields
            ' "".
            LookForRPTPublished = ""

            ' Only a positive OperationType is looked up as a published attachment; otherwise none
            ' of the branches below run.
            If (ComprobanteInfo.OperationType > 0) Then

                Dim FileAttachDAO As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach With {.ConnectionString = ConnectionString}
                Dim FileAttachInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo

                ' The attachment is keyed by module name and operation type; an empty FileName
                ' below means no template is published for that type.
                FileAttachInfo = FileAttachDAO.GetFileAttach(gSystemConfig.ModuleName, ComprobanteInfo.OperationType, False)

                ' A published template is downloaded to the temp directory and kept there, so
                ' later calls reuse the local copy instead of fetching the bytes again.
                If (FileAttachInfo.FileName <> "") Then
                    rptFilePath = IO.Path.Combine(gSystemConfig.TempDirectory, FileAttachInfo.FileName)

                    ' Creates the directory if needed and then checks again, so a failed creation
                    ' throws the Spanish message below instead of failing later on the write.
                    If (IO.Directory.Exists(gSystemConfig.TempDirectory) = False) Then
                        IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    If (IO.Directory.Exists(gSystemConfig.TempDirectory)) Then

                        ' A missing local copy is always downloaded; an existing copy is replaced
                        ' only when its size differs from the stored size.
                        If (IO.File.Exists(rptFilePath) = False) Then
                            fileData = FileAttachDAO.GetFileData(FileAttachInfo.Id)
                            CLS_FileAccess.WriteFile(rptFilePath, fileData)
                        Else
                            'Verify size of the local file
                            If (FileAttachInfo.FileSize > 0) Then
                                ' A stored FileSize of zero skips this check, so the local file is
                                ' then used as it is. For example, a stored size of 20480 and a
                                ' local file of 20000 bytes triggers a fresh download and
                                ' overwrite.
                                fileData = IO.File.ReadAllBytes(rptFilePath)
                                If (fileData IsNot Nothing AndAlso fileData.Length <> FileAttachInfo.FileSize) Then
                                    fileData = FileAttachDAO.GetFileData(FileAttachInfo.Id)
                                    CLS_FileAccess.WriteFile(rptFilePath, fileData)
                                End If
                            End If
                        End If
                        ' The existence check after writing means a failed write returns "" rather
                        ' than a name that points to nothing.
                        If (IO.File.Exists(rptFilePath)) Then
                            Return FileAttachInfo.FileName
                        End If
                    Else
                        Throw New Exception("No fue posible crear el directorio temporal para el archivo de Crystal Reports.")
                    End If
                Else
                    ' With no published attachment, the built-in template embedded in My.Resources
                    ' is written out once under a fixed name and never compared by size.
                    rptFilePath = IO.Path.Combine(gSystemConfig.TempDirectory, "DefaultFacturaKiosko.rpt")

                    If (IO.Directory.Exists(gSystemConfig.TempDirectory) = False) Then
                        IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                    End If
                    If (IO.Directory.Exists(gSystemConfig.TempDirectory)) Then
                        If (IO.File.Exists(rptFilePath) = False) Then
                            fileData = My.Resources.DefaultFacturaKiosko
                            CLS_FileAccess.WriteFile(rptFilePath, fileData)
                        End If
                    Else
                        Throw New Exception("No fue posible crear el directorio temporal para el archivo de Crystal Reports.")
                    End If
                    ' The default name is returned even when the file already existed, because
                    ' that copy is reused as is.
                    Return "DefaultFacturaKiosko.rpt"
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Checks the books for the current calendar year.
    ''' </summary>
    Public Function CheckIfBookExists() As Boolean
        Return CheckIfBookExists(Now.Year)
    End Function

    ''' <summary>
    ''' Returns True only when all fourteen books exist: the main book, the received-CFD book and
    ''' the twelve monthly books for Year. One missing book makes the whole result False.
    ''' </summary>
    Public Function CheckIfBookExists(ByVal Year As Integer) As Boolean
        Dim Exists As Boolean = True
        Dim notExists As Boolean = False

        Try
            Dim retval As Boolean = True
            ' Formatting with "{0}" leaves the name unchanged, so Book is just
            ' CLS_ComprobanteDAO.BookName.
            Dim Book As String = String.Format("{0}", CLS_ComprobanteDAO.BookName)

            Dim NewBook As CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            NewBook = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

            ' retval And False sticks at False, so the loop keeps checking the remaining books but
            ' the result cannot return to True.
            If (NewBook.ChkifBookExists(Book)) Then
                retval = retval And Exists
            Else
                retval = retval And notExists
            End If

            Book = String.Format("{0}", "eFact_ReceivedCFD")
            If (NewBook.ChkifBookExists(Book)) Then
                retval = retval And Exists
            Else
                retval = retval And notExists
            End If

            ' "0#" pads only single-digit values, so a year such as 2025 stays "2025" while month
            ' 3 becomes "03".
            Dim syear As String = Format(Year, "0#")
            Dim smonth As String
            Dim i As Integer = 1
            For i = 1 To 12
                smonth = Format(i, "0#")
                ' The monthly book name is the base name followed by year and month, for example
                ' BookName & "202503" for March 2025.
                Book = String.Format("{0}{1}{2}", CLS_ComprobanteDAO.BookName, syear, smonth)
                If (NewBook.ChkifBookExists(Book)) Then
                    retval = retval And Exists
                Else
                    retval = retval And notExists
                End If
            Next

            ' Every book is checked even after the first missing one, since the loop has no early
            ' exit.
            Return retval

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Makes sure the book structure exists for the current and the next year, and runs the DAO's
    ''' check on the existing CFD books once per template version. Any failure is written to the
    ''' console and rethrown with the method name as a prefix.
    ''' </summary>
    Public Function VerifyComprobanteBook() As Boolean
        Try
            Dim retval As Boolean = True
            Dim CFD_Templates As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template("eFact_Cfds")

            retval = (CFD_Templates.Cve_Doc > 0) AndAlso (String.Compare("4.3.0.9", CFD_Templates.Version, True) > 0)
            Dim dao As New CLS_ComprobanteDAO

            ' Existing books are verified before any new books are created below.
            If retval Then
                dao.VerifyExistingCFDBooks()
            End If

            ' Covers two years, so the next year's monthly books already exist before that year
            ' begins.
            For thisyear As Integer = Now.Year To Now.Year + 1
                If CheckIfBookExists(thisyear) = False Then
                    CreateComprobanteBook(thisyear)
                End If
            Next

            ' Writing the new version last marks the upgrade as done only after verification and
            ' book creation have finished without an exception, so it does not repeat on later
            ' runs.
            If retval Then
                CFD_Templates.Version = "4.3.0.9"
                CFD_Templates.Update()
            End If

        Catch ex As Exception
            Dim errormsg As String
            errormsg = String.Format("CLS_ComprobanteBAL.VerifyComprobanteBook: {0}", ex.Message)
            Console.WriteLine(errormsg)
            Throw New Exception(errormsg)
        End Try
    End Function

    ''' <summary>
    ''' Creates the books for the current calendar year.
    ''' </summary>
    Public Function CreateComprobanteBook() As Integer
        Return CreateComprobanteBook(Now.Year)
    End Function

    ''' <summary>
    ''' Creates whichever of the fourteen books are missing for Year and runs CheckFields on each
    ''' book just created. Returns the result of the last creation attempt, or 0 when no creation
    ''' was attempted.
    ''' </summary>
    Public Function CreateComprobanteBook(ByVal Year As Integer) As Integer
        Try
            Dim resultdata As Integer
            Dim Book As String = String.Format("{0}", CLS_ComprobanteDAO.BookName)
            Dim smonth As String
            Dim syear As String

            Dim NewBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

            ' The main book is the only one built with CreateBook; it supplies the template that
            ' the received-CFD and monthly books are created from.
            If NewBook.ChkifBookExists(Book) = False Then

                ' A positive result means the book was created, and only then are its fields
                ' checked.
                resultdata = CreateBook(Book, "Comprobantes", True, False, 370, ConnectionString)
                If resultdata > 0 Then
                    m_ComprobanteDAO.CheckFields(Book)
                End If

            End If

            ' The template is looked up by the main book's name, so the main book must exist at
            ' this point; without it the method throws before any other book is created.
            Dim Template As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(CLS_ComprobanteDAO.BookName)
            If Template.Id > 0 Then
                Book = String.Format("{0}", "eFact_ReceivedCFD")
                ' resultdata is not reset before each book. When this book already exists, the
                ' previous value carries over, so the field check below can still run for an
                ' existing book.
                If NewBook.ChkifBookExists(Book) = False Then
                    resultdata = CreateBookOnlyWithFixedFields(Book, "Comprobantes Recibidos", False, Template.Id, ConnectionString)
                End If
                ' The same carried-over resultdata decides the field check for each monthly book
                ' in the loop below.
                If resultdata > 0 Then
                    m_ComprobanteDAO.CheckFields(Book)
                End If
                ' Year is formatted the same way as in CheckIfBookExists, so both methods build
                ' identical monthly book names.
                syear = Format(Year, "0#")
                Dim month As Integer
                For month = 1 To 12
                    smonth = Format(month, "0#")
                    Book = String.Format("{0}{1}{2}", CLS_ComprobanteDAO.BookName, syear, smonth)
                    If NewBook.ChkifBookExists(Book) = False Then
                        ' The display name uses the Spanish month name and year, for example
                        ' "Comprobantes marzo de 2025" if GetMonthName_ESMX returns "marzo".
                        resultdata = CreateBookOnlyWithFixedFields(Book, String.Format("Comprobantes {0} de {1}", CLS_DateTime.GetMonthName_ESMX(month), syear), False, Template.Id, ConnectionString)
                    End If
                    If resultdata > 0 Then
                        m_ComprobanteDAO.CheckFields(Book)
                    End If
                Next
            Else
                Throw New Exception("No fue posible encontrar la plantilla para los CFDs")
            End If
            ' Reports the result of the last creation attempt only, not a count of books created.
            Return resultdata
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Checks fields on the books for the current calendar year.
    ''' </summary>
    Public Shared Function CheckFields() As Integer
        Return CheckFields(Now.Year)
    End Function

    ''' <summary>
    ''' Runs the DAO field check on all fourteen books for Year without creating any of them.
    ''' Returns the result of the December book, since each call overwrites resultdata.
    ''' </summary>
    Public Shared Function CheckFields(ByVal Year As Integer) As Integer
        Try
            Dim resultdata As Integer
            Dim Book As String
            Dim smonth As String
            Dim syear As String
            Book = String.Format("{0}", CLS_ComprobanteDAO.BookName)
            ' The method is Shared, so it cannot use the instance field m_ComprobanteDAO and
            ' builds its own local DAO.
            Dim m_ComprobanteDAO As New CLS_ComprobanteDAO

            resultdata = m_ComprobanteDAO.CheckFields(Book)

            Book = String.Format("{0}", "eFact_ReceivedCFD")
            resultdata = m_ComprobanteDAO.CheckFields(Book)

            Dim month As Integer
            For month = 1 To 12
                ' Year.ToString and IIf padding give the same names as Format(…, "0#") in the
                ' other methods for four-digit years, for example "2025" and "07".
                syear = Year.ToString
                smonth = IIf(month < 10, "0" & month.ToString, month.ToString)
                Book = String.Format("{0}{1}{2}", CLS_ComprobanteDAO.BookName, syear, smonth)
                resultdata = m_ComprobanteDAO.CheckFields(Book)
            Next
            ' Only the last check's result reaches the caller; earlier results are discarded.
            Return resultdata
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Replaces the shared m_ComprobanteDAO field with a new DAO before each query, so other
    ''' methods of this instance then use that new object.
    ''' </summary>
    Public Function GetComprobanteTableSchema() As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobanteTableSchema()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the DAO's table for anio and mes and also replaces the m_ComprobanteDAO field with a
    ''' new DAO.
    ''' </summary>
    Public Function GetComprobantesNoEnviadosConcentradorTable(anio As Integer, mes As Integer) As DataTable
        Try
            m_ComprobanteDAO = New CLS_ComprobanteDAO()
            Return m_ComprobanteDAO.GetComprobantesNoEnviadosConcentradorTable(anio, mes)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Copies the operation behind a comprobante into a new document in the series' own book, with
    ''' its CFD data removed so it can be stamped again. Returns True even when the imported
    ''' document has no header row and nothing is saved.
    ''' </summary>
    Public Function CopyAndCreateOperationFromComprobante(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String) As Boolean
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim Comprobante As New CLS_ComprobanteInfo
            Comprobante.Id = ComprobanteId
            Comprobante.ComprobanteBookId = ComprobanteBookId
            Comprobante.FolioSeries = SerieName
            ' The Id, book id and series fill the lookup key; the returned object supplies the
            ' OperationId used by the import below.
            Comprobante = ComprobanteBAL.GetComprobante(Comprobante)

            Dim SerieBal As New CLS_SerieBAL
            Dim serieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(SerieName)

            Dim book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

            ' The series decides both the target book and the source book of the import, so the
            ' copy lands in the same book as the original operation.
            Dim document As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(book.GetBook(serieInfo.BookId))
            document.ImportDocument(serieInfo.BookId, Comprobante.OperationId)

            'Quitar datos del CFD
            If Not document.dtEnc Is Nothing AndAlso document.dtEnc.Rows.Count > 0 Then

                ' Clears stamping (UUID, FechaTimbrado), cancellation, original-folio, folio and
                ' accounting-policy fields and zeros the comprobante links. Without this, the copy
                ' would still appear generated and tied to the old CFD.
                document.dtEnc.Rows(0).Item("ISGENERATED") = False
                document.dtEnc.Rows(0).Item("IsCancelled") = False
                document.dtEnc.Rows(0).Item("CancelledOn") = DBNull.Value
                document.dtEnc.Rows(0).Item("IsCancelledonSAT") = 0
                document.dtEnc.Rows(0).Item("CancelledOnSAT") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("SerieFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("MontoFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("ComprobanteBookId") = 0
                document.dtEnc.Rows(0).Item("ComprobanteId") = 0
                document.dtEnc.Rows(0).Item("UUID") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaTimbrado") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioSerie") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioNumber") = DBNull.Value
                document.dtEnc.Rows(0).Item("InvoiceDate") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPoliza") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = DBNull.Value

                ' Save is reached only when a header row exists.
                document.Save()
            End If

            ' True means no exception was raised, not that a document was saved.
            Return True

        Catch ex As Exception
            Dim errormsg As String
            errormsg = String.Format("CLS_ComprobanteBAL.CopyAndCreateOperationFromComprobante: {0}", ex.Message)
            Console.WriteLine(errormsg)
            Throw New Exception(errormsg)
        End Try

    End Function


    ''' <summary>
    ''' Same copy as CopyAndCreateOperationFromComprobante, but also records the related-CFDI
    ''' relation type, related UUID and original invoice date. Returns the value of document.Save,
    ''' or 0 when the imported document has no header row.
    ''' </summary>
    Public Function CopyAndCreateOperationFromComprobanteRefacturacion(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String, TipoRelacion As String, UUIDRelacion As String, FHAFacturaOriginalRefact As DateTime) As Integer

        Dim isOk As Integer = 0
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim Comprobante As New CLS_ComprobanteInfo
            Comprobante.Id = ComprobanteId
            Comprobante.ComprobanteBookId = ComprobanteBookId
            Comprobante.FolioSeries = SerieName
            Comprobante = ComprobanteBAL.GetComprobante(Comprobante)

            Dim SerieBal As New CLS_SerieBAL
            Dim serieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(SerieName)

            Dim book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

            Dim document As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(book.GetBook(serieInfo.BookId))
            document.ImportDocument(serieInfo.BookId, Comprobante.OperationId)

            'Quitar datos del CFD
            If Not document.dtEnc Is Nothing AndAlso document.dtEnc.Rows.Count > 0 Then

                document.dtEnc.Rows(0).Item("ISGENERATED") = False
                document.dtEnc.Rows(0).Item("IsCancelled") = False
                document.dtEnc.Rows(0).Item("CancelledOn") = DBNull.Value
                document.dtEnc.Rows(0).Item("IsCancelledonSAT") = 0
                document.dtEnc.Rows(0).Item("CancelledOnSAT") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("SerieFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("MontoFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("ComprobanteBookId") = 0
                document.dtEnc.Rows(0).Item("ComprobanteId") = 0
                document.dtEnc.Rows(0).Item("UUID") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaTimbrado") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioSerie") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioNumber") = DBNull.Value
                document.dtEnc.Rows(0).Item("InvoiceDate") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPoliza") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = DBNull.Value

                ' These fields are written after the clearing above, so the relation data survives
                ' in the copy while the old stamping data does not.
                document.dtEnc.Rows(0).Item("TipoRelacionCFDIRelacionado") = TipoRelacion
                document.dtEnc.Rows(0).Item("UUIDCFDIRelacionado") = UUIDRelacion
                document.dtEnc.Rows(0).Item("FHAFacturaOriginalRefact") = FHAFacturaOriginalRefact

                ' isOk takes the Save result as an Integer; the caller must judge success from
                ' that value.
                isOk = document.Save()

            End If

            ' Stays 0 when there was no header row, because isOk is only assigned inside the If
            ' block.
            Return isOk

        Catch ex As Exception
            Dim errormsg As String
            errormsg = String.Format("CLS_ComprobanteBAL.CopyAndCreateOperationFromComprobante: {0}", ex.Message)
            Console.WriteLine(errormsg)
            Throw New Exception(errormsg)
        End Try

    End Function

    ''' <summary>
    ''' Copies a comprobante's operation into the "eFact_FacturasFijas" book as a scheduled
    ''' (recurring) invoice, keeping only recurring products. Returns False after showing a message
    ''' box when no recurring product remains, and True otherwise.
    ''' </summary>
    Public Function SendOperationToFacturasFijas(ComprobanteId As Integer, ComprobanteBookId As Integer, SerieName As String, AplicationDate As DateTime, Optional Periodicidad As String = "") As Boolean
        Try
            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim Comprobante As New CLS_ComprobanteInfo
            Comprobante.Id = ComprobanteId
            Comprobante.ComprobanteBookId = ComprobanteBookId
            Comprobante.FolioSeries = SerieName
            Comprobante = ComprobanteBAL.GetComprobante(Comprobante)

            Dim SerieBal As New CLS_SerieBAL
            Dim serieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(SerieName)
            Dim ffBal As New CLS_FacturasFijasBAL
            ' Ensures the FacturasFijas book is ready before it is loaded by name on the next
            ' lines.
            ffBal.VerifyFacturasFijas()

            Dim book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' Unlike the plain copy, the target book is always "eFact_FacturasFijas", while the
            ' source is still the series' book.
            Dim document As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(book.GetBook("eFact_FacturasFijas"))
            document.ImportDocument(serieInfo.BookId, Comprobante.OperationId)

            'Quitar datos del CFD
            If Not document.dtEnc Is Nothing AndAlso document.dtEnc.Rows.Count > 0 Then

                document.dtEnc.Rows(0).Item("ISGENERATED") = False
                document.dtEnc.Rows(0).Item("IsCancelled") = False
                document.dtEnc.Rows(0).Item("CancelledOn") = DBNull.Value
                document.dtEnc.Rows(0).Item("IsCancelledonSAT") = 0
                document.dtEnc.Rows(0).Item("FolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("SerieFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("MontoFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("ComprobanteBookId") = 0
                document.dtEnc.Rows(0).Item("ComprobanteId") = 0
                document.dtEnc.Rows(0).Item("UUID") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaTimbrado") = DBNull.Value

                ' Scheduling fields are set only for dates after 1900-01-01. A non-numeric
                ' Periodicidad makes CType throw, and the exception is rethrown with this method's
                ' name as a prefix.
                If IsDate(AplicationDate) AndAlso AplicationDate > New DateTime(1900, 1, 1) Then
                    If (Periodicidad <> "") Then
                        ' An empty Periodicidad falls back to 2.
                        document.dtEnc.Rows(0).Item("Periodicidad") = CType(Periodicidad, Integer)
                    Else
                        document.dtEnc.Rows(0).Item("Periodicidad") = 2
                    End If

                    document.dtEnc.Rows(0).Item("SiguienteFecha") = AplicationDate
                End If
                document.dtEnc.Rows(0).Item("FolioSerie") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioNumber") = DBNull.Value
                document.dtEnc.Rows(0).Item("InvoiceDate") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPoliza") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = DBNull.Value

                ' Non-recurring rows are collected first and removed in a second loop, because
                ' removing rows from dtDet.Rows while For Each walks it would break the
                ' enumeration.
                Dim drList As New List(Of DataRow)
                Dim productoBAL As New CLS_ProductoBAL

                For Each dr As DataRow In document.dtDet.Rows
                    Dim esRecurrente As Boolean = productoBAL.ValidarProductoRecurrente(dr.Item("ClaveProducto"))

                    If esRecurrente = False Then
                        drList.Add(dr)
                    End If
                Next

                ' Each removed row's amount and tax are taken off the header totals, so the totals
                ' match the remaining lines.
                For Each dr As DataRow In drList
                    document.dtEnc.Rows(0).Item("TOT_Importe") -= dr.Item("Importe")
                    document.dtEnc.Rows(0).Item("TOT_BaseGravada") -= dr.Item("Importe")
                    document.dtEnc.Rows(0).Item("IVACalculado") -= dr.Item("IvaImporteDet")
                    document.dtEnc.Rows(0).Item("TOT_IvaImporteDet") -= dr.Item("IvaImporteDet")
                    ' Both payable totals drop by amount plus tax. For example, a row with Importe
                    ' 100 and IvaImporteDet 16 lowers TOT_Importe by 100 and TotalaPagar by 116.
                    document.dtEnc.Rows(0).Item("TotalaPagar") -= dr.Item("Importe") + dr.Item("IvaImporteDet")
                    document.dtEnc.Rows(0).Item("netoapagar") -= dr.Item("Importe") + dr.Item("IvaImporteDet")
                    document.dtDet.Rows.Remove(dr)
                Next

                ' The document is saved only when at least one recurring product remains;
                ' otherwise nothing is written.
                If (document.dtDet.Rows.Count > 0) Then
                    document.Save()
                Else
                    ' The message box is shown from this business method itself, so callers on a
                    ' UI thread see it before they receive False.
                    System.Windows.Forms.MessageBox.Show("Este Documento NO cuenta con productos recurrentes, NO se puede enviar a programadas.", "Información", Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception
            Dim errormsg As String
            errormsg = String.Format("CLS_ComprobanteBAL.SendOperationToFacturasFijas: {0}", ex.Message)
            Console.WriteLine(errormsg)
            Throw New Exception(errormsg)
        End Try
    End Function

    ''' <summary>
    ''' Same as SendOperationToFacturasFijas, but takes the operation id directly and so skips the
    ''' comprobante lookup. OperacionBookId is not used; the source book comes from the series.
    ''' </summary>
    Public Function SendOperationToFacturasFijas2(OperacionId As Integer, OperacionBookId As Integer, SerieName As String, AplicationDate As DateTime, Optional Periodicidad As String = "") As Boolean
        Try
            Dim serieBal As New CLS_SerieBAL
            Dim serieInfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(SerieName)
            Dim ffBal As New CLS_FacturasFijasBAL
            ffBal.VerifyFacturasFijas()

            Dim document As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eFact_FacturasFijas"))
            ' OperacionId is imported from the series' book, so it must belong to that book.
            document.ImportDocument(serieInfo.BookId, OperacionId)

            'Quitar datos del CFD
            If document.dtEnc IsNot Nothing AndAlso document.dtEnc.Rows.Count > 0 Then
                document.dtEnc.Rows(0).Item("ISGENERATED") = False
                document.dtEnc.Rows(0).Item("IsCancelled") = False
                document.dtEnc.Rows(0).Item("CancelledOn") = DBNull.Value
                document.dtEnc.Rows(0).Item("IsCancelledonSAT") = 0
                document.dtEnc.Rows(0).Item("FolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("SerieFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("MontoFolioFiscalOrig") = DBNull.Value
                document.dtEnc.Rows(0).Item("ComprobanteBookId") = 0
                document.dtEnc.Rows(0).Item("ComprobanteId") = 0
                document.dtEnc.Rows(0).Item("UUID") = DBNull.Value
                document.dtEnc.Rows(0).Item("FechaTimbrado") = DBNull.Value

                ' Same rule as above: a date after 1900-01-01 sets Periodicidad (default 2) and
                ' SiguienteFecha; otherwise both fields are left as imported.
                If IsDate(AplicationDate) AndAlso AplicationDate > New DateTime(1900, 1, 1) Then
                    If (Periodicidad <> "") Then
                        document.dtEnc.Rows(0).Item("Periodicidad") = CType(Periodicidad, Integer)
                    Else
                        document.dtEnc.Rows(0).Item("Periodicidad") = 2
                    End If

                    document.dtEnc.Rows(0).Item("SiguienteFecha") = AplicationDate
                End If
                document.dtEnc.Rows(0).Item("FolioSerie") = DBNull.Value
                document.dtEnc.Rows(0).Item("FolioNumber") = DBNull.Value
                document.dtEnc.Rows(0).Item("InvoiceDate") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPoliza") = DBNull.Value
                document.dtEnc.Rows(0).Item("cxcFolioPolizaCanc") = DBNull.Value

                ' Rows are collected before removal for the same enumeration reason, and totals
                ' are reduced per removed row exactly as in SendOperationToFacturasFijas.
                Dim drList As New List(Of DataRow)
                Dim productoBAL As New CLS_ProductoBAL

                For Each dr As DataRow In document.dtDet.Rows
                    Dim esRecurrente As Boolean = productoBAL.ValidarProductoRecurrente(dr.Item("ClaveProducto"))
                    If Not esRecurrente Then drList.Add(dr)
                Next

                For Each dr As DataRow In drList
                    document.dtEnc.Rows(0).Item("TOT_Importe") -= dr.Item("Importe")
                    document.dtEnc.Rows(0).Item("TOT_BaseGravada") -= dr.Item("Importe")
                    document.dtEnc.Rows(0).Item("IVACalculado") -= dr.Item("IvaImporteDet")
                    document.dtEnc.Rows(0).Item("TOT_IvaImporteDet") -= dr.Item("IvaImporteDet")
                    document.dtEnc.Rows(0).Item("TotalaPagar") -= dr.Item("Importe") + dr.Item("IvaImporteDet")
                    document.dtEnc.Rows(0).Item("netoapagar") -= dr.Item("Importe") + dr.Item("IvaImporteDet")
                    document.dtDet.Rows.Remove(dr)
                Next

                ' With no recurring product left, the user is told, nothing is saved and False is
                ' returned.
                If (document.dtDet.Rows.Count > 0) Then
                    document.Save()
                Else
                    System.Windows.Forms.MessageBox.Show("Este Documento NO cuenta con productos recurrentes, NO se puede enviar a programadas.", "Información", Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception
            Dim errormsg As String
            errormsg = String.Format("CLS_ComprobanteBAL.SendOperationToFacturasFijas2: {0}", ex.Message)
            Console.WriteLine(errormsg)
            Throw New Exception(errormsg)
        End Try
    End Function

End Class

End Namespace
