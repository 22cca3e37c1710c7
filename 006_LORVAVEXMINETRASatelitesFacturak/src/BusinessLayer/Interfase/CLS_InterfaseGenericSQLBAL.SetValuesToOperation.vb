Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.GLOBAL.DAOUtilities
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
Imports System.Collections.Specialized
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace BusinessLayer.Interfase

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase

        ''' <summary>
        ''' Created lazily, only when SetValuesToOperation must look up the payment account by
        ''' description, and kept for later calls. Its connection string is reassigned on every use,
        ''' so a changed GenericSQLConnectionString takes effect on the next lookup.
        ''' </summary>
        Private m_InterfaseDAO As CLS_GenericSQLInterfaseDAO

#Region " Public Methods "

        ''' <summary>
        '''     Carga los datos de la Operación.
        ''' </summary>
        ''' <param name="SQLOperacionInfo">Información de la Operación, Objeto CLS_InterfaseGenericOperationInfo</param>
        ''' <param name="OperationInfo">Información de la Operación, Objeto OperationInfo</param>
        ''' <remarks>Cargar todos los valores no nulos ya que al obtener un Objeto OperationInfo no son seteado las variables</remarks>
        Public Sub SetValuesToOperation(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo,
                                        ByVal OperationInfo As CLS_OperacionInfo)
            ' Runs before any assignment, so invalid detail lines throw and leave OperationInfo
            ' untouched. The Boolean result is ignored because the function either returns True or
            ' throws.
            IsValidDocument(SQLOperacionInfo)
            OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
            OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber
            OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
            OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
            OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
            OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
            OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago
            'Tarifica Carta Porte no maneja pagos aun.
            If Not InterfaseModule = CLS_ConfiguracionInfo.eInterfaseModule.CARTA_PORTE Then
                ' The match is exact and case-sensitive, so a value such as "pue" never sets an
                ' account or GenPago.
                If OperationInfo.MetodoPago = "PUE" Then
                    'Obtner Cuenta Default para pagos
                    OperationInfo.CveCtaContablePago = gGeneralConfig.CuentaPagoDefault
                    'Si no hay Cuenta Default, obtner la cuenta por descripcion
                    If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 5 Then
                        ' A default account that is empty or shorter than 5 characters (for
                        ' example "123") counts as missing and is replaced by the account found
                        ' for the description "banco".
                        If m_InterfaseDAO Is Nothing Then m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO
                        m_InterfaseDAO.FacturakConnectionString = GenericSQLConnectionString
                        OperationInfo.CveCtaContablePago = CStr(m_InterfaseDAO.GetCuentaByDescripcion("banco"))
                    End If
                    'Si hay Cuenta por Default o se obtuvo por descripcion se genera el documento pago automaticamente
                    If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                        ' GenPago depends only on having an account, whether from configuration or
                        ' from the lookup. If neither produces one, GenPago keeps whatever value
                        ' it already had.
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
            OperationInfo.Subtotal = SQLOperacionInfo.Subtotal
            OperationInfo.DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento
            OperationInfo.DescuentoImporte = SQLOperacionInfo.DescuentoImporte
            OperationInfo.IvaRetenido = SQLOperacionInfo.IvaRetenido
            OperationInfo.IsrRetenido = SQLOperacionInfo.IsrRetenido
            OperationInfo.IepsImporte = SQLOperacionInfo.IepsImporte
            OperationInfo.IepsPorciento = SQLOperacionInfo.IepsPorciento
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
            ' The detail collection is assigned, not rebuilt, so it is the same collection
            ' IsValidDocument just checked.
            OperationInfo.Detalle = SQLOperacionInfo.Detalle
            OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante

            ' *********************************************************
            '  Agregar Impuesto IVA a la colección de Impuesto para los demás tipos de Impuestos se deberá cargar los Impuestos
            '  desde Punto de Venta.
            Dim ImpuestoIVAInfo As New CLS_ImpuestoInfo
            ' Each call appends exactly one IVA entry built from the header rate and total.
            ' Running this method twice on the same OperationInfo therefore leaves two IVA
            ' entries.
            ImpuestoIVAInfo.Tasa = SQLOperacionInfo.TasaIva
            ImpuestoIVAInfo.Importe = SQLOperacionInfo.TotalIva
            OperationInfo.Impuestos.Add(ImpuestoIVAInfo)
            ' *********************************************************

            OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
            OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
            OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
            OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
            OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
            ' SQLOperacionInfo.Serie must be set, otherwise reading BookId throws here, after most
            ' fields have already been copied.
            OperationInfo.BookId = SQLOperacionInfo.Serie.BookId
            OperationInfo.Complemento = SQLOperacionInfo.Complemento
            OperationInfo.cxcFolioPolizaCanc = 0
            OperationInfo.CCE = SQLOperacionInfo.CCE

            'Se agrega correo electronico predeterminado en caso de no existir
            If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
                ' Receptor must not be Nothing at this point. An empty receiver mail becomes the
                ' default mail, or an empty string when no default is configured.
                OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), gSystemConfig.DefaultMail, String.Empty)
            ElseIf String.Compare(OperationInfo.Receptor.Email, gSystemConfig.DefaultMail) <> 0 Then
                OperationInfo.Receptor.Email = String.Format("{0}{1}", OperationInfo.Receptor.Email, If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), String.Format(";{0}", gSystemConfig.DefaultMail), String.Empty))
            End If

            OperationInfo.Version = SQLOperacionInfo.Version
            OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
            OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
            OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal
            OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado

            ' Relations are resolved only when both a relation type and a reference list are
            ' present. Otherwise OperationInfo.UUIDCFDIRelacionado keeps whatever it held before
            ' this call.
            If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) AndAlso SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                Dim cadenas As List(Of String) = New List(Of String)()
                cadenas = SQLOperacionInfo.UUIDCFDIRelacionado.Split(CChar(",")).ToList
                Dim cadena As String = ""

                For Each item In cadenas
                    ' Entries shorter than 36 characters are taken as control numbers to look up,
                    ' not as UUIDs. Entries are not trimmed, so a 36-character UUID preceded by a
                    ' space is still kept as is.
                    If item.Length < 36 Then
                        'Buscar UUID por Numero de Control.
                        Dim oDao As CLS_OperacionDAO = New CLS_OperacionDAO With {
                            .ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        }
                        ' A new DAO on the system connection string is created for each short
                        ' entry. The book ids of the series are fetched so the control number is
                        ' searched within them.
                        Dim seriesId As List(Of Integer) = oDao.GetSeriesBookId()
                        Dim UUID As String = CType(oDao.GetUUIDByNoControl(item, seriesId), String)
                        ' A control number with no UUID found is dropped silently. For
                        ' "123,<uuid>" where 123 is not found, the result is just "<uuid>".
                        If Not String.IsNullOrEmpty(UUID) Then
                            ' Builds the list without a leading comma. For example, resolving "45"
                            ' to U1 and then keeping U2 gives "U1,U2".
                            cadena += If(cadena = "", UUID, $",{UUID}")
                        End If
                    Else
                        cadena += If(cadena = "", item, $",{item}")
                    End If
                Next

                OperationInfo.UUIDCFDIRelacionado = cadena
            End If

            ' In Visual Basic, = treats Nothing as an empty string, so an unset or fully
            ' unresolved reference list also clears the relation type. This keeps a type from
            ' being sent with no related UUIDs.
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
            'Datos complementarios al receptor que pierde al pasar por el servidor
            OperationInfo.Receptor.UsoCFDI = SQLOperacionInfo.UsoCFDI
            OperationInfo.Receptor.RegimenFiscalReceptor = SQLOperacionInfo.Receptor.RegimenFiscalReceptor
        End Sub

        ''' <summary>
        ''' Checks each detail line. A line whose ObjetoImp is "01" must have both IVA percentage
        ''' and IVA amount at 0. For example, ObjetoImp "01" with IvaPorciento 0.16 throws.
        ''' </summary>
        Public Function IsValidDocument(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo) As Boolean
            Dim result As Boolean = True
            Try
                ' **************************************************************************************
                ' 2014/05/14
                ' Se realizarán validaciones desde el BAL para evitar enviar documentos no válidos
                ' **************************************************************************************
                ' 1) Si el ObjetoImp (Objeto Impuesto) es '01', entonces el % y el importe 
                '    de IVA debe de ser 0.
                For Each objeto As CLS_OperacionDetalleInfo In SQLOperacionInfo.Detalle
                    ' Or evaluates both comparisons. A line with ObjetoImp "02" is never rejected
                    ' by this rule, whatever its IVA is.
                    If ((objeto.ObjetoImp = "01") AndAlso (objeto.IvaPorciento > 0 Or objeto.IvaImporte > 0)) Then
                        Throw New Exception($"El objeto impuesto es 01, por lo tanto importe y porcentaje IVA deben de ser igual a 0. Datos ingresados 'IVA Importe' = {objeto.IvaImporte}, 'IVA Porciento' = {objeto.IvaPorciento}")
                    End If
                Next
            Catch ex As Exception
                ' Every failure, including a null Detail collection, is rethrown with the
                ' "IsValidDocument: " prefix, and only the message is kept.
                Throw New Exception($"IsValidDocument: {ex.Message}")
            End Try
            Return result
        End Function

#End Region

#Region " Asignación de Datos al Comprobante de Pago "
        ''' <summary>
        '''     Guarda los documentos de relación de los CFDI Relacionados de la operación.
        ''' </summary>
        ''' <param name="OperationInfo">Info de la Operacion para formar objeto de CFDI Relacionado</param>
        ''' <param name="MontoCFDisRelacionados">Montos de los CFDI Relacionados</param>
        Public Sub AddDocumentosRelacion(ByVal OperationInfo As CLS_OperacionInfo,
                                         ByVal MontoCFDisRelacionados As String)

            ' The UUID list comes from SetValuesToOperation, and the operation's Id and BookId
            ' must already be set, since they are stored in every relation document.
            Try
                Dim documentoRelacionBAL As New CLS_DocumentoRelacionBAL()
                Dim bal As New CLS_ComprobanteBAL
                Dim DocumentoRelacionInfos As New List(Of CLS_DocumentoRelacionInfo)

                If Not String.IsNullOrEmpty(OperationInfo.UUIDCFDIRelacionado) And Not String.IsNullOrEmpty(MontoCFDisRelacionados) Then
                    ' UUIDs and amounts are paired by position. For example, "U1,U2" with
                    ' "100.00,50.00" stores 100.00 for U1 and 50.00 for U2.
                    Dim UUIDCFDIs As List(Of String) = OperationInfo.UUIDCFDIRelacionado.Split(",").ToList()
                    Dim MontoCFDIs As List(Of String) = MontoCFDisRelacionados.Split(",").ToList()

                    ' String.Split always returns at least one element, so in practice this check
                    ' comes down to equal counts. "U1,U2" with "100" is rejected before anything
                    ' is saved.
                    If Not UUIDCFDIs Is Nothing AndAlso Not MontoCFDIs Is Nothing AndAlso UUIDCFDIs.Count >= 1 AndAlso MontoCFDIs.Count >= 1 AndAlso UUIDCFDIs.Count = MontoCFDIs.Count Then
                        Dim FacturaRelacionada As CLS_ComprobanteInfo
                        Dim i As Integer = 0
                        For Each UUID As String In UUIDCFDIs
                            Dim documentoRelacionInfo As New CLS_DocumentoRelacionInfo
                            FacturaRelacionada = bal.GetComprobanteByUUID(UUID.Trim())
                            documentoRelacionInfo.ComprobanteBookId = FacturaRelacionada.ComprobanteBookId
                            documentoRelacionInfo.ComprobanteId = FacturaRelacionada.Id
                            documentoRelacionInfo.FechaTimbrado = FacturaRelacionada.FechaTimbrado
                            documentoRelacionInfo.FolioNumber = FacturaRelacionada.FolioNumber
                            documentoRelacionInfo.FolioSeries = FacturaRelacionada.FolioSeries
                            documentoRelacionInfo.InvoiceDate = FacturaRelacionada.InvoiceDate
                            documentoRelacionInfo.IVA = CType(FacturaRelacionada.Iva, Double)
                            documentoRelacionInfo.Moneda = FacturaRelacionada.Moneda
                            documentoRelacionInfo.OperationBookId = OperationInfo.BookId
                            documentoRelacionInfo.OperationId = OperationInfo.Id
                            documentoRelacionInfo.Paridad = CType(FacturaRelacionada.Paridad, Double)
                            documentoRelacionInfo.ReceptorName = FacturaRelacionada.ReceptorName
                            documentoRelacionInfo.ReceptorRFC = FacturaRelacionada.ReceptorRfc
                            documentoRelacionInfo.SubTotal = CType(FacturaRelacionada.SubTotal, Double)
                            documentoRelacionInfo.Total = CType(FacturaRelacionada.Total, Double)
                            documentoRelacionInfo.UUID = FacturaRelacionada.UUID
                            documentoRelacionInfo.TipoRelacion = OperationInfo.TipoRelacionCFDIRelacionado
                            documentoRelacionInfo.Monto = MontoCFDIs(i)
                            ' Each relation is saved as soon as it is built. If a later UUID
                            ' fails, the ones already saved are not undone by this method.
                            documentoRelacionBAL.Save(documentoRelacionInfo)
                            i += 1
                        Next
                    Else
                        Throw New Exception("Verifique que la candidad de CFDIsRelacionados sea igual a la cantidad MontoCFDIsRelacionados.")
                    End If
                Else
                    Throw New Exception("Verifique los campos CFDIsRelacionados y/o MontoCFDIsRelacionados tengan datos.")
                End If
            Catch ex As Exception
                ' All errors, including the two validation messages above, reach the caller with
                ' this class and method prefix, and only the message is kept.
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.AddDocumentosRelacion: {ex.Message}")
            End Try

        End Sub

