' Migrates the eBook-based invoicing setup to CFDI 4.0. It reshapes existing book templates,
' verifies the catalogue books, refills them from each catalogue's business layer, and adds menu
' and ribbon entries. MigrateToCFDI40 drives the sequence UpdateBookStructures,
' DownloadCatalogues, UpdateMenu, UpdateRibbon, while one DevExpress wait form held in
' _splashScreenManager reports progress through SetDescriptionMessageToSplash. Template edits
' share one pattern: build a CLS_Template_Fields probe with field name, section and template id,
' FindBy it, change the first match and Save. Catalogue loading truncates a book's header table,
' bulk-inserts rows and renumbers them, either inside the shared SqlHelper.CHKConnections eBook
' transaction or in one that SaveCatalogo opens itself. Most methods wrap failures in a new
' Exception whose message is their own name plus the inner message, so errors surface as a chain
' of method names.
Imports System.Data.SqlClient
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Business
    Public Class CLS_CFDIMaster40

        ''' <summary>
        ''' Set to SplashScreenManager.Default on the first ShowSplashScreen and never cleared, so
        ''' later shows reuse it; while it is Nothing, description and close calls do nothing.
        ''' </summary>
        Private _splashScreenManager As SplashScreenManager
        ''' <summary>
        ''' Assembly name handed to every catalogue GetBookStructure call; the menu and ribbon code
        ''' uses My.Resources.AssemblyName instead.
        ''' </summary>
        Private Const _assemblyName As String = "Facturak"

