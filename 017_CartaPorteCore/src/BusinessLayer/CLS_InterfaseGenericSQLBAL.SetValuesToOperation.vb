' Maps a generic SQL interface record onto an invoice operation. SetValuesToOperation copies the
' fields and fills in derived values: the payment account for PUE, the receptor's email with the
' configured default mail, and the related CFDI UUIDs, where control numbers are resolved to
' UUIDs. AddDocumentosRelacion then reads the UUID list, the relation type and BookId left by
' SetValuesToOperation, plus the operation's Id, and saves one relation record per UUID.
' AddAditionalFieldsToOperacion uses GetAdditionalFields to find columns outside the fixed header
' and detail field names, and copies their values into the operation's book document. The two
' shared functions pass table creation and verification straight to the DAO.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.Catalogos
Imports LORVAVEX.EVRERA


Namespace BusinessLayer

    Partial Public Class CLS_InterfaseGenericSQLBAL
        Implements IFacturakGenericSQLInterfase


#Region "Declarations"
#End Region

#Region "IFacturakGenericSQLInterfase Interface Implementation"

        ''' <summary>
        ''' Mutates OperationInfo in place and appends to its Impuestos list, so calling it twice on
        ''' the same operation leaves two tax entries. Both InvoiceDate and FechaFactura receive the
        ''' source FechaFactura.
        ''' </summary>
        Public Sub SetValuesToOperation(ByVal SQLOperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)
            OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
            OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber
            OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
            OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
            OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
            OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
            OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago
            ' Only an exact, case-sensitive "PUE" triggers the payment account logic. The
            ' configured default account is used unless it is empty or shorter than 10 characters;
            ' in that case the account found by the description "banco" replaces it. GenPago is
            ' set to True only when some account was obtained; otherwise it keeps its previous
            ' value.
            If OperationInfo.MetodoPago = "PUE" Then
                OperationInfo.CveCtaContablePago = MOD_General.gGeneralConfig.CuentaPagoDefault
                If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 10 Then
                    ' The DAO is created lazily and kept in the class field, so later calls on the
                    ' same instance reuse it.
                    If m_InterfaseDAO Is Nothing Then
                        m_InterfaseDAO = New DataLayer.CLS_GenericSQLInterfaseDAO
                    End If
                    OperationInfo.CveCtaContablePago = m_InterfaseDAO.GetCuentaByDescripcion("banco")
                End If
                If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then OperationInfo.GenPago = True
            End If
            OperationInfo.MotivoDescuento = SQLOperacionInfo.MotivoDescuento
            OperationInfo.Moneda = SQLOperacionInfo.Moneda
            OperationInfo.Paridad = SQLOperacionInfo.Paridad
            OperationInfo.NumeroOrden = SQLOperacionInfo.NumeroOrden
            OperationInfo.NumeroControl = SQLOperacionInfo.NumeroControl
            OperationInfo.NumeroRemision = SQLOperacionInfo.NumeroRemision
            ' The source Sucursal becomes the place of issue.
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
            OperationInfo.Detalle = SQLOperacionInfo.Detalle
            OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante
            ' The single tax entry mirrors TasaIva and TotalIva, which were also copied to the
            ' header fields above.
            Dim oImpuesto As New CLS_ImpuestoInfo
            oImpuesto.Tasa = SQLOperacionInfo.TasaIva
            oImpuesto.Importe = SQLOperacionInfo.TotalIva
            OperationInfo.Impuestos.Add(oImpuesto)
            OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago
            OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
            OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
            OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
            OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
            ' Reads BookId through Serie, so a record without a Serie object throws here.
            OperationInfo.BookId = SQLOperacionInfo.Serie.BookId
            OperationInfo.Complemento = SQLOperacionInfo.Complemento
            OperationInfo.cxcFolioPolizaCanc = 0
            OperationInfo.CCE = SQLOperacionInfo.CCE
            If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
                OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail), MOD_General.gSystemConfig.DefaultMail, String.Empty)
            Else
                If String.Compare(OperationInfo.Receptor.Email, MOD_General.gSystemConfig.DefaultMail) <> 0 Then
                    OperationInfo.Receptor.Email = $"{OperationInfo.Receptor.Email}{If(Not String.IsNullOrEmpty(MOD_General.gSystemConfig.DefaultMail), $";{MOD_General.gSystemConfig.DefaultMail}", String.Empty)}"
                End If
            End If
            OperationInfo.Version = SQLOperacionInfo.Version
            OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
            OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
            OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal
            OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado
            ' Runs only when both the relation type and the comma-separated UUID text are
            ' non-empty. Otherwise OperationInfo.UUIDCFDIRelacionado is not assigned here and
            ' keeps whatever it held.
            If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) Then
                If SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                    Dim listOfCFDIRelacionados As New List(Of String)
                    listOfCFDIRelacionados = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                    Dim uuidRelacionado = ""
                    ' Entries shorter than 36 characters are treated as control numbers and
                    ' replaced by the UUID they map to. Longer entries are kept verbatim, with no
                    ' trimming. For "A100,<36-char uuid>" where A100 resolves to U1, the result is
                    ' "U1,<36-char uuid>".
                    For Each uuid In listOfCFDIRelacionados
                        If uuid.Length < 36 Then
                            ' Each short entry creates its own DAO on the system connection string
                            ' and queries the series book ids again before the lookup.
                            Dim opDao = New CLS_OperacionDAO With {.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString}
                            Dim books As List(Of Integer) = opDao.GetSeriesBookId()
                            Dim uid As String = opDao.GetUUIDByNoControl(uuid, books)
                            If Not String.IsNullOrEmpty(uid) Then
                                ' The comma is added only after the first value, so the list has
                                ' no leading separator. Control numbers that resolve to nothing
                                ' are dropped silently.
                                uuidRelacionado &= If(uuidRelacionado = "", uid, $",{uid}")
                            Else
                            End If
                        Else
                            uuidRelacionado &= If(uuidRelacionado = "", uuid, $",{uuid}")
                        End If
                    Next
                    OperationInfo.UUIDCFDIRelacionado = uuidRelacionado
                End If
            End If
            ' VB string equality treats Nothing as empty, so a missing or fully unresolved UUID
            ' list also clears the relation type.
            If OperationInfo.UUIDCFDIRelacionado = String.Empty Then
                OperationInfo.TipoRelacionCFDIRelacionado = String.Empty
            End If
            OperationInfo.IDCliente = SQLOperacionInfo.IDCliente
            OperationInfo.ImpuestosLocales = SQLOperacionInfo.ImpuestosLocales
        End Sub

        ''' <summary>
        ''' Pairs the i-th related UUID with the i-th amount and saves one relation per pair. The
        ''' operation must already have its Id, since each record stores OperationInfo.Id and
        ''' BookId. Any failure is rethrown as a new exception that keeps only the message, prefixed
        ''' with the class and method name.
        ''' </summary>
        Public Sub AddDocumentosRelacion(OperationInfo As CLS_OperacionInfo, ByVal MontoCFDisRelacionados As String)
            Try
                Dim oRelBAL As New CLS_DocumentoRelacionBAL
                Dim oComprobanteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim docRelAR As New List(Of CLS_DocumentoRelacionInfo)
                ' Splitting a non-empty string always yields at least one element. The count
                ' checks therefore come down to requiring equal counts, e.g. "u1,u2" with "100,50"
                ' passes, while "u1,u2" with "100" throws.
                If Not String.IsNullOrEmpty(OperationInfo.UUIDCFDIRelacionado) And Not String.IsNullOrEmpty(MontoCFDisRelacionados) Then
                    Dim cfdisRels As List(Of String) = OperationInfo.UUIDCFDIRelacionado.Split(",").ToList
                    Dim MontoCfdis As List(Of String) = MontoCFDisRelacionados.Split(",").ToList
                    If cfdisRels IsNot Nothing AndAlso MontoCfdis IsNot Nothing AndAlso cfdisRels.Count >= 1 AndAlso MontoCfdis.Count >= 1 AndAlso cfdisRels.Count = MontoCfdis.Count Then
                        Dim i = 0
                        For Each cfdi As String In cfdisRels

                            ' Each UUID is trimmed before the lookup, so spaces after commas in
                            ' the stored list do not affect it.
                            Dim CmpInfo As CLS_ComprobanteInfo = oComprobanteBAL.GetComprobanteByUUID(cfdi.Trim())

                            Dim rel = New CLS_DocumentoRelacionInfo
                            rel.ComprobanteBookId = CmpInfo.ComprobanteBookId
                            rel.ComprobanteId = CmpInfo.Id
                            rel.FechaTimbrado = CmpInfo.FechaTimbrado
                            rel.FolioNumber = CmpInfo.FolioNumber
                            rel.FolioSeries = CmpInfo.FolioSeries
                            rel.InvoiceDate = CmpInfo.InvoiceDate
                            rel.IVA = CmpInfo.Iva
                            rel.Moneda = CmpInfo.Moneda
                            ' The relation links the operation to the comprobante found. The
                            ' relation type comes from the operation, not from the comprobante.
                            rel.OperationBookId = OperationInfo.BookId
                            rel.OperationId = OperationInfo.Id
                            rel.Paridad = CmpInfo.Paridad
                            rel.ReceptorName = CmpInfo.ReceptorName
                            rel.ReceptorRFC = CmpInfo.ReceptorRfc
                            rel.SubTotal = CmpInfo.SubTotal
                            rel.Total = CmpInfo.Total
                            rel.UUID = CmpInfo.UUID
                            rel.TipoRelacion = OperationInfo.TipoRelacionCFDIRelacionado
                            ' The amount stays the raw text from the split, taken at the same
                            ' index as the UUID.
                            rel.Monto = MontoCfdis(i)
                            oRelBAL.Save(rel)
                            i = i + 1
                        Next
                    Else
                        Throw New Exception("Verifique que la candidad de CFDIsRelacionados sea igual a la cantidad MontoCFDIsRelacionados.")
                    End If
                Else
                    Throw New Exception("Verifique los campos CFDIsRelacionados y/o MontoCFDIsRelacionados tengan datos.")
                End If

            Catch ex As Exception
                Dim smessage = $"CLS_InterfaseGenericSQLBAL.AddDocumentosRelacion: {ex.Message}"
                Throw New Exception(smessage)
            End Try
        End Sub
#End Region

        ''' <summary>
        ''' Shared, so callers can create the interface tables before any instance exists. The
        ''' result is whatever the DAO returns.
        ''' </summary>
        Public Shared Function CreateDatabaseTables(ByVal ConnString As String) As Boolean
            Return DataLayer.CLS_GenericSQLInterfaseDAO.CreateDatabaseTables(ConnString)
        End Function

        ''' <summary>
        ''' Also shared and delegating; checks the tables through the DAO's VerifyDatabaseTables33.
        ''' </summary>
        Public Shared Function VerifyDatabaseTables33(ByVal ConnString As String) As Boolean
            Return DataLayer.CLS_GenericSQLInterfaseDAO.VerifyDatabaseTables33(ConnString)
        End Function