#End Region

#Region " Data Access "

        ''' <summary>
        ''' Crea las tablas que contienen los datos que se serán interfases con el software externo.
        ''' </summary>
        Public Shared Function CreateDatabaseTables(ByVal ConnString As String) As Boolean
            ' Passes the connection string straight to the DAO's shared method of the same name
            ' and returns its result.
            Return CLS_GenericSQLInterfaseDAO.CreateDatabaseTables(ConnString)
        End Function
        Public Shared Function VerifyDatabaseTables33(ByVal ConnString As String) As Boolean
            ' Delegates to the DAO's shared VerifyDatabaseTables33 with the given connection
            ' string.
            Return CLS_GenericSQLInterfaseDAO.VerifyDatabaseTables33(ConnString)
        End Function
        Public Shared Function VerifyDatabaseTables40(ByVal ConnString As String) As Boolean
            ' Delegates to the DAO's shared VerifyDatabaseTables40 with the given connection
            ' string.
            Return CLS_GenericSQLInterfaseDAO.VerifyDatabaseTables40(ConnString)
        End Function

#End Region

#Region " Private Methods "

        ''' <summary>
        '''     Agrega los campos adicionales a la operación ya creada, esto debido a que no es posible 
        '''     agregar el resto de los campos a través de la interface, solo los campos predefinidos.
        '''     Para añadir los campos adicionales, se realizan los siguientes pasos:
        ''' <list type="bullet">
        ''' <item>Verificar que existan campos adicionales, de lo contrario no realiza nada.</item>
        ''' <item>Verificar si existen estos campos en la estructura de la prefactura, en caso de que no exista, 
        '''       en necesario añadirlos.</item>
        ''' </list>
        ''' </summary>
        ''' <param name="GenericOperation">Objeto Comprobante genérico</param>
        ''' <param name="OperationInfo">Objeto Operacion de Facturak</param>
        Protected Sub AddAditionalFieldsToOperacion(ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)
            ' Works on an operation that already has an Id and BookId, because the document is
            ' opened by that Id.
            Try
                If Not GenericOperation Is Nothing AndAlso Not OperationInfo Is Nothing Then
                    ' Only the detail table is checked here. A Nothing header table makes
                    ' GetAdditionalFields throw, and that error reaches the caller wrapped with
                    ' this method's prefix.
                    If Not GenericOperation.dtFacturaDetalle Is Nothing AndAlso GenericOperation.dtFacturaDetalle IsNot Nothing Then
                        ' Fixed field names are read by reflection from the constants of the
                        ' Header and Detail name types. Any interface column not among them counts
                        ' as additional.
                        Dim FixedHeaderFields As StringCollection = CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Header), True, True)
                        Dim FixedDetailFields As StringCollection = CLS_Reflection.GetConstantValueStringCollection(GetType(CLS_InterfaseGenericOperationInfo.FieldName.Detail), True, True)
                        Dim AdditionalHeaderFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, FixedHeaderFields)
                        Dim AdditionalDetailFields As StringCollection = GetAdditionalFields(GenericOperation.dtFacturaDetalle, FixedDetailFields)

                        If (Not AdditionalHeaderFields Is Nothing AndAlso AdditionalHeaderFields.Count > 0) _
                        OrElse (Not AdditionalDetailFields Is Nothing AndAlso AdditionalDetailFields.Count > 0) Then
                            ' The book is loaded only when at least one header or detail column is
                            ' additional. When there are none, nothing is read or saved.
                            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(OperationInfo.BookId)
                            Dim document As CLS_Book_Document

                            'Verificar si existen campos adicionales y si estos existen en la prefactura en caso de lo contrario 
                            'agregarlos a la estructura
                            VerifyPrefacturaStructure(Book, GenericOperation, AdditionalHeaderFields, AdditionalDetailFields)

                            ' Opened only after the template has been extended. Assigning a
                            ' DataRow column the document's table does not have throws, and the
                            ' per-field catch below would skip that value without notice.
                            document = New CLS_Book_Document(Book)
                            document.SetNumDocto(OperationInfo.Id)

                            'Cargando campos de Encabezado
                            For Each FieldName As String In AdditionalHeaderFields
                                Try
                                    ' Header values always come from the first interface row and
                                    ' go to the first document row.
                                    document.dtEnc.Rows(0)(FieldName) = GenericOperation.dtFacturaEncabezado.Rows(0)(FieldName)
                                Catch ex As Exception
                                    'Si no pasa nada el campo fué borrado en la interface
                                End Try
                            Next

                            'Cargando campos del Detalle
                            For i As Integer = 0 To document.dtDet.Rows.Count - 1
                                For Each FieldName As String In AdditionalDetailFields
                                    Try
                                        document.dtDet.Rows(i)(FieldName) = GenericOperation.dtFacturaDetalle.Rows(i)(FieldName)
                                    Catch ex As Exception
                                        'Si no pasa nada el campo fué borrado en la interface
                                    End Try
                                Next
                            Next

                            'Guardando campos adicionales
                            document.Save()
                        End If
                    End If
                Else
                    ' Raised when either argument is Nothing. The outer catch rethrows it with
                    ' this method's prefix.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.AddAditionalFieldsToOperacion: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        '''     Obtener los campos adicionales al comprobar la coleccion de campos fijos.
        ''' </summary>
        ''' <param name="dtSource">Tabla origen</param>
        ''' <param name="FixedFieldCollection">Colección de campos fijos</param>
        ''' <returns>Colección de campos adicionales</returns>
        Protected Function GetAdditionalFields(ByVal dtSource As DataTable, ByVal FixedFieldCollection As StringCollection) As StringCollection
            Try
                If Not dtSource Is Nothing AndAlso Not FixedFieldCollection Is Nothing Then
                    ' Comparison is case-sensitive on the lowercased column name, so a fixed name
                    ' matches only if the collection holds it in lowercase. The added entry keeps
                    ' the column's original casing. For example, a column "Referencia" not in the
                    ' fixed set is added as "Referencia".
                    Dim AdditionalFields As New StringCollection

                    For Each column As DataColumn In dtSource.Columns
                        ' Si no pertence a uno de los campos fijos se agrega a la colección de campos adicionales
                        If Not FixedFieldCollection.Contains(column.ColumnName.ToLower()) Then
                            AdditionalFields.Add(column.ColumnName)
                        End If
                    Next

                    Return AdditionalFields
                Else
                    ' A Nothing table or collection is an error, not an empty result.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.GetAdditionalFields: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        '''     Verifica que la prefactura contenga todos los campos existentes en las interfaces, debido a que la 
        '''     interface solo carga el documento creado automáticamente según los campos existentes en las tablas
        '''     de la interface, no se pueden cargar solo los campos que falten.
        ''' </summary>
        Protected Sub VerifyPrefacturaStructure(ByVal Book As CLS_BookInfo, ByVal GenericOperation As CLS_InterfaseGenericOperationInfo, ByVal AdditionalHeaderFields As StringCollection, ByVal AdditionalDetailFields As StringCollection)
            Try
                If Not Book Is Nothing AndAlso Not GenericOperation Is Nothing Then
                    ' The template is loaded from the book's TemplateId, and book and template are
                    ' saved together only when at least one field was added.
                    Dim Template As New CLS_Template(Book.TemplateId)
                    Dim IsModified As Boolean = False

                    'Agregar campos adicionales de Encabezado
                    If Not AdditionalHeaderFields Is Nothing AndAlso AdditionalHeaderFields.Count > 0 Then
                        'Si no existe, agregar al template
                        For Each FieldName As String In AdditionalHeaderFields
                            ' A field is added only if the template lacks it and the header table
                            ' really has that column. For example, a name already in the template
                            ' is left unchanged.
                            If Not Template.Fields.Contains(FieldName) AndAlso GenericOperation.dtFacturaEncabezado.Columns.Contains(FieldName) Then
                                Dim Field As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns.Item(FieldName), Mod_Enums.eSectionType.Header, 0)

                                ' Every added field is created hidden with a length of 200,
                                ' whatever its column definition says.
                                Field.Length = 200 'Cualquier tamaño máximo que soporte el campo de la interface
                                Field.Hide = True
                                Template.Fields.Add(Field)
                                IsModified = True
                            End If
                        Next
                    End If

                    'Agregar campos adicionales del Detalle
                    If Not AdditionalDetailFields Is Nothing AndAlso AdditionalDetailFields.Count > 0 Then
                        'Si no existe, agregar al template
                        For Each FieldName As String In AdditionalDetailFields
                            ' Detail fields are checked against the detail table, which must not
                            ' be Nothing when detail fields are passed.
                            If Not Template.Fields.Contains(FieldName) AndAlso GenericOperation.dtFacturaDetalle.Columns.Contains(FieldName) Then
                                Dim Field As CLS_Template_Fields = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns.Item(FieldName), Mod_Enums.eSectionType.Detail, 0)

                                Field.Length = 200 'Cualquier tamaño máximo que soporte el campo de la interface
                                Field.Hide = True
                                Template.Fields.Add(Field)
                                IsModified = True
                            End If
                        Next
                    End If

                    'Guardar cambios
                    If IsModified Then
                        Dim BookBAL As New CLS_Book
                        Dim BookInfo As CLS_BookInfo = Book
                        Dim TemplateInfo As CLS_Template = Template

                        ' Called only when IsModified is True, so an unchanged template never
                        ' triggers a structure update.
                        BookBAL.VerifyBookStruct(BookInfo, TemplateInfo, False)
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception($"CLS_InterfaseGenericSQLBAL.VerifyPrefacturaStructure: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Picks the configuration whose company RFC matches the RFC column of the row. If the row
        ''' or the list is Nothing, it falls back to the global gSystemConfig.
        ''' </summary>
        Protected Function GetCompanyFacturakDatabase(ByVal row As DataRow, ByVal ProjectList As List(Of CLS_ConfiguracionInfo)) As CLS_ConfiguracionInfo
            Dim result As CLS_ConfiguracionInfo = Nothing
            Try
                If Not row Is Nothing AndAlso Not ProjectList Is Nothing Then
                    Dim RFCEmisor As String = row("RFC").ToString()
                    ' Spaces and hyphens are removed before comparing. For example, "ABC-010101
                    ' XY1" becomes "ABC010101XY1", while the configured RFC is only trimmed.
                    RFCEmisor = Replace(RFCEmisor, " ", "")
                    RFCEmisor = Replace(RFCEmisor, "-", "")

                    For Each configInfo As CLS_ConfiguracionInfo In ProjectList
                        If RFCEmisor.Trim() = configInfo.RfcCompany.Trim() Then
                            result = configInfo
                            ' The first matching configuration wins. With no match, the result is
                            ' Nothing, not the global configuration.
                            Exit For
                        End If
                    Next
                Else
                    result = gSystemConfig
                End If
            Catch ex As Exception
                ' Any failure, such as a missing RFC column, is reported as a missing issuer RFC,
                ' with the original exception kept as inner exception.
                Throw New Exception("No se indico RFC [Emisor] para esta Operacion", ex)
            End Try
            Return result
        End Function

        Protected Function GetAddendaToOperacion(ByVal OperacionInfo As CLS_OperacionInfo) As CLS_AddendaInfo
            Dim result As CLS_AddendaInfo = Nothing
            Dim addendaInfo As CLS_AddendaInfo
            Dim filterAddendaInfo As New CLS_AddendaInfo
            Dim addendaList As List(Of CLS_AddendaInfo)
            filterAddendaInfo.Rfc = OperacionInfo.Receptor.Rfc
            Dim addendaBAL As New CLS_AddendaBAL()

            'Buscar Addenda de acuerdo al RFC del Receptor
            addendaList = addendaBAL.FindBy(filterAddendaInfo)

            ' An addenda found by receiver RFC has priority. A single match is used whatever its
            ' voucher type.
            If Not addendaList Is Nothing AndAlso addendaList.Count >= 1 Then
                If addendaList.Count > 1 Then
                    For Each itemAddendaInfo As CLS_AddendaInfo In addendaList
                        'Si encuentra una Addenda de acuerdo al TipoComprobante regresarla
                        If CDbl(itemAddendaInfo.TipoComprobante) = OperacionInfo.TipoComprobante.Id Then
                            result = itemAddendaInfo
                            Exit For
                        End If
                    Next
                Else
                    result = addendaList.Item(0)
                End If
            Else
                'No existe una Addenda Específica para el Receptor por lo tanto buscar la Addenda General.
                Dim configBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                Dim companiaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = configBAL.GetCompaniaInfo()
                ' The same filter object is reused, now with the company RFC, the voucher type and
                ' the general flag. Only the first general addenda found is used.
                filterAddendaInfo.Rfc = companiaInfo.Rfc
                filterAddendaInfo.TipoComprobante = CType(OperacionInfo.TipoComprobante.Id, String)
                filterAddendaInfo.IsAddendaGeneral = True
                addendaList = addendaBAL.FindBy(filterAddendaInfo)

                If Not addendaList Is Nothing AndAlso addendaList.Count > 0 Then
                    result = addendaList.Item(0)
                Else
                    result = Nothing
                End If

            End If
            Return result
        End Function

        ''' <summary>
        ''' Sets the relation (id) of the operation with the respective complementos.
        ''' </summary>
        Protected Function SetRelationOperationWithComplemento(ByVal m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try

                ' Only the used-vehicle complement is linked. It gets the operation's Id and is
                ' updated, so this must run after the operation has its Id.
                If Not OperacionInfo.Complemento Is Nothing AndAlso Not OperacionInfo.Complemento.VehiculoUsado Is Nothing Then
                    Dim oCLS_VehiculosUsadosDAO As New CLS_VehiculosUsadosDAO
                    OperacionInfo.Complemento.VehiculoUsado.OperacionId = OperacionInfo.Id
                    oCLS_VehiculosUsadosDAO.Update(OperacionInfo.Complemento.VehiculoUsado)
                End If

            Catch ex As Exception
                Throw ex
            End Try

        End Function

        Public Function GetRecordsFromInterfazTable(ByVal FechaInicial As Date,
                                                    ByVal FechaFinal As Date) As DataTable
            Try
                ' Checked before each query. The local DAO below has the same name as the class
                ' field, so inside this method it hides that field, and the field's DAO is not
                ' used.
                VerifyInterfaseConnection()

                ' Load the records from the interface tables
                Dim m_InterfaseDAO As New CLS_InterfaseDAO With {
                    .ConnectionString = GenericSQLConnectionString
                }

                ' Returns the interface rows for the given date range, as read by the DAO.
                Return m_InterfaseDAO.GetRecordsFromInterfazTable(FechaInicial, FechaFinal)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetRecordsFromInterfazPagoTable(ByVal FechaInicial As Date,
                                                        ByVal FechaFinal As Date) As DataTable
            Try
                VerifyInterfaseConnection()

                ' Load the records from the interface tables
                Dim m_InterfaseDAO As New CLS_InterfaseDAO With {
                    .ConnectionString = GenericSQLConnectionString
                }

                ' Same flow as GetRecordsFromInterfazTable, but reading the payment interface rows
                ' for the date range.
                Return m_InterfaseDAO.GetRecordsFromInterfazPagoTable(FechaInicial, FechaFinal)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region


        ''' <summary>
        ''' Returns and stores the DataTable reference in m_conv without copying or validating it.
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
