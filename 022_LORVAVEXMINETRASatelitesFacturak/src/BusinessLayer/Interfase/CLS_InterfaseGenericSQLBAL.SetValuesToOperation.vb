' Turns a generic SQL interface invoice record into the operation entity used to build a CFDI. It
' also saves related-document rows, adds extra source columns to the book document, and reads
' interface and payment records through DAOs. SetValuesToOperation must run first, because it
' writes the comma-joined UUID list, BookId and relation type that AddDocumentosRelacion later
' reads. AddAditionalFieldsToOperacion and AddDocumentosRelacion also read OperationInfo.Id, and
' AddAditionalFieldsToOperacion calls GetAdditionalFields and then VerifyPrefacturaStructure
' before it writes and saves the document. State shared across calls comes from global
' configuration (MOD_General, gSystemConfig), GenericSQLConnectionString and the lazily created
' m_InterfaseDAO.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Collections.Specialized
Imports System.Dynamic
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfase
    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Copies each header value of the interface record into the operation, deriving a few
        ''' values along the way. For PUE payments it picks a payment account and GenPago, it
        ''' appends one IVA entry to Impuestos, it adds the system mail to the receptor e-mail, and
        ''' it turns control numbers in the related-CFDI list into UUIDs. Because Impuestos.Add
        ''' appends, calling this twice on the same operation leaves two IVA entries.
        ''' </summary>
        Public Sub SetValuesToOperation(SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, OperationInfo As CLS_OperacionInfo)
            OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
            OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber

            ' The one source date fills both InvoiceDate and FechaFactura, so the two properties
            ' always match after this call.
            OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
            OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
            OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
            OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
            OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago

            ' Payment-account logic runs only outside the CARTA_PORTE interface module and only
            ' for MetodoPago "PUE". In every other case CveCtaContablePago and GenPago are left as
            ' they were.
            If MOD_General.InterfaseModule <> CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                If OperationInfo.MetodoPago = "PUE" Then
                    OperationInfo.CveCtaContablePago = MOD_General.gGeneralConfig.CuentaPagoDefault
                    ' A configured default shorter than 10 characters counts as unusable. For
                    ' example, "1020" (length 4) falls through to a lookup of the account whose
                    ' description is "banco".
                    If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 10 Then
                        ' The DAO is created on first need and kept in the field, so later calls
                        ' reuse it.
                        If m_InterfaseDAO Is Nothing Then
                            m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO
                        End If
                        ' The connection string is assigned on every call, so the reused DAO
                        ' always points at the current GenericSQLConnectionString.
                        m_InterfaseDAO.FacturakConnectionString = Me.GenericSQLConnectionString
                        OperationInfo.CveCtaContablePago = m_InterfaseDAO.GetCuentaByDescripcion("banco")
                    End If
                    ' GenPago is switched on only when an account was found, either from the
                    ' default or from the lookup. An empty lookup result leaves GenPago unchanged.
                    If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                        OperationInfo.GenPago = True
                    End If
                End If
            End If
            OperationInfo.MotivoDescuento = SQLOperacionInfo.MotivoDescuento

            OperationInfo.Moneda = SQLOperacionInfo.Moneda
            OperationInfo.Paridad = SQLOperacionInfo.Paridad

            OperationInfo.NumeroOrden = SQLOperacionInfo.NumeroOrden
            OperationInfo.NumeroControl = SQLOperacionInfo.NumeroControl
            OperationInfo.NumeroRemision = SQLOperacionInfo.NumeroRemision
            OperationInfo.ExpedidoEn = SQLOperacionInfo.Sucursal

            OperationInfo.Receptor = SQLOperacionInfo.Receptor
            OperationInfo.EntregarA = SQLOperacionInfo.EntregarA
            OperationInfo.Impresiones = SQLOperacionInfo.Impresiones

            'Set propiedades primer impuesto
            OperationInfo.Subtotal = SQLOperacionInfo.Subtotal
            OperationInfo.DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
            OperationInfo.DescuentoImporte = SQLOperacionInfo.DescuentoImporte
            OperationInfo.IvaRetenido = SQLOperacionInfo.IvaRetenido
            OperationInfo.IsrRetenido = SQLOperacionInfo.IsrRetenido
            OperationInfo.IepsImporte = SQLOperacionInfo.IepsImporte
            OperationInfo.IepsPorciento = SQLOperacionInfo.IepsPorciento
            'Map IVA
            OperationInfo.TasaIva = SQLOperacionInfo.TasaIva
            OperationInfo.TotalIva = SQLOperacionInfo.TotalIva
            OperationInfo.TotalImporte = SQLOperacionInfo.TotalImporte
            OperationInfo.ISHPorciento = SQLOperacionInfo.ISHPorciento
            OperationInfo.ISHImporte = SQLOperacionInfo.ISHImporte

            OperationInfo.Observaciones1 = SQLOperacionInfo.Observaciones1
            OperationInfo.Observaciones2 = SQLOperacionInfo.Observaciones2
            OperationInfo.Observaciones3 = SQLOperacionInfo.Observaciones3
            OperationInfo.Observaciones4 = SQLOperacionInfo.Observaciones4
            OperationInfo.Observaciones5 = SQLOperacionInfo.Observaciones5
            OperationInfo.Observaciones6 = SQLOperacionInfo.Observaciones6
            OperationInfo.Observaciones7 = SQLOperacionInfo.Observaciones7
            OperationInfo.Observaciones8 = SQLOperacionInfo.Observaciones8
            OperationInfo.Observaciones9 = SQLOperacionInfo.Observaciones9
            OperationInfo.Observaciones10 = SQLOperacionInfo.Observaciones10
            OperationInfo.Observaciones11 = SQLOperacionInfo.Observaciones11
            OperationInfo.Observaciones12 = SQLOperacionInfo.Observaciones12
            OperationInfo.Observaciones13 = SQLOperacionInfo.Observaciones13
            OperationInfo.Observaciones14 = SQLOperacionInfo.Observaciones14
            OperationInfo.Observaciones15 = SQLOperacionInfo.Observaciones15
            OperationInfo.Observaciones16 = SQLOperacionInfo.Observaciones16
            OperationInfo.Observaciones17 = SQLOperacionInfo.Observaciones17
            OperationInfo.Observaciones18 = SQLOperacionInfo.Observaciones18
            OperationInfo.Observaciones19 = SQLOperacionInfo.Observaciones19
            OperationInfo.Observaciones20 = SQLOperacionInfo.Observaciones20
            OperationInfo.Observaciones21 = SQLOperacionInfo.Observaciones21
            OperationInfo.Observaciones22 = SQLOperacionInfo.Observaciones22
            OperationInfo.Observaciones23 = SQLOperacionInfo.Observaciones23
            OperationInfo.Observaciones24 = SQLOperacionInfo.Observaciones24
            OperationInfo.Observaciones25 = SQLOperacionInfo.Observaciones25


            OperationInfo.ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
            OperationInfo.ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
            OperationInfo.ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
            OperationInfo.ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
            OperationInfo.ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
            OperationInfo.ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
            OperationInfo.ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
            OperationInfo.ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
            OperationInfo.ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
            OperationInfo.ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10

            OperationInfo.PDFFile = SQLOperacionInfo.PDFFile

            OperationInfo.Detalle = SQLOperacionInfo.Detalle
            OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante
            ' One tax entry is built from the IVA rate and total copied above. IEPS, ISH and the
            ' withholdings stay only in their own properties and are not added to Impuestos.
            Dim Impto As New CLS_ImpuestoInfo
            'Cargar impuestos en la coleccion
            Impto.Tasa = SQLOperacionInfo.TasaIva
            Impto.Importe = SQLOperacionInfo.TotalIva

            OperationInfo.Impuestos.Add(Impto)

            OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
            OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
            OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
            OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
            OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal

            ' Serie must be set on the interface record, because BookId is read through it.
            OperationInfo.BookId = SQLOperacionInfo.Serie.BookId

            OperationInfo.Complemento = SQLOperacionInfo.Complemento
            ' The cancellation policy folio is reset to 0 whatever the source holds.
            OperationInfo.cxcFolioPolizaCanc = 0
            OperationInfo.CCE = SQLOperacionInfo.CCE
            'v3.2.2.1 cambio en el receptor del email para que siempre mande al correo del sistema
            If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
                OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), gSystemConfig.DefaultMail, String.Empty)
            Else
                If String.Compare(OperationInfo.Receptor.Email, gSystemConfig.DefaultMail) <> 0 Then
                    OperationInfo.Receptor.Email = $"{OperationInfo.Receptor.Email}{If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), $";{gSystemConfig.DefaultMail}", String.Empty)}"
                End If
            End If

            'Campos CFDI 3.3
            OperationInfo.Version = SQLOperacionInfo.Version
            OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
            OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
            OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal
            OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado
            ' Related UUIDs are rebuilt only when a relation type is present. Otherwise
            ' OperationInfo.UUIDCFDIRelacionado keeps whatever value it already had.
            If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) Then
                If Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) Then
                    If SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                        Dim List As New System.Collections.Generic.List(Of String)
                        ' Entries are split on commas and not trimmed, so spaces count toward the
                        ' 36-character test below.
                        List = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                        Dim Lista As String = ""
                        For Each Uuid In List
                            ' An entry shorter than 36 characters is treated as a control number
                            ' and turned into a UUID through the system database. A new DAO and a
                            ' fresh series list are made for each such entry. For example,
                            ' "A12,<36-char uuid>" becomes "<uuid for A12>,<36-char uuid>" when
                            ' A12 resolves. An entry that does not resolve is dropped from the
                            ' list.
                            If Uuid.Length < 36 Then
                                Dim CnxDao As New CLS_OperacionDAO
                                CnxDao.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                                Dim series = CnxDao.GetSeriesBookId()
                                Dim UUIDByNoControl As String = CnxDao.GetUUIDByNoControl(Uuid, series)
                                If Not String.IsNullOrEmpty(UUIDByNoControl) Then
                                    ' A comma is added only between entries, so the list never
                                    ' starts with a comma.
                                    Lista += If(Lista = "", UUIDByNoControl, $",{UUIDByNoControl}")
                                End If
                            Else
                                Lista += If(Lista = "", Uuid, $",{Uuid}")
                            End If
                        Next
                        OperationInfo.UUIDCFDIRelacionado = Lista
                    End If
                End If
            End If
            ' In VB, Nothing = String.Empty is True, so an empty or unset UUID list clears the
            ' relation type. This keeps the relation type from ever standing without related
            ' UUIDs.
            If OperationInfo.UUIDCFDIRelacionado = String.Empty Then
                OperationInfo.TipoRelacionCFDIRelacionado = String.Empty
            End If

            OperationInfo.IDCliente = SQLOperacionInfo.IDCliente
            OperationInfo.ImpuestosLocales = SQLOperacionInfo.ImpuestosLocales
            OperationInfo.PeriodicidadSAT = SQLOperacionInfo.PeriodicidadSAT
            OperationInfo.Anio = SQLOperacionInfo.Anio
            OperationInfo.MesesSAT = SQLOperacionInfo.MesesSAT
            OperationInfo.ExportacionSAT = SQLOperacionInfo.Exportacion
            OperationInfo.FacAtrAdquirente = SQLOperacionInfo.FacAtrAdquirente
            ' UsoCFDI is written both to the operation and to its receptor.
            OperationInfo.Receptor.UsoCFDI = SQLOperacionInfo.UsoCFDI
        End Sub

        ''' <summary>
        ''' Saves one related-document record per related UUID, pairing each UUID with the amount at
        ''' the same position in a comma-separated list. For example, UUIDs "u1,u2" and amounts
        ''' "100,200" give two records: u1 with 100 and u2 with 200. OperationInfo.Id and BookId
        ''' must already be set, because each record stores them as its owning operation.
        ''' </summary>
        Public Sub AddDocumentosRelacion(OperationInfo As CLS_OperacionInfo, MontoCFDisRelacionados As String)
            Try
                Dim DocumentoRelacionBAL As New CLS_DocumentoRelacionBAL
                Dim ComprobanteBAL As New CLS_ComprobanteBAL
                Dim DocumentoRelacionColl As New List(Of CLS_DocumentoRelacionInfo)
                If Not String.IsNullOrEmpty(OperationInfo.UUIDCFDIRelacionado) And Not String.IsNullOrEmpty(MontoCFDisRelacionados) Then
                    Dim CFDIsRelacionados As List(Of String) = OperationInfo.UUIDCFDIRelacionado.Split(",").ToList
                    Dim MontoRelacionados As List(Of String) = MontoCFDisRelacionados.Split(",").ToList
                    ' The counts must match exactly. "u1,u2" with "100" throws the count message,
                    ' and nothing is saved.
                    If CFDIsRelacionados IsNot Nothing AndAlso MontoRelacionados IsNot Nothing AndAlso CFDIsRelacionados.Count >= 1 AndAlso MontoRelacionados.Count >= 1 AndAlso CFDIsRelacionados.Count = MontoRelacionados.Count Then
                        Dim index As Integer = 0
                        For Each CFDIRelacionado In CFDIsRelacionados
                            Dim DocumentoRelacion As New CLS_DocumentoRelacionInfo
                            ' Each UUID is trimmed before the lookup. Records are saved one at a
                            ' time, so an exception partway leaves the earlier records saved.
                            Dim ComprobanteRelacionado As CLS_ComprobanteInfo = ComprobanteBAL.GetComprobanteByUUID(CFDIRelacionado.Trim)
                            DocumentoRelacion.ComprobanteBookId = ComprobanteRelacionado.ComprobanteBookId
                            DocumentoRelacion.ComprobanteId = ComprobanteRelacionado.Id
                            DocumentoRelacion.FechaTimbrado = ComprobanteRelacionado.FechaTimbrado
                            DocumentoRelacion.FolioNumber = ComprobanteRelacionado.FolioNumber
                            DocumentoRelacion.FolioSeries = ComprobanteRelacionado.FolioSeries
                            DocumentoRelacion.InvoiceDate = ComprobanteRelacionado.InvoiceDate
                            DocumentoRelacion.IVA = ComprobanteRelacionado.Iva
                            DocumentoRelacion.Moneda = ComprobanteRelacionado.Moneda
                            DocumentoRelacion.OperationBookId = OperationInfo.BookId
                            DocumentoRelacion.OperationId = OperationInfo.Id
                            DocumentoRelacion.Paridad = ComprobanteRelacionado.Paridad
                            DocumentoRelacion.ReceptorName = ComprobanteRelacionado.ReceptorName
                            DocumentoRelacion.ReceptorRFC = ComprobanteRelacionado.ReceptorRfc
                            DocumentoRelacion.SubTotal = ComprobanteRelacionado.SubTotal
                            DocumentoRelacion.Total = ComprobanteRelacionado.Total
                            DocumentoRelacion.UUID = ComprobanteRelacionado.UUID
                            DocumentoRelacion.TipoRelacion = OperationInfo.TipoRelacionCFDIRelacionado
                            ' The amount is stored as the untrimmed text from the list, taken by
                            ' the same index as the UUID.
                            DocumentoRelacion.Monto = MontoRelacionados.Item(index)
                            DocumentoRelacionBAL.Save(DocumentoRelacion)
                            index += 1
                        Next
                    Else
                        Throw New Exception("Verifique que la candidad de CFDIsRelacionados sea igual a la cantidad MontoCFDIsRelacionados.")
                    End If
                Else
                    Throw New Exception("Verifique los campos CFDIsRelacionados y/o MontoCFDIsRelacionados tengan datos.")
                End If
            Catch ex As Exception
                ' Every failure, including the validation messages above, is rethrown with this
                ' method's name in front. Only the message is carried over; the original exception
                ' is not attached as InnerException.
                Dim msg As String = $"CLS_InterfaseGenericSQLBAL.AddDocumentosRelacion: {ex.Message}"
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' These shared members keep no instance state; each passes the connection string straight
        ''' to the matching static DAO method and returns its result.
        ''' </summary>
        Public Shared Function CreateDatabaseTables(ConnString As String) As Boolean
            Return CLS_GenericSQLInterfaseDAO.CreateDatabaseTables(ConnString)
        End Function

        Public Shared Function VerifyDatabaseTables33(ConnString As String) As Boolean
            Return CLS_GenericSQLInterfaseDAO.VerifyDatabaseTables33(ConnString)
        End Function

        Public Shared Function VerifyDatabaseTables40(ConnString As String) As Boolean
            Return CLS_GenericSQLInterfaseDAO.VerifyDatabaseTables40(ConnString)
        End Function


        ''' <summary>
        ''' Copies source columns that are not fixed interface fields into the stored book document
        ''' of the operation. It first makes sure the book template defines them, then saves the
        ''' document. OperationInfo.Id and BookId must point at an operation that already exists.
        ''' When no extra columns exist, nothing is loaded or saved.
        ''' </summary>
        Protected Sub AddAditionalFieldsToOperacion(GenericOperation As CLS_InterfaseGenericOperationInfo, OperationInfo As CLS_OperacionInfo)
            Try
                If GenericOperation IsNot Nothing AndAlso OperationInfo IsNot Nothing Then
                    If GenericOperation.dtFacturaDetalle IsNot Nothing AndAlso GenericOperation.dtFacturaDetalle IsNot Nothing Then
                        ' GetAdditionalFields compares each column name in lower case against
                        ' these collections of constant names from the Header and Detail
                        ' field-name types.
                        Dim FixedHeaderFields As StringCollection = PROCNASA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Header), True)
                        Dim FixedDetailFields As StringCollection = PROCNASA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Detail), True)
                        Dim AdditionalHeaderFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, FixedHeaderFields)
                        Dim AdditionalDetailFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaDetalle, FixedDetailFields)

                        If (AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0) OrElse (AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0) Then
                            ' The book is loaded only when at least one header or detail column
                            ' needs to be added.
                            Dim BookInfo As CLS_BookInfo = New CLS_Book().GetBook(OperationInfo.BookId)
                            ' This runs before the document object is built, so any template and
                            ' book structure changes are made before the document tables are
                            ' filled.
                            VerifyPrefacturaStructure(BookInfo, GenericOperation, AdditionalHeaderFields, AdditionalDetailFields)
                            Dim BookDocument As New CLS_Book_Document(BookInfo)
                            BookDocument.SetNumDocto(OperationInfo.Id)
                            '6. Cargar los campos adicionales al documento de pre-factura
                            '6.1. Encabezado
                            For Each HeadField In AdditionalHeaderFields
                                Try
                                    ' Only the first header row is copied. A field the document
                                    ' does not accept is skipped silently by the empty Catch, so
                                    ' one bad column does not stop the others.
                                    BookDocument.dtEnc.Rows(0)(HeadField) = GenericOperation.dtFacturaEncabezado.Rows(0)(HeadField)
                                Catch ex As Exception
                                End Try
                            Next
                            '6.2. Detalle
                            For index1 As Integer = 0 To BookDocument.dtDet.Rows.Count - 1
                                For Each DetailField In AdditionalDetailFields
                                    Try
                                        BookDocument.dtDet.Rows(index1)(DetailField) = GenericOperation.dtFacturaDetalle.Rows(index1)(DetailField)
                                    Catch ex As Exception
                                    End Try
                                Next
                            Next
                            ' The document is saved once, after all header and detail values are
                            ' written.
                            BookDocument.Save()
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = $"CLS_InterfaseGenericSQLBAL.AddAditionalFieldsToOperacion: {ex.Message}"
                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the columns of dtSource whose lower-case name is not in FixedFieldCollection,
        ''' keeping the original casing. A column "Serie" is checked as "serie". A table with only
        ''' fixed columns gives an empty collection, not Nothing. A Nothing table or collection
        ''' throws the parameter message, wrapped with this method's name.
        ''' </summary>
        Protected Function GetAdditionalFields(dtSource As DataTable, FixedFieldCollection As StringCollection) As StringCollection
            Try
                If dtSource IsNot Nothing AndAlso FixedFieldCollection IsNot Nothing Then
                    Dim Collection As New StringCollection
                    For Each Column As DataColumn In dtSource.Columns
                        If Not FixedFieldCollection.Contains(Column.ColumnName.ToLower) Then
                            Collection.Add(Column.ColumnName)
                        End If
                    Next
                    Return Collection
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = $"CLS_InterfaseGenericSQLBAL.GetAdditionalFields: {ex.Message}"
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Adds a template field definition for each extra header or detail column that the book
        ''' template lacks. Each new field has length 200 and is hidden. The book structure is
        ''' checked against the template only when at least one field was added.
        ''' </summary>
        Protected Sub VerifyPrefacturaStructure(Book As CLS_BookInfo, GenericOperation As CLS_InterfaseGenericOperationInfo, AdditionalHeaderFields As StringCollection, AdditionalDetailFields As StringCollection)
            Try
                If Book IsNot Nothing AndAlso GenericOperation IsNot Nothing Then
                    Dim TemplateInfo As New CLS_Template(Book.TemplateId)
                    Dim FieldsCreated As Boolean = False
                    If AdditionalHeaderFields IsNot Nothing AndAlso AdditionalHeaderFields.Count > 0 Then
                        '1. Verificar que todos los campos adicionales existan como definición dentro del eDOCDoc
                        For Each Field As String In AdditionalHeaderFields
                            ' A field is added only if the source table really has the column,
                            ' because its configuration is built from that DataColumn. A field
                            ' already in the template is never added twice.
                            If Not TemplateInfo.Fields.Contains(Field) AndAlso GenericOperation.dtFacturaEncabezado.Columns.Contains(Field) Then
                                Dim TemplateFields As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns(Field), LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Mod_Enums.eSectionType.Header)
                                TemplateFields.Length = 200
                                TemplateFields.Hide = True
                                TemplateInfo.Fields.Add(TemplateFields)
                                FieldsCreated = True
                            End If
                        Next
                    End If
                    If AdditionalDetailFields IsNot Nothing AndAlso AdditionalDetailFields.Count > 0 Then
                        '1. Verificar que todos los campos adicionales existan como definición dentro del eDOCDoc
                        For Each Field As String In AdditionalDetailFields
                            If Not TemplateInfo.Fields.Contains(Field) AndAlso GenericOperation.dtFacturaDetalle.Columns.Contains(Field) Then
                                Dim TemplateFields As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns(Field), LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Mod_Enums.eSectionType.Detail)
                                TemplateFields.Length = 200
                                TemplateFields.Hide = True
                                TemplateInfo.Fields.Add(TemplateFields)
                                FieldsCreated = True
                            End If
                        Next
                    End If
                    If FieldsCreated Then
                        ' Runs once after both loops, so the header and detail additions are
                        ' applied together.
                        Call (New CLS_Book).VerifyBookStruct(Book, TemplateInfo, False)
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = $"CLS_InterfaseGenericSQLBAL.VerifyPrefacturaStructure: {ex.Message}"
                Throw New Exception(msg)
            End Try
        End Sub

        Public Function GetRecordsFromInterfazTable(FechaInicial As Date, FechaFinal As Date) As DataTable
            Try
                ' Checks the interface connection before the DAO runs. A new DAO is created on
                ' each call, using the current GenericSQLConnectionString.
                VerifyInterfaseConnection()
                Dim InterfaseDAO As New CLS_InterfaseDAO
                InterfaseDAO.ConnectionString = Me.GenericSQLConnectionString
                Return InterfaseDAO.GetRecordsFromInterfazTable(FechaInicial, FechaFinal)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        '<summary>CFDI 3.3 - Tablas Pago 1.0</summary>'
        Public Function GetRecordsFromInterfazPagoTable(FechaInicial As Date, FechaFinal As Date) As DataTable
            Try
                ' Same steps as the invoice table query above, but reads the payment interface
                ' table for the date range.
                VerifyInterfaseConnection()
                Dim InterfaseDAO As New CLS_InterfaseDAO
                InterfaseDAO.ConnectionString = Me.GenericSQLConnectionString
                Return InterfaseDAO.GetRecordsFromInterfazPagoTable(FechaInicial, FechaFinal)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Picks the company configuration whose RFC matches the row's "RFC" column. Spaces and
        ''' hyphens are removed from the row value and both sides are trimmed, but hyphens are not
        ''' removed from the project RFC. For example, "ABC-010101 XY1" is compared as
        ''' "ABC010101XY1". The first match wins, and Nothing is returned when none matches. A
        ''' Nothing row or list returns the global system configuration instead.
        ''' </summary>
        Protected Function GetCompanyFacturakDatabase(row As DataRow, ProjectList As List(Of CLS_ConfiguracionInfo)) As CLS_ConfiguracionInfo
            Dim ConfigCompany As CLS_ConfiguracionInfo = Nothing
            Try
                If row IsNot Nothing AndAlso ProjectList IsNot Nothing Then
                    Dim RFC As String = row("RFC").ToString
                    RFC = Replace(RFC, " ", "") : RFC = Replace(RFC, "-", "")
                    For Each Project As CLS_ConfiguracionInfo In ProjectList
                        If RFC.Trim = Project.RfcCompany.Trim Then
                            ConfigCompany = Project
                            Exit For
                        End If
                    Next
                Else
                    ConfigCompany = gSystemConfig
                End If
            Catch ex As Exception
                ' Any failure, such as a row without an "RFC" column, is reported as a missing
                ' issuer RFC, with the original exception kept as InnerException.
                Throw New Exception("No se indico RFC [Emisor] para esta Operacion", ex)
            End Try
            Return ConfigCompany
        End Function

        ''' <summary>
        ''' Looks for an addenda by receptor RFC first. If several exist, it takes the first whose
        ''' TipoComprobante equals the operation's document type, or Nothing if none does. If
        ''' exactly one exists, it is used without checking the type. If none exist, it falls back
        ''' to the first general addenda registered under the company RFC for the same document
        ''' type, or Nothing.
        ''' </summary>
        Protected Function GetAddendaToOperacion(OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
            Dim Addenda As CLS_AddendaInfo = Nothing
            Dim AddendaFilter As CLS_AddendaInfo
            AddendaFilter = New CLS_AddendaInfo
            AddendaFilter.Rfc = OperacionInfo.Receptor.Rfc

            Dim AddendaBAL As New CLS_AddendaBAL
            Dim AddendaList As List(Of CLS_AddendaInfo) = AddendaBAL.FindBy(AddendaFilter)
            If AddendaList IsNot Nothing AndAlso AddendaList.Count >= 1 Then
                If AddendaList.Count > 1 Then
                    For Each _Addenda As CLS_AddendaInfo In AddendaList
                        If _Addenda.TipoComprobante = OperacionInfo.TipoComprobante.Id Then
                            Addenda = _Addenda
                            Exit For
                        End If
                    Next
                Else
                    Addenda = AddendaList(0)
                End If
            Else
                Dim CompaniaBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                Dim Compania As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
                ' The same filter object is reused, so the receptor RFC is replaced by the company
                ' RFC and the type and general flags are added to it.
                AddendaFilter.Rfc = Compania.Rfc
                AddendaFilter.TipoComprobante = OperacionInfo.TipoComprobante.Id
                AddendaFilter.IsAddendaGeneral = True
                AddendaList = AddendaBAL.FindBy(AddendaFilter)
                If AddendaList IsNot Nothing AndAlso AddendaList.Count > 0 Then
                    Addenda = AddendaList(0)
                Else
                    Addenda = Nothing
                End If
            End If
            Return Addenda
        End Function

        ''' <summary>
        ''' Writes the operation Id back into a used-vehicle complement and updates it, so the
        ''' complement row points at the saved operation. Operations without that complement are
        ''' left untouched.
        ''' </summary>
        Protected Function SetRelationOperationWithComplemento(m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo, OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                'Verificar los complementos que requieren relación bidireccional con el CFDI (Comercio Exterior, Vehículos Usados, etc.)
                If OperacionInfo.Complemento IsNot Nothing AndAlso OperacionInfo.Complemento.VehiculoUsado IsNot Nothing Then
                    Dim VehiculosDAO As New Complementos.CLS_VehiculosUsadosDAO
                    OperacionInfo.Complemento.VehiculoUsado.OperacionId = OperacionInfo.Id
                    VehiculosDAO.Update(OperacionInfo.Complemento.VehiculoUsado)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Get and set pass the same DataTable reference through m_conv without copying it.
        ''' </summary>
        Public Property conv() As DataTable
            Get
                Return m_conv
            End Get
            Set(ByVal value As DataTable)
                m_conv = value
            End Set
        End Property
    End Class
End Namespace
