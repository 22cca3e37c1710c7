' Saves an operation by inserting or updating it, depending on whether one with the same series
' and folio already exists, and turns an operation into a signed fiscal document. Generation
' checks the series, the database connections, folio availability and the active certificate. It
' then copies the operation's header, lines, parties and tax into CFDLib entities and passes them
' to CFDLib, which produces the XML. The result is stored as a comprobante, and only after that
' save succeeds is the series folio advanced and the operation marked as generated. Both paths
' reuse the inherited m_OperacionDAO field, reassigning it to whichever DAO each step needs.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml.Serialization

Imports CFDLib
Imports CFDLib.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Soldenia
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer.Soldenia
    ''' <summary>
    ''' Soldenia variant of the operation business layer. It saves operations by series and folio
    ''' and builds, signs and stores the invoice through CFDLib.
    ''' </summary>
    Public Class CLS_SoldeniaOperacionBAL
        Inherits CLS_OperacionBAL

#Region "Methods"
        ''' <summary>
        ''' Returns whatever the DAO's Insert or Update returns. The existence check runs first
        ''' because it also writes OperacionInfo.Id: the found Id when a match exists, so Update
        ''' targets that row, or 0 when none does, so Insert starts from a zero Id.
        ''' </summary>
        Public Overrides Function Save(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As Integer
            Try
                ' The Soldenia DAO is set here because a previous call may have left the shared
                ' field holding the base CLS_OperacionDAO, which CreateCfdWithLorvavexLibrary
                ' assigns after generating.
                m_OperacionDAO = New CLS_SoldeniaOperacionDAO
                If Not ExisteOperacionBySerieFolio(SerieInfo, OperacionInfo) Then
                    Return m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
                Else
                    Return m_OperacionDAO.Update(SerieInfo, OperacionInfo)
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds, signs and stores a document for the operation and returns the saved
        ''' CLS_ComprobanteInfo. Any failed check throws with a message. If the operation has no
        ''' TipoComprobante or the series is not found, nothing is generated and the preset Nothing
        ''' is returned.
        ''' </summary>
        Public Function CreateCfdWithLorvavexLibrary(OperacionInfo As CLS_OperacionInfo) As CLS_ComprobanteInfo
            Dim cfd As CFDLib.CFD
            Dim cfdxml As CFDLib.Entities.CfdEntity

            ' Gives the function a Nothing result for the path where the guard below skips all
            ' generation.
            CreateCfdWithLorvavexLibrary = Nothing
            Try
                cfd = New CFDLib.CFD
                Dim comprobante = New ComprobanteEntity
                comprobante.Emisor = New EmisorEntity
                comprobante.Emisor.DomicilioFiscal = New UbicacionEntity
                comprobante.Emisor.ExpedidoEn = New UbicacionEntity

                comprobante.Receptor = New ReceptorEntity
                comprobante.Receptor.Domicilio = New UbicacionEntity

                comprobante.Conceptos = New List(Of CFDLib.Entities.ConceptoEntity)
                comprobante.Impuestos = New ImpuestosEntity
                comprobante.Impuestos.Traslados = New List(Of Entities.TrasladoEntity)
                ' A single transfer-tax entry is prepared here and filled from the operation's IVA
                ' rate and total further down.
                Dim traslado = New CFDLib.Entities.TrasladoEntity

                Dim BAL_Serie = New CLS_SerieBAL()
                ' The series is looked up by the operation's FolioSerie, and its approval data and
                ' folio range drive every later folio decision.
                Dim SerieActiva = BAL_Serie.GetSeriesBySerie(OperacionInfo.FolioSerie)

                If OperacionInfo.TipoComprobante IsNot Nothing AndAlso SerieActiva IsNot Nothing Then
                    ' A series is rejected if it is inactive or if either its approval number or
                    ' approval year is zero or negative. For example, Active True with
                    ' ApprovalYear 0 still throws.
                    If SerieActiva.Active = False Or SerieActiva.ApprovalNumber <= 0 Or SerieActiva.ApprovalYear <= 0 Then
                        Throw New Exception(String.Format("La serie indicada [{0}] no es una serie valida", SerieActiva.Serie))
                    End If

                    Dim BAL_Transactions = New LORVAVEX.PROCNASA.DataAccess.CLS_FoliosConsumidos_BAL()
                    Dim CHKConnections = New CLS_CHKConnections
                    CHKConnections.StartConnectionsAndTransactions()

                    ' Reflection checks every public property of the connection holder, and the
                    ' call fails only when all of them are Nothing. If at least one connection
                    ' opened, the holder is installed as the shared connection set on SqlHelper
                    ' for the data calls that follow.
                    If CHKConnections.GetType.GetProperties.All(Function(p) p.GetValue(CHKConnections) Is Nothing) Then
                        Throw New Exception(String.Format("Fallo al intentar conectar a la base de datos."))
                    Else
                        PROCNASA.DataAccess.SqlHelper.CHKConnections = CHKConnections
                    End If

                    Dim BAL_Config = New CLS_FoliosControlBAL
                    Dim FoliosConfig = New CLS_FoliosControlInfo
                    ' The configured CFD version decides which folio check applies: CFDI33 uses
                    ' the purchased-folio control record, and any other version uses the series'
                    ' own folio range.
                    If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        'Validar FOLIOS (ControlFolios)
                        FoliosConfig = BAL_Config.GetFoliosControl()
                        ' Generation stops when the control record is missing or when consumed
                        ' folios exceed purchased ones. With 50 purchased, 50 consumed passes this
                        ' test and 51 consumed throws.
                        If (FoliosConfig Is Nothing) OrElse (FoliosConfig.FolioConsumidos > FoliosConfig.FoliosComprados) Then
                            Throw New Exception(String.Format("No hay folios disponibles. Favor de verificar", OperacionInfo.FolioSerie))
                        End If
                        Dim BOOK_Compania = New CLS_CompaniaBAL().GetCompaniaInfo
                        ' In the CFDI33 path, an entry is created through the consumed-folios
                        ' object using the company RFC and business name, before the certificate
                        ' or document is built.
                        BAL_Transactions.CreateNewObject(BOOK_Compania.Rfc, BOOK_Compania.RazonSocial, "TIMBRADO", String.Empty)
                    Else
                        ' The series range is inclusive of LastFolio. With LastFolio 100,
                        ' NextFolio 100 passes and NextFolio 101 throws.
                        If SerieActiva.NextFolio > SerieActiva.LastFolio Then
                            Throw New Exception(String.Format("No hay folios disponibles para la serie [{0}]. Favor de verificar su serie.", SerieActiva.Serie))
                        End If
                    End If

                    Dim BAL_Certificado = New CLS_CertificadoBAL()
                    ' The certificate is chosen by the operation's invoice date, so the date also
                    ' determines which key signs the document.
                    Dim CertificadoActivoInfo = BAL_Certificado.GetCertificadoActivo(OperacionInfo.InvoiceDate)
                    If CertificadoActivoInfo Is Nothing Then
                        Throw New Exception("No existen CERTIFICADOS disponibles para generar CFD. Favor de revisar sus certificados.")
                    End If

                    ' The key file is restored from the database into the certificate info, and
                    ' that result is later handed to CFDLib as the signing key.
                    CertificadoActivoInfo.ResultKeyFile = BAL_Certificado.RestoreCertificadoFileFromDb(CertificadoActivoInfo)

                    Dim CertificadoEntity = New CFDLib.Entities.CertificadoEntity
                    CertificadoEntity.Active = CertificadoActivoInfo.Active
                    CertificadoEntity.Data = CertificadoActivoInfo.Data
                    CertificadoEntity.SerialNumber = CertificadoActivoInfo.SerialNumber
                    CertificadoEntity.ValidFrom = CertificadoActivoInfo.ValidFrom
                    CertificadoEntity.ValidTo = CertificadoActivoInfo.ValidTo

                    ' CFDLib receives the folio data as a copy of the series fields, so the folio
                    ' it stamps comes from NextFolio unless the override below applies.
                    Dim FoliosEntity = New CFDLib.Entities.FoliosEntity
                    FoliosEntity.ApprovalNumber = SerieActiva.ApprovalNumber
                    FoliosEntity.ApprovalYear = SerieActiva.ApprovalYear
                    FoliosEntity.FirstFolio = SerieActiva.FirstFolio
                    FoliosEntity.LastFolio = SerieActiva.LastFolio
                    FoliosEntity.NextFolio = SerieActiva.NextFolio
                    FoliosEntity.Rfc = SerieActiva.Rfc
                    FoliosEntity.SerialKey = SerieActiva.SerialKey
                    FoliosEntity.Serie = SerieActiva.Serie
                    ' When the trimmed license serial equals either listed value, the folio comes
                    ' from the operation's order number instead of the series. A non-numeric
                    ' NumeroOrden makes CLng throw.
                    If CONFIG.LicenseSerial.Trim = "XXXX-XXXX-XXXX-0001" Or CONFIG.LicenseSerial.Trim = "XXXX-XXXX-XXXX-0002" Then
                        FoliosEntity.NextFolio = CLng(OperacionInfo.NumeroOrden)
                    End If

                    ' The calendar date comes from the invoice date and the time of day from the
                    ' current clock, so two documents for the same invoice date differ by
                    ' generation time.
                    comprobante.Fecha = New DateTime(OperacionInfo.InvoiceDate.Year, OperacionInfo.InvoiceDate.Month, OperacionInfo.InvoiceDate.Day, Now.Hour, Now.Minute, Now.Second)
                    comprobante.CondicionesDePago = OperacionInfo.CondicionesPago

                    ' Amounts are held as decimal-typed values on the operation and converted to
                    ' Double because the CFDLib entities use Double. They are converted back with
                    ' CDec when the result is stored.
                    comprobante.Descuento = CDbl(OperacionInfo.DescuentoImporte)
                    comprobante.FormaDePago = OperacionInfo.FormaPago
                    comprobante.MetodoDePago = OperacionInfo.MetodoPago
                    comprobante.MotivoDescuento = OperacionInfo.MotivoDescuento
                    comprobante.SubTotal = CDbl(OperacionInfo.Subtotal)
                    comprobante.Total = CDbl(OperacionInfo.TotalImporte)

                    ' Only Ingreso, Egreso and Traslado are mapped. Any other TipoCfd leaves
                    ' TipoDeComprobante at the entity's default value.
                    Select Case OperacionInfo.TipoComprobante.TipoCfd
                        Case TypeCFD.Ingreso
                            comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.ingreso
                        Case TypeCFD.Egreso
                            comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.egreso
                        Case TypeCFD.Traslado
                            comprobante.TipoDeComprobante = CFDLib.Enumerations.enumTipoDeComprobante.traslado
                    End Select

                    ' At least one detail line is required. Each line becomes one concept, copied
                    ' field by field in the list's order.
                    If OperacionInfo.Detalle.Count > 0 Then
                        For Each operacionDetalleInfo As CLS_OperacionDetalleInfo In OperacionInfo.Detalle
                            Dim concepto = New CFDLib.Entities.ConceptoEntity
                            concepto.Cantidad = CDbl(operacionDetalleInfo.Cantidad)
                            concepto.Descripcion = operacionDetalleInfo.Descripcion
                            concepto.ValorUnitario = CDbl(operacionDetalleInfo.ValorUnitario)
                            concepto.Importe = CDbl(operacionDetalleInfo.Importe)
                            concepto.NoIdentificacion = operacionDetalleInfo.Identificacion
                            concepto.Unidad = operacionDetalleInfo.Unidades
                            comprobante.Conceptos.Add(concepto)
                        Next
                    Else
                        Throw New Exception("No se han indicado conceptos [DETALLE] para la factura.")
                    End If

                    ' The company record supplies the issuer's RFC, name and fiscal address, while
                    ' the issued-at address comes from the operation itself.
                    Dim dbCompania = New CLS_CompaniaBAL().GetCompaniaInfo
                    If dbCompania Is Nothing Then
                        Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
                    End If

                    comprobante.Emisor.RFC = dbCompania.Rfc
                    comprobante.Emisor.Nombre = dbCompania.RazonSocial
                    comprobante.Emisor.DomicilioFiscal.Calle = dbCompania.DomicilioFical.Calle
                    comprobante.Emisor.DomicilioFiscal.NoExterior = dbCompania.DomicilioFical.noExterior
                    comprobante.Emisor.DomicilioFiscal.NoInterior = dbCompania.DomicilioFical.noInterior
                    comprobante.Emisor.DomicilioFiscal.Colonia = dbCompania.DomicilioFical.Colonia
                    comprobante.Emisor.DomicilioFiscal.Localidad = dbCompania.DomicilioFical.Localidad
                    comprobante.Emisor.DomicilioFiscal.Referencia = dbCompania.DomicilioFical.Referencia
                    comprobante.Emisor.DomicilioFiscal.Municipio = dbCompania.DomicilioFical.Municipio
                    comprobante.Emisor.DomicilioFiscal.Estado = dbCompania.DomicilioFical.Estado
                    comprobante.Emisor.DomicilioFiscal.Pais = dbCompania.DomicilioFical.Pais
                    comprobante.Emisor.DomicilioFiscal.CodigoPostal = dbCompania.DomicilioFical.CodigoPostal

                    comprobante.Emisor.ExpedidoEn.Calle = OperacionInfo.ExpedidoEn.Calle
                    comprobante.Emisor.ExpedidoEn.NoExterior = OperacionInfo.ExpedidoEn.NoExterior
                    comprobante.Emisor.ExpedidoEn.NoInterior = OperacionInfo.ExpedidoEn.NoInterior
                    comprobante.Emisor.ExpedidoEn.Colonia = OperacionInfo.ExpedidoEn.Colonia
                    comprobante.Emisor.ExpedidoEn.Localidad = OperacionInfo.ExpedidoEn.Localidad
                    comprobante.Emisor.ExpedidoEn.Referencia = OperacionInfo.ExpedidoEn.Referencia
                    comprobante.Emisor.ExpedidoEn.Municipio = OperacionInfo.ExpedidoEn.Municipio
                    comprobante.Emisor.ExpedidoEn.Estado = OperacionInfo.ExpedidoEn.Estado
                    comprobante.Emisor.ExpedidoEn.Pais = OperacionInfo.ExpedidoEn.Pais
                    comprobante.Emisor.ExpedidoEn.CodigoPostal = OperacionInfo.ExpedidoEn.CodigoPostal

                    comprobante.Receptor.RFC = OperacionInfo.Receptor.Rfc
                    comprobante.Receptor.Nombre = OperacionInfo.Receptor.RazonSocial
                    comprobante.Receptor.Domicilio.Calle = OperacionInfo.Receptor.DomicilioFical.Calle
                    comprobante.Receptor.Domicilio.NoExterior = OperacionInfo.Receptor.DomicilioFical.noExterior
                    comprobante.Receptor.Domicilio.NoInterior = OperacionInfo.Receptor.DomicilioFical.noInterior
                    comprobante.Receptor.Domicilio.Colonia = OperacionInfo.Receptor.DomicilioFical.Colonia
                    comprobante.Receptor.Domicilio.Localidad = OperacionInfo.Receptor.DomicilioFical.Localidad
                    comprobante.Receptor.Domicilio.Referencia = OperacionInfo.Receptor.DomicilioFical.Referencia
                    comprobante.Receptor.Domicilio.Municipio = OperacionInfo.Receptor.DomicilioFical.Municipio
                    comprobante.Receptor.Domicilio.Estado = OperacionInfo.Receptor.DomicilioFical.Estado
                    comprobante.Receptor.Domicilio.Pais = OperacionInfo.Receptor.DomicilioFical.Pais
                    comprobante.Receptor.Domicilio.CodigoPostal = OperacionInfo.Receptor.DomicilioFical.CodigoPostal

                    ' The document carries exactly one transfer tax, built from the operation's
                    ' IVA rate and IVA total.
                    traslado.Tasa = CDbl(OperacionInfo.TasaIva)
                    traslado.Importe = CDbl(OperacionInfo.TotalIva)
                    comprobante.Impuestos.Traslados.Add(traslado)

                    Try
                        Dim keyFile = CertificadoActivoInfo.ResultKeyFile
                        ' Every call writes to the same file name under TempPath.
                        Dim xmlPath = String.Format("{0}\factura.xml", TempPath)
                        ' CFDLib signs the document with the restored key and returns the
                        ' generated entity. A Nothing result is treated as a generation failure
                        ' below.
                        cfdxml = cfd.GeneraFacturaEx(CertificadoEntity, FoliosEntity, comprobante, keyFile, xmlPath)
                        If cfdxml IsNot Nothing Then
                            ' The result's date is overwritten with the date built above, so the
                            ' returned entity and the stored InvoiceDate match.
                            cfdxml.Fecha = comprobante.Fecha
                            Dim ComprobanteInfo = New CLS_ComprobanteInfo()
                            ComprobanteInfo.CertificateSerialNumber = cfdxml.NoCertificado
                            ComprobanteInfo.CFDXML = cfdxml.CFDXML.Trim
                            ComprobanteInfo.DigitalSeal = cfdxml.Sello
                            ComprobanteInfo.FolioApprovalNumber = cfdxml.ApprovalNumber
                            ComprobanteInfo.FolioApprovalYear = cfdxml.ApprovalYear
                            ComprobanteInfo.FolioSeries = cfdxml.Serie
                            ComprobanteInfo.FolioNumber = CStr(cfdxml.Folio)
                            ComprobanteInfo.OriginalString = cfdxml.CadenaOriginal
                            ComprobanteInfo.Version = cfdxml.Version
                            ComprobanteInfo.InvoiceDate = comprobante.Fecha
                            ComprobanteInfo.ReceptorRfc = comprobante.Receptor.RFC
                            ComprobanteInfo.ReceptorName = comprobante.Receptor.Nombre
                            ComprobanteInfo.Email = OperacionInfo.Receptor.Email
                            ComprobanteInfo.SubTotal = CDec(comprobante.SubTotal)
                            ' IVA is taken from the operation rather than from the generated
                            ' entity, while SubTotal and Total round-trip through the Double
                            ' values placed on the document.
                            ComprobanteInfo.Iva = CDec(OperacionInfo.TotalIva)
                            ComprobanteInfo.Total = CDec(comprobante.Total)
                            ComprobanteInfo.IsCancelled = False
                            ComprobanteInfo.IsSent = False
                            ComprobanteInfo.OperationType = OperacionInfo.TipoComprobante.Id
                            ComprobanteInfo.OperationId = OperacionInfo.Id
                            Dim BAL_Comprobante = New CLS_ComprobanteBAL
                            ' A positive result from Save counts as success. Only then is the
                            ' series folio advanced and the operation marked as generated, so a
                            ' failed save leaves the series' NextFolio unchanged.
                            If BAL_Comprobante.Save(ComprobanteInfo, DateTime.MinValue) > 0 Then
                                BAL_Serie.SetNextFolio(SerieActiva)
                                OperacionInfo.IsGenerated = True
                                OperacionInfo.BookId = SerieActiva.BookId
                                ' The status update goes through the base DAO, which leaves the
                                ' shared field holding it. Save and ExisteOperacionBySerieFolio
                                ' reassign the field before they use it again.
                                m_OperacionDAO = New CLS_OperacionDAO()
                                m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, "")

                            Else
                                Throw New Exception("Problema al guardar [CFD] en Base de Datos. Contacte a su administrador de sistemas.")
                            End If
                            ' The saved comprobante is returned to the caller only after the
                            ' status update has completed.
                            Return ComprobanteInfo
                        Else
                            Throw New Exception("No se pudo generar [CFD] en este momento. Intente nuevamente.")
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Looks up an existing operation with the same series and folio. As a side effect it
        ''' copies the match's Id into OperacionInfo, or sets Id to 0 when there is no match, and
        ''' Save relies on this before inserting or updating.
        ''' </summary>
        Private Function ExisteOperacionBySerieFolio(SerieInfo As CLS_SerieInfo, OperacionInfo As CLS_OperacionInfo) As Boolean
            Try
                m_OperacionDAO = New CLS_SoldeniaOperacionDAO()
                ' The cast is needed for GetOperacionBySerieFolio and holds because the previous
                ' line assigns a CLS_SoldeniaOperacionDAO.
                Dim BOperacionInfo As CLS_OperacionInfo = DirectCast(m_OperacionDAO, CLS_SoldeniaOperacionDAO).GetOperacionBySerieFolio(SerieInfo, OperacionInfo)
                If BOperacionInfo IsNot Nothing Then
                    OperacionInfo.Id = BOperacionInfo.Id
                    Return True
                End If
                OperacionInfo.Id = 0
                Return False
            Catch ex As Exception
                Throw ex
            End Try
        End Function
#End Region


    End Class
End Namespace
