' Runs a polling loop that, on each pass, loads the interface database connection once, runs the
' configured document import, and then works through the invoices that the DAO reports as pending.
' For each invoice it reads the CFD file named by the operation, validates and imports it through
' CLS_ImportCFDBAL, finds the stored comprobante by the stamp's UUID and, when the comprobante has
' an addenda type code, sends it to the receiver's web service. Success or failure is recorded on
' the operation and written back with UpdateFeedBackInfo; a failure also logs a message, moves the
' files and sends an error mail. The connection string and BrirorelDAO fields are filled on first
' use and then kept by the instance. The other helpers copy operation data into a
' CLS_OperacionInfo, and they add columns that are not in the fixed field lists to an eBook
' template and its pre-invoice document.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer.Interfaces
    Public Class CLS_InterfazSendAddendaBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' ProgramName and SectionName are the keys that VerifyInterfaseConnection passes to
        ''' GetEntityObject to find the stored connection record.
        ''' </summary>
        Public Const ProgramName As String = "WelvoNia"
        Public Const SectionName As String = "ProcessFacturas"

#Region "Variables y propiedades de la capa de la aplicación"

#Region "Variables y propiedades de las fuentes de datos"
        Protected GenericSQLConn As CLS_DatabaseConnectionInfo
        ''' <summary>
        ''' An empty string means the connection has not been resolved yet, and
        ''' VerifyInterfaseConnection only does work while it is empty.
        ''' </summary>
        Protected GenericSQLConnectionString As String = ""

#End Region

#End Region

