' Runs an endless polling loop that takes pending invoice records from a SQL source, imports each
' record's issued CFDI XML file, finds the stored comprobante by the UUID in its timbre, and, for
' one addenda type code, sends the XML to a receiver web service and saves the reply. Each pass
' first resolves the connection once through VerifyInterfaseConnection, then runs the configured
' import through ExecuteImportProcess, then reads pending rows through CLS_GenericSQLInterfaseDAO.
' It writes success or error feedback back for every row. One DataRow from the import table is
' reused for every invoice, and GetRowToValidateFromFile refills it each time. The other interface
' members map a generic operation onto a CLS_OperacionInfo and copy extra header and detail
' columns into a book document, first adding any missing fields to its template as hidden fields.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer.Interfaces


    ''' <summary>
    ''' The three protected fields below are shared by all passes of the polling loop and keep their
    ''' values between passes.
    ''' </summary>
    Public Class CLS_InterfazSendAddendaBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Together with SectionName, this is the key pair that VerifyInterfaseConnection passes to
        ''' GetEntityObject to look up the stored database connection.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"
        ''' <summary>
        ''' Filled by VerifyInterfaseConnection. The connection string stays empty until then, and
        ''' an empty string is the only condition that makes the lookup run again.
        ''' </summary>
        Protected GenericSQLConn As CLS_DatabaseConnectionInfo
        Protected GenericSQLConnectionString As String = ""
        ''' <summary>
        ''' ExecuteImportProcess creates this lazily with the connection string set at that moment,
        ''' then reuses it on every later pass.
        ''' </summary>
        Protected BrirorelDAO As CLS_BrirorelDAO

#Region "Constants"

        ''' <summary>
        ''' The receiver's reply is parsed as XML whose root element carries this attribute. A value
        ''' equal to AcceptResponse, ignoring case and outer spaces, marks the comprobante as sent.
        ''' </summary>
        Private Const ResponseNodeName As String = "documentStatus"
        Private Const AcceptResponse As String = "ACCEPTED"

#End Region

        ''' <summary>
        ''' Never returns normally, because the Do loop has no exit. Only an exception raised
        ''' outside the per-invoice and per-update handlers leaves it, for example from
        ''' VerifyInterfaseConnection or GetInvoicesToProcess, and that exception reaches the
        ''' message box.
        ''' </summary>
        Public Sub ProcessFacturas()

            Try

                ' Sets the thread culture, so the CDate and CStr conversions below, including the
                ' invoice date, parse and format with Mexican Spanish conventions.
                Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

                Dim SQLOperacionInfo As CLS_InterfaseGenericOperationInfo = Nothing
                Dim OperacionBAL As New CLS_OperacionBAL
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim AddendaBAL As New CLS_AddendaBAL
                Dim AddendaTypeBAL As New CLS_AddendaTypeBAL
                Dim FormatName As String = ""
                Dim ClienteBAL As New CLS_ClienteBAL
                Dim ProductoBAL As New CLS_ProductoBAL
                Dim ImportCFDBAL As New CLS_ImportCFDBAL
                Dim dr As DataRow

                ' Configured for issued invoices and the system temp directory. The shared import
                ' table must exist before NewRow is called. The single row made here is reused and
                ' overwritten for every invoice in every pass.
                ImportCFDBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, gSystemConfig.TempDirectory)

                Call CLS_ImportCFDBAL.CreateImportCFDXMLTable()
                dr = ImportCFDBAL.ImportCFDXMLTable.NewRow()

                With ImportCFDBAL


                    ' Each pass ensures the connection, runs the import, reads the pending
                    ' invoices, processes each one, and then waits five seconds.
                    Do

                        'verifica que sigue el loop de test
                        VerifyInterfaseConnection()

                        'revisa si hay que traerse archivos al servidor
                        Try
                            ' An import failure is only reported as a message, so the pass still
                            ' goes on to the pending invoices.
                            Call ExecuteImportProcess()
                        Catch ex As Exception
                            Call SetNewMensaje($"Error en importación: {ex.Message}")
                        End Try

                        ' A new DAO is built on every pass with the connection string that
                        ' VerifyInterfaseConnection resolved.
                        Dim GenericDAO As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)
                        Dim drOperations As DataTable = GenericDAO.GetInvoicesToProcess
                        Dim drMessage As DataRow = Nothing

                        For Each drInvoice As DataRow In drOperations.Rows

                            Try
                                'carga la prefactura
                                SQLOperacionInfo = New CLS_InterfaseGenericOperationInfo
                                ' Cleared for each invoice, so the catch block can tell whether a
                                ' progress message row was already created for this record.
                                drMessage = Nothing
                                Dim Operacion As New CLS_OperacionInfo

                                ' Only the key columns are read here. The file name used in the
                                ' next steps comes from the object that GetGenericSQLOperation
                                ' returns.
                                SQLOperacionInfo.Id = CInt(IIf(Not IsDBNull(drInvoice("Id")), drInvoice("Id"), ""))
                                SQLOperacionInfo.NumeroControl = CStr(IIf(Not IsDBNull(drInvoice("NoDeControl")), drInvoice("NoDeControl"), ""))
                                SQLOperacionInfo.NumeroOrden = CStr(IIf(Not IsDBNull(drInvoice("NoDeOrden")), drInvoice("NoDeOrden"), ""))
                                SQLOperacionInfo.NumeroRemision = IIf(Not IsDBNull(drInvoice("NoDeRemision")), drInvoice("NoDeRemision"), "")
                                SQLOperacionInfo.Serie.Serie = CStr(IIf(Not IsDBNull(drInvoice("Serie")), drInvoice("Serie"), ""))
                                SQLOperacionInfo.FechaFactura = CDate(IIf(Not IsDBNull(drInvoice("Fecha")), drInvoice("Fecha"), ""))

                                ' Creates the progress message row for this record. Later calls
                                ' pass drMessage back to report further status and errors for the
                                ' same record.
                                drMessage = SetNewMensaje(SQLOperacionInfo, 0, False, "Procesando archivo (0).")

                                Call SetNewMensaje(drMessage, 888, True, "Obteniendo información de archivo (1).")
                                SQLOperacionInfo = GenericDAO.GetGenericSQLOperation(SQLOperacionInfo)

                                ' Refills the reused import row from the XML file with its path,
                                ' name, version, raw XML text and the UUID from its timbre.
                                dr = GetRowToValidateFromFile(SQLOperacionInfo.FacturakFileNameTXT, dr)

                                Dim Index As Integer = 0
                                ' The file is imported only when validation passes. Either way,
                                ' the UUID lookup below decides whether processing continues, and
                                ' a comprobante that is not found throws.
                                If ImportCFDBAL.IsValidForImport(ImportCFDBAL.LoadComprobante(SQLOperacionInfo.FacturakFileNameTXT, dr("Version").ToString), dr, Index, False, False, Nothing) Then
                                    .ImportCFD(SQLOperacionInfo.FacturakFileNameTXT, CStr(dr("Version")), dr, 1, False, Nothing)
                                End If

                                Dim Comprobante As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobante(dr("UUID"))

                                If Comprobante IsNot Nothing Then
                                    ' When the row holds XML text read from the file, it replaces
                                    ' the stored CFDXML, so any transmission sends the file's
                                    ' content.
                                    Comprobante.CFDXML = CStr(IIf(Not IsDBNull(dr("CFDXMLString")), dr("CFDXMLString"), Comprobante.CFDXML))
                                Else
                                    Throw New Exception($"No se encontró el comprobante con UUID [{dr("UUID")}].")
                                End If

                                ' An empty or null code means no addenda applies and nothing is
                                ' transmitted. The record is still marked as processed without
                                ' error.
                                Dim CustomerAddendaCode As String = AddendaTypeBAL.GetAddendaTypeCode(Comprobante)
                                If Not String.IsNullOrEmpty(CustomerAddendaCode) Then
                                    'si existe la addenda, creala y verifica si debe transmitirse.
                                    Call PerformSpecialCustomerAddendaSenderProcess(CustomerAddendaCode, Comprobante)
                                End If

                                SQLOperacionInfo.IsError = False
                                SQLOperacionInfo.FacturakProcesado = True
                                SQLOperacionInfo.FacturakErrorMessage = ""


                                ' The message ends with an extra "*" when the control number
                                ' contains "***". For example, NumeroControl "A***1" gives
                                ' "Procesado ...OK.*", while "A1" gives "Procesado ...OK.".
                                Call SetNewMensaje(drMessage, 888, False,
                                           $"Procesado ...OK{FormatName}.{IIf(InStr(Comprobante.NumeroControl, "***") <> 0, "*", "")}")

                            Catch ex As Exception
                                ' Identifies the failing record, both in the wrapped exception and
                                ' in the error e-mail call below.
                                Dim FileData As String =
                                    "FacturaEncabezado_ID:" & SQLOperacionInfo.Id & "  " &
                                    "Serie:" & SQLOperacionInfo.FolioSerie & "  " &
                                    "NoControl:" & SQLOperacionInfo.NumeroControl

                                ' While IsError is still False, the exception is wrapped as a
                                ' CoreException that carries FileData. The flag is then set, so
                                ' the record is reported as failed.
                                If Not SQLOperacionInfo.IsError Then
                                    ex = New CoreException(ex.Message, FileData)
                                End If

                                SQLOperacionInfo.IsError = True
                                ' Makes sure a message row exists even when the failure happened
                                ' before the progress row was created, for example while reading
                                ' the key columns.
                                If drMessage Is Nothing Then
                                    drMessage = SetNewMensaje(SQLOperacionInfo, 0, False, "Procesando archivo (0).")
                                End If
                                Call SetNewMensaje(drMessage, 999, True, ex.Message)

                                ' Both the success and error paths set FacturakProcesado to True.
                                ' IsError and FacturakErrorMessage are what mark a failed record
                                ' in the feedback update.
                                SQLOperacionInfo.FacturakProcesado = True
                                SQLOperacionInfo.IsError = True 'FacturaKProcesadoCorrectamente 
                                SQLOperacionInfo.FacturakErrorMessage = ex.Message 'FacturaKError

                                ' Both helper calls run inside the catch block. An exception
                                ' thrown by either one is not handled per invoice: it leaves the
                                ' loop and ends ProcessFacturas through the outer handler.
                                Call CoreException.CoreException_MoverArchivosProcesados_AError(SQLOperacionInfo)
                                Call CoreException.CoreException_EnviarCorreoError(FileData, ex.Message)
                            End Try

                            'actualiza el registro en la base de datos
                            Try
                                ' If the full feedback update fails, the fallback updates by Id
                                ' only. An exception from SimpleUpdate is reported, and the loop
                                ' goes on.
                                GenericDAO.UpdateFeedBackInfo(SQLOperacionInfo)
                            Catch ex As Exception
                                Try
                                    GenericDAO.SimpleUpdate(SQLOperacionInfo.Id)
                                Catch exUpdate As Exception
                                    Call SetNewMensaje(drMessage, 999, True, exUpdate.Message)
                                End Try
                                ' The original feedback error is reported after the fallback
                                ' attempt, so a failed fallback leaves two error messages for the
                                ' same record.
                                Call SetNewMensaje(drMessage, 999, True, ex.Message)
                            End Try
                        Next

                        ' Pause between polling passes. After it, the loop verifies the connection
                        ' again, imports again and queries the pending invoices again.
                        Thread.Sleep(5000)

                    Loop

                End With

            Catch ex As Exception
                ' Reached only by failures outside the per-invoice handlers. After the message box
                ' the method returns, so polling stops for good.
                MessageBox.Show(ex.Message)
            End Try


        End Sub


        Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa

        End Sub

        ''' <summary>
        ''' Resolves the connection only while the cached string is empty, so on later passes the
        ''' call returns at once. A failed lookup or database check propagates to ProcessFacturas
        ''' and ends its loop.
        ''' </summary>
        Protected Sub VerifyInterfaseConnection() Implements IFacturakGenericSQLInterfase.VerifyInterfaseConnection

            Try
                If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                    Dim DatabaseConnectionBAL As New CLS_DatabaseConnection
                    GenericSQLConn = DatabaseConnectionBAL.GetEntityObject(ProgramName, SectionName)
                    GenericSQLConnectionString = DatabaseConnectionBAL.GetConnectionString(GenericSQLConn)

                    'verifica que la base de datos exista en el servidor especificado
                    Call SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Only BriroRel_To_Facturak does anything; any other setting makes this a no-op. The DAO is
        ''' created once with the connection string current at that moment.
        ''' </summary>
        Protected Sub ExecuteImportProcess() Implements IFacturakGenericSQLInterfase.ExecuteImportProcess

            Try
                Select Case gSystemConfig.ImportProcess

                    Case CLS_ConfiguracionInfo.eImportProcess.BriroRel_To_Facturak
                        If BrirorelDAO Is Nothing Then
                            BrirorelDAO = New CLS_BrirorelDAO(GenericSQLConnectionString)
                        End If
                        BrirorelDAO.ImportDocuments()

                End Select
            Catch ex As Exception
                ' Rethrows with a method-name prefix. ProcessFacturas catches it and reports it as
                ' an import error without stopping the pass.
                Throw New Exception($"CLS_InterfaSendAddendaBAL.ExecuteImportProcess: {ex.Message}")
            End Try

        End Sub

        ''' <summary>
        ''' Looks up the series by its trimmed text, so "  A " is searched as "A". It then replaces
        ''' FolioSerie with the stored series text and Serie with the stored record, whose BookId
        ''' SetValuesToOperation copies.
        ''' </summary>
        Protected Sub SetFolioNumber(SQLOperacionInfo As CLS_InterfaseGenericOperationInfo) Implements IFacturakGenericSQLInterfase.SetFolioNumber

            Try
                Dim SerieBAL As New CLS_SerieBAL
                Dim Serie As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim)

                If Serie IsNot Nothing Then
                    SQLOperacionInfo.FolioSerie = Serie.Serie
                    SQLOperacionInfo.Serie = Serie
                Else
                    ' An unknown series stops the operation, and the message shows the series text
                    ' as received, untrimmed.
                    Throw New Exception($"No fue posible encontrar la serie [{SQLOperacionInfo.FolioSerie}]")
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Sub
        ''' <summary>
        ''' Copies the header fields one to one. Each call adds a new IVA entry built from TasaIva
        ''' and TotalIva to Impuestos, so calling it twice on the same OperationInfo leaves two tax
        ''' entries.
        ''' </summary>
        Public Sub SetValuesToOperation(SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, OperationInfo As CLS_OperacionInfo) Implements IFacturakGenericSQLInterfase.SetValuesToOperation

            With OperationInfo
                .FolioSerie = SQLOperacionInfo.FolioSerie
                .FolioNumber = SQLOperacionInfo.FolioNumber
                .InvoiceDate = SQLOperacionInfo.FechaFactura
                .FechaFactura = SQLOperacionInfo.FechaFactura
                .FormaPago = SQLOperacionInfo.FormaPago
                .CondicionesPago = SQLOperacionInfo.CondicionesPago
                .MetodoPago = SQLOperacionInfo.MetodoPago
                .MotivoDescuento = SQLOperacionInfo.MotivoDescuento
                .Moneda = SQLOperacionInfo.Moneda
                .Paridad = SQLOperacionInfo.Paridad
                .NumeroOrden = SQLOperacionInfo.NumeroOrden
                .NumeroControl = SQLOperacionInfo.NumeroControl
                .NumeroRemision = SQLOperacionInfo.NumeroRemision
                .ExpedidoEn = SQLOperacionInfo.Sucursal
                .Receptor = SQLOperacionInfo.Receptor
                .EntregarA = SQLOperacionInfo.EntregarA
                .Impresiones = SQLOperacionInfo.Impresiones
                .Subtotal = SQLOperacionInfo.Subtotal
                .DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
                .DescuentoImporte = SQLOperacionInfo.DescuentoImporte
                .IvaRetenido = SQLOperacionInfo.IvaRetenido
                .IsrRetenido = SQLOperacionInfo.IsrRetenido
                .IepsImporte = SQLOperacionInfo.IepsImporte
                .IepsPorciento = SQLOperacionInfo.IepsPorciento
                .TasaIva = SQLOperacionInfo.TasaIva
                .TotalIva = SQLOperacionInfo.TotalIva
                .TotalImporte = SQLOperacionInfo.TotalImporte
                .ISHPorciento = SQLOperacionInfo.ISHPorciento
                .ISHImporte = SQLOperacionInfo.ISHImporte
                .Observaciones1 = SQLOperacionInfo.Observaciones1
                .Observaciones2 = SQLOperacionInfo.Observaciones2
                .Observaciones3 = SQLOperacionInfo.Observaciones3
                .Observaciones4 = SQLOperacionInfo.Observaciones4
                .Observaciones5 = SQLOperacionInfo.Observaciones5
                .Observaciones6 = SQLOperacionInfo.Observaciones6
                .Observaciones7 = SQLOperacionInfo.Observaciones7
                .Observaciones8 = SQLOperacionInfo.Observaciones8
                .Observaciones9 = SQLOperacionInfo.Observaciones9
                .Observaciones10 = SQLOperacionInfo.Observaciones10
                .ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
                .ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
                .ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
                .ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
                .ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
                .ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
                .ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
                .ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
                .ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
                .ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10
                .Detalle = SQLOperacionInfo.Detalle
                .TipoComprobante = SQLOperacionInfo.TipoComprobante

                Dim Impuesto As New CLS_ImpuestoInfo
                Impuesto.Tasa = SQLOperacionInfo.TasaIva
                Impuesto.Importe = SQLOperacionInfo.TotalIva
                .Impuestos.Add(Impuesto)

                .NumCtaPago = SQLOperacionInfo.NumCtaPago
                .SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
                .FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
                .MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
                .FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
                ' BookId comes from the series resolved by SetFolioNumber.
                ' AddAditionalFieldsToOperacion later loads the book through this value.
                .BookId = SQLOperacionInfo.Serie.BookId

                ' The default mailbox is always included. An empty Email becomes just DefaultMail,
                ' while an Email "X" becomes "X;" followed by DefaultMail, with a semicolon as the
                ' separator.
                If String.IsNullOrEmpty(.Receptor.Email) Then
                    .Receptor.Email = gSystemConfig.DefaultMail
                Else
                    .Receptor.Email = $"{.Receptor.Email};{gSystemConfig.DefaultMail}"
                End If

            End With

        End Sub


        ''' <summary>
        ''' Does real work only when the generic header or detail tables hold columns beyond the
        ''' fixed field names. It then extends the book template if needed, copies the extra values
        ''' into the book document for this operation and saves it.
        ''' </summary>
        Protected Sub AddAditionalFieldsToOperacion(GenericOperation As CLS_InterfaseGenericOperationInfo, OperationInfo As CLS_OperacionInfo) Implements IFacturakGenericSQLInterfase.AddAditionalFieldsToOperacion
            Try
                If GenericOperation IsNot Nothing AndAlso OperationInfo IsNot Nothing Then

                    If GenericOperation.dtFacturaDetalle IsNot Nothing AndAlso GenericOperation.dtFacturaDetalle IsNot Nothing Then

                        ' The fixed names come from the constants of the nested FieldName types.
                        ' Any source column not in these lists is treated as an extra field.
                        Dim FixedHeaderFieldsCollection As StringCollection = CLS_Reflection.GetConstantValueStringCollection _
                                                        (GetType(CLS_InterfaseGenericOperationInfo.FieldName.Header),
                                                        True, True) 'este conjunto de nombres no puede modificarse

                        Dim FixedDetailFieldsCollection As StringCollection = CLS_Reflection.GetConstantValueStringCollection _
                                                        (GetType(CLS_InterfaseGenericOperationInfo.FieldName.Detail),
                                                        True, True) 'este conjunto de nombres no puede modificarse

                        Dim AdditionalHeaderFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, FixedHeaderFieldsCollection)
                        Dim AdditionalDetailFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaDetalle, FixedDetailFieldsCollection)

                        ' The book is loaded only when at least one extra field exists, so records
                        ' without extra columns make no template or document calls.
                        If (AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0) OrElse
                            (AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0) Then
                            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(OperationInfo.BookId)
                            Call VerifyPrefacturaStructure(Book, GenericOperation, AdditionalHeaderFields, AdditionalDetailFields)

                            Dim BookDocument As New CLS_Book_Document(Book)
                            ' The document is set to the operation's Id before its header and
                            ' detail tables are written.
                            BookDocument.SetNumDocto(OperationInfo.Id)

                            Dim Enumerator As StringEnumerator = AdditionalHeaderFields.GetEnumerator
                            Do While Enumerator.MoveNext
                                Dim strField As String = Enumerator.Current

                                Try
                                    ' Only the first header row is copied. A failed assignment for
                                    ' one field, such as a missing column or an incompatible
                                    ' value, is swallowed, so the remaining fields are still
                                    ' copied.
                                    BookDocument.dtEnc.Rows(0).Item(strField) = GenericOperation.dtFacturaEncabezado.Rows(0).Item(strField)
                                Catch
                                End Try
                            Loop


                            ' Detail rows are paired by position: document row i gets source row
                            ' i. If the source has fewer rows, the out-of-range access is caught
                            ' and that field is left as it was.
                            For intRowIndex As Integer = 0 To BookDocument.dtDet.Rows.Count - 1
                                Dim Enumerator_ As StringEnumerator = AdditionalDetailFields.GetEnumerator
                                Do While Enumerator_.MoveNext
                                    Dim strField As String = Enumerator_.Current
                                    Try
                                        BookDocument.dtDet.Rows(intRowIndex).Item(strField) = GenericOperation.dtFacturaDetalle.Rows(intRowIndex).Item(strField)
                                    Catch
                                    End Try
                                Loop
                            Next

                            ' Saved once, after all header and detail values are assigned.
                            BookDocument.Save()

                        End If
                    End If 'If GenericOperation.dtFacturaDetalle IsNot Nothing
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                ' Every failure, including the missing-parameter one, is rethrown as a plain
                ' Exception with a method-name prefix, keeping only the original message.
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.AddAditionalFieldsToOperacion: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Returns the source columns whose lower-cased name is not in the fixed list, keeping
        ''' their original casing. For example, columns "Id", "Serie" and "Extra1" checked against
        ''' "id" and "serie" give "Extra1". StringCollection.Contains is case-sensitive, so this
        ''' relies on the fixed names being lower case.
        ''' </summary>
        Protected Function GetAdditionalFields(dtSource As DataTable, FixedFieldCollection As StringCollection) As StringCollection Implements IFacturakGenericSQLInterfase.GetAdditionalFields
            Try
                If dtSource IsNot Nothing AndAlso FixedFieldCollection IsNot Nothing Then
                    Dim Result As New StringCollection()
                    For Each Column As DataColumn In dtSource.Columns
                        If Not FixedFieldCollection.Contains(Column.ColumnName.ToLower) Then
                            Result.Add(Column.ColumnName)
                        End If
                    Next
                    Return Result
                Else
                    ' A null table or list throws instead of returning an empty collection, so a
                    ' caller never receives Nothing.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.GetAdditionalFields: {ex.Message}")

            End Try
        End Function

        ''' <summary>
        ''' For each extra field that is not yet in the template but exists in the matching source
        ''' table, adds a hidden field of length 200 to the header or detail section. The book
        ''' structure is rebuilt only when at least one field was added.
        ''' </summary>
        Protected Sub VerifyPrefacturaStructure(Book As CLS_BookInfo, GenericOperation As CLS_InterfaseGenericOperationInfo,
                                                AdditionalHeaderFields As StringCollection, AdditionalDetailFields As StringCollection) Implements IFacturakGenericSQLInterfase.VerifyPrefacturaStructure
            Try
                If Book IsNot Nothing AndAlso GenericOperation IsNot Nothing Then
                    Dim Template As New CLS_Template(Book.TemplateId)
                    Dim bTemplateIsDirty As Boolean = False

                    'verifica encabezado
                    If AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0 Then
                        Dim Enumerator As StringEnumerator = AdditionalHeaderFields.GetEnumerator


                        Do While Enumerator.MoveNext
                            Dim StrField As String = Enumerator.Current
                            'verifica que existe las columnas en el encabezado para detectar si el campo debe exisitir en la estructura
                            If Not Template.Fields.Contains(StrField) AndAlso GenericOperation.dtFacturaEncabezado.Columns.Contains(StrField) Then
                                Dim tfi As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns(StrField), eSectionType.Header, 0)
                                tfi.Length = 200
                                tfi.Hide = True
                                Template.Fields.Add(tfi)
                                bTemplateIsDirty = True
                            End If
                        Loop
                    End If

                    If AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0 Then
                        Dim Enumerator As StringEnumerator = AdditionalDetailFields.GetEnumerator

                        Do While Enumerator.MoveNext
                            Dim StrField As String = Enumerator.Current
                            'verifica que existe las columnas en el detalle para detectar si el campo debe exisitir en la estructura
                            If Not Template.Fields.Contains(StrField) AndAlso GenericOperation.dtFacturaDetalle.Columns.Contains(StrField) Then
                                Dim tfi As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns(StrField), eSectionType.Detail, 0)
                                tfi.Length = 200
                                tfi.Hide = True
                                Template.Fields.Add(tfi)
                                bTemplateIsDirty = True
                            End If
                        Loop
                    End If

                    If bTemplateIsDirty Then
                        'actualiza la estructura de la pre-factura
                        Call New CLS_Book().VerifyBookStruct(Book, Template, False)
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If

            Catch ex As Exception
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.VerifyPrefacturaStructure: {ex.Message}")
            End Try

        End Sub

