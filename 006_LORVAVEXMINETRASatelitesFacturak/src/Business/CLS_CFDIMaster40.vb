' Moves the invoicing eBook configuration to CFDI 4.0. It adjusts template fields on the client,
' product, pre-invoice, credit-note and withholding books, creates catalogue book structures and
' reloads catalogue rows, then adds menu and ribbon entries. MigrateToCFDI40 drives the whole run,
' calling the public UpdateBookStructures and ComercioExterior as sub-steps. Each step wraps its
' errors in an Exception whose message is prefixed with its own name. Catalogue rows flow from
' each BAL's GetData into SaveCatalogo, which empties the target book table and refills it with
' SqlBulkCopy, inside the shared eBook transaction when one exists. A single DevExpress wait form,
' reached through SplashScreenManager.Default, is reused by every step to show the current task.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Namespace Business
''' <summary>
''' The only state kept between calls is the cached splash manager. Every BAL, book helper and
''' template-field object is created fresh inside the method that needs it, so the methods can be
''' called in any combination without shared setup, apart from the ordering rules noted on each
''' public method.
''' </summary>
Public Class CLS_CFDIMaster40

    ''' <summary>
    ''' This one assembly name is handed to every GetBookStructure call in this class, so all
    ''' structures built here, base and foreign-trade alike, are requested under the same name.
    ''' </summary>
    Const _assemblyName As String = "Facturak"

    ''' <summary>
    ''' Set by the first ShowSplashScreen call and reused by later ones to re-show the wait form if
    ''' it was hidden. The other splash helpers ignore this field and go through
    ''' SplashScreenManager.Default directly.
    ''' </summary>
    Dim _splashScreenManager As DevExpress.XtraSplashScreen.SplashScreenManager


    ''' <summary>
    ''' Full migration in a fixed order: field and structure changes, then base catalogue data, then
    ''' the optional foreign-trade step, then menu and ribbon. Any exception closes the wait form
    ''' and is rethrown with this method's prefix. Only the message text is carried forward, so
    ''' nested names show the path, e.g. a failed save of CFDIMoneda surfaces as "MigrateToCFDI40:
    ''' DownloadCatalogues: Save CFDIMoneda: ...".
    ''' </summary>
    Public Sub MigrateToCFDI40(currentForm As Form)
        Try
            ' UpdateBookStructures closes its own wait form before returning, which is why a wait
            ' form is shown again on the next line before the catalogue downloads start.
            UpdateBookStructures(currentForm)
            ShowSplashScreen(currentForm)
            ' Each SaveCatalogo call truncates its book before inserting, so rerunning the
            ' migration reloads the catalogues instead of adding duplicate rows.
            DownloadCatalogues()
            Dim bkAyuda = New eBook.BusinessLayer.DefaultBooks.BookDeAyudas.cceCodigosPostales
            ' The foreign-trade structures, rows and helps are processed only when the postal-code
            ' help book already reports itself created. Otherwise that whole step is skipped and
            ' the menu and ribbon updates still run.
            If bkAyuda.BookIsCreated Then
                'Comercio exterior
                ComercioExterior()
            End If
            ' Menu runs before ribbon on purpose: AddItemToRibbon looks up the "Pagos Emitidos"
            ' menu option by its text, and UpdateMenu is what creates that option.
            UpdateMenu()
            UpdateRibbon()
            CloseSplash()
        Catch ex As Exception
            ' The wait form is closed before rethrowing so a failure does not leave it covering
            ' the calling form. CloseSplash does nothing when no form is visible.
            CloseSplash()
            Throw New Exception(String.Format("MigrateToCFDI40: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the template-field changes to existing books first, then creates or verifies the
    ''' CFDI 4.0 catalogue structures and their helps. Each field edit looks its field up first and
    ''' skips it when the template has no such field, so on a template without a given field that
    ''' edit is a no-op. It is public and also runs on its own, opening and closing its own wait
    ''' form.
    ''' </summary>
    Public Sub UpdateBookStructures(currentForm As Form)
        Try
            ShowSplashScreen(currentForm)
            ' Showing on a new, never-displayed Form guarantees SplashScreenManager.Default exists
            ' before the description is set. The last False argument keeps ShowForm from throwing
            ' when a wait form is already open, which it usually is after ShowSplashScreen.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Form, GetType(WaitForm1), True, True, False)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Espere un momento Cargando Books")
            'Móduos dee Clientes y Catálogos
            UpdateClientsBookCFDI40()
            UpdateProductsBookCFDI40()
            'Módulos de Operación Diaria
            'Pre-facturas
            UpdatePreFacturaBookFields()
            ' Credit-note changes apply only to series whose operation type is Egreso; see
            ' UpdateFieldToPrefacturaCFDI40NotaCredito.
            UpdateNotaCreditoBookFields()
            ' On every series book, rebinds the detail tax-percentage field to the product
            ' Impuesto column.
            UpdateSeriesBooksBindTaxes()
            ' Stamps a TipoOperacion on voucher-type records found by their description.
            ' Descriptions with no matching record are skipped.
            UpdateBooksOperationType()


            ' Shows the SAT-coded month and payment-type fields on the withholding books and hides
            ' the older ones.
            UpdateRetencionesBookCFDI40()

            ' Catalogue structures, helps and the withholding payment-type rows are created last.
            ' The field edits above do not depend on them, but the helps attached here need the
            ' structures checked in the same call.
            CreateOrUpdateBookStructures()
            ' Closes the wait form only if Default exists and is visible. CloseSplash on the next
            ' line repeats the same test, so it does nothing when this block already closed the
            ' form.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
                End If
            End If
            CloseSplash()
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateBookStructures: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Builds the structure description of each base CFDI catalogue book and passes them in one
    ''' list to VerifyStruct. It then attaches lookup helps for those catalogues to the product,
    ''' client and pre-invoice templates, and loads the withholding payment-type rows. Any failure
    ''' stops the remaining steps and is rethrown with this method's name.
    ''' </summary>
    Private Sub CreateOrUpdateBookStructures()
        Try


            SetDescriptionMessageToSplash("Creando Books CFDI Versión 4.0")

            'Creando Tablas
            Dim fp As New CLS_CFDIFormaPagoBAL
            Dim mn As New CLS_CFDIMonedaBAL
            Dim tc As New CLS_CFDITipoComprobanteBAL
            Dim ex As New BusinessLayer.CLS_CFDIExportacionBAL
            Dim mp As New CLS_CFDIMetodoPagoBAL
            Dim cp As New CLS_CFDICodigoPostalBAL
            Dim cp2 As New CLS_CFDICodigoPostal2BAL
            Dim ccp As New CLS_CCECodigoPostalBAL
            Dim p As New BusinessLayer.CLS_CFDIPeriodicidadBAL
            Dim pr As New BusinessLayer.CLS_CFDIPeriodicidadRetencionBAL
            Dim m As New BusinessLayer.CLS_CDFIMesesBAL
            Dim tr As New CLS_CFDITipoRelacionBAL
            Dim rf As New CLS_CFDIRegimenFiscalBAL
            Dim pa As New CLS_CFDIPaisBAL
            Dim uc As New CLS_CFDIUsoCfdiBAL
            Dim cps As New CLS_CFDIClaveProdServBAL
            Dim cu As New CLS_CFDIClaveUnidadBAL
            Dim oi As New CLS_CFDIObjetoImpuestoBAL
            Dim im As New CLS_CFDIImpuestoBAL
            Dim tf As New CLS_CFDITipoFactorBAL

            Dim ccee As New CLS_CCEEstadoBAL
            Dim ccec As New CLS_CCEColoniaBAL
            Dim ccel As New CLS_CCELocalidadBAL
            Dim ccem As New CLS_CCEMunicipioBAL
            Dim tpret As New BusinessLayer.CLS_CFDITipoPagoRetenidoBAL
            Dim tot As New BusinessLayer.CLS_TotalesPagoBAL

            Dim cad As New CLS_CFDIAduanaBAL
            Dim cpa As New CLS_CFDIPatenteAduanalBAL
            Dim cpedaduana As New CLS_CFDINumPedimentoAduanaBAL
            Dim uad As New CLS_CCEUnidadAduanaBAL
            Dim incoterm As New CLS_CCEIncotermBAL
            Dim motivotrasaldo As New CLS_CCEMotivoTrasladoBAL
            Dim frac As New CLS_CCEFraccionArancelariaBAL



            Dim bstc As New BusinessLayer.Complementos.CLS_ComercioExteriorBAL
            Dim defmer As New BusinessLayer.Complementos.CLS_MercanciaBAL
            Dim descripesp As New BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL

            ' Every entry comes from a BAL's GetBookStructure with the same assembly name. Adding
            ' a catalogue means creating its BAL above and appending its structure here, or
            ' VerifyStruct will not see it.
            Dim structures As New List(Of CLS_BookStructure)({fp.GetBookStructure(_assemblyName), mn.GetBookStructure(_assemblyName), tc.GetBookStructure(_assemblyName), ex.GetBookStructure(_assemblyName), mp.GetBookStructure(_assemblyName), cp.GetBookStructure(_assemblyName), cp2.GetBookStructure(_assemblyName), p.GetBookStructure(_assemblyName), pr.GetBookStructure(_assemblyName), m.GetBookStructure(_assemblyName), tr.GetBookStructure(_assemblyName), rf.GetBookStructure(_assemblyName), pa.GetBookStructure(_assemblyName), uc.GetBookStructure(_assemblyName), cps.GetBookStructure(_assemblyName), cu.GetBookStructure(_assemblyName), oi.GetBookStructure(_assemblyName), im.GetBookStructure(_assemblyName), tf.GetBookStructure(_assemblyName), ccee.GetBookStructure(_assemblyName), ccec.GetBookStructure(_assemblyName), ccel.GetBookStructure(_assemblyName), ccem.GetBookStructure(_assemblyName), tpret.GetBookStructure(_assemblyName), cad.GetBookStructure(_assemblyName), cpedaduana.GetBookStructure(_assemblyName), cpa.GetBookStructure(_assemblyName), incoterm.GetBookStructure(_assemblyName), motivotrasaldo.GetBookStructure(_assemblyName), uad.GetBookStructure(_assemblyName), frac.GetBookStructure(_assemblyName), tot.GetBookStructure(_assemblyName)})
            Dim efactura As New BusinessLayer.AssemblyStructures.CLS_eFacturacion
            ' Default is the wait form that SetDescriptionMessageToSplash just ensured is open, so
            ' VerifyStruct receives a live manager rather than Nothing.
            efactura.VerifyStruct(structures, DevExpress.XtraSplashScreen.SplashScreenManager.Default)

            ' Help creation follows VerifyStruct so the catalogue books the helps refer to have
            ' already been checked in this same call. Each GetOrCreate call either finds an
            ' existing help or creates one, so running the migration again does not add more.
            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Productos")
            cps.GetOrCreateClaveProdServAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Productos")
            cps.GetOrCreateClaveProdServAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de catálogo ObjetoImp en plantilla de Productos")
            ' The ObjetoImp help goes to the product template here; its detail-section counterpart
            ' for the pre-invoice templates is attached at the end of this method.
            oi.GetOrCreateObjetoImpHelp()
            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Prefactura")
            ' The DET variants attach the same catalogue to detail fields of the pre-invoice
            ' templates, while the plain calls target the product template, as the wait-form
            ' messages state.
            cps.GetOrCreateClaveProdServAyudaDET()
            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Productos")
            cu.GetOrCreateClaveUnidadAyuda()
            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Prefactura")
            cu.GetOrCreateClaveUnidadAyudaDET()

            SetDescriptionMessageToSplash("Cargando ayuda de CFDIFormaPago en plantilla de Prefactura")
            fp.GetOrCreateFormaPagoAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de CFDIMetodoPago en plantilla de Prefactura")
            mp.GetOrCreateMetodoPagoAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIMoneda en plantilla de Prefactura")
            mn.GetOrCreateMonedaAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIPais en plantilla de Clientes")
            ' Country and UsoCfdi each get two helps, one for the client template and one for the
            ' pre-invoice template, created by separate BAL methods.
            pa.GetOrCreatePaisAyuda()
            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIPais en plantilla de Prefactura")
            pa.GetOrCreatePaisPefacturaAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Clientes")
            uc.GetOrCreateUsoCFDIAyuda()
            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Prefactura")
            uc.GetOrCreateUsoCFDIPefacturaAyuda()

            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDITipoFactor en plantilla de Prefactura")
            tf.GetOrCreateTipoFactorPefacturaAyuda()


            SetDescriptionMessageToSplash("Cargando información en Book Tipo Pago Retenido")
            ' The withholding payment-type rows are loaded right after their structure is
            ' verified. SaveCatalogo truncates first, so this load replaces whatever
            ' DownloadCatalogues wrote for the same book.
            SaveCatalogo("CFDITipoPagoRetenido", tpret.GetData)


            SetDescriptionMessageToSplash("Cargando ayuda de catálogo CFDIObjetoImp en plantilla de Prefactura")
            oi.GetOrCreateObjetoImpAyudaDET()


        Catch ex As Exception
            Throw New Exception(String.Format("CreateOrUpdateBookStructures: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Creates or verifies the foreign-trade catalogue books together with the complement books of
    ''' CLS_ComercioExteriorBAL, CLS_MercanciaBAL and CLS_DescripcionEspecificaBAL. It has no Try,
    ''' so errors reach ComercioExterior unwrapped.
    ''' </summary>
    Private Sub CreateorUpdateBookStructureComercioExterior()

        ' Creando Tablas
        Dim ccp As New CLS_CCECodigoPostalBAL
        Dim p As New BusinessLayer.CLS_CFDIPeriodicidadBAL
        Dim ccee As New CLS_CCEEstadoBAL
        Dim ccec As New CLS_CCEColoniaBAL
        Dim ccel As New CLS_CCELocalidadBAL
        Dim ccem As New CLS_CCEMunicipioBAL
        Dim cad As New CLS_CCEUnidadAduanaBAL
        Dim inco As New CLS_CCEIncotermBAL
        Dim mot As New CLS_CCEMotivoTrasladoBAL
        Dim fracaran As New CLS_CCEFraccionArancelariaBAL

        Dim bstc As New BusinessLayer.Complementos.CLS_ComercioExteriorBAL
        Dim defmer As New BusinessLayer.Complementos.CLS_MercanciaBAL
        Dim descripesp As New BusinessLayer.Complementos.CLS_DescripcionEspecificaBAL

        ' Opens a wait form on a new, never-displayed Form instead of going through
        ' ShowSplashScreen, and closes it at the end. The later SetDescriptionMessageToSplash
        ' calls reopen one as needed.
        DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Form, GetType(WaitForm1), True, True, False)
        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información ")

        ' Unlike the base list, this list includes the three complement book structures, so the
        ' complement books are created only through ComercioExterior.
        Dim structures As New List(Of CLS_BookStructure)({ccp.GetBookStructure(_assemblyName), ccee.GetBookStructure(_assemblyName), ccec.GetBookStructure(_assemblyName), ccel.GetBookStructure(_assemblyName), ccem.GetBookStructure(_assemblyName), inco.GetBookStructure(_assemblyName), mot.GetBookStructure(_assemblyName), cad.GetBookStructure(_assemblyName), fracaran.GetBookStructure(_assemblyName), bstc.GetBookStructure(_assemblyName), defmer.GetBookStructure(_assemblyName), descripesp.GetBookStructure(_assemblyName)})
        Dim efactura As New BusinessLayer.AssemblyStructures.CLS_eFacturacion
        ' VerifyStruct must finish before GetDatacomercioExterior runs, because SaveCatalogo
        ' resolves each book's header table and book id by name.
        efactura.VerifyStruct(structures, DevExpress.XtraSplashScreen.SplashScreenManager.Default)


        ' Same guarded close as in UpdateBookStructures: nothing happens when Default is Nothing
        ' or the form is already hidden.
        If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads each foreign-trade catalogue by truncating its book and bulk-inserting the rows
    ''' returned by the BAL's GetData. With no Try here, the first failing SaveCatalogo stops the
    ''' remaining loads, and its "Save &lt;book&gt;:" message propagates as is.
    ''' </summary>
    Private Sub GetDatacomercioExterior()
        Dim ccec As New CLS_CCEColoniaBAL
        Dim ccp As New CLS_CCECodigoPostalBAL
        Dim ccee As New CLS_CCEEstadoBAL
        Dim inco As New CLS_CCEIncotermBAL
        Dim ccel As New CLS_CCELocalidadBAL
        Dim mot As New CLS_CCEMotivoTrasladoBAL
        Dim ccem As New CLS_CCEMunicipioBAL
        Dim cad As New CLS_CCEUnidadAduanaBAL
        Dim fracaran As New CLS_CCEFraccionArancelariaBAL

        SetDescriptionMessageToSplash("Cargando información en Book CCEColonia")
        ' Each load is independent of the others, so the order only changes the sequence of
        ' wait-form messages.
        SaveCatalogo("CCEColonia", ccec.GetData)

        SetDescriptionMessageToSplash("Cargando información de Book Codigo Postal")
        ' The foreign-trade postal codes go into the book named CodigosPostales rather than a
        ' CCE-prefixed name. SaveCatalogo looks this name up with GetBook and GetHeaderTableName,
        ' so it must match the book's registered name.
        SaveCatalogo("CodigosPostales", ccp.GetData)

        SetDescriptionMessageToSplash("Cargando información en Book CCEEstado")
        SaveCatalogo("CCEEstado", ccee.GetData)

        SetDescriptionMessageToSplash("Cargando información en Book CCEIncoterm")
        SaveCatalogo("CCEIncoterm", inco.GetData)

        SetDescriptionMessageToSplash("Cargando información en Book CCELocalidad")
        SaveCatalogo("CCELocalidad", ccel.GetData)

        SetDescriptionMessageToSplash("Cargando información en Book CCEMotivoTraslado")
        SaveCatalogo("CCEMotivoTraslado", mot.GetData)

        SetDescriptionMessageToSplash("Cargando información en Book CCEMunicipio")
        SaveCatalogo("CCEMunicipio", ccem.GetData)

        SetDescriptionMessageToSplash("Cargando información en Book CCEUnidadAduana")
        SaveCatalogo("CCEUnidadAduana", cad.GetData)


        SetDescriptionMessageToSplash("Cargando información en Book CCEFraccionaArancelaria")
        ' The book name passed here is CCEFraccionArancelaria, whatever spelling the wait-form
        ' text uses.
        SaveCatalogo("CCEFraccionArancelaria", fracaran.GetData)

    End Sub
    ''' <summary>
    ''' Attaches a lookup help for each foreign-trade catalogue to the foreign-trade template, one
    ''' GetOrCreate call per catalogue. It runs after the data load in ComercioExterior, so each
    ''' help is created over a book that already holds its rows.
    ''' </summary>
    Private Sub CreateHelps()
        Dim ccec As New CLS_CCEColoniaBAL
        Dim cceCP As New CLS_CCECodigoPostalBAL
        Dim ccee As New CLS_CCEEstadoBAL
        Dim inco As New CLS_CCEIncotermBAL
        Dim ccel As New CLS_CCELocalidadBAL
        Dim mot As New CLS_CCEMotivoTrasladoBAL
        Dim ccem As New CLS_CCEMunicipioBAL
        Dim cad As New CLS_CCEUnidadAduanaBAL
        Dim fracaran As New CLS_CCEFraccionArancelariaBAL

        Dim ccacp As New CLS_CCECodigoPostalBAL


        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEColonia en plantilla de Comercio Exterior")
        ' Each GetOrCreate call reuses an existing help when one is found. Repeated migrations
        ' therefore leave one help per catalogue, as long as the BAL implements it that way.
        ccec.GetOrCreateCCEColoniaAyuda()
        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEEstado en plantilla de Comercio Exterior")
        ccee.GetOrCreateCCEEstadoAyuda()
        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCELocalidad en plantilla de Comercio Exterior")
        ccel.GetOrCreateCCELocalidadAyuda()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEMotivoTraslado en plantilla de Comercio Exterior")
        mot.GetOrCreateCCEMotivoTrasladoAyuda()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEMunicipio en plantilla de Comercio Exterior")
        ccem.GetOrCreateCCEMunicipioAyuda()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEUnidadAduana en plantilla de Comercio Exterior")
        cad.GetOrCreateCCEUnidadAduanaAyuda()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEIncoterm en plantilla de Comercio Exterior")
        inco.GetOrCreateCCEIncotermAyuda()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEFraccionArancelaria en plantilla de Comercio Exterior")
        fracaran.GetOrCreateCCEFraccionArancelariaAyuda()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCEFraccionArancelaria en plantilla de Comercio Exterior")
        cceCP.GetorCreateHelp()

        SetDescriptionMessageToSplash("Cargando ayuda de catálogo CCECodigoPostal en plantilla de Comercio Exterior")
        ' The postal-code help is created through the BAL's generic GetorCreateHelp rather than a
        ' catalogue-specific method like the others.
        cceCP.GetorCreateHelp()

    End Sub
    ''' <summary>
    ''' Foreign-trade step in dependency order. Structures come first so SaveCatalogo can find each
    ''' book's header table, then the catalogue rows, then the helps over those books.
    ''' MigrateToCFDI40 calls this only when the postal-code help book exists, but it is public and
    ''' can also be called directly.
    ''' </summary>
    Public Sub ComercioExterior()
        CreateorUpdateBookStructureComercioExterior()
        GetDatacomercioExterior()
        CreateHelps()
    End Sub
    ''' <summary>
    ''' Maps voucher-type records, found by description, to a TipoOperacion. Issued and received
    ''' invoices both become Factura, and issued and received payments both become Pago.
    ''' </summary>
    Private Sub UpdateBooksOperationType()
        Try
            SetDescriptionMessageToSplash("Actualizando Book eFact_OperType")
            ' Descriptions must match the stored ones exactly as GetTipoComprobanteByDescription
            ' compares them, including accents such as in "NOTAS DE CRÉDITO". An unmatched
            ' description is silently left alone.
            BookSetOperationTypeByDescription("FACTURAS", TipoOperacion.Factura)
            BookSetOperationTypeByDescription("NOTAS DE CRÉDITO", TipoOperacion.NotaCredito)
            BookSetOperationTypeByDescription("FACTURAS RECIBIDAS", TipoOperacion.Factura)
            BookSetOperationTypeByDescription("RETENCIONES", TipoOperacion.Retencion)
            BookSetOperationTypeByDescription("TRASLADOS", TipoOperacion.Traslado)
            BookSetOperationTypeByDescription("PAGOS", TipoOperacion.Pago)
            BookSetOperationTypeByDescription("PAGOS RECIBIDOS", TipoOperacion.Pago) 'recepcionpagos
            BookSetOperationTypeByDescription("ANTICIPOS", TipoOperacion.Anticipos) 'Anticipos


        Catch ex As Exception
            Throw New Exception(String.Format("UpdateBooksOperationType: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Updates the header and detail fields of every series' pre-invoice template. It makes
    ''' RegimenFiscalReceptor visible and bound to the client, then applies a list of per-field
    ''' settings through UpdateFieldToPrefacturaCFDI40. Series that share a template update the same
    ''' field more than once with the same values.
    ''' </summary>
    Private Sub UpdatePreFacturaBookFields()
        Try
            Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim blSerie As New BusinessLayer.CLS_SerieBAL
            For Each si In blSerie.GetSeries
                Dim bookInfo = blBook.GetBook(si.BookId)
                ' Only the first field returned for this name, section "E" and template is
                ' changed. A template without the field is skipped.
                Dim fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "RegimenFiscalReceptor", .SectionType = "E", .TemplateId = bookInfo.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        ' The field is placed at (328, 26) on the header layout and bound to the
                        ' RegimenFiscalReceptor value.
                        .Coord_X = 328
                        .Coord_Y = 26
                        .BindingField = "RegimenFiscalReceptor"
                        ' The binding table comes from CLS_ClienteDAO.GetBindingClient for the
                        ' client column RegimenFiscalReceptor, so the value is tied to the client
                        ' record rather than typed per document.
                        .BindingTable = CLS_ClienteDAO.GetBindingClient("RegimenFiscalReceptor", "Regimen Fiscal")
                        .Save()
                    End With
                End If
            Next
            SetDescriptionMessageToSplash("Actualizando Campo CondicionesDePago")
            ' Arguments are section, field name, Hide, IsMandatory, default value, description,
            ' formula and optional coordinates. Empty strings and zero coordinates keep the stored
            ' value, while Hide and IsMandatory are always overwritten. Here CondicionesPago is
            ' shown and made optional.
            UpdateFieldToPrefacturaCFDI40("E", "CondicionesPago", False, False, "", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo IvaTraslado")
            ' These three header fields are hidden and made optional; their stored defaults,
            ' labels and formulas are kept.
            UpdateFieldToPrefacturaCFDI40("E", "numIVA", True, False, "", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo MotivoDescuento")
            UpdateFieldToPrefacturaCFDI40("E", "MotivoDescuento", True, False, "", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo deDescuento")
            UpdateFieldToPrefacturaCFDI40("E", "deDescuento", True, False, "", "", "")

            SetDescriptionMessageToSplash("Actualizando Campo TOT_Importe")
            ' TOT_Importe keeps its formula but gets the label SubTotal.
            UpdateFieldToPrefacturaCFDI40("E", "TOT_Importe", False, False, "", "SubTotal", "")
            SetDescriptionMessageToSplash("Actualizando Campo IvaCalculado")
            ' Formula text such as "AN*1" is stored verbatim in the field's Formula property;
            ' nothing here parses it.
            UpdateFieldToPrefacturaCFDI40("E", "IvaCalculado", False, False, "", "", "AN*1")

            SetDescriptionMessageToSplash("Actualizando Campo Descuento")
            UpdateFieldToPrefacturaCFDI40("E", "Descuento", False, False, "", "", "AM*1")


            SetDescriptionMessageToSplash("Actualizando Campo Moneda")
            ' Moneda becomes visible and mandatory and is moved to (45, 185). The other calls pass
            ' no coordinates, so their fields keep their positions.
            UpdateFieldToPrefacturaCFDI40("E", "Moneda", False, True, "", "", "", 45, 185)
            SetDescriptionMessageToSplash("Actualizando Campo Periodicidad")
            UpdateFieldToPrefacturaCFDI40("E", "PeriodicidadSAT", False, False, "", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo Meses")
            UpdateFieldToPrefacturaCFDI40("E", "MesesSAT", False, False, "", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo Año")
            UpdateFieldToPrefacturaCFDI40("E", "AnioSAT", False, False, "", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo Exportación")
            ' ExportacionSAT is the one SAT header field in this list made mandatory; the
            ' periodicity, month and year fields are only shown.
            UpdateFieldToPrefacturaCFDI40("E", "ExportacionSAT", False, True, "", "", "")

            SetDescriptionMessageToSplash("Actualizando Campo Factura atributo adquiriente")
            UpdateFieldToPrefacturaCFDI40("E", "FacAtrAdquirente", False, False, "", "", "")

            SetDescriptionMessageToSplash("Actualizando Campo Descuento Detalle")
            ' Detail numeric fields get "0" as their default, so a new detail row starts with zero
            ' discount and zero tax.
            UpdateFieldToPrefacturaCFDI40("D", "DescuentoDET", False, False, "0", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo IvaPorciento Detalle")
            UpdateFieldToPrefacturaCFDI40("D", "IvaPorcientoDET", False, False, "0", "", "")
            SetDescriptionMessageToSplash("Actualizando Campo IvaImporte Detalle")
            UpdateFieldToPrefacturaCFDI40("D", "IvaImporteDET", False, False, "0", "", "")

            SetDescriptionMessageToSplash("Actualizando Campo ClaveProducto")
            ' ClaveProducto and ObjetoImpuesto are shown and made mandatory on each detail row.
            UpdateFieldToPrefacturaCFDI40("D", "ClaveProducto", False, True, "", "", "")

            SetDescriptionMessageToSplash("Actualizando Campo ObjetoImpuesto")
            UpdateFieldToPrefacturaCFDI40("D", "ObjetoImpuesto", False, True, "", "", "")


            Dim ofica As New CLS_OperacionBAL
            ' Runs after every field setting above has been saved to the pre-invoice templates.
            ofica.AlterFieldClaveProductoToPrefacturas()


        Catch ex As Exception
            Throw New Exception(String.Format("UpdatePreFacturaBookFields: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Sets the credit-note formulas: the header TotalAPagar (also moved to 633, 263) and the
    ''' detail Importe. Only series with OperationType Egreso are touched.
    ''' </summary>
    Private Sub UpdateNotaCreditoBookFields()
        Try
            SetDescriptionMessageToSplash("Actualizando campo TotalAPagar")
            ' The formula strings "I-F+J" and "B*C" are stored as given, and no letter is assigned
            ' here, unlike in UpdateFieldToPrefacturaCFDI40.
            UpdateFieldToPrefacturaCFDI40NotaCredito("E", "TotalAPagar", False, False, "", "", "I-F+J", 633, 263)
            SetDescriptionMessageToSplash("Actualizando campo Importe")
            UpdateFieldToPrefacturaCFDI40NotaCredito("D", "Importe", False, False, "", "", "B*C")
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateNotaCreditoBookFields: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' For every series book, binds the detail field IvaPorcientoDET to the product column Impuesto
    ''' and marks it editable and Definitive. A book whose template lacks the field is skipped.
    ''' </summary>
    Private Sub UpdateSeriesBooksBindTaxes()
        Try
            Dim bnb As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim blserie As New BusinessLayer.CLS_SerieBAL
            Dim series = blserie.GetSeries
            For Each s In series
                Dim binfo = bnb.GetBook(s.BookId)
                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "IvaPorcientoDET", .SectionType = "D", .TemplateId = binfo.TemplateId}
                Dim fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
                Dim blProduct As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    field = fields(0)
                    field.BindingField = "Impuesto"
                    ' The binding table is resolved by the product BAL from the binding field set
                    ' on the previous line, so the two assignments must stay in this order.
                    field.BindingTable = blProduct.GetBindingTable(field.BindingField)
                    field.Read_Only = False
                    field.Definitive = True
                    field.Save()
                End If

            Next
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateSeriesBooksBindTaxes: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adjusts the client book: RegimenFiscalReceptor becomes visible, mandatory and tied to the
    ''' regimen help, and CveCtaContable becomes visible, optional and repositioned. Nothing is
    ''' changed when the eClient book has no header table.
    ''' </summary>
    Private Sub UpdateClientsBookCFDI40()
        Try
            Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim headerName As String = ""
            headerName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eClient")
            ' In VB a Nothing string compares equal to "", so an empty or Nothing header name both
            ' skip the whole update.
            If headerName <> String.Empty AndAlso headerName <> "" Then
                Dim book = blBook.GetBook("eClient")
                Dim fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "RegimenFiscalReceptor", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = True
                        ' GetOrCreateHelpRegimenFiscal returns the id of the regimen help and
                        ' creates that help when it does not exist yet, so the field always points
                        ' at a usable help id.
                        .HelpId = CLS_CFDIRegimenFiscalBAL.GetOrCreateHelpRegimenFiscal
                        .Save()

                    End With
                End If
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "CveCtaContable", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        ' CveCtaContable is placed at (600, 271) with tab index 120, the same spot
                        ' and tab order used for the product book.
                        .Coord_X = 600
                        .Coord_Y = 271
                        .TabIndex = 120
                        .Save()
                    End With
                End If
            End If


        Catch ex As Exception
            Throw New Exception(String.Format("UpdateClientsBookCFDI40: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adjusts the product book when its header table exists. CveCtaContable is shown at the same
    ''' place as on clients, the department key, product-service key, unit key and ObjetoImp become
    ''' mandatory, and ObjetoImp gets its help.
    ''' </summary>
    Private Sub UpdateProductsBookCFDI40()
        Try
            Dim headerName As String = ""

            headerName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct")
            If headerName <> String.Empty AndAlso headerName <> "" Then
                Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim book = blBook.GetBook("eProduct")
                Dim fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "CveCtaContable", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        .Coord_X = 600
                        .Coord_Y = 271
                        .TabIndex = 120
                        .Save()

                    End With
                End If
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "CveDeptoContable", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .isMandatory = True
                        .Save()
                    End With
                End If
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "ClaveProdServ", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .isMandatory = True
                        ' The product-service and unit key fields get BaseField 0 along with being
                        ' mandatory.
                        .BaseField = 0
                        .Save()
                    End With
                End If
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "ClaveUnidad", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .isMandatory = True
                        .BaseField = 0
                        .Save()
                    End With
                End If

                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "ObjetoImp", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .isMandatory = True
                        .Hide = False
                        ' GetOrCreateHelpClave supplies the help id for ObjetoImp and creates the
                        ' help first when needed, so the field is never saved with an id for a
                        ' help that does not exist.
                        .HelpId = CLS_CFDIObjetoImpuestoBAL.GetOrCreateHelpClave
                        .Save()
                    End With
                End If

            End If


        Catch ex As Exception
            Throw New Exception(String.Format("UpdateProductsBookCFDI40: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Updates the two withholding books, each only when its header table exists. On
    ''' Retencion_Captura, the CURPE, fiscal-address, ISR and bimonthly-profit fields are shown as
    ''' optional, and the month fields are swapped for their SAT versions. On
    ''' Retencion_ImpRetenidos, the payment-type field is swapped for its SAT version and the helps
    ''' are checked.
    ''' </summary>
    Private Sub UpdateRetencionesBookCFDI40()
        Try
            Dim headerName As String = ""
            'Cargando el book de Encabezado de Retenciones 
            headerName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("Retencion_Captura")
            If headerName <> String.Empty AndAlso headerName <> "" Then
                Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim book = blBook.GetBook("Retencion_Captura")
                ' Each field is looked up by name, section "E" and the book's template, and only
                ' the first match is changed.
                Dim fields As CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "CURPE", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        .Save()
                    End With
                End If

                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "DomicilioFiscalR", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        .Save()
                    End With
                End If

                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "ISRCorrespondiente", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        .Save()
                    End With
                End If
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "UtilidadBimestral", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        .Save()
                    End With
                End If

                '---------------------------'
                'Se Ocultan los campos no se van a usar y ya no aparecen obligatorios
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "Mesinicial", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = True
                        .isMandatory = False
                        .Save()
                    End With
                End If


                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "MesFinal", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = True
                        .isMandatory = False
                        .Save()
                    End With
                End If

                '---- Se Modifica para que aparezcan los campos MesInicial y MesFinal de SAT ---'
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "MesinicialSAT", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        ' The SAT month fields become mandatory while the plain month fields above
                        ' become hidden and optional, so a user fills only the SAT pair.
                        .isMandatory = True
                        .Save()
                    End With
                End If

                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "MesFinalSAT", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = True
                        .Save()
                    End With
                End If

            End If


            ' The second book is handled independently; a missing header table here skips only
            ' this block.
            headerName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("Retencion_ImpRetenidos")
            If headerName <> String.Empty AndAlso headerName <> "" Then
                Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                Dim book = blBook.GetBook("Retencion_ImpRetenidos")
                Dim fields As CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "TipoPagoRet", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        ' TipoPagoRet is hidden and TipoPagoRetSAT shown in its place, both
                        ' optional.
                        .Hide = True
                        .isMandatory = False
                        .Save()
                    End With
                End If
                fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = "TipoPagoRetSAT", .SectionType = "E", .TemplateId = book.TemplateId})
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    With fields(0)
                        .Hide = False
                        .isMandatory = False
                        .Save()
                    End With
                End If
                Dim hblRetencion_ImpRetenidos As BusinessLayer.CLS_Retencion_ImpRetenidosBAL = New BusinessLayer.CLS_Retencion_ImpRetenidosBAL
                ' VerifyHelpInFieldsv_2022 runs after both payment-type fields are saved.
                hblRetencion_ImpRetenidos.VerifyHelpInFieldsv_2022()
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateClientsBookCFDI40: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adds two menu options: an EXE option under "Configuracion Básica", and a SUBSET option for
    ''' "Pagos Emitidos" under "Diaria" when the payments BAL returns a subset. AddItemToMenu skips
    ''' options that already exist, so reruns do not duplicate them.
    ''' </summary>
    Private Sub UpdateMenu()
        Try
            SetDescriptionMessageToSplash("Creando nuevas opciones de menú")
            ' The command text "&USR &PASS AE3" is passed unchanged as the EXE option's argument
            ' string.
            AddItemToMenu("Configuracion Básica", "Control de Folios", "EXE", "&USR &PASS AE3")
            Dim bl As New BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            ' GetOrCreateSubset returns the payments subset, creating it if needed. When it
            ' returns Nothing, the "Pagos Emitidos" menu option is not added and the later ribbon
            ' lookup for it finds nothing.
            Dim subset = bl.GetOrCreateSubset()
            If subset IsNot Nothing Then
                AddItemToMenu("Diaria", "Pagos Emitidos", "SUBSET", subset.Id.ToString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateMenu: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adds OptionName under the menu option named ParentName for this program's code. Nothing
    ''' happens when the parent is not found, when the child lookup returns a collection, or when
    ''' ActionType is neither "EXE" nor "SUBSET".
    ''' </summary>
    Private Sub AddItemToMenu(ParentName As String, OptionName As String, ActionType As String, Command As String)
        Try
            Dim menu As New CLS_MenuInfo
            Dim blMenu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
            menu.OptionName = ParentName
            menu.ProgramCode = My.Resources.AssemblyName
            Dim menuId As Integer
            ' The parent is matched by option name and program code, and the first match wins when
            ' several exist.
            Dim parents = blMenu.FindBy(menu)
            If parents IsNot Nothing AndAlso parents.Count > 0 Then
                menuId = parents(0).Id
                menu = New CLS_MenuInfo
                menu.ParentId = menuId
                menu.ProgramCode = My.Resources.AssemblyName
                menu.OptionName = OptionName
                ' The same CLS_MenuInfo type is reused as the search key for the child, now
                ' filtered by ParentId and OptionName.
                parents = blMenu.FindBy(menu)
                ' The option is created only when the child lookup returns Nothing; any returned
                ' collection, including one holding an existing match, leaves the menu unchanged.
                If parents Is Nothing Then
                    Select Case ActionType
                        Case "EXE"
                            ' An EXE option launches eFacturas.exe with Command as its argument
                            ' string and no image.
                            blMenu.CreateMenuOption(menuId, OptionName, "", "EXE", String.Format("{0}", "eFacturas.exe"), Command, Nothing, "", My.Resources.AssemblyName, "")
                        Case "SUBSET"
                            ' For SUBSET, Command must be the subset id as digits, since CInt
                            ' throws on anything else. The error is then rethrown with this
                            ' method's prefix. The option's icon is the stamp_up resource
                            ' converted to PNG bytes.
                            blMenu.CreateMenuOption(menuId, OptionName, "", "SUBSET", CInt(Command), Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "", My.Resources.AssemblyName, "")
                    End Select

                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("AddItemToMenu: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Adds a quick-access ribbon item for "Pagos Emitidos" under the "Operación Diaria" group.
    ''' </summary>
    Private Sub UpdateRibbon()
        SetDescriptionMessageToSplash("Creando Accesos Rápidos")
        AddItemToRibbon("Operación Diaria", "Pagos Emitidos")
    End Sub
    ''' <summary>
    ''' Inserts a ribbon child for the menu option whose text is Element under the ribbon group
    ''' whose description is Parent. It does nothing when the group is missing, the child already
    ''' exists, or no menu option with that text is found.
    ''' </summary>
    Private Sub AddItemToRibbon(Parent As String, Element As String)
        Try
            Dim bl As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
            Dim rci As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
            Dim ParentId As Integer
            Dim ribbonMenu = bl.GetSimpleTable
            If ribbonMenu IsNot Nothing AndAlso ribbonMenu.Rows.Count > 0 Then
                ' The ribbon table is filtered in memory by description and this program's code,
                ' and the first matching group supplies ParentId.
                Dim RowsFound() = ribbonMenu.Select(String.Format("Description = '{0}' and ProgramCode = '{1}'", Parent, My.Resources.AssemblyName))
                If RowsFound IsNot Nothing AndAlso RowsFound.Count > 0 Then
                    ParentId = CInt(RowsFound(0)("Id"))
                    Dim RowsChild = ribbonMenu.Select(String.Format("Description = '{0}' and ProgramCode = '{1}' and ParentId={2}", Element, My.Resources.AssemblyName, ParentId))
                    ' A child with the same description, program code and ParentId means the item
                    ' was already added, so nothing is inserted.
                    If RowsChild.Count <= 0 Then
                        Dim dtMenu = bl.GetOptionMenu()
                        rci = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        Dim row As DataRow
                        Dim Description As String
                        Dim MenuOptionId As Integer

                        ' The menu option is matched by its Opcion text, so UpdateMenu must have
                        ' created "Pagos Emitidos" first for this lookup to succeed.
                        Dim RowMenu = dtMenu.Select(String.Format("Opcion = '{0}'", Element))
                        If RowMenu IsNot Nothing AndAlso RowMenu.Count > 0 Then
                            row = CType(RowMenu.GetValue(0), DataRow)
                            If row IsNot Nothing Then
                                ' Column 0 is read as the option id and column 1 as its
                                ' description, so the column order of GetOptionMenu's table
                                ' matters here.
                                MenuOptionId = CInt(row(0))
                                Description = CStr(row(1))
                                rci.Descripcion = Description
                                rci.ItemType = 2
                                rci.MenuOptionId = MenuOptionId
                                rci.Order = 0
                                rci.ParentId = ParentId
                                rci.ProgramCode = My.Resources.AssemblyName
                                ' The new item takes the menu option's own description, not
                                ' Element, and Order 0 within the group.
                                bl.InsertChild(rci)
                            End If

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("AddItemToRibbon: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' For every series' template, finds the named field in the given section and saves the
    ''' requested settings. Hide and IsMandatory are always written. Empty strings and zero
    ''' coordinates mean "keep". For example, ("E", "Moneda", False, True, "", "", "", 45, 185)
    ''' shows the field, makes it mandatory and moves it, leaving its default, label and formula as
    ''' they were.
    ''' </summary>
    Private Sub UpdateFieldToPrefacturaCFDI40(SectionType As String, FieldName As String, Hide As Boolean, IsMandatory As Boolean, DefaultValue As String, Description As String, Formula As String, Optional Coord_X As Integer = 0, Optional Coord_Y As Integer = 0)
        Try
            Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim blSerie As New BusinessLayer.CLS_SerieBAL
            For Each si In blSerie.GetSeries
                Dim bookInfo = blBook.GetBook(si.BookId)

                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                field.FieldName = FieldName
                ' CChar keeps only the first character of SectionType, which is all the field key
                ' holds.
                field.SectionType = CChar(SectionType)
                field.TemplateId = bookInfo.TemplateId
                Dim fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                    field = fields(0)
                    field.Hide = Hide
                    field.isMandatory = IsMandatory
                    If Not String.IsNullOrEmpty(DefaultValue) Then
                        field.DefaultValue = DefaultValue
                    End If
                    If Not String.IsNullOrEmpty(Description) Then
                        field.Description = Description
                    End If
                    If Not String.IsNullOrEmpty(Formula) Then
                        field.Formula = Formula
                    End If
                    ' Coordinates are applied only when positive, so a field cannot be moved to x
                    ' or y 0 through this method.
                    If Coord_X > 0 Then
                        field.Coord_X = Coord_X
                    End If
                    If Coord_Y > 0 Then
                        field.Coord_Y = Coord_Y
                    End If
                    ' A numeric field with no letter gets the next free letter in its template
                    ' section. For example, if other numeric fields hold A, B and C, the field
                    ' receives D; a field that already has a letter keeps it.
                    If field.FieldType = "NUMERO" AndAlso String.IsNullOrEmpty(field.Letter) Then
                        field.Letter = GetLetterForNumberField(field.FieldName, field.TemplateId, CStr(field.SectionType))
                    End If
                    field.Save()
                End If
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateFieldToPrefacturaCFDI40: {0}", ex.Message))
        End Try
    End Sub

    Private Sub UpdateFieldClaveProductToPrefacturaCFDI33(FieldName As String)
        Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim blSerie As New BusinessLayer.CLS_SerieBAL
        For Each si In blSerie.GetSeries
            blBook.GetBook(si.BookId)
        Next

    End Sub
    ''' <summary>
    ''' Same settings as UpdateFieldToPrefacturaCFDI40, but applied only to series whose
    ''' OperationType is TypeCFD.Egreso, and with no letter assignment for numeric fields.
    ''' </summary>
    Private Sub UpdateFieldToPrefacturaCFDI40NotaCredito(SectionType As String, FieldName As String, Hide As Boolean, IsMandatory As Boolean, DefaultValue As String, Description As String, Formula As String, Optional Coord_X As Integer = 0, Optional Coord_Y As Integer = 0)
        Try
            Dim blBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim blSerie As New BusinessLayer.CLS_SerieBAL
            For Each si In blSerie.GetSeries
                Dim bookInfo = blBook.GetBook(si.BookId)
                Dim field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                ' Series of any other operation type are skipped entirely, so their templates keep
                ' their own formulas.
                If si.OperationType = TypeCFD.Egreso Then
                    field.FieldName = FieldName
                    field.SectionType = CChar(SectionType)
                    field.TemplateId = bookInfo.TemplateId
                    Dim fields = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(field)
                    If fields IsNot Nothing AndAlso fields.Count > 0 Then
                        field = fields(0)
                        field.Hide = Hide
                        field.isMandatory = IsMandatory
                        If Not String.IsNullOrEmpty(DefaultValue) Then
                            field.DefaultValue = DefaultValue
                        End If
                        If Not String.IsNullOrEmpty(Description) Then
                            field.Description = Description
                        End If
                        If Not String.IsNullOrEmpty(Formula) Then
                            field.Formula = Formula
                        End If
                        If Coord_X > 0 Then
                            field.Coord_X = Coord_X
                        End If
                        If Coord_Y > 0 Then
                            field.Coord_Y = Coord_Y
                        End If
                        field.Save()
                    End If
                End If


            Next
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateFieldToPrefacturaCFDI40NotaCredito: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Finds the voucher-type record with this description and saves it with the given
    ''' TipoOperacion. A description with no record is ignored without error.
    ''' </summary>
    Private Sub BookSetOperationTypeByDescription(Description As String, TypeId As TipoOperacion)
        Dim bl As New CLS_TipoComprobanteBAL
        Dim operType = bl.GetTipoComprobanteByDescription(Description)
        If operType IsNot Nothing Then
            operType.TipoOperacion = TypeId
            bl.Save(operType)
        End If
    End Sub
    ''' <summary>
    ''' Loads the base CFDI catalogue rows into their books, one SaveCatalogo call per book. Each
    ''' call replaces the book's whole contents. The first failure stops the remaining loads, and
    ''' its message is rethrown as "DownloadCatalogues: Save &lt;book&gt;: ...".
    ''' </summary>
    Private Sub DownloadCatalogues()
        Try
            'Creando Tablas
            Dim fp As New CLS_CFDIFormaPagoBAL
            Dim mn As New CLS_CFDIMonedaBAL
            Dim tc As New CLS_CFDITipoComprobanteBAL
            Dim ex As New BusinessLayer.CLS_CFDIExportacionBAL
            Dim mp As New CLS_CFDIMetodoPagoBAL
            Dim cp As New CLS_CFDICodigoPostalBAL
            Dim cp2 As New CLS_CFDICodigoPostal2BAL
            Dim p As New BusinessLayer.CLS_CFDIPeriodicidadBAL
            Dim pr As New BusinessLayer.CLS_CFDIPeriodicidadRetencionBAL
            Dim m As New BusinessLayer.CLS_CDFIMesesBAL
            Dim tr As New CLS_CFDITipoRelacionBAL
            Dim rf As New CLS_CFDIRegimenFiscalBAL
            Dim pa As New CLS_CFDIPaisBAL
            Dim uc As New CLS_CFDIUsoCfdiBAL
            Dim cps As New CLS_CFDIClaveProdServBAL
            Dim cu As New CLS_CFDIClaveUnidadBAL
            Dim oi As New CLS_CFDIObjetoImpuestoBAL
            Dim im As New CLS_CFDIImpuestoBAL
            Dim tf As New CLS_CFDITipoFactorBAL

            Dim ccee As New CLS_CCEEstadoBAL
            Dim ccec As New CLS_CCEColoniaBAL
            Dim ccel As New CLS_CCELocalidadBAL
            Dim ccem As New CLS_CCEMunicipioBAL
            Dim tpret As New BusinessLayer.CLS_CFDITipoPagoRetenidoBAL
            Dim cad As New CLS_CFDIAduanaBAL
            Dim cpa As New CLS_CFDIPatenteAduanalBAL
            Dim cpedaduana As New CLS_CFDINumPedimentoAduanaBAL
            Dim uad As New CLS_CCEUnidadAduanaBAL
            Dim incoterm As New CLS_CCEIncotermBAL
            Dim motivotrasaldo As New CLS_CCEMotivoTrasladoBAL
            Dim frac As New CLS_CCEFraccionArancelariaBAL


            SetDescriptionMessageToSplash("Cargando información en Book CFDIFormaPago")
            SaveCatalogo("CFDIFormaPago", fp.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIMoneda")
            SaveCatalogo("CFDIMoneda", mn.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDITipoComprobante")
            SaveCatalogo("CFDITipoComprobante", tc.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIExportacion")
            SaveCatalogo("CFDIExportacion", ex.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIMetodoPago")
            SaveCatalogo("CFDIMetodoPago", mp.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDICodigoPostal")
            SaveCatalogo("CFDICodigoPostal", cp.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDICodigoPostal2")
            SaveCatalogo("CFDICodigoPostal2", cp2.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIPeriodicidad")
            SaveCatalogo("CFDIPeriodicidad", p.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIPeriodicidadRetencion")
            SaveCatalogo("CFDIPeriodicidadRetencion", pr.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIMeses")
            SaveCatalogo("CFDIMeses", m.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDITipoRelacion")
            ' TipoRelacion, RegimenFiscal and UsoCfdi are read with GetData40 instead of GetData,
            ' so these three books receive the CFDI 4.0 row sets.
            SaveCatalogo("CFDITipoRelacion", tr.GetData40)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIRegimenFiscal")
            SaveCatalogo("CFDIRegimenFiscal", rf.GetData40)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIPais")
            SaveCatalogo("CFDIPais", pa.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIUsoCfdi")
            SaveCatalogo("CFDIUsoCfdi", uc.GetData40)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIClaveProdServ")
            SaveCatalogo("CFDIClaveProdServ", cps.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIClaveUnidad")
            SaveCatalogo("CFDIClaveUnidad", cu.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIObjetoImp")
            ' The ObjetoImp rows go into the book named ObjetoImpuesto; the name must match the
            ' registered book name.
            SaveCatalogo("ObjetoImpuesto", oi.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIImpuesto")
            SaveCatalogo("CFDIImpuesto", im.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDITipoFactor")
            SaveCatalogo("CFDITipoFactor", tf.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIAduana")
            SaveCatalogo("CFDIAduana", cad.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDIPatenteAduanal")
            SaveCatalogo("CFDIPatenteAduanal", cpa.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book CFDINumPedimentoAduana")
            SaveCatalogo("CFDINumPedimentoAduana", cpedaduana.GetData)

            SetDescriptionMessageToSplash("Cargando información en Book Tipo Pago Retenido")
            SaveCatalogo("CFDITipoPagoRetenido", tpret.GetData)


            SetDescriptionMessageToSplash("Cargando información en Book Tipo Pago Retenido")
            SaveCatalogo("CFDITipoPagoRetenido", tpret.GetData)
        Catch ex As Exception
            Throw New Exception(String.Format("DownloadCatalogues: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Replaces the whole content of book BookName with the rows of tb and returns 1 on success.
    ''' Errors are written to the console and rethrown as "Save &lt;BookName&gt;: message".
    ''' </summary>
    Public Function SaveCatalogo(BookName As String, tb As DataTable) As Integer
        ' Without a caller's shared eBook connection, the save opens its own, so a failure after
        ' the truncate rolls it back and the book keeps its old rows.
        Dim ownConnections As Clases.CLS_CHKConnections = Nothing
        Try
            If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                ownConnections = New Clases.CLS_CHKConnections
                ownConnections.StartConnectionsAndTransactions()
                SqlHelper.CHKConnections = ownConnections
            End If

            Dim headerName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}).GetHeaderTableName(BookName)
            ' The num_doc >= 0 query only supplies the table's schema. It is run after the
            ' truncate, so Fill yields the book's columns with no rows.
            Dim sqltext As String = String.Format("select * from {0} where num_doc >= 0", headerName)
            Dim book = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(BookName)
            ' Every inserted row is stamped with this book id in CVE_BLOQ.
            Dim CveBlq As String = CStr(book.Id)
            ' The date is stored as text produced by CStr under the current culture, so its format
            ' follows the machine's regional settings.
            Dim fecha As String = CStr(Date.Today)

            ' The truncate runs before any insert, on the shared transaction when there is one, so
            ' the book never mixes old and new rows.
            TruncateBookTable(BookName)

            Dim daSource As SqlDataAdapter
            ' The read, truncate, inserts and update all run on the shared eBook connection and its
            ' transaction, the caller's or the one opened above, so they commit or roll back
            ' together.
            If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                daSource = New SqlDataAdapter(sqltext, [GLOBAL].CONFIG.SystemConnectionString)
            Else
                Dim cmd = New SqlCommand(sqltext, SqlHelper.CHKConnections.ConnectionEbook, SqlHelper.CHKConnections.TransactionEbook)
                daSource = New SqlDataAdapter(cmd)
            End If


            Using cb As SqlCommandBuilder = New SqlCommandBuilder(daSource)
                ' Brackets quote the table and column names in the generated commands, so names
                ' with spaces or reserved words stay valid.
                cb.QuotePrefix = "["
                cb.QuoteSuffix = "]"
                daSource.InsertCommand = cb.GetInsertCommand(True).Clone
                daSource.DeleteCommand = cb.GetDeleteCommand(True).Clone
                daSource.UpdateCommand = cb.GetUpdateCommand(True).Clone
                Dim dt As New DataTable("Search")
                ' Fill gives dt the same columns in the same order as the book table, which
                ' InsertBulk relies on because SqlBulkCopy maps columns by position when no
                ' mappings are set.
                daSource.Fill(dt)

                For Each rwSearch As DataRow In tb.Rows
                    ' Rows whose Clave is empty are dropped; tables without a Clave column keep
                    ' every row.
                    If Not HasEmptyClave(rwSearch) Then
                        Dim newRw = dt.NewRow()
                        ' These four system columns are filled here; NUM_DOC starts at 0 and is
                        ' rewritten by UpdateBulk.
                        newRw("CVE_BLOQ") = CveBlq
                        newRw("NUM_DOC") = 0
                        newRw("FHA_ALTA") = fecha        'Fecha Alta
                        newRw("USUARIO") = "LORVAVEX"
                        ' Every column of tb is copied by name into the new row, so each source
                        ' column must exist in the book table or the assignment throws and the
                        ' save fails.
                        For Each colSearch As DataColumn In rwSearch.Table.Columns
                            newRw(colSearch.ColumnName) = rwSearch(colSearch.ColumnName)
                        Next
                        dt.Rows.Add(newRw)
                    End If

                    ' Rows are flushed in batches of 5000 to bound memory. For example, 12,000
                    ' valid rows are written as 5000, 5000 and a final 2000 after the loop.
                    If dt.Rows.Count = 5000 Then
                        InsertBulk(BookName, dt)
                        dt.Rows.Clear()
                    End If
                Next
                ' The final flush writes whatever is left, including an empty table when the row
                ' count was an exact multiple of 5000.
                InsertBulk(BookName, dt)
                ' UpdateBulk runs once after all rows are inserted so NUM_DOC and the folio
                ' counter cover the whole load.
                UpdateBulk(BookName)
            End Using
            ' Only a transaction opened here is committed; a caller's shared transaction is left
            ' for the caller to commit or roll back.
            If ownConnections IsNot Nothing Then ownConnections.CloseWithCommit()
            Return 1
        Catch ex As Exception
            If ownConnections IsNot Nothing Then ownConnections.CloseWithRollBack()
            Dim Message As String = String.Format("Save {0}: {1}", BookName, ex.Message)
            ' The message is written to the console before rethrowing, so a console host sees
            ' which book failed.
            Console.WriteLine(Message)
            Throw New Exception(Message)

        End Try


    End Function
    ''' <summary>
    ''' True only when the row has a Clave column whose value is DBNull or an empty string. A Clave
    ''' of " " is not treated as empty.
    ''' </summary>
    Private Function HasEmptyClave(rw As DataRow) As Boolean
        If rw.Table.Columns.Contains("Clave") Then
            If IsDBNull(rw("Clave")) OrElse String.IsNullOrEmpty(CStr(rw("Clave"))) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Empties the book's header table with TRUNCATE. Without a shared eBook connection it uses its
    ''' own connection, so the truncate takes effect at once and cannot be undone by a later
    ''' failure. With one, it joins the shared transaction.
    ''' </summary>
    Private Sub TruncateBookTable(BookName As String)
        Try
            Dim headerName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}).GetHeaderTableName(BookName)
            If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                Using cnn As New SqlConnection
                    cnn.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                    cnn.Open()
                    Dim cmd = New SqlCommand("Truncate table " & headerName, cnn)
                    cmd.ExecuteNonQuery()
                    cnn.Close()
                End Using
            Else
                Dim cmd = New SqlCommand("Truncate table " & headerName, SqlHelper.CHKConnections.ConnectionEbook, SqlHelper.CHKConnections.TransactionEbook)
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("TruncateBookTable; {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Writes data into the book's header table with SqlBulkCopy. It uses the shared eBook
    ''' connection and transaction when present, otherwise a new connection from the system
    ''' connection string. With no column mappings, columns are matched by position, so data must
    ''' keep the table's column order.
    ''' </summary>
    Private Sub InsertBulk(BookName As String, data As DataTable)
        Try
            Dim headerName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}).GetHeaderTableName(BookName)
            If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                Using sbc As New SqlBulkCopy([GLOBAL].CONFIG.SystemConnectionString)
                    sbc.DestinationTableName = headerName
                    sbc.WriteToServer(data)
                    sbc.Close()
                End Using
            Else
                Using sbc As New SqlBulkCopy(SqlHelper.CHKConnections.ConnectionEbook, SqlBulkCopyOptions.[Default], SqlHelper.CHKConnections.TransactionEbook)
                    sbc.DestinationTableName = headerName
                    sbc.WriteToServer(data)
                    sbc.Close()
                End Using
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("InsertBulk: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Renumbers the loaded rows and advances the book's folio counter in one batch of two
    ''' statements. For example, rows with CVE_ENC 1 to 250 get NUM_DOC 1 to 250, and FOL_ACT for
    ''' this book becomes 251. On an empty table MAX returns NULL, so FOL_ACT becomes NULL.
    ''' </summary>
    Private Sub UpdateBulk(BookName As String)
        Try
            Dim headerName As String = (New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString}).GetHeaderTableName(BookName)
            Dim book = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(BookName)
            Dim CveBlq As String = CStr(book.Id)
            ' The book id is concatenated as a number, so the WHERE clause compares CVE_BLOQ with
            ' the numeric id.
            Dim strSQL As String = "UPDATE " & headerName & " SET NUM_DOC = CVE_ENC " &
                "UPDATE dbCONF_BLOQ SET FOL_ACT = (select MAX(num_doc)+1 from " & headerName & ") WHERE CVE_BLOQ = " & CveBlq
            If SqlHelper.CHKConnections Is Nothing OrElse SqlHelper.CHKConnections.ConnectionEbook Is Nothing Then
                Using cnn As New SqlConnection
                    cnn.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                    cnn.Open()
                    Dim cmd = New SqlCommand(strSQL, cnn)
                    cmd.ExecuteNonQuery()
                    cnn.Close()
                End Using
            Else
                Dim cmd = New SqlCommand(strSQL, SqlHelper.CHKConnections.ConnectionEbook, SqlHelper.CHKConnections.TransactionEbook)
                cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateBulk: {0}", ex.Message))
        End Try


    End Sub

    ''' <summary>
    ''' Shows the wait form over currentForm on first use and caches Default in
    ''' _splashScreenManager. Later calls only re-show the cached form when it is hidden, even if
    ''' currentForm differs.
    ''' </summary>
    Private Sub ShowSplashScreen(currentForm As Form)
        If _splashScreenManager Is Nothing Then
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(currentForm, GetType(WaitForm1), True, True, False)
            _splashScreenManager = DevExpress.XtraSplashScreen.SplashScreenManager.Default
        End If
        If _splashScreenManager IsNot Nothing Then
            If Not _splashScreenManager.IsSplashFormVisible Then
                _splashScreenManager.ShowWaitForm()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ensures a wait form exists, opening one on a new, never-displayed Form if needed, and sets
    ''' its description. The False argument stops ShowForm from throwing when a form is already
    ''' open, so this can be called before every step.
    ''' </summary>
    Private Sub SetDescriptionMessageToSplash(description As String)
        DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Form, GetType(WaitForm1), True, True, False)
        DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription(description)
    End Sub
    ''' <summary>
    ''' Closes the wait form only when Default exists and the form is visible, so extra calls after
    ''' it is closed do nothing.
    ''' </summary>
    Private Sub CloseSplash()
        If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the next letter after the highest letter already used by other numeric fields in the
    ''' same template section. It returns "A" when there are none, and stays at "Z" once Z is
    ''' reached, so several fields can end up with Z. For example, with other letters A, C and B,
    ''' the highest is C and the result is D.
    ''' </summary>
    Private Function GetLetterForNumberField(fieldName As String, templateId As Integer, section As String) As String
        Try
            ' The field itself is excluded by name, so a field whose letter is being reassigned
            ' does not count its own letter.
            Dim fields = From Field As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields In CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection.getTemplateFields(templateId, section)
                         Where Field.FieldType = "NUMERO" And Field.FieldName <> fieldName
                         Select Field
            If fields Is Nothing OrElse fields.Count <= 0 Then
                Return "A"
            Else
                Dim lettersOcupped As List(Of CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields) = fields.ToList
                ' Fields with empty letters are ignored when choosing the highest one. If every
                ' other numeric field lacks a letter, the result is "A".
                Dim fieldLastLetter = lettersOcupped.OrderBy(Function(f) f.Letter).ToList.LastOrDefault(Function(f) Not String.IsNullOrEmpty(f.Letter))
                If fieldLastLetter Is Nothing Then
                    Return "A"
                Else
                    Dim abecedario() As Char = "ABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray
                    ' Trim and ToUpper let a stored " c" count as C before its position in the
                    ' alphabet is looked up.
                    Dim indexLetter = Array.IndexOf(abecedario, Convert.ToChar(fieldLastLetter.Letter.Trim.ToUpper))
                    If indexLetter = 25 Then
                        Return "Z"
                    Else
                        Return abecedario(indexLetter + 1)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetLetterForNumberField: {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