#Region "Miembros de la capa de la aplicación"

        ''' <summary>
        ''' Bloque de la interfase automatica.
        ''' </summary>
        Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas

            Try

                ' Setting the culture on the thread makes the implicit conversions below, such as
                ' the Fecha column going into FechaFactura, use Mexican Spanish date and number
                ' formats.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
                Dim myOperation As CLS_InterfaseGenericOperationInfo = Nothing
                Dim OperacionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL
                Dim ComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim AddendaBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
                Dim AddendaTypeBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaTypeBAL


                Dim ErrorMessage As String = ""
                Dim ProcessEnviado As Boolean
                Dim myClienteBAL As New CLS_ClienteBAL
                Dim myProductoBAL As New CLS_ProductoBAL
                Dim ImportValidationBAL As New CLS_ImportCFDBAL
                Dim valRow As DataRow
                ' The validator is built for issued invoices and uses the configured temp
                ' directory. CreateImportCFDXMLTable must run before NewRow so that the table has
                ' its columns.
                ImportValidationBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, gSystemConfig.TempDirectory)
                ImportValidationBAL.CreateImportCFDXMLTable()
                ' NewRow gives a row with the table's schema but does not add it to the table, so
                ' the same detached row can be filled again for each file.
                valRow = ImportValidationBAL.ImportCFDXMLTable.NewRow

                ' The loop has no exit condition and pauses five seconds at the end of each pass.
                ' It ends only when an exception escapes the inner handlers and reaches the outer
                ' Catch.
                Do
                    ' Only the first pass resolves the connection. Later passes find the string
                    ' already set and skip the lookup.
                    VerifyInterfaseConnection()
                    Try
                        ' A failed import is logged, and the pending invoices are still processed
                        ' in the same pass.
                        ExecuteImportProcess()
                    Catch ex As Exception
                        SetNewMensaje("Error en importación: " & ex.Message)
                    End Try

                    ' A new DAO is built on every pass from the connection string that was
                    ' resolved above.
                    Dim DAO As New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)

                    Dim dtOperation As DataTable = DAO.GetInvoicesToProcess

                    Dim DrMensaje As DataRow = Nothing

                    ' Each invoice has its own Try, so one failure does not stop the others. The
                    ' feedback update after it runs for both outcomes.
                    For Each myRow As DataRow In dtOperation.Rows
                        Try
                            'Obtengo la información del proceso padre.
                            myOperation = New CLS_InterfaseGenericOperationInfo
                            ' DrMensaje is cleared for each row so the Catch can tell whether a
                            ' log entry was already created for this invoice.
                            DrMensaje = Nothing
                            With myOperation
                                Dim OperacionInfo As New CLS_OperacionInfo
                                ' IIf evaluates both branches, so the column is read either way. A
                                ' DBNull field becomes an empty string.
                                .Id = IIf(Not IsDBNull(myRow("Id")), myRow("Id"), "")
                                .NumeroControl = IIf(Not IsDBNull(myRow("NoDeControl")), myRow("NoDeControl"), "")
                                .NumeroOrden = IIf(Not IsDBNull(myRow("NoDeOrden")), myRow("NoDeOrden"), "")
                                .NumeroRemision = IIf(Not IsDBNull(myRow("NoDeRemision")), myRow("NoDeRemision"), "")
                                .Serie.Serie = IIf(Not IsDBNull(myRow("Serie")), myRow("Serie"), "")
                                .FechaFactura = IIf(Not IsDBNull(myRow("Fecha")), myRow("Fecha"), "")
                                'La función de mensage me inicializa el objeto en el lugar de la bitacora donde necesito trabajar
                                DrMensaje = SetNewMensaje(myOperation, 0, False, "Procesando archivo (0).")
                                SetNewMensaje(DrMensaje, 888, True, "Obteniendo información de archivo (1).")

                                ' The DAO returns the filled operation, including
                                ' FacturakFileNameTXT, which is the file read in the next step.
                                myOperation = DAO.GetGenericSQLOperation(myOperation)

                                ' One row is reused for every invoice. Each call overwrites the
                                ' file fields, and UUID is cleared when no stamp is found in the
                                ' file.
                                valRow = GetRowToValidateFromFile(myOperation.FacturakFileNameTXT, valRow)
                                Dim ErrorCount As Integer = 0
                                ' The comprobante is loaded with the version written into the row,
                                ' and ErrorCount is passed so the validator can report its count.
                                ' ImportCFD runs only when validation passes.
                                If ImportValidationBAL.IsValidForImport(ImportValidationBAL.LoadComprobante(myOperation.FacturakFileNameTXT, valRow("Version").ToString), valRow, ErrorCount) Then
                                    ProcessEnviado = ImportValidationBAL.ImportCFD(myOperation.FacturakFileNameTXT, valRow("Version"), valRow, "1")
                                End If

                                ' The lookup runs whether or not the import above ran, so an
                                ' invoice that was imported earlier still reaches the addenda
                                ' step.
                                Dim Comprobante As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobante(valRow("UUID"))
                                '15/07/2009 en caso de que una importacion se haya detenido por excepcion (ocurre cuando el archivo que se va a relacionar carece del folio fiscal)
                                'el proceso se reinicia, pero hay facturas que ya tienen el folio fiscal en este punto, siendo asi, no cargamos el xml almacenado en la tabla de importacion, en este caso
                                'el folio estaria nulo y la validacion de existencia falsa
                                If Not Comprobante Is Nothing Then
                                    ' When the file XML is present it replaces the stored XML, so
                                    ' the content that is sent is the file content.
                                    Comprobante.CFDXML = IIf(Not IsDBNull(valRow("CFDXMLString")), valRow("CFDXMLString"), Comprobante.CFDXML)
                                Else
                                    ' This exception goes to the per-row Catch, which marks the
                                    ' operation as an error.
                                    Throw New Exception(String.Format("No se encontró el comprobante con UUID [{0}].", valRow("UUID")))
                                End If

                                ' A null or empty code means the invoice needs no addenda sending.
                                ' It is still marked as processed below.
                                Dim AddendaTypeCode As String = AddendaTypeBAL.GetAddendaTypeCode(Comprobante)
                                If Not String.IsNullOrEmpty(AddendaTypeCode) Then
                                    PerformSpecialCustomerAddendaSenderProcess(AddendaTypeCode, Comprobante)
                                End If

                                ' This success state is what UpdateFeedBackInfo writes back after
                                ' the Try.
                                myOperation.IsError = False
                                myOperation.FacturakProcesado = True
                                myOperation.FacturakErrorMessage = ""


                                ' InStr returns the position of "***" or 0, and IIf treats any
                                ' nonzero value as True. For example, with NumeroControl "AB***1"
                                ' InStr returns 3, so the message ends with ".*".
                                SetNewMensaje(DrMensaje, 888, False, String.Format("Procesado ...OK{0}.{1}", ErrorMessage, CStr(IIf(InStr(Comprobante.NumeroControl, "***"), "*", ""))))
                            End With
                        Catch ex As Exception
                            'Reporto al CoreException el estado del archivo complementario
                            Dim dataError As String = "FacturaEncabezado_ID:" & myOperation.Id & "  Serie:" & myOperation.FolioSerie & "  NoControl:" & myOperation.NumeroControl
                            Dim NewException As Exception = ex

                            'Tomo en cuenta las excepciones de la base de datos pues son ajenos a los Números de Control Inválidos del archivo
                            If Not myOperation.IsError Then
                                ' An operation that already has IsError set keeps its original
                                ' exception. Any other exception is wrapped in a CoreException
                                ' that carries the identifying data.
                                NewException = New CoreException(ex.Message, dataError)
                            End If

                            'Inicio contaminando el objeto de mensaje con la descripción de la excepción
                            myOperation.IsError = True 'Con esto me aseguro de que el mover archivos me ponga la carpeta de no-procesados
                            ' If the failure happened before the log entry was created, one is
                            ' created here so the error message has somewhere to go.
                            If DrMensaje Is Nothing Then
                                DrMensaje = SetNewMensaje(myOperation, 0, False, "Procesando archivo (0).")
                            End If
                            SetNewMensaje(DrMensaje, 999, True, NewException.Message)
                            'Reporto el error
                            myOperation.FacturakProcesado = True
                            myOperation.IsError = True

                            myOperation.FacturakErrorMessage = NewException.Message
                            'Move the invoice files
                            CoreException.CoreException_MoverArchivosProcesados_AError(myOperation)
                            'Envío el correo del error
                            CoreException.CoreException_EnviarCorreoError(dataError, NewException.Message)
                        End Try
                        Try
                            ' This runs after both success and failure, so every pending row gets
                            ' a feedback update attempt.
                            DAO.UpdateFeedBackInfo(myOperation)
                        Catch ex As Exception
                            'Esto lo hago para que si hay algun error al momento de actualizar la factura con el texto del error
                            'trate de al menos actualizarla para que no la marque como procesada
                            Try
                                ' SimpleUpdate is a fallback that uses only the Id, for when the
                                ' full feedback update throws.
                                DAO.SimpleUpdate(myOperation.Id)
                            Catch exUpdate As Exception
                                SetNewMensaje(DrMensaje, 999, True, exUpdate.Message)
                            End Try
                            SetNewMensaje(DrMensaje, 999, True, ex.Message)
                        End Try
                    Next
                    ' 5000 ms pause between polling passes.
                    System.Threading.Thread.Sleep(5000)
                Loop

            Catch ex As Exception
                ' Any exception that reaches this point is shown to the user, and the method
                ' returns, which ends the polling.
                MessageBox.Show(ex.Message)
            End Try
        End Sub
        Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa
            Try
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Resolves the connection details from ProgramName and SectionName, builds the connection
        ''' string, and then checks the database with SqlHelper.VerifyDatabaseConnection.
        ''' </summary>
        Protected Sub VerifyInterfaseConnection()
            Try
                If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                    Dim DatabaseConnectionBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                    GenericSQLConn = DatabaseConnectionBAL.GetEntityObject(CLS_InterfazSendAddendaBAL.ProgramName, CLS_InterfazSendAddendaBAL.SectionName)
                    GenericSQLConnectionString = DatabaseConnectionBAL.GetConnectionString(GenericSQLConn)
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' This DAO is created on the first BriroRel import and reused on every later pass.
        ''' </summary>
        Protected BrirorelDAO As DataLayer.Interfaces.CLS_BrirorelDAO

        Protected Sub ExecuteImportProcess()
            Try
                ' Only BriroRel_To_Facturak triggers an import. Any other configured value makes
                ' this method do nothing.
                Select Case gSystemConfig.ImportProcess
                    Case CLS_ConfiguracionInfo.eImportProcess.BriroRel_To_Facturak
                        If BrirorelDAO Is Nothing Then
                            ' The DAO takes the current connection string, so
                            ' VerifyInterfaseConnection has to run first, as ProcessFacturas does.
                            BrirorelDAO = New DataLayer.Interfaces.CLS_BrirorelDAO(GenericSQLConnectionString)
                        End If
                        BrirorelDAO.ImportDocuments()
                End Select

            Catch ex As Exception
                ' The exception is rethrown with the method name in front of it so the log shows
                ' where it came from. Only the message is carried over.
                Dim NewLabel As String = String.Format("CLS_InterfaSendAddendaBAL.ExecuteImportProcess: {0}", ex.Message)
                Throw New Exception(NewLabel)
            End Try
        End Sub

        ''' <summary>
        ''' Looks up the serie by the trimmed FolioSerie. For example, " A " is looked up as "A". On
        ''' a match, FolioSerie is replaced with the stored spelling and the SerieInfo is attached.
        ''' A serie that is not found throws.
        ''' </summary>
        Protected Sub SetFolioNumber(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo)
            Try
                Dim BAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL

                Dim SerieInfo As CLS_SerieInfo = BAL.GetSeriesBySerie(SQLOperacionInfo.FolioSerie.Trim)
                If SerieInfo IsNot Nothing Then
                    SQLOperacionInfo.FolioSerie = SerieInfo.Serie
                    SQLOperacionInfo.Serie = SerieInfo
                Else
                    Throw New Exception(String.Format("No fue posible encontrar la serie [{0}]", SQLOperacionInfo.FolioSerie))
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Copies the interface operation into the invoice operation field by field. FechaFactura
        ''' fills both InvoiceDate and FechaFactura, and Sucursal becomes ExpedidoEn.
        ''' </summary>
        Public Sub SetValuesToOperation(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, _
                                 ByVal OperationInfo As CLS_OperacionInfo)

            With OperationInfo
                'Info para timbrar el documento.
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
                'Se pasaba el IVA a 0, se requeria agregar los impuestos y taza del iva

                Dim Impuesto As New CLS_ImpuestoInfo
                ' One tax entry is built from TasaIva and TotalIva and appended to Impuestos.
                ' Calling this method twice on the same OperationInfo appends a second entry.
                Impuesto.Tasa = SQLOperacionInfo.TasaIva
                Impuesto.Importe = SQLOperacionInfo.TotalIva
                .Impuestos.Add(Impuesto)

                .NumCtaPago = SQLOperacionInfo.NumCtaPago
                .SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
                .FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
                .MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
                .FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal

                ' BookId comes from the attached Serie, so Serie must be set first, for example by
                ' SetFolioNumber, or this line throws.
                .BookId = SQLOperacionInfo.Serie.BookId
                ' An empty receptor email becomes DefaultMail. A value X becomes X followed by ";"
                ' and DefaultMail, so the default address is always included.
                If String.IsNullOrEmpty(.Receptor.Email) Then
                    .Receptor.Email = gSystemConfig.DefaultMail
                Else
                    .Receptor.Email = String.Format("{0};{1}", .Receptor.Email, gSystemConfig.DefaultMail)
                End If
            End With
        End Sub
        ''' <summary>
        ''' Compares the operation's header and detail columns with the fixed field names. If any
        ''' extra columns exist, it makes sure the book template has them and then stores their
        ''' values in the pre-invoice document for OperationInfo.Id.
        ''' </summary>
        Protected Sub AddAditionalFieldsToOperacion(ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, _
                                                    ByVal OperationInfo As CLS_OperacionInfo)
            Try
                If GenericOperation IsNot Nothing AndAlso OperationInfo IsNot Nothing Then
                    If GenericOperation.dtFacturaDetalle IsNot Nothing AndAlso GenericOperation.dtFacturaDetalle IsNot Nothing Then
                        ' The fixed names are the constant values declared on the nested Header
                        ' and Detail types. GetAdditionalFields compares them with lowercased
                        ' column names, so they only match if they are lowercase.
                        Dim FixedHeaderFields As System.Collections.Specialized.StringCollection = LORVAVEX.PROCNASA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Header), True, True)
                        Dim FixedDetailFields As System.Collections.Specialized.StringCollection = LORVAVEX.PROCNASA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Detail), True, True)
                        Dim AdditionalHeaderFields As System.Collections.Specialized.StringCollection = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, FixedHeaderFields)
                        Dim AdditionalDetailFields As System.Collections.Specialized.StringCollection = GetAdditionalFields(GenericOperation.dtFacturaDetalle, FixedDetailFields)

                        If (AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0) OrElse _
                           (AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0) Then
                            'Copio la estructura del EBook a la factura y si es necesario agrego campos nuevos a la Pre-factura.
                            Dim MyBook As CLS_BookInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(OperationInfo.BookId)
                            ' The template must have the new fields before the document is loaded,
                            ' or the columns written below would not exist.
                            VerifyPrefacturaStructure(MyBook, GenericOperation, AdditionalHeaderFields, AdditionalDetailFields)

                            'Ahora si guardo el Pre-factura con los campos configurados por el usuario
                            Dim PreFacturaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(MyBook)
                            ' After SetNumDocto with the operation Id, the code writes the header
                            ' values into row 0 of dtEnc and the detail values into dtDet by row
                            ' index.
                            PreFacturaBAL.SetNumDocto(OperationInfo.Id)
                            For Each fieldName As String In AdditionalHeaderFields
                                ' Errors are swallowed for each field, so a missing column or a
                                ' failed conversion skips only that field.
                                Try
                                    PreFacturaBAL.dtEnc.Rows(0)(fieldName) = GenericOperation.dtFacturaEncabezado.Rows(0)(fieldName)
                                Catch ex As Exception

                                End Try
                            Next

                            ' Detail rows are matched by position: row i of the pre-invoice gets
                            ' row i of the source. If the source has fewer rows, the index error
                            ' is swallowed for each field and those rows stay unchanged.
                            For Index As Integer = 0 To PreFacturaBAL.dtDet.Rows.Count - 1
                                For Each fieldName As String In AdditionalDetailFields
                                    Try
                                        PreFacturaBAL.dtDet.Rows(Index)(fieldName) = GenericOperation.dtFacturaDetalle.Rows(Index)(fieldName)
                                    Catch ex As Exception

                                    End Try
                                Next
                            Next
                            ' The document is saved once, after all header and detail values are
                            ' copied.
                            PreFacturaBAL.Save()
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim NewLabel As String = String.Format("CLS_InterfaseGenericSQLBAL.AddAditionalFieldsToOperacion: {0}", ex.Message)
                Throw New Exception(NewLabel)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the source columns whose lowercased name is not in the fixed collection, keeping
        ''' their original case. For example, with columns "Serie" and "CampoX" and a fixed list
        ''' holding "serie", the result is "CampoX". It returns an empty collection when every
        ''' column is fixed, and throws when either argument is Nothing.
        ''' </summary>
        Protected Function GetAdditionalFields(ByVal dtSource As DataTable, ByVal FixedFieldCollection As System.Collections.Specialized.StringCollection) As System.Collections.Specialized.StringCollection
            Try
                If dtSource IsNot Nothing AndAlso FixedFieldCollection IsNot Nothing Then
                    Dim myFieldColl As New System.Collections.Specialized.StringCollection
                    For Each MyColumn As DataColumn In dtSource.Columns
                        If Not FixedFieldCollection.Contains(MyColumn.ColumnName.ToLower) Then
                            myFieldColl.Add(MyColumn.ColumnName)
                        End If
                    Next
                    Return myFieldColl
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim NewLabel As String = String.Format("CLS_InterfaseGenericSQLBAL.GetAdditionalFields: {0}", ex.Message)
                Throw New Exception(NewLabel)
            End Try
        End Function
        Protected Sub VerifyPrefacturaStructure(ByVal Book As CLS_BookInfo, _
                                                ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, _
                                                ByVal AdditionalHeaderFields As System.Collections.Specialized.StringCollection, _
                                                ByVal AdditionalDetailFields As System.Collections.Specialized.StringCollection)
            Try
                If Book IsNot Nothing AndAlso GenericOperation IsNot Nothing Then
                    ' The template is loaded from the book's TemplateId, and the new fields are
                    ' added to it.
                    Dim bookTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(Book.TemplateId)
                    Dim AddNewFields As Boolean = False
                    If AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0 Then
                        For Each fieldName As String In AdditionalHeaderFields
                            ' A field is added only if the template does not already have it and
                            ' the source table has the column. New fields get length 200 and are
                            ' hidden.
                            If Not bookTemplate.Fields.Contains(fieldName) Then
                                If GenericOperation.dtFacturaEncabezado.Columns.Contains(fieldName) Then
                                    'Agrego el campo al template.
                                    Dim myField As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns(fieldName), CoreFoundation.eBook.BusinessLayer.Mod_Enums.eSectionType.Header)
                                    myField.Length = 200
                                    myField.Hide = True
                                    bookTemplate.Fields.Add(myField)
                                    AddNewFields = True
                                End If
                            End If
                        Next
                    End If
                    If AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0 Then
                        For Each fieldName As String In AdditionalDetailFields
                            If Not bookTemplate.Fields.Contains(fieldName) Then
                                'Agrego el campo al template.
                                If GenericOperation.dtFacturaDetalle.Columns.Contains(fieldName) Then
                                    Dim myField As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns(fieldName), CoreFoundation.eBook.BusinessLayer.Mod_Enums.eSectionType.Detail)
                                    myField.Length = 200
                                    myField.Hide = True
                                    bookTemplate.Fields.Add(myField)
                                    AddNewFields = True
                                End If
                            End If
                        Next
                    End If
                    ' The book structure is checked against the template only when at least one
                    ' field was added in this call.
                    If AddNewFields Then
                        Dim RefreshInvoice As Boolean = False
                        Call (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book).VerifyBookStruct(Book, bookTemplate, RefreshInvoice)
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim NewLabel As String = String.Format("CLS_InterfaseGenericSQLBAL.VerifyPrefacturaStructure: {0}", ex.Message)
                Throw New Exception(NewLabel)
            End Try
        End Sub
        ''' <summary>
        ''' Sends the comprobante XML to the receiver's web service when the trimmed, uppercased
        ''' code is "DALVOLIO". Any other code does nothing. A rejection or a problem is raised as
        ''' an exception, which the caller records as an invoice error.
        ''' </summary>
        Private Function PerformSpecialCustomerAddendaSenderProcess(ByVal AddendaTypeCode As String, ByVal Comprobante As CLS_ComprobanteInfo) As Boolean
            Dim ErrorMessage As String
            Dim ReceptorResponse As String
            Dim BAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
            Try
                Select Case AddendaTypeCode.Trim.ToUpper
                    Case "DALVOLIO"
                        ' A cancelled comprobante is never sent. A comprobante already marked as
                        ' sent raises an error, so running it again reports a failure instead of
                        ' sending it twice.
                        If Comprobante.IsCancelled Then
                            ErrorMessage = "No puede enviar ese comprobante debido a que está cancelado."
                            Throw New Exception(ErrorMessage)
                        End If
                        If Comprobante.IsSent Then
                            ErrorMessage = "El comprobante ya fue enviado previamente."
                            Throw New Exception(ErrorMessage)
                        End If

                        ' The production or test service is chosen by CFDIEnProduccion. Both
                        ' receive the same CFDXML string, which ProcessFacturas may have replaced
                        ' with the file content.
                        If gGeneralConfig.CFDIEnProduccion Then
                            Dim Client As New WsDalvolioProduccion.wseDocRecibo
                            ReceptorResponse = Client.RecibeCFD(Comprobante.CFDXML)
                        Else
                            Dim Client As New WsDalvolioTest.wseDocRecibo
                            ReceptorResponse = Client.RecibeCFD(Comprobante.CFDXML)
                        End If

                        Dim ReceiverErrorText As String = String.Empty
                        ' An empty reply stores nothing and is reported as an error, so IsSent
                        ' stays False.
                        If Not String.IsNullOrEmpty(ReceptorResponse) Then
                            Dim objXMLDOM As New Xml.XmlDocument
                            ' Clearing XmlResolver stops the parser from fetching external
                            ' resources that the reply refers to.
                            objXMLDOM.XmlResolver = Nothing
                            ' A reply that is not well-formed XML makes LoadXml throw before
                            ' anything is saved.
                            objXMLDOM.LoadXml(ReceptorResponse.Trim)
                            ' The status is read as an attribute of the root element. A reply
                            ' without that attribute is treated as not accepted.
                            Dim AcuseNode As Xml.XmlNode = objXMLDOM.DocumentElement.Attributes.GetNamedItem(ResponseNodeName)
                            Dim AcuseValue As String = String.Empty
                            If AcuseNode IsNot Nothing Then
                                AcuseValue = AcuseNode.InnerText
                            Else
                                ReceiverErrorText = String.Format("La respuesta del receptor no contiene el atributo {0}.", ResponseNodeName)
                            End If
                            ' The comparison ignores case and surrounding spaces, so " accepted "
                            ' matches. A missing attribute leaves AcuseValue empty, which counts
                            ' as not accepted.
                            If AcuseValue.Trim.ToUpper = AcceptResponse.Trim.ToUpper Then
                                'Si dio aceptado le pongo la marca de enviado
                                Comprobante.IsSent = True
                                Comprobante.ReceptorResponse = ReceptorResponse.Trim
                                ' Saving with IsSent set makes later runs stop at the "ya fue
                                ' enviado" check.
                                BAL.Save(Comprobante)
                            Else
                                'Si no dio aceptado guardo la respuesta y reporto el error del receptor
                                Comprobante.ReceptorResponse = ReceptorResponse.Trim
                                ' A rejected reply is still stored on the comprobante before the
                                ' error is raised.
                                BAL.Save(Comprobante)
                                ' This finds the first element named "text" anywhere in the reply.
                                ' If none has text, the message is empty or names the missing attribute.
                                Dim ErrorNode As Xml.XmlNode = objXMLDOM.DocumentElement.SelectSingleNode("//text")
                                If ErrorNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(ErrorNode.InnerText) Then
                                    ReceiverErrorText = ErrorNode.InnerText
                                End If
                                ' The message is the receiver's text if it was found, the
                                ' missing-attribute notice, or an empty string.
                                Throw New Exception(ReceiverErrorText)
                            End If
                        Else
                            Throw New Exception("El receptor no devolvió respuesta.")
                        End If
                    Case Else

                End Select
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Fills the reused row for one file and returns the same row that it received ByRef. The
        ''' version is always written as "3.2", and that is the version used to load and import the
        ''' comprobante.
        ''' </summary>
        Private Function GetRowToValidateFromFile(ByVal FileName As String, ByRef Row As DataRow) As DataRow
            Dim FileInfoH As New IO.FileInfo(FileName)
            Row("CFDFileName") = FileName
            Row("FileName") = FileInfoH.Name
            Row("IsValid") = True
            Row("Version") = "3.2"
            ' The whole file text is stored here. ProcessFacturas later uses it as the
            ' comprobante's CFDXML.
            Row("CFDXMLString") = CLS_ImportCFDBAL.ReadTextFile(FileName)
            Dim Handler As New CFDLib.Bussines.FacturaHandler
            ' The stamp is read from the trimmed XML text. The UUID it gives is the key used to
            ' look up the comprobante.
            Dim Timbre As CFDLib.Entities.TimbreFiscalDigitalEntity = Handler.GetTimbreFiscalDigital(Row("CFDXMLString").ToString.Trim)
            ' UUID is written when the table has that column and a stamp was found; without a
            ' stamp it is cleared, so the reused row does not keep a previous value.
            If Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") AndAlso Timbre IsNot Nothing Then
                Row("UUID") = Timbre.UUID
            ElseIf Row IsNot Nothing AndAlso Row.Table.Columns.Contains("UUID") Then
                Row("UUID") = DBNull.Value
            End If

            Return Row
        End Function

#End Region

#Region "Miembros de comunicación con estados del Carrier"
        ''' <summary>
        ''' Nombre del nodo a consultar de la respuesta.
        ''' </summary>
        ''' <remarks></remarks>
        Private Const ResponseNodeName As String = "documentStatus"
        ''' <summary>
        ''' Estas constantes representan el valor de respuesta de la consulta al tercer PAC
        ''' </summary>
        ''' <remarks></remarks>
        Private Const AcceptResponse As String = "ACCEPTED"


#End Region

    End Class
End Namespace