#Region "Envío de addendas por proveedores"

        ''' <summary>
        ''' Valida primero si existe una addenda de proveedor. En caso de que así sea la transmisión 
        ''' del documento debe de ser controlada por la interface de addendas y no por la interface
        ''' de CFDs
        ''' </summary>
        ''' <param name="AddendaTypeCode"></param>
        ''' <param name="Comprobante"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function PerformSpecialCustomerAddendaSenderProcess(AddendaTypeCode As String, Comprobante As CLS_ComprobanteInfo) As Boolean

            Dim ComprobanteBAL As New CLS_ComprobanteBAL
            Dim RespuestaDeTransmision As String
            Dim Msg As String

            Try
                ' Only "DALVOLIO" triggers a transmission; any other code returns without sending.
                Select Case AddendaTypeCode.Trim.ToUpper
                    Case "DALVOLIO"
                        ' The cancelled check comes before the already-sent check. Either one
                        ' throws before the receiver is called, and ProcessFacturas records the
                        ' throw as a failed record.
                        If Comprobante.IsCancelled Then
                            Throw New Exception("No puede enviar ese comprobante debido a que está cancelado.")

                        ElseIf Comprobante.IsSent Then
                            Throw New Exception("El comprobante ya fue enviado previamente.")

                        Else

                            ' The production flag chooses between two web service proxies. Both
                            ' receive the comprobante's CFDXML as it is and return the reply as
                            ' text.
                            If gGeneralConfig.CFDIEnProduccion Then
                                Dim DalvolioService As New WsDalvolioProduccion.wseDocRecibo
                                RespuestaDeTransmision = DalvolioService.RecibeCFD(Comprobante.CFDXML)
                            Else
                                Dim DalvolioService As New WsDalvolioTest.wseDocRecibo
                                RespuestaDeTransmision = DalvolioService.RecibeCFD(Comprobante.CFDXML)
                            End If
                            Msg = String.Empty

                            ' An empty response saves nothing and is reported as an error.
                            If Not String.IsNullOrEmpty(RespuestaDeTransmision) Then
                                Dim doc As New XmlDocument
                                ' A reply that is not well-formed XML throws here, before anything
                                ' is saved.
                                doc.LoadXml(RespuestaDeTransmision.Trim)

                                ' Acceptance is read from the documentStatus attribute of the root
                                ' element, trimmed and compared case-insensitively. A response
                                ' without that attribute is treated as not accepted.
                                Dim AcuseNode As XmlNode = doc.DocumentElement.Attributes.GetNamedItem(ResponseNodeName)
                                If AcuseNode Is Nothing Then Msg = $"La respuesta del receptor no contiene el atributo {ResponseNodeName}."
                                If AcuseNode IsNot Nothing AndAlso AcuseNode.InnerText.Trim.ToUpper = AcceptResponse.Trim.ToUpper Then
                                    ' On acceptance, the sent flag and the reply are saved
                                    ' together, so a later call for the same comprobante stops at
                                    ' the already-sent check.
                                    Comprobante.IsSent = True
                                    Comprobante.ReceptorResponse = RespuestaDeTransmision.Trim
                                    ComprobanteBAL.Save(Comprobante, Date.MinValue)

                                Else
                                    'Sólo para mostrar que no hubo éxito.
                                    Comprobante.ReceptorResponse = RespuestaDeTransmision.Trim

                                    ' The reply is saved even on rejection, but IsSent stays
                                    ' False, so the comprobante can be transmitted again on a
                                    ' later attempt.
                                    ComprobanteBAL.Save(Comprobante, Date.MinValue)

                                    ' "//text" searches the whole response for the first text
                                    ' element. If none is found, the exception carries the message
                                    ' above: empty, or the missing attribute.
                                    Dim NodoPadre As XmlNode = doc.DocumentElement.SelectSingleNode("//text")
                                    If NodoPadre IsNot Nothing AndAlso
                                       Not String.IsNullOrEmpty(NodoPadre.InnerText) Then
                                        Msg = NodoPadre.InnerText
                                    End If
                                    ' The exception message uses the text of the first text
                                    ' element if there is one, otherwise the missing-attribute
                                    ' message, otherwise an empty message.
                                    Throw New Exception(Msg)
                                End If

                            Else
                                Throw New Exception("El receptor no devolvió respuesta.")
                            End If

                        End If

                End Select

            Catch ex As Exception
                ' Rethrown to ProcessFacturas, whose catch block marks the record as failed and
                ' reports the message.
                Throw ex

            End Try

        End Function

#End Region

#Region "Auxiliary procedures"

        ''' <summary>
        ''' Permite simular un renglón de la carga masiva a partir de la lectura directa 
        ''' del comprobante fiscal (archivo físico).
        ''' </summary>
        ''' <param name="FileName"></param>
        ''' <returns></returns>
        Private Function GetRowToValidateFromFile(FileName As String, ByRef Row As DataRow) As DataRow
            ' FileInfo is used only to split off the name: "dir\fac.xml" gives Name "fac.xml".
            Dim FileInfoEntity As New FileInfo(FileName)

            ' The row comes from the import table, which must already have these columns;
            ' assigning to a missing column throws.
            Row("CFDFileName") = FileName
            Row("FileName") = FileInfoEntity.Name
            Row("IsValid") = True
            Row("Version") = "3.2" 'Esto debe de tomarse en base al archivo leído.
            ' The raw XML text stored here is what ProcessFacturas later copies into the
            ' comprobante's CFDXML.
            Row("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(FileName, Nothing)

            Dim HFBAL As New CFDLib.Bussines.FacturaHandler
            'Este procedimiento llena los datos relacionados con la transmisión del comprobante fiscal.
            Dim TFD As CFDLib.Entities.TimbreFiscalDigitalEntity = HFBAL.GetTimbreFiscalDigital(Row("CFDXMLString").ToString.Trim)

            ' UUID is written only when the column exists and a timbre was found; otherwise it
            ' is cleared so the reused row does not keep a previous value.
            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso TFD IsNot Nothing Then
                Row("UUID") = TFD.UUID
            ElseIf Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") Then
                Row("UUID") = DBNull.Value
            End If

            ' Returns the same row it received and filled, which the caller also holds.
            Return Row
        End Function

#End Region


    End Class

End Namespace