#Region "Update Structure and Configuration"

        ''' <summary>
        ''' Full migration entry point, and the order matters: UpdateBookStructures verifies the
        ''' catalogue books that DownloadCatalogues then fills by book name, and UpdateMenu creates
        ''' the "Pagos Emitidos" menu option that UpdateRibbon looks up by its text.
        ''' UpdateBookStructures closes its own wait form, so the following ShowSplashScreen reopens
        ''' it through the stored manager. Any failure closes a visible splash and rethrows with a
        ''' "MigrateToCFDI40:" prefix; only the message text travels, not the original exception
        ''' object or its stack trace.
        ''' </summary>
        Public Sub MigrateToCFDI40(currentForm As Form)
            Try
                UpdateBookStructures(currentForm)
                ' Reopens the wait form that UpdateBookStructures closed on success.
                ShowSplashScreen(currentForm)
                DownloadCatalogues()
                UpdateMenu()
                UpdateRibbon()
                CloseSplash()
            Catch ex As Exception
                CloseSplash()
                Throw New Exception(String.Format("MigrateToCFDI40: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Edits existing templates first (clients, products, prefactura and nota de crédito
        ''' fields, tax binding, operation types, retenciones) and only then verifies the catalogue
        ''' books and wires their help lookups. On failure it rethrows without closing the wait
        ''' form; when it runs from MigrateToCFDI40, the outer catch closes it.
        ''' </summary>
        Public Sub UpdateBookStructures(currentForm As Form)
            Try
                ShowSplashScreen(currentForm)

                UpdateClientsBookCFDI40()
                UpdateProductsBookCFDI40()
                UpdatePreFacturaBookFields()
                UpdateNotaCreditoBookFields()

                ' Runs after UpdatePreFacturaBookFields has given IvaPorcientoDET the default "0",
                ' and then binds that same detail field to the product "Impuesto" column.
                UpdateSeriesBooksBindTaxes()
                UpdateBooksOperationType()

                UpdateRetencionesBookCFDI40()
                CreateOrUpdateBookStructures()

                CloseSplash()
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateBookStructures: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Builds one CLS_BookStructure per catalogue, each under _assemblyName, and lets
        ''' CLS_eFacturacion.VerifyStruct check them against the database, using the DevExpress
        ''' default splash for its progress. Help lookups are attached only afterwards, so each
        ''' catalogue book has gone through VerifyStruct before a field in the Productos,
        ''' Prefactura, Clientes or Comercio Exterior templates is pointed at it. Each local BAL
        ''' instance serves both its structure and its help call.
        ''' </summary>
        Private Sub CreateOrUpdateBookStructures()
            Try
                SetDescriptionMessageToSplash("Creando Books CFDI Versión 4.0")
                Dim pay As New BusinessLayer.CLS_CFDIFormaPagoBAL
                Dim mon As New BusinessLayer.CLS_CFDIMonedaBAL
                Dim tip As New BusinessLayer.CLS_CFDITipoComprobanteBAL
                Dim exp As New BusinessLayer.CLS_CFDIExportacionBAL
                Dim met As New BusinessLayer.CLS_CFDIMetodoPagoBAL
                Dim cop As New BusinessLayer.CLS_CFDICodigoPostalBAL
                Dim copl As New BusinessLayer.CLS_CFDICodigoPostal2BAL
                Dim per As New BusinessLayer.CLS_CFDIPeriodicidadBAL
                Dim perRe As New BusinessLayer.CLS_CFDIPeriodicidadRetencionBAL
                Dim mes As New BusinessLayer.CLS_CDFIMesesBAL
                Dim tipR As New BusinessLayer.CLS_CFDITipoRelacionBAL
                Dim reg As New BusinessLayer.CLS_CFDIRegimenFiscalBAL
                Dim cpa As New BusinessLayer.CLS_CFDIPaisBAL
                Dim usc As New BusinessLayer.CLS_CFDIUsoCfdiBAL
                Dim pro As New BusinessLayer.CLS_CFDIClaveProdServBAL
                Dim uni As New BusinessLayer.CLS_CFDIClaveUnidadBAL
                Dim objIm As New BusinessLayer.CLS_CFDIObjetoImpuestoBAL
                Dim imp As New BusinessLayer.CLS_CFDIImpuestoBAL
                Dim fac As New BusinessLayer.CLS_CFDITipoFactorBAL
                Dim ete As New BusinessLayer.CLS_CCEEstadoBAL
                Dim col As New BusinessLayer.CLS_CCEColoniaBAL
                Dim loc As New BusinessLayer.CLS_CCELocalidadBAL
                Dim Muni As New BusinessLayer.CLS_CCEMunicipioBAL
                Dim pRet As New BusinessLayer.CLS_CFDITipoPagoRetenidoBAL
                Dim totPago As New BusinessLayer.CLS_TotalesPagoBAL
                Dim adu As New BusinessLayer.CLS_CFDIAduanaBAL
                Dim pat As New BusinessLayer.CLS_CFDIPatenteAduanalBAL
                Dim numPed As New BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
                Dim unidadAduana As New BusinessLayer.CLS_CCEUnidadAduanaBAL
                Dim incoterm As New BusinessLayer.CLS_CCEIncotermBAL
                Dim motivo As New BusinessLayer.CLS_CCEMotivoTrasladoBAL
                Dim fraccion As New BusinessLayer.CLS_CCEFraccionArancelariaBAL

                ' The list order is the order handed to VerifyStruct; it includes TotalesPago,
                ' whose book DownloadCatalogues does not fill.
                Dim bookList As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure) From {pay.GetBookStructure(_assemblyName), mon.GetBookStructure(_assemblyName), tip.GetBookStructure(_assemblyName), exp.GetBookStructure(_assemblyName), met.GetBookStructure(_assemblyName), cop.GetBookStructure(_assemblyName), copl.GetBookStructure(_assemblyName), per.GetBookStructure(_assemblyName), perRe.GetBookStructure(_assemblyName), mes.GetBookStructure(_assemblyName), tipR.GetBookStructure(_assemblyName), reg.GetBookStructure(_assemblyName), cpa.GetBookStructure(_assemblyName), usc.GetBookStructure(_assemblyName), pro.GetBookStructure(_assemblyName), uni.GetBookStructure(_assemblyName), objIm.GetBookStructure(_assemblyName), imp.GetBookStructure(_assemblyName), fac.GetBookStructure(_assemblyName), ete.GetBookStructure(_assemblyName), col.GetBookStructure(_assemblyName), loc.GetBookStructure(_assemblyName), Muni.GetBookStructure(_assemblyName), pRet.GetBookStructure(_assemblyName), adu.GetBookStructure(_assemblyName), numPed.GetBookStructure(_assemblyName), pat.GetBookStructure(_assemblyName), incoterm.GetBookStructure(_assemblyName), motivo.GetBookStructure(_assemblyName), unidadAduana.GetBookStructure(_assemblyName), fraccion.GetBookStructure(_assemblyName), totPago.GetBookStructure(_assemblyName)}
                ' The With block creates a CLS_eFacturacion only for this single VerifyStruct
                ' call.
                With New BusinessLayer.AssemblyStructures.CLS_eFacturacion
                    .VerifyStruct(bookList, SplashScreenManager.Default)
                End With

                'Ayudas Siempre se actualizan
                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Productos")
                pro.GetOrCreateClaveProdServAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Productos")
                pro.GetOrCreateClaveProdServAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo ObjetoImp en plantilla de Productos")
                ' ObjetoImp help for the Productos template; the Prefactura detail gets its own
                ' ObjetoImp help at the end of this method.
                objIm.GetOrCreateObjetoImpHelp()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Prefactura")
                ' The DET variants target the Prefactura detail template rather than the product
                ' template.
                pro.GetOrCreateClaveProdServAyudaDET()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Productos")
                uni.GetOrCreateClaveUnidadAyuda()
                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Prefactura")
                uni.GetOrCreateClaveUnidadAyudaDET()
                SetDescriptionMessageToSplash("Cargando ayuda de CFDIFormaPago en plantilla de Prefactura")
                pay.GetOrCreateFormaPagoAyuda()
                SetDescriptionMessageToSplash("Cargando ayuda de CFDIMetodoPago en plantilla de Prefactura")
                met.GetOrCreateMetodoPagoAyuda()
                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIMoneda en plantilla de Prefactura")
                mon.GetOrCreateMonedaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIPais en plantilla de Clientes")
                ' Pais gets two helps, one for Clientes and one for Prefactura, as UsoCfdi does
                ' below.
                cpa.GetOrCreatePaisAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIPais en plantilla de Prefactura")
                cpa.GetOrCreatePaisPefacturaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Clientes")
                usc.GetOrCreateUsoCFDIAyuda()
                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Prefactura")
                usc.GetOrCreateUsoCFDIPefacturaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDITipoFactor en plantilla de Prefactura")
                fac.GetOrCreateTipoFactorPefacturaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEColonia en plantilla de Comercio Exterior")
                col.GetOrCreateCCEColoniaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEEstado en plantilla de Comercio Exterior")
                ete.GetOrCreateCCEEstadoAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCELocalidad en plantilla de Comercio Exterior")
                loc.GetOrCreateCCELocalidadAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEMotivoTraslado en plantilla de Comercio Exterior")
                motivo.GetOrCreateCCEMotivoTrasladoAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEMunicipio en plantilla de Comercio Exterior")
                Muni.GetOrCreateCCEMunicipioAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEUnidadAduana en plantilla de Comercio Exterior")
                unidadAduana.GetOrCreateCCEUnidadAduanaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEIncoterm en plantilla de Comercio Exterior")
                incoterm.GetOrCreateCCEIncotermAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEFraccionArancelaria en plantilla de Comercio Exterior")
                fraccion.GetOrCreateCCEFraccionArancelariaAyuda()

                SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIObjetoImp en plantilla de Prefactura")
                objIm.GetOrCreateObjetoImpAyudaDET()

            Catch ex As Exception
                Throw New Exception(String.Format("CreateOrUpdateBookStructures: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Tags receipt-type records, found by their exact uppercase description, with a
        ''' TipoOperacion. Two pairs share a type: FACTURAS and FACTURAS RECIBIDAS both become
        ''' Factura, and PAGOS and PAGOS RECIBIDOS both become Pago. A description with no matching
        ''' record is skipped without error by BookSetOperationTypeByDescription.
        ''' </summary>
        Private Sub UpdateBooksOperationType()
            Try
                SetDescriptionMessageToSplash("Actualizando Book eFact_OperType")
                BookSetOperationTypeByDescription("FACTURAS", TipoOperacion.Factura)
                BookSetOperationTypeByDescription("NOTAS DE CRÉDITO", TipoOperacion.NotaCredito)
                BookSetOperationTypeByDescription("FACTURAS RECIBIDAS", TipoOperacion.Factura)
                BookSetOperationTypeByDescription("RETENCIONES", TipoOperacion.Retencion)
                BookSetOperationTypeByDescription("TRASLADOS", TipoOperacion.Traslado)
                BookSetOperationTypeByDescription("PAGOS", TipoOperacion.Pago)
                BookSetOperationTypeByDescription("PAGOS RECIBIDOS", TipoOperacion.Pago)
                BookSetOperationTypeByDescription("ANTICIPOS", TipoOperacion.Anticipos)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateBooksOperationType: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Applies CFDI 4.0 field settings to the book template of every series through
        ''' UpdateFieldToPrefacturaCFDI40. The positional arguments are section ("E" or "D"), field
        ''' name, hide, mandatory, default, description and formula, plus optional X and Y. An empty
        ''' string or zero leaves that attribute as stored, while hide and mandatory are always
        ''' written.
        ''' </summary>
        Private Sub UpdatePreFacturaBookFields()
            Try
                SetDescriptionMessageToSplash("Actualizando Campo CondicionesDePago")
                UpdateFieldToPrefacturaCFDI40("E", "CondicionesPago", False, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo IvaTraslado")
                UpdateFieldToPrefacturaCFDI40("E", "numIVA", True, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo MotivoDescuento")
                UpdateFieldToPrefacturaCFDI40("E", "MotivoDescuento", True, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo deDescuento")
                UpdateFieldToPrefacturaCFDI40("E", "deDescuento", True, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo TOT_Importe")
                ' Only the label changes here: TOT_Importe gets the description "SubTotal", with
                ' hide and mandatory both False.
                UpdateFieldToPrefacturaCFDI40("E", "TOT_Importe", False, False, "", "SubTotal", "")

                SetDescriptionMessageToSplash("Actualizando Campo IvaCalculado")
                ' Formula strings are stored verbatim on the field; nothing here parses or checks
                ' them.
                UpdateFieldToPrefacturaCFDI40("E", "IvaCalculado", False, False, "", "", "AN*1")

                SetDescriptionMessageToSplash("Actualizando Campo Descuento")
                UpdateFieldToPrefacturaCFDI40("E", "Descuento", False, False, "", "", "AM*1")

                SetDescriptionMessageToSplash("Actualizando Campo Descuento Detalle")
                ' Detail numeric fields get the default "0"; passing "" elsewhere keeps whatever
                ' default the field already had.
                UpdateFieldToPrefacturaCFDI40("D", "DescuentoDET", False, False, "0", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo IvaPorciento Detalle")
                UpdateFieldToPrefacturaCFDI40("D", "IvaPorcientoDET", False, False, "0", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo IvaImporte Detalle")
                UpdateFieldToPrefacturaCFDI40("D", "IvaImporteDET", False, False, "0", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo ClaveProducto")
                ' ClaveProducto becomes mandatory in the "D" section;
                ' CLS_OperacionBAL.AlterFieldClaveProductoToPrefacturas runs after every field
                ' update in this method.
                UpdateFieldToPrefacturaCFDI40("D", "ClaveProducto", False, True, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo Moneda")
                ' The only call here with coordinates: Moneda is made mandatory and also moved to
                ' X 45, Y 185.
                UpdateFieldToPrefacturaCFDI40("E", "Moneda", False, True, "", "", "", 45, 185)

                SetDescriptionMessageToSplash("Actualizando Campo Periodicidad")
                UpdateFieldToPrefacturaCFDI40("E", "PeriodicidadSAT", False, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo Meses")
                UpdateFieldToPrefacturaCFDI40("E", "MesesSAT", False, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo Año")
                UpdateFieldToPrefacturaCFDI40("E", "Anio", False, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo Exportación")
                UpdateFieldToPrefacturaCFDI40("E", "ExportacionSAT", False, False, "", "", "")

                SetDescriptionMessageToSplash("Actualizando Campo Factura atributo adquiriente")
                UpdateFieldToPrefacturaCFDI40("E", "FacAtrAdquirente", False, False, "", "", "")

                ' Reached only if every field update above succeeded; any earlier failure jumps
                ' straight to the catch.
                Dim opBal As New CLS_OperacionBAL
                opBal.AlterFieldClaveProductoToPrefacturas()
            Catch ex As Exception
                Throw New Exception(String.Format("UpdatePreFacturaBookFields: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as the Prefactura update, but through
        ''' UpdateFieldToPrefacturaCFDI40NotaCredito, which touches only series whose OperationType
        ''' is TypeCFD.Egreso. TotalAPagar gets the formula "I-F+J" and is moved to X 633, Y 263,
        ''' and detail Importe gets "B*C".
        ''' </summary>
        Private Sub UpdateNotaCreditoBookFields()
            Try
                SetDescriptionMessageToSplash("Actualizando campo TotalAPagar")
                UpdateFieldToPrefacturaCFDI40NotaCredito("E", "TotalAPagar", False, False, "", "", "I-F+J", 633, 263)

                SetDescriptionMessageToSplash("Actualizando campo Importe")
                UpdateFieldToPrefacturaCFDI40NotaCredito("D", "Importe", False, False, "", "", "B*C")

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateNotaCreditoBookFields: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' For each series, finds IvaPorcientoDET in the "D" section of the series' book template
        ''' and binds it to the "Impuesto" field, with the binding table supplied by
        ''' CLS_ProductBAL.GetBindingTable. The field is also made editable and marked Definitive.
        ''' Series whose template lacks the field are skipped, and when several series share a book
        ''' the same field is saved once per series with identical values.
        ''' </summary>
        Private Sub UpdateSeriesBooksBindTaxes()
            Try
                Dim bookBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim serieBal As New BusinessLayer.CLS_SerieBAL
                Dim series As List(Of CLS_SerieInfo) = serieBal.GetSeries()
                For Each serie As CLS_SerieInfo In series
                    Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(serie.BookId)
                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "IvaPorcientoDET", .SectionType = "D", .TemplateId = bookInfo.TemplateId}
                    Dim tempFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    Dim productBal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL

                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.BindingField = "Impuesto"
                        ' GetBindingTable is called after BindingField is set, so the table is
                        ' resolved for "Impuesto".
                        tempField.BindingTable = productBal.GetBindingTable(tempField.BindingField)
                        tempField.Read_Only = False
                        tempField.Definitive = True
                        tempField.Save()
                    End If
                Next

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateSeriesBooksBindTaxes: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Works on the "eClient" book only when GetHeaderTableName gives a non-empty name; VB
        ''' string comparison treats Nothing as "", so a Nothing result also skips the whole body.
        ''' RegimenFiscalReceptor becomes visible and mandatory with the RegimenFiscal help.
        ''' CveCtaContable becomes visible and optional, placed at X 600, Y 271 with tab index 120.
        ''' Each field changes only if FindBy returns at least one match, and only the first match
        ''' is saved.
        ''' </summary>
        Private Sub UpdateClientsBookCFDI40()
            Dim BookName As String = ""
            Dim tableName As String = ""
            Try
                BookName = "eClient"
                tableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                If (tableName <> String.Empty) And (tableName <> "") Then
                    Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim x As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(BookName)
                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "RegimenFiscalReceptor", .SectionType = "E", .TemplateId = x.TemplateId}
                    Dim tempFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = True
                        ' The HelpId comes from a shared member of CLS_CFDIRegimenFiscalBAL;
                        ' within UpdateBookStructures this runs before
                        ' CreateOrUpdateBookStructures verifies the catalogue books.
                        tempField.HelpId = CLS_CFDIRegimenFiscalBAL.GetOrCreateHelpRegimenFiscal
                        tempField.Save()
                    End If

                    ' tempField holds the saved RegimenFiscalReceptor record at this point, so a
                    ' new instance is built as the probe for the next lookup.
                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField.FieldName = "CveCtaContable"
                    tempField.SectionType = "E"
                    tempField.TemplateId = x.TemplateId
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Coord_X = 600
                        tempField.Coord_Y = 271
                        tempField.TabIndex = 120
                        tempField.Save()
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateClientsBookCFDI40: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same guard on the "eProduct" book. CveCtaContable gets the same visible, optional
        ''' placement as in the client book (X 600, Y 271, tab 120). CveDeptoContable, ClaveProdServ
        ''' and ClaveUnidad become mandatory, the last two with BaseField 0. ObjetoImp becomes
        ''' visible and mandatory with help from CLS_CFDIObjetoImpuestoBAL.GetOrCreateHelpClave.
        ''' Attributes not assigned here keep their stored values.
        ''' </summary>
        Private Sub UpdateProductsBookCFDI40()
            Dim BookName As String = ""
            Dim tableName As String = ""
            Try
                BookName = "eProduct"
                tableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                If (tableName <> String.Empty) And (tableName <> "") Then
                    Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim x As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(BookName)

                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField.FieldName = "CveCtaContable"
                    tempField.SectionType = "E"
                    tempField.TemplateId = x.TemplateId
                    Dim tempFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Coord_X = 600
                        tempField.Coord_Y = 271
                        tempField.TabIndex = 120
                        tempField.Save()
                    End If

                    ' Separate probe variables per field keep each lookup independent of the
                    ' record found in the previous block.
                    Dim tempField2 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField2.FieldName = "CveDeptoContable"
                    tempField2.SectionType = "E"
                    tempField2.TemplateId = x.TemplateId
                    Dim tempFields2 As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField2)
                    If tempFields2 IsNot Nothing AndAlso tempFields2.Count > 0 Then
                        tempField2 = tempFields2(0)
                        tempField2.isMandatory = True
                        tempField2.Save()
                    End If

                    Dim tempField1 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField1.FieldName = "ClaveProdServ"
                    tempField1.SectionType = "E"
                    tempField1.TemplateId = x.TemplateId
                    Dim tempFields1 As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField1)
                    If tempFields1 IsNot Nothing AndAlso tempFields1.Count > 0 Then
                        tempField1 = tempFields1(0)
                        tempField1.isMandatory = True
                        tempField1.BaseField = 0
                        tempField1.Save()
                    End If

                    Dim tempField6 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField6.FieldName = "ClaveUnidad"
                    tempField6.SectionType = "E"
                    tempField6.TemplateId = x.TemplateId
                    Dim tempFields6 As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField6)
                    If tempFields6 IsNot Nothing AndAlso tempFields6.Count > 0 Then
                        tempField6 = tempFields6(0)
                        tempField6.isMandatory = True
                        tempField6.BaseField = 0
                        tempField6.Save()
                    End If

                    Dim tempField7 As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField7.FieldName = "ObjetoImp"
                    tempField7.SectionType = "E"
                    tempField7.TemplateId = x.TemplateId
                    Dim tempFields7 As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField7)
                    If tempFields7 IsNot Nothing AndAlso tempFields7.Count > 0 Then
                        tempField7 = tempFields7(0)
                        tempField7.isMandatory = True
                        tempField7.Hide = False
                        ' HelpId comes from a shared member of CLS_CFDIObjetoImpuestoBAL, the same
                        ' way RegimenFiscal gets its help in the client book.
                        tempField7.HelpId = CLS_CFDIObjetoImpuestoBAL.GetOrCreateHelpClave
                        tempField7.Save()
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateProductsBookCFDI40: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Two books, each behind its own header-table check, so a missing Retencion_Captura does
        ''' not stop the Retencion_ImpRetenidos changes. In Retencion_Captura, CURPE,
        ''' DomicilioFiscalR, ISRCorrespondiente and UtilidadBimestral are shown as optional,
        ''' Mesinicial and MesFinal are hidden, and MesinicialSAT and MesFinalSAT are shown and
        ''' mandatory. In Retencion_ImpRetenidos, TipoPagoRet is hidden and TipoPagoRetSAT shown,
        ''' both optional.
        ''' </summary>
        Private Sub UpdateRetencionesBookCFDI40()
            Dim BookName As String = ""
            Dim tableName As String = ""
            Try
                BookName = "Retencion_Captura"
                tableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                If (tableName <> String.Empty) And (tableName <> "") Then
                    Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim x As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(BookName)
                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "CURPE", .SectionType = "E", .TemplateId = x.TemplateId}
                    Dim tempFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "DomicilioFiscalR", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "ISRCorrespondiente", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "UtilidadBimestral", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    ' The plain month fields are hidden and not required, so only the SAT-coded
                    ' pair below demands input.
                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "Mesinicial", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = True
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "MesFinal", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = True
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "MesinicialSAT", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = True
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "MesFinalSAT", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = True
                        tempField.Save()
                    End If
                End If

                ' BookName and tableName are reused from the first book, while bookBal, x and
                ' tempField below are new variables scoped to this If block.
                BookName = "Retencion_ImpRetenidos"
                tableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                If (tableName <> String.Empty) And (tableName <> "") Then
                    Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim x As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(BookName)
                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "TipoPagoRet", .SectionType = "E", .TemplateId = x.TemplateId}
                    Dim tempFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = True
                        tempField.isMandatory = False
                        tempField.Save()
                    End If

                    tempField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "TipoPagoRetSAT", .SectionType = "E", .TemplateId = x.TemplateId}
                    tempFields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = False
                        tempField.isMandatory = False
                        tempField.Save()
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateRetencionesBookCFDI40: {0}", ex.Message))
            End Try
        End Sub

#End Region

#Region "Update Menu and Ribbon"

        ''' <summary>
        ''' Adds two menu options under existing parents. "Control de Folios" launches eFacturas.exe
        ''' with the command "&amp;USR &amp;PASS AE3". "Pagos Emitidos" opens the subset returned by
        ''' CLS_RecepcionPagosBAL.GetOrCreateSubset. Parents are looked up but never created, so a
        ''' missing parent means no option.
        ''' </summary>
        Private Sub UpdateMenu()
            Try
                SetDescriptionMessageToSplash("Creando nuevas opciones de menú")
                AddItemToMenu("Configuracion Básica", "Control de Folios", "EXE", "&USR &PASS AE3")

                Dim subset = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetOrCreateSubset()
                ' If no subset comes back, the menu option is not added, and UpdateRibbon later
                ' finds no "Pagos Emitidos" option to link.
                If subset IsNot Nothing Then
                    ' subset.Id travels as text and is turned back into an Integer by the CInt in
                    ' AddItemToMenu.
                    AddItemToMenu("Diaria", "Pagos Emitidos", "SUBSET", subset.Id.ToString())
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateMenu: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Looks up the parent by OptionName and program code, takes the first match's Id, then
        ''' searches for a child with the same name under that parent. A new option is created only
        ''' when that second FindBy returns Nothing; a non-null result of any length leaves the menu
        ''' unchanged. ActionType "EXE" creates an executable entry and "SUBSET" a subset entry with
        ''' the stamp_up image as PNG bytes; any other value creates nothing. For SUBSET, Command
        ''' must parse as an Integer or CInt throws.
        ''' </summary>
        Private Sub AddItemToMenu(ParentName As String, OptionName As String, ActionType As String, Command As String)
            Try
                Dim men As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
                Dim menBal As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU

                Dim parentId As Integer
                Dim searchResult As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)

                men.OptionName = ParentName
                men.ProgramCode = My.Resources.AssemblyName
                searchResult = menBal.FindBy(men)

                If searchResult IsNot Nothing AndAlso searchResult.Count > 0 Then
                    parentId = searchResult(0).Id

                    ' A fresh probe replaces the parent search object, so the child search uses
                    ' ParentId, program code and name only.
                    men = New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
                    men.ParentId = parentId
                    men.ProgramCode = My.Resources.AssemblyName
                    men.OptionName = OptionName

                    searchResult = menBal.FindBy(men)

                    If searchResult Is Nothing Then
                        Select Case ActionType
                            Case "EXE"
                                ' The executable name is fixed, and Command is passed through
                                ' unchanged as its argument string.
                                menBal.CreateMenuOption(parentId, OptionName, "", "EXE", $"eFacturas.exe", Command, Nothing, "", My.Resources.AssemblyName, "")
                            Case "SUBSET"
                                menBal.CreateMenuOption(parentId, OptionName, "", "SUBSET", CInt(Command), PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", My.Resources.AssemblyName, "")
                        End Select
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("AddItemToMenu: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Adds one ribbon entry; this method has no Try, so a failure arrives carrying only the
        ''' prefix that AddItemToRibbon adds.
        ''' </summary>
        Private Sub UpdateRibbon()
            SetDescriptionMessageToSplash("Creando Accesos Rápidos")
            AddItemToRibbon("Operación Diaria", "Pagos Emitidos")
        End Sub

        ''' <summary>
        ''' Adds a ribbon child under the ribbon item whose Description equals Parent for this
        ''' program. It does nothing when the ribbon table is empty, the parent is missing, or a
        ''' child with Element's description already exists under it. The new child's MenuOptionId
        ''' and Descripcion come from the first GetOptionMenu row whose Opcion equals Element, so
        ''' the menu option must already exist, which UpdateMenu arranges for "Pagos Emitidos".
        ''' </summary>
        Private Sub AddItemToRibbon(Parent As String, Element As String)
            Try
                Dim ribBal = New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
                Dim ribConf = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo

                Dim parentId As Integer
                Dim ribTable = ribBal.GetSimpleTable()
                If ribTable IsNot Nothing AndAlso ribTable.Rows.Count > 0 Then
                    ' The filter uses DataTable.Select syntax with the values embedded between
                    ' single quotes; Select returns an empty array, not Nothing, when no row
                    ' matches.
                    Dim filterTableResult = ribTable.Select($"Description = '{Parent}' and ProgramCode = '{My.Resources.AssemblyName}'")
                    If filterTableResult IsNot Nothing AndAlso filterTableResult.Count > 0 Then
                        ' The parent Id comes from the "Id" column and is compared against
                        ' ParentId in the child filter below.
                        parentId = filterTableResult(0)("Id")
                        filterTableResult = ribTable.Select($"Description = '{Element}' and ProgramCode = '{My.Resources.AssemblyName}' and ParentId={parentId}")

                        If filterTableResult.Count <= 0 Then
                            Dim optionMenuTable = ribBal.GetOptionMenu()
                            ribConf = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                            filterTableResult = optionMenuTable.Select($"Opcion = '{Element}'")
                            If filterTableResult IsNot Nothing AndAlso filterTableResult.Count > 0 Then
                                ' GetValue(0) reads the first DataRow of the Select result array;
                                ' the id and description below are read by column position 0 and
                                ' 1, not by name.
                                Dim row As DataRow = filterTableResult.GetValue(0)
                                If row IsNot Nothing Then
                                    Dim id As Integer = row(0)
                                    Dim desc As String = row(1)

                                    With ribConf
                                        .Descripcion = desc
                                        ' ItemType 2 and Order 0 are fixed for every item this
                                        ' method adds.
                                        .ItemType = 2
                                        .MenuOptionId = id
                                        .Order = 0
                                        .ParentId = parentId
                                        .ProgramCode = My.Resources.AssemblyName
                                    End With
                                    ribBal.InsertChild(ribConf)
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("AddItemToRibbon: {0}", ex.Message))
            End Try
        End Sub

#End Region

#Region "Update Book Fields"

        ''' <summary>
        ''' Updates one field in the book template of every series. Hide and IsMandatory are always
        ''' written. DefaultValue, Description and Formula are written only when non-empty, and
        ''' Coord_X/Coord_Y only when above zero, so "" and 0 mean keep the stored value. A "NUMERO"
        ''' field with no Letter gets one from GetLetterForNumberField. Series whose template lacks
        ''' the field are skipped without error, and series sharing a book save the same field
        ''' repeatedly with the same result.
        ''' </summary>
        Private Sub UpdateFieldToPrefacturaCFDI40(SectionType As String, FieldName As String, Hide As Boolean, IsMandatory As Boolean, DefaultValue As String, Description As String, Formula As String, Optional Coord_X As Integer = 0, Optional Coord_Y As Integer = 0)
            Try
                Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim serieBal As New BusinessLayer.CLS_SerieBAL
                Dim series As List(Of CLS_SerieInfo) = serieBal.GetSeries()
                For Each serie As CLS_SerieInfo In series
                    Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(serie.BookId)
                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    tempField.FieldName = FieldName
                    tempField.SectionType = SectionType
                    tempField.TemplateId = bookInfo.TemplateId
                    Dim tempFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                    If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                        tempField = tempFields(0)
                        tempField.Hide = Hide
                        tempField.isMandatory = IsMandatory
                        If Not String.IsNullOrEmpty(DefaultValue) Then
                            tempField.DefaultValue = DefaultValue
                        End If

                        If Not String.IsNullOrEmpty(Description) Then
                            tempField.Description = Description
                        End If

                        If Not String.IsNullOrEmpty(Formula) Then
                            tempField.Formula = Formula
                        End If

                        ' A coordinate of zero cannot be written through this method, since zero
                        ' is the signal for keep.
                        If Coord_X > 0 Then tempField.Coord_X = Coord_X
                        If Coord_Y > 0 Then tempField.Coord_Y = Coord_Y

                        ' Example: a NUMERO field with an empty Letter, in a section whose other
                        ' number fields use A, B and C, gets D. The letter is set before Save, so
                        ' the saved record already carries it.
                        If tempField.FieldType = "NUMERO" AndAlso String.IsNullOrEmpty(tempField.Letter) Then
                            tempField.Letter = GetLetterForNumberField(tempField.FieldName, tempField.TemplateId, tempField.SectionType)
                        End If

                        tempField.Save()
                    End If
                Next
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateFieldToPrefacturaCFDI40: {0}", ex.Message))
            End Try
        End Sub

        Private Sub UpdateFieldClaveProductToPrefacturaCFDI33(FieldName As String)
            Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim serieBal As New BusinessLayer.CLS_SerieBAL
            For Each serie As CLS_SerieInfo In serieBal.GetSeries()
                Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(serie.BookId)
                Dim val As String = ""
            Next
        End Sub

        ''' <summary>
        ''' Same keep-on-empty and keep-on-zero rules as UpdateFieldToPrefacturaCFDI40, but only for
        ''' series whose OperationType equals TypeCFD.Egreso, and without assigning letters to
        ''' number fields. GetBook still runs for every series, before the Egreso test.
        ''' </summary>
        Private Sub UpdateFieldToPrefacturaCFDI40NotaCredito(SectionType As String, FieldName As String, Hide As Boolean, IsMandatory As Boolean, DefaultValue As String, Description As String, Formula As String, Optional Coord_X As Integer = 0, Optional Coord_Y As Integer = 0)
            Try
                Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim serieBal As New BusinessLayer.CLS_SerieBAL
                Dim series As List(Of CLS_SerieInfo) = serieBal.GetSeries()
                For Each serie As CLS_SerieInfo In series
                    Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBal.GetBook(serie.BookId)
                    Dim tempField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                    If serie.OperationType = TypeCFD.Egreso Then
                        tempField.FieldName = FieldName
                        tempField.SectionType = SectionType
                        tempField.TemplateId = bookInfo.TemplateId
                        Dim tempFields As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(tempField)
                        If tempFields IsNot Nothing AndAlso tempFields.Count > 0 Then
                            tempField = tempFields(0)
                            tempField.Hide = Hide
                            tempField.isMandatory = IsMandatory
                            If Not String.IsNullOrEmpty(DefaultValue) Then tempField.DefaultValue = DefaultValue
                            If Not String.IsNullOrEmpty(Description) Then tempField.Description = Description
                            If Not String.IsNullOrEmpty(Formula) Then tempField.Formula = Formula
                            If Coord_X > 0 Then tempField.Coord_X = Coord_X
                            If Coord_Y > 0 Then tempField.Coord_Y = Coord_Y
                            tempField.Save()
                        End If
                    End If
                Next
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateFieldToPrefacturaCFDI40NotaCredito: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Finds the receipt-type record by description through CLS_TipoComprobanteBAL and saves it
        ''' with the given TipoOperacion. A description with no record changes nothing and raises
        ''' nothing. With no Try here, errors from the lookup or Save pass up without this method's
        ''' name.
        ''' </summary>
        Private Sub BookSetOperationTypeByDescription(Description As String, TypeId As TipoOperacion)
            Dim bookBal As New BusinessLayer.CLS_TipoComprobanteBAL
            Dim book = bookBal.GetTipoComprobanteByDescription(Description)
            If (book IsNot Nothing) Then
                book.TipoOperacion = TypeId
                bookBal.Save(book)
            End If
        End Sub

#End Region

#Region "Download Catalogues"

        ''' <summary>
        ''' Fills each catalogue book through SaveCatalogo, which replaces the book's rows, using
        ''' its business layer's GetData, or GetData40 for TipoRelacion, RegimenFiscal and UsoCfdi.
        ''' Calls run one at a time in the written order, and the first failure stops the rest.
        ''' Catalogues saved before it keep their new data whenever SaveCatalogo committed
        ''' connections it opened itself. Books are found by name, so they must already exist, which
        ''' UpdateBookStructures arranges within MigrateToCFDI40.
        ''' </summary>
        Private Sub DownloadCatalogues()
            Try
                Dim pay As New BusinessLayer.CLS_CFDIFormaPagoBAL
                Dim mon As New BusinessLayer.CLS_CFDIMonedaBAL
                Dim tip As New BusinessLayer.CLS_CFDITipoComprobanteBAL
                Dim exp As New BusinessLayer.CLS_CFDIExportacionBAL
                Dim met As New BusinessLayer.CLS_CFDIMetodoPagoBAL
                Dim cop As New BusinessLayer.CLS_CFDICodigoPostalBAL
                Dim copl As New BusinessLayer.CLS_CFDICodigoPostal2BAL
                Dim per As New BusinessLayer.CLS_CFDIPeriodicidadBAL
                Dim perRe As New BusinessLayer.CLS_CFDIPeriodicidadRetencionBAL
                Dim mes As New BusinessLayer.CLS_CDFIMesesBAL
                Dim tipR As New BusinessLayer.CLS_CFDITipoRelacionBAL
                Dim reg As New BusinessLayer.CLS_CFDIRegimenFiscalBAL
                Dim cpa As New BusinessLayer.CLS_CFDIPaisBAL
                Dim usc As New BusinessLayer.CLS_CFDIUsoCfdiBAL
                Dim pro As New BusinessLayer.CLS_CFDIClaveProdServBAL
                Dim uni As New BusinessLayer.CLS_CFDIClaveUnidadBAL
                Dim objIm As New BusinessLayer.CLS_CFDIObjetoImpuestoBAL
                Dim imp As New BusinessLayer.CLS_CFDIImpuestoBAL
                Dim fac As New BusinessLayer.CLS_CFDITipoFactorBAL
                Dim ete As New BusinessLayer.CLS_CCEEstadoBAL
                Dim col As New BusinessLayer.CLS_CCEColoniaBAL
                Dim loc As New BusinessLayer.CLS_CCELocalidadBAL
                Dim Muni As New BusinessLayer.CLS_CCEMunicipioBAL
                Dim pRet As New BusinessLayer.CLS_CFDITipoPagoRetenidoBAL
                Dim adu As New BusinessLayer.CLS_CFDIAduanaBAL
                Dim pat As New BusinessLayer.CLS_CFDIPatenteAduanalBAL
                Dim numPed As New BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
                Dim unidadAduana As New BusinessLayer.CLS_CCEUnidadAduanaBAL
                Dim incoterm As New BusinessLayer.CLS_CCEIncotermBAL
                Dim motivo As New BusinessLayer.CLS_CCEMotivoTrasladoBAL
                Dim fraccion As New BusinessLayer.CLS_CCEFraccionArancelariaBAL

                SetDescriptionMessageToSplash("Cargando información en Book CFDIFormaPago")
                SaveCatalogo("CFDIFormaPago", pay.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIMoneda")
                SaveCatalogo("CFDIMoneda", mon.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDITipoComprobante")
                SaveCatalogo("CFDITipoComprobante", tip.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIExportacion")
                SaveCatalogo("CFDIExportacion", exp.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIMetodoPago")
                SaveCatalogo("CFDIMetodoPago", met.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDICodigoPostal")
                SaveCatalogo("CFDICodigoPostal", cop.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDICodigoPostal2")
                SaveCatalogo("CFDICodigoPostal2", copl.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIPeriodicidad")
                SaveCatalogo("CFDIPeriodicidad", per.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIPeriodicidadRetencion")
                SaveCatalogo("CFDIPeriodicidadRetencion", perRe.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIMeses")
                SaveCatalogo("CFDIMeses", mes.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDITipoRelacion")
                SaveCatalogo("CFDITipoRelacion", tipR.GetData40)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIRegimenFiscal")
                SaveCatalogo("CFDIRegimenFiscal", reg.GetData40)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIPais")
                SaveCatalogo("CFDIPais", cpa.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIUsoCfdi")
                SaveCatalogo("CFDIUsoCfdi", usc.GetData40)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIClaveProdServ")
                SaveCatalogo("CFDIClaveProdServ", pro.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIClaveUnidad")
                SaveCatalogo("CFDIClaveUnidad", uni.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIObjetoImp")
                ' The ObjetoImp rows go to the book named "ObjetoImpuesto", although the progress
                ' text says CFDIObjetoImp.
                SaveCatalogo("ObjetoImpuesto", objIm.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIImpuesto")
                SaveCatalogo("CFDIImpuesto", imp.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDITipoFactor")
                SaveCatalogo("CFDITipoFactor", fac.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIAduana")
                SaveCatalogo("CFDIAduana", adu.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDIPatenteAduanal")
                SaveCatalogo("CFDIPatenteAduanal", pat.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CFDINumPedimentoAduana")
                SaveCatalogo("CFDINumPedimentoAduana", numPed.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEColonia")
                SaveCatalogo("CCEColonia", col.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEEstado")
                SaveCatalogo("CCEEstado", ete.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEIncoterm")
                SaveCatalogo("CCEIncoterm", incoterm.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCELocalidad")
                SaveCatalogo("CCELocalidad", loc.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEMotivoTraslado")
                SaveCatalogo("CCEMotivoTraslado", motivo.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEMunicipio")
                SaveCatalogo("CCEMunicipio", Muni.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEUnidadAduana")
                SaveCatalogo("CCEUnidadAduana", unidadAduana.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book CCEFraccionaArancelaria")
                SaveCatalogo("CCEFraccionArancelaria", fraccion.GetData)

                SetDescriptionMessageToSplash("Cargando información en Book Tipo Pago Retenido")
                SaveCatalogo("CFDITipoPagoRetenido", pRet.GetData)

            Catch ex As Exception
                Throw New Exception(String.Format("DownloadCatalogues: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Replaces the content of book BookName with the rows of tb. It ensures an eBook
        ''' connection, resolves the header table and book Id, truncates the table, and reads its
        ''' column layout through a select. Each tb row that passes HasEmptyClave is copied into a
        ''' new row stamped with CVE_BLOQ = book Id, NUM_DOC = 0, FHA_ALTA = today and a fixed
        ''' USUARIO. It then bulk-inserts and renumbers with UpdateBulk. Returns 1 on success; on
        ''' failure it rolls back connections it opened, writes the message to the console and
        ''' throws "Save &lt;book&gt;: &lt;message&gt;".
        ''' </summary>
        Public Function SaveCatalogo(BookName As String, tb As DataTable) As Integer
            ' Without a caller's shared eBook connection, the save opens its own, so a failure
            ' after the truncate rolls it back and the book keeps its old rows.
            Dim ownConnections As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing
            Try
                If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                    ' The new connections are stored in SqlHelper.CHKConnections, so the later
                    ' checks here and in TruncateBookTable, InsertBulk and UpdateBulk find them
                    ' and use their transaction.
                    ownConnections = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
                    ownConnections.StartConnectionsAndTransactions()
                    SqlHelper.CHKConnections = ownConnections
                End If
                Dim db As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                db.ConnectionString = CONFIG.SystemConnectionString
                Dim tableName = db.GetHeaderTableName(BookName)

                ' Run after the truncate, this select normally returns no rows; it is used for the
                ' table's column layout, which dt below needs.
                Dim sSQL = $"select * from {tableName} where num_doc >= 0"

                Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim bookId = bookBal.GetBook(BookName).Id
                ' cveBloq is the book Id; UpdateBulk looks it up again for the dbCONF_BLOQ update.
                Dim cveBloq = bookId
                Dim FechaAlta = DateTime.Today

                ' The truncate runs before the fill, so dt starts without old rows and the table
                ' ends up holding only tb's data.
                TruncateBookTable(BookName)
                Dim da As SqlClient.SqlDataAdapter
                ' With a shared connection, the select is bound to that connection and its
                ' transaction, which SqlCommand requires while a local transaction is pending on
                ' the connection.
                If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                    da = New SqlClient.SqlDataAdapter(sSQL, CONFIG.SystemConnectionString)
                Else
                    Dim cmd = New SqlClient.SqlCommand(sSQL, SqlHelper.CHKConnections.ConnectionEbook, SqlHelper.CHKConnections.TransactionEbook)
                    da = New SqlClient.SqlDataAdapter(cmd)
                End If

                ' The builder derives its commands from the select's schema, with identifiers
                ' quoted in square brackets.
                Dim cb As New SqlClient.SqlCommandBuilder(da)
                cb.QuotePrefix = "["
                cb.QuoteSuffix = "]"
                da.InsertCommand = cb.GetInsertCommand(True).Clone
                da.DeleteCommand = cb.GetDeleteCommand(True).Clone
                da.UpdateCommand = cb.GetUpdateCommand(True).Clone

                Dim dt As New DataTable("Search")
                ' Fill gives dt the table's columns in table order, and InsertBulk relies on that
                ' order.
                da.Fill(dt)

                For Each row As DataRow In tb.Rows
                    If Not HasEmptyClave(row) Then
                        Dim r As DataRow
                        r = dt.NewRow
                        ' These bookkeeping columns are set first, so a tb column with the same
                        ' name overwrites them in the copy loop below.
                        r("CVE_BLOQ") = cveBloq
                        r("NUM_DOC") = 0
                        r("FHA_ALTA") = FechaAlta
                        r("USUARIO") = "LORVAVEX"

                        ' Every tb column must exist in dt under the same name; DataRow throws
                        ' ArgumentException for an unknown column, which surfaces as "Save <book>:
                        ' ...".
                        For Each col As DataColumn In row.Table.Columns
                            r(col.ColumnName) = row(col.ColumnName)
                        Next
                        dt.Rows.Add(r)
                    End If
                Next

                ' InsertBulk writes NUM_DOC = 0 on every row and UpdateBulk then sets the real
                ' numbers, so the two must run in this order.
                InsertBulk(BookName, dt)
                UpdateBulk(BookName)

                ' Commits only when this call opened the connections; a caller's shared
                ' transaction is left to that caller.
                If ownConnections IsNot Nothing Then ownConnections.CloseWithCommit()
                Return 1
            Catch ex As Exception
                If ownConnections IsNot Nothing Then ownConnections.CloseWithRollBack()
                Dim msg = String.Format("Save {0}: {1}", BookName, ex.Message)
                ' The message is written to the console and then rethrown as a new Exception that
                ' carries only the text.
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' True only when the row's table has a "Clave" column and the value is DBNull or an empty
        ''' string; tables without "Clave" never skip rows. Example: Clave DBNull or "" means the
        ''' row is skipped, and Clave "01" means it is copied.
        ''' </summary>
        Private Function HasEmptyClave(rw As DataRow) As Boolean
            If rw.Table.Columns.Contains("Clave") AndAlso (IsDBNull(rw("Clave")) OrElse String.IsNullOrEmpty(rw("Clave"))) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Empties the book's header table with TRUNCATE TABLE. Without a shared eBook connection
        ''' it uses a short-lived connection of its own and the truncate takes effect at once.
        ''' Otherwise it runs inside the shared transaction, where a later rollback restores the
        ''' rows.
        ''' </summary>
        Private Sub TruncateBookTable(BookName As String)
            Try
                Dim db As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                db.ConnectionString = CONFIG.SystemConnectionString
                Dim tableName = db.GetHeaderTableName(BookName)

                If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                    Using Conexion = New SqlConnection()
                        Conexion.ConnectionString = CONFIG.SystemConnectionString
                        Conexion.Open()

                        Dim TSQL = New SqlCommand("Truncate table " + tableName, Conexion)
                        TSQL.ExecuteNonQuery()
                    End Using
                Else
                    Dim Conexion = New SqlCommand("Truncate table " + tableName, SqlHelper.CHKConnections.ConnectionEbook, SqlHelper.CHKConnections.TransactionEbook)
                    Conexion.ExecuteNonQuery()
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("TruncateBookTable; {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' SqlBulkCopy without column mappings maps by ordinal, so data must list the destination
        ''' table's columns in the same order, which SaveCatalogo ensures by filling from "select
        ''' *". On the shared path the copy joins TransactionEbook; otherwise it opens its own
        ''' connection from the connection string.
        ''' </summary>
        Private Sub InsertBulk(BookName As String, data As DataTable)
            Try
                Dim db As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                db.ConnectionString = CONFIG.SystemConnectionString
                Dim tableName = db.GetHeaderTableName(BookName)

                If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                    Using bulkCopy As New SqlBulkCopy(CONFIG.SystemConnectionString)
                        bulkCopy.DestinationTableName = tableName
                        bulkCopy.WriteToServer(data)
                        bulkCopy.Close()
                    End Using
                Else
                    Using bulkCopy As New SqlBulkCopy(SqlHelper.CHKConnections.ConnectionEbook, SqlBulkCopyOptions.Default, SqlHelper.CHKConnections.TransactionEbook)
                        bulkCopy.DestinationTableName = tableName
                        bulkCopy.WriteToServer(data)
                        bulkCopy.Close()
                    End Using
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("InsertBulk: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Sends one batch of two statements. Every row's NUM_DOC is set to its CVE_ENC, then
        ''' FOL_ACT in dbCONF_BLOQ for this book (CVE_BLOQ = book Id) becomes the highest NUM_DOC
        ''' plus one. Example: rows with CVE_ENC 1 to 40 give NUM_DOC 1 to 40 and FOL_ACT 41. With
        ''' no rows, MAX returns NULL and FOL_ACT becomes NULL. It renumbers whatever the table
        ''' holds, so it belongs after InsertBulk.
        ''' </summary>
        Private Sub UpdateBulk(BookName As String)
            Try
                Dim db As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                db.ConnectionString = CONFIG.SystemConnectionString
                Dim tableName = db.GetHeaderTableName(BookName)
                Dim bl As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim cveBloq = bl.GetBook(BookName).Id

                ' The two statements are joined by a space and sent as a single command text.
                Dim sSQL As String = "UPDATE " + tableName + " SET NUM_DOC = CVE_ENC " +
                                  " UPDATE dbCONF_BLOQ " +
                                  "SET FOL_ACT = (select MAX(num_doc)+1 from " & tableName & ") " +
                                  "WHERE CVE_BLOQ = " & cveBloq

                ' Same connection choice as TruncateBookTable and InsertBulk, so all three steps
                ' of one save share a transaction or all run on their own connections.
                If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                    Using Conexion = New SqlConnection()
                        Conexion.ConnectionString = CONFIG.SystemConnectionString
                        Conexion.Open()

                        Dim TSQL = New SqlCommand(sSQL, Conexion)
                        TSQL.ExecuteNonQuery()
                    End Using
                Else
                    Dim Conexion = New SqlCommand(sSQL, SqlHelper.CHKConnections.ConnectionEbook, SqlHelper.CHKConnections.TransactionEbook)
                    Conexion.ExecuteNonQuery()
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateBulk: {0}", ex.Message))
            End Try
        End Sub

#End Region

#Region "Splash Related"

        ''' <summary>
        ''' The first call shows WaitForm1 over currentForm and stores SplashScreenManager.Default.
        ''' Later calls reuse that manager and call ShowWaitForm only when the form is not visible,
        ''' so two calls in a row leave one form showing.
        ''' </summary>
        Private Sub ShowSplashScreen(currentForm As Form)
            Dim typ As Type = GetType(CoreFoundation.WaitForm1)
            If _splashScreenManager Is Nothing Then
                SplashScreenManager.ShowForm(currentForm, typ, True, True, False)
                _splashScreenManager = SplashScreenManager.Default
            End If

            If _splashScreenManager IsNot Nothing Then
                If Not _splashScreenManager.IsSplashFormVisible Then
                    _splashScreenManager.ShowWaitForm()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Does nothing when the manager is unset or the wait form is closed; otherwise the text
        ''' replaces the current description.
        ''' </summary>
        Private Sub SetDescriptionMessageToSplash(description As String)
            If _splashScreenManager IsNot Nothing Then
                If _splashScreenManager.IsSplashFormVisible Then
                    _splashScreenManager.SetWaitFormDescription(description)
                End If
            End If
        End Sub

        ''' <summary>
        ''' A form that is already closed, or was never shown, is skipped, so both normal and error
        ''' paths can call this.
        ''' </summary>
        Private Sub CloseSplash()
            If _splashScreenManager IsNot Nothing Then
                If _splashScreenManager.IsSplashFormVisible Then
                    _splashScreenManager.CloseWaitForm()
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Returns the next column letter for a number field. It takes the other "NUMERO" fields of
        ''' the same template section, sorts them by Letter, and returns the letter after the
        ''' highest non-empty one. Examples: others use A, B, D, so the last is D and it returns
        ''' "E"; none has a letter, so "A"; the highest is Z, so "Z". The highest letter must be one
        ''' character after trimming, since Convert.ToChar throws on longer strings. A character
        ''' outside A to Z gives IndexOf -1, and letters(0) returns "A".
        ''' </summary>
        Private Function GetLetterForNumberField(fieldName As String, templateId As Integer, section As String) As String
            Try
                Dim cols As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection.getTemplateFields(templateId, section)
                ' The field being lettered is excluded by name, so its own empty Letter never
                ' counts.
                Dim listOfFields = From Field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In cols Where Field.FieldType = "NUMERO" And Field.FieldName <> fieldName
                Dim query = From Field In listOfFields

                If query IsNot Nothing AndAlso query.Count > 0 Then
                    ' OrderBy on the String key uses the default string comparer; empty letters
                    ' sort first and LastOrDefault skips them.
                    Dim orderedList = query.ToList().OrderBy(Of String)(Function(f) f.Letter).ToList()
                    Dim lastField = orderedList.LastOrDefault(Function(f) Not String.IsNullOrEmpty(f.Letter))
                    If lastField IsNot Nothing Then
                        Dim letters() As Char = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray()
                        Dim idx = Array.IndexOf(letters, Convert.ToChar(lastField.Letter.Trim().ToUpper()))
                        ' Index 25 is "Z", the end of the array, so the result stays "Z" instead
                        ' of running past it.
                        If (idx = 25) Then
                            Return "Z"
                        Else
                            Return letters(idx + 1)
                        End If
                    Else
                        Return "A"
                    End If
                Else
                    Return "A"
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetLetterForNumberField: {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