#Region "Functions"
        ''' <summary>
        ''' Copies values from columns outside the fixed field lists into the book document of the
        ''' operation's BookId and Id, then saves it. BookId and Id must be set first. Nothing
        ''' happens when dtFacturaDetalle is Nothing. A missing header table makes
        ''' GetAdditionalFields throw, which is rewrapped here.
        ''' </summary>
        Protected Sub AddAditionalFieldsToOperacion(ByVal GenericOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo)
            Try
                If GenericOperation IsNot Nothing AndAlso OperationInfo IsNot Nothing Then
                    If GenericOperation.dtFacturaDetalle IsNot Nothing Then

                        If GenericOperation.dtFacturaDetalle IsNot Nothing Then
                            ' Header and detail fixed names come from the constants of the
                            ' FieldName.Header and FieldName.Detail types. Any column whose
                            ' lowercased name is among them counts as a standard field and is
                            ' skipped.
                            Dim headerKeys = LORVAVEX.EVRERA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo.FieldName.Header), True, True)
                            Dim detailKeys = LORVAVEX.EVRERA.BusinessLayer.CLS_Reflection.GetConstantValueStringCollection(GetType(LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo.FieldName.Detail), True, True)
                            Dim HeadValues = GetAdditionalFields(GenericOperation.dtFacturaEncabezado, headerKeys)
                            Dim DetailValues = GetAdditionalFields(GenericOperation.dtFacturaDetalle, detailKeys)

                            ' The book is loaded and the document touched only when at least one
                            ' extra column exists in either table. GetAdditionalFields returns a
                            ' collection or throws, never Nothing.
                            If (HeadValues IsNot Nothing AndAlso HeadValues.Count > 0) OrElse (DetailValues IsNot Nothing AndAlso DetailValues.Count > 0) Then
                                Dim oBook As eBook.EntityObjects.CLS_BookInfo = New eBOOK.BusinessLayer.CLS_Book().GetBook(OperationInfo.BookId)
                                ' The structure is checked against the extra columns before the
                                ' document is created and filled.
                                VerifyPrefacturaStructure(oBook, GenericOperation, HeadValues, DetailValues)

                                Dim bdoc As New eBook.BusinessLayer.CLS_Book_Document(oBook)
                                bdoc.SetNumDocto(OperationInfo.Id)

                                ' Header values go from row 0 of the source to row 0 of the
                                ' document. Each column has its own Try, so a missing column, a
                                ' type mismatch or an empty table skips that value silently and
                                ' does not stop the rest.
                                For Each value As String In HeadValues
                                    Try
                                        bdoc.dtEnc.Rows(0)(value) = GenericOperation.dtFacturaEncabezado.Rows(0)(value)
                                    Catch ex As Exception

                                    End Try
                                Next
                                ' Rows are indexed by the document's row count, not the source's.
                                ' With 3 document rows and 2 source rows, the third row's extra
                                ' columns stay unchanged because the out-of-range read is
                                ' swallowed.
                                For i As Integer = 0 To (bdoc.dtDet.Rows.Count - 1)
                                    For Each value As String In DetailValues
                                        Try
                                            bdoc.dtDet.Rows(i)(value) = GenericOperation.dtFacturaDetalle.Rows(i)(value)
                                        Catch ex As Exception

                                        End Try
                                    Next
                                Next
                                ' Persists all values copied above in one save, after both loops.
                                bdoc.Save()
                            End If
                        End If
                    End If
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim smessage = $"CLS_InterfaseGenericSQLBAL.AddAditionalFieldsToOperacion: {ex.Message}"
                Throw New Exception(smessage)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the columns of dtSource whose lowercased name is not in FixedFieldCollection,
        ''' keeping their original casing. For columns Total and Extra1 with a fixed collection
        ''' holding "total", the result is just Extra1. Matching is case-sensitive against the
        ''' lowercased name, so an uppercase key never matches. A null table or collection throws,
        ''' rewrapped with this method's name.
        ''' </summary>
        Protected Function GetAdditionalFields(ByVal dtSource As DataTable, ByVal FixedFieldCollection As Specialized.StringCollection) As Specialized.StringCollection
            Try
                If dtSource IsNot Nothing AndAlso FixedFieldCollection IsNot Nothing Then
                    Dim result As New Specialized.StringCollection
                    For Each objColumn As DataColumn In dtSource.Columns
                        If Not FixedFieldCollection.Contains(objColumn.ColumnName.ToLower) Then
                            result.Add(objColumn.ColumnName)
                        End If
                    Next
                    Return result
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim smessage = $"CLS_InterfaseGenericSQLBAL.GetAdditionalFields: {ex.Message}"
                Throw New Exception(smessage)
            End Try
        End Function

#End Region
    End Class
End Namespace
