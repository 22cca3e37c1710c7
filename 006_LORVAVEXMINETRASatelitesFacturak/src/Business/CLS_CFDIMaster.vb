' Creates and fills the CFDI and CCE catalog books, then adjusts the related templates,
' comprobante operation types, a menu option and a ribbon shortcut. DescargarCatalogosCfdi33 is
' the full path: it runs ActualizarBooksCFDI33 to verify the book structures and create the helps,
' adjusts the client and product templates, and then reloads each catalog through SaveCatalogo.
' SaveCatalogo opens one connection and one transaction per catalog and hands that transaction to
' TruncateLista, BulkIns and UpdateBulk in that order, so each catalog is replaced whole or left
' untouched. Template field changes loop over the series list and edit the template of each
' series' book. The class holds no fields, and each method creates the business objects it needs.
#Region " Imports "

Imports CoreFoundation = LORVAVEX.MINETRA.CoreFoundation
Imports CoreFoundationElements = LORVAVEX.MINETRA.CoreFoundation.Elements
Imports CoreFoundationEstuder = LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports System.Data.SqlClient
Imports DevExpress.XtraSplashScreen
Imports System.Globalization
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Documentos.Complementos
Imports Satelites = LORVAVEX.MINETRA.Satelites

#End Region


Namespace Business
Public Class CLS_CFDIMaster

    ''' <summary>
    ''' Runs the whole setup and catalog reload. ActualizarBooksCFDI33 is called with rethrow True,
    ''' so a failure there jumps straight to this method's catch and no catalog is loaded. The two
    ''' template updates after it catch and report their own errors, so they never stop the
    ''' sequence. Each SaveCatalogo commits its own transaction, so when one catalog fails, the
    ''' catalogs saved before it stay loaded and the ones after it are not attempted.
    ''' </summary>
    Public Sub DescargarCatalogosCfdi33(form As Form)
        Dim mBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Try
            ' SaveCatalogo looks up each book's header table and Id by name, so the structures
            ' verified here have to exist before any catalog is written.
            ActualizarBooksCFDI33(form, True)
            ActualizarBookClientesCfdi333()
            ActualizarBookProductosCfdi333()

            ' One business object per catalog; each one supplies the rows for its book through
            ' GetData. This group and the CCE group below match the lists in
            ' ActualizarBooksCFDI33.
            Dim mCFDIAduanaBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIAduanaBAL
            Dim mCFDIClaveProdServBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveProdServBAL
            Dim mCFDIClaveUnidadBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveUnidadBAL
            Dim mCFDICodigoPostalBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostalBAL
            Dim mCFDICodigoPostal2BAL As New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostal2BAL
            Dim mCFDIFormaPagoBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIFormaPagoBAL
            Dim mCFDIImpuestoBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIImpuestoBAL
            Dim mCFDIMetodoPagoBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIMetodoPagoBAL
            Dim mCFDIMonedaBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIMonedaBAL
            Dim mCFDINumPedimentoAduanaBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
            Dim mCFDIPaisBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIPaisBAL
            Dim mCFDIPatenteAduanalBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIPatenteAduanalBAL
            Dim mCFDIRegimenFiscalBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIRegimenFiscalBAL
            Dim mCFDITipoComprobanteBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoComprobanteBAL
            Dim mCFDITipoFactorBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoFactorBAL
            Dim mCFDITipoRelacionBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoRelacionBAL
            Dim mCFDIUsoCfdiBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIUsoCfdiBAL

            Dim mCCEColoniaBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEColoniaBAL
            Dim mCCEEstadoBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEEstadoBAL
            Dim mCCEIncotermBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEIncotermBAL
            Dim mCCELocalidadBAL As New Satelites.Facturak.BusinessLayer.CLS_CCELocalidadBAL
            Dim mCCEMotivoTrasladoBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEMotivoTrasladoBAL
            Dim mCCEMunicipioBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEMunicipioBAL
            Dim mCCEUnidadAduanaBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEUnidadAduanaBAL
            Dim mCCEFraccionArancelariaBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEFraccionArancelariaBAL

            ' The wait form is opened again because ActualizarBooksCFDI33 closes its own form
            ' before it returns successfully.
            SplashScreenManager.ShowForm(form, GetType(CoreFoundation.WaitForm1), True, True, False)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIAduana")
            ' The name passed here must be the book's registered name, because SaveCatalogo uses
            ' it to find both the header table and the book Id.
            SaveCatalogo("CFDIAduana", mCFDIAduanaBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIClaveProdServ")
            SaveCatalogo("CFDIClaveProdServ", mCFDIClaveProdServBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIClaveUnidad")
            SaveCatalogo("CFDIClaveUnidad", mCFDIClaveUnidadBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDICodigoPostal")
            SaveCatalogo("CFDICodigoPostal", mCFDICodigoPostalBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDICodigoPostal2")
            SaveCatalogo("CFDICodigoPostal2", mCFDICodigoPostal2BAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIFormaPago")
            SaveCatalogo("CFDIFormaPago", mCFDIFormaPagoBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIImpuesto")
            SaveCatalogo("CFDIImpuesto", mCFDIImpuestoBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIMetodoPago")
            SaveCatalogo("CFDIMetodoPago", mCFDIMetodoPagoBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIMoneda")
            SaveCatalogo("CFDIMoneda", mCFDIMonedaBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDINumPedimentoAduana")
            SaveCatalogo("CFDINumPedimentoAduana", mCFDINumPedimentoAduanaBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIPais")
            SaveCatalogo("CFDIPais", mCFDIPaisBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIPatenteAduanal")
            SaveCatalogo("CFDIPatenteAduanal", mCFDIPatenteAduanalBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIRegimenFiscal")
            SaveCatalogo("CFDIRegimenFiscal", mCFDIRegimenFiscalBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDITipoComprobante")
            SaveCatalogo("CFDITipoComprobante", mCFDITipoComprobanteBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDITipoFactor")
            SaveCatalogo("CFDITipoFactor", mCFDITipoFactorBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDITipoRelacion")
            SaveCatalogo("CFDITipoRelacion", mCFDITipoRelacionBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIUsoCfdi")
            SaveCatalogo("CFDIUsoCfdi", mCFDIUsoCfdiBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEColonia")
            SaveCatalogo("CCEColonia", mCCEColoniaBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEEstado")
            SaveCatalogo("CCEEstado", mCCEEstadoBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEIncoterm")
            SaveCatalogo("CCEIncoterm", mCCEIncotermBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCELocalidad")
            SaveCatalogo("CCELocalidad", mCCELocalidadBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEMotivoTraslado")
            SaveCatalogo("CCEMotivoTraslado", mCCEMotivoTrasladoBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEMunicipio")
            SaveCatalogo("CCEMunicipio", mCCEMunicipioBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEUnidadAduana")
            SaveCatalogo("CCEUnidadAduana", mCCEUnidadAduanaBAL.GetData)

            SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEFraccionArancelaria")
            ' Last catalog; the wait form is closed only after every catalog has been saved.
            SaveCatalogo("CCEFraccionArancelaria", mCCEFraccionArancelariaBAL.GetData)

            SplashScreenManager.CloseForm()
        Catch ex As Exception
            ' False keeps CloseForm from throwing when no wait form is open at the moment of the
            ' failure.
            SplashScreenManager.CloseForm(False)
            ' A catalog failure already carries the "Catalogos.Save" prefix and the book name from
            ' SaveCatalogo, so the message shows which catalog stopped the load.
            MessageBox.Show($"DescargarCatalogosCfdi33: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Edits the CveCtaContable field of section "E" in the eClient book's template. It attaches
    ''' the help returned by GetHelp_CuentaNivel8, makes the field visible and optional, and places
    ''' it at 600,271 with tab index 120. Only the first matching field is changed. Any exception is
    ''' shown in a message box and not rethrown, so DescargarCatalogosCfdi33 carries on.
    ''' </summary>
    Public Sub ActualizarBookClientesCfdi333()
        Try
            Dim mHeaderTableName As String = ""

            mHeaderTableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eClient")

            ' Both comparisons test for an empty name. In VB a Nothing string also compares equal
            ' to "", so a missing header table name skips the update as well.
            If mHeaderTableName <> String.Empty AndAlso mHeaderTableName <> "" Then
                Dim mBookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eClient")
                ' This object serves only as a search key: FindBy matches on name, section and
                ' template. The instance FindBy returns is the one that gets edited and saved.
                Dim mField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {
                    .FieldName = "CveCtaContable",
                    .SectionType = "E"c,
                    .TemplateId = mBookInfo.TemplateId
                }

                Dim mFieldCollection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mField)

                If mFieldCollection IsNot Nothing AndAlso mFieldCollection.Count > 0 Then
                    With mFieldCollection.Item(0)
                        .HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8()
                        .Hide = False
                        .isMandatory = False
                        .Coord_X = 600
                        .Coord_Y = 271
                        .TabIndex = 120
                        ' Save writes the changes back; edits made without it stay on the
                        ' in-memory object only.
                        .Save()
                    End With
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"ActualizarBookClientesCFDI33: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same lookup pattern as the client method, applied to the eProduct template in
    ''' section "E". CveCtaContable is made visible and optional and moved to 600,271 with tab index
    ''' 120; no help is attached in this case. CveDeptoContable becomes mandatory. ClaveProdServ and
    ''' ClaveUnidad become mandatory and have their BaseField cleared. A field that is not found is
    ''' skipped and the other fields are still handled, but an exception ends the method at that
    ''' point with a message box.
    ''' </summary>
    Public Sub ActualizarBookProductosCfdi333()
        Try
            Dim mHeaderTableName As String = ""

            mHeaderTableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct")

            If mHeaderTableName <> String.Empty AndAlso mHeaderTableName <> "" Then
                Dim mBookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eProduct")
                Dim mField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {
                    .FieldName = "CveCtaContable",
                    .SectionType = "E"c,
                    .TemplateId = mBookInfo.TemplateId
                }

                Dim mFieldCollection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mField)

                If mFieldCollection IsNot Nothing AndAlso mFieldCollection.Count > 0 Then
                    With mFieldCollection.Item(0)
                        .Hide = False
                        .isMandatory = False
                        .Coord_X = 600
                        .Coord_Y = 271
                        .TabIndex = 120
                        .Save()
                    End With
                End If

                Dim mFieldCveDeptoContable As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {
                    .FieldName = "CveDeptoContable",
                    .SectionType = "E"c,
                    .TemplateId = mBookInfo.TemplateId
                }

                Dim mFieldCollectionDepto = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mFieldCveDeptoContable)
                If mFieldCollectionDepto IsNot Nothing AndAlso mFieldCollectionDepto.Count > 0 Then
                    With mFieldCollectionDepto.Item(0)
                        .isMandatory = True
                        .Save()
                    End With
                End If

                'ClaveProdServ
                Dim mFieldClaveProductoBook As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {
                    .FieldName = "ClaveProdServ",
                    .SectionType = "E"c,
                    .TemplateId = mBookInfo.TemplateId
                }
                Dim mClaveProductoFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mFieldClaveProductoBook)
                If mClaveProductoFields IsNot Nothing AndAlso mClaveProductoFields.Count > 0 Then
                    ' The search key is swapped for the stored field that was found, so the edits
                    ' and Save apply to that field.
                    mFieldClaveProductoBook = mClaveProductoFields(0)
                    With mFieldClaveProductoBook
                        .isMandatory = True
                        ' Clearing BaseField detaches the field from whatever base field it had
                        ' before it was made mandatory.
                        .BaseField = Nothing
                        .Save()
                    End With
                End If

                'ClaveUnidad
                Dim mFieldClaveUnidadBook As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {
                    .FieldName = "ClaveUnidad",
                    .SectionType = "E"c,
                    .TemplateId = mBookInfo.TemplateId
                }
                Dim mClaveUnidadFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mFieldClaveUnidadBook)
                If mClaveUnidadFields IsNot Nothing AndAlso mClaveUnidadFields.Count > 0 Then
                    mFieldClaveUnidadBook = mClaveUnidadFields(0)
                    With mFieldClaveUnidadBook
                        .isMandatory = True
                        .BaseField = Nothing
                        .Save()
                    End With
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"ActualizarBookProductosCFDI33: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' This creates or verifies every catalog book structure, then the lookup helps that point at
    ''' those books, then the template field changes, operation types, menu option and ribbon
    ''' shortcut. The helps are created after VerifyStruct, which has received every structure
    ''' first. Any failure skips the rest of the steps and the CloseForm call; it is shown in a
    ''' message box, or passed on to the caller when rethrow is True.
    ''' </summary>
    Public Sub ActualizarBooksCFDI33(form As Form, Optional rethrow As Boolean = False)
        Dim mBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book

        Try
            ' This application name is handed to every GetBookStructure call below.
            Dim mAppName = "Facturak"
            Dim mBookStructures As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
            Dim mVerify As New Satelites.Facturak.BusinessLayer.AssemblyStructures.CLS_eFacturacion

            ' The final False lets ShowForm return without an error when a wait form is already
            ' open.
            SplashScreenManager.ShowForm(form, GetType(CoreFoundation.WaitForm1), True, True, False)

            Dim mWaitForm = SplashScreenManager.Default
            ' When the default manager exists but shows nothing, ShowWaitForm displays it. The
            ' first description is set only once the form is actually visible.
            If mWaitForm IsNot Nothing AndAlso Not mWaitForm.IsSplashFormVisible Then
                mWaitForm.ShowWaitForm()
            End If

            If mWaitForm IsNot Nothing AndAlso mWaitForm.IsSplashFormVisible Then
                mWaitForm.SetWaitFormDescription("Creando Books CFDI Versión 3.3")
            End If

            Dim mCFDIAduanaBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIAduanaBAL
            Dim mCFDIClaveProdServBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveProdServBAL
            Dim mCFDIClaveUnidadBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveUnidadBAL
            Dim mCFDICodigoPostalBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostalBAL
            Dim mCFDICodigoPostal2BAL As New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostal2BAL
            Dim mCFDIFormaPagoBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIFormaPagoBAL
            Dim mCFDIImpuestoBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIImpuestoBAL
            Dim mCFDIMetodoPagoBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIMetodoPagoBAL
            Dim mCFDIMonedaBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIMonedaBAL
            Dim mCFDINumPedimentoAduanaBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
            Dim mCFDIPaisBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIPaisBAL
            Dim mCFDIPatenteAduanalBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIPatenteAduanalBAL
            Dim mCFDIRegimenFiscalBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIRegimenFiscalBAL
            Dim mCFDITipoComprobanteBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoComprobanteBAL
            Dim mCFDITipoFactorBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoFactorBAL
            Dim mCFDITipoRelacionBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoRelacionBAL
            Dim mCFDIUsoCfdiBAL As New Satelites.Facturak.BusinessLayer.CLS_CFDIUsoCfdiBAL

            Dim mCCEColoniaBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEColoniaBAL
            Dim mCCEEstadoBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEEstadoBAL
            Dim mCCEIncotermBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEIncotermBAL
            Dim mCCELocalidadBAL As New Satelites.Facturak.BusinessLayer.CLS_CCELocalidadBAL
            Dim mCCEMotivoTrasladoBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEMotivoTrasladoBAL
            Dim mCCEMunicipioBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEMunicipioBAL
            Dim mCCEUnidadAduanaBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEUnidadAduanaBAL
            Dim mCCEFraccionArancelariaBAL As New Satelites.Facturak.BusinessLayer.CLS_CCEFraccionArancelariaBAL

            ' Structures are added in the same order in which DescargarCatalogosCfdi33 loads the
            ' catalogs: 17 CFDI books followed by 8 CCE books.
            mBookStructures.Add(mCFDIAduanaBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIClaveProdServBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIClaveUnidadBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDICodigoPostalBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDICodigoPostal2BAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIFormaPagoBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIImpuestoBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIMetodoPagoBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIMonedaBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDINumPedimentoAduanaBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIPaisBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIPatenteAduanalBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIRegimenFiscalBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDITipoComprobanteBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDITipoFactorBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDITipoRelacionBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCFDIUsoCfdiBAL.GetBookStructure(mAppName))

            mBookStructures.Add(mCCEColoniaBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCEEstadoBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCEIncotermBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCELocalidadBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCEMotivoTrasladoBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCEMunicipioBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCEUnidadAduanaBAL.GetBookStructure(mAppName))
            mBookStructures.Add(mCCEFraccionArancelariaBAL.GetBookStructure(mAppName))

            ' All 25 structures go to VerifyStruct in a single call, together with the wait form
            ' manager this method opened.
            mVerify.VerifyStruct(mBookStructures, SplashScreenManager.Default)

            'Ayuda de Catalogo CFDIClaveProdServAyuda en Catalogo de Productos
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Productos")
            mCFDIClaveProdServBAL.GetOrCreateClaveProdServAyuda()

            'Ayuda de Catalogo CFDIClaveProdServAyudaDET en Prefacturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Prefactura")
            ' The DET variants are the helps for the detail lines of the pre-invoice template, as
            ' the wait form text states, while the call above targets the product template.
            mCFDIClaveProdServBAL.GetOrCreateClaveProdServAyudaDET()

            'Ayuda de Catalogo CFDIClaveUnidadAyuda en Catalogo de Productos
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Productos")
            mCFDIClaveUnidadBAL.GetOrCreateClaveUnidadAyuda()

            ' Ayuda de Catalogo CFDIClaveUnidadAyudaDET en Prefacturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Prefactura")
            mCFDIClaveUnidadBAL.GetOrCreateClaveUnidadAyudaDET()

            'Bind las series a su campo correspondiente
            BindingPorcentajeIVAPrefactura()

            'Ayuda de Catalogo CFDIFormaPago en Prefacturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de CFDIFormaPago en plantilla de Prefactura")
            mCFDIFormaPagoBAL.GetOrCreateFormaPagoAyuda()

            'Ayuda de Catalogo CFDIMetodoPago en Prefacturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de CFDIMetodoPago en plantilla de Prefactura")
            mCFDIMetodoPagoBAL.GetOrCreateMetodoPagoAyuda()

            'Ayuda de Catalogo CFDIMoneda en Prefacturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIMoneda en plantilla de Prefactura")
            mCFDIMonedaBAL.GetOrCreateMonedaAyuda()

            'Ayuda de Catalogo CFdiPais en Clientes
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIPais en plantilla de Clientes")
            mCFDIPaisBAL.GetOrCreatePaisAyuda()

            'Ayuda de Catalogo CFdiPais en Facturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIPais en plantilla de Prefactura")
            mCFDIPaisBAL.GetOrCreatePaisPefacturaAyuda()

            'Ayuda de Catalogo CFdiUsoCfdi en Clientes
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Clientes")
            mCFDIUsoCfdiBAL.GetOrCreateUsoCFDIAyuda()

            'Ayuda de Catalogo CFdiUsoCfdi en Facturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Prefactura")
            mCFDIUsoCfdiBAL.GetOrCreateUsoCFDIPefacturaAyuda()

            'Ayuda de Catalogo CFDITipoFactor en Facturas
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDITipoFactor en plantilla de Prefactura")
            mCFDITipoFactorBAL.GetOrCreateTipoFactorPefacturaAyuda()

            'Ayuda de Catalogo CCEColonia en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEColonia en plantilla de Comercio Exterior")
            mCCEColoniaBAL.GetOrCreateCCEColoniaAyuda()

            'Ayuda de Catalogo CCEEstado en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEEstado en plantilla de Comercio Exterior")
            mCCEEstadoBAL.GetOrCreateCCEEstadoAyuda()

            'Ayuda de Catalogo CCELocalidad en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCELocalidad en plantilla de Comercio Exterior")
            mCCELocalidadBAL.GetOrCreateCCELocalidadAyuda()

            'Ayuda de Catalogo CCEMotivoTraslado en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEMotivoTraslado en plantilla de Comercio Exterior")
            mCCEMotivoTrasladoBAL.GetOrCreateCCEMotivoTrasladoAyuda()

            'Ayuda de Catalogo CCEMunicipio en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEMunicipio en plantilla de Comercio Exterior")
            mCCEMunicipioBAL.GetOrCreateCCEMunicipioAyuda()

            'Ayuda de Catalogo CCEUnidadAduana en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEUnidadAduana en plantilla de Comercio Exterior")
            mCCEUnidadAduanaBAL.GetOrCreateCCEUnidadAduanaAyuda()

            'Ayuda de Catalogo CCEIncoterm en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEIncoterm en plantilla de Comercio Exterior")
            mCCEIncotermBAL.GetOrCreateCCEIncotermAyuda()

            'Ayuda de Catalogo CCEFraccionArancelaria en Comercio Exterior
            SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEFraccionArancelaria en plantilla de Comercio Exterior")
            mCCEFraccionArancelariaBAL.GetOrCreateCCEFraccionArancelariaAyuda()

            'Actualizacion de campos de plantilla
            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo CondicionesDePago")
            ' From here on, each call edits one field in the template of every series' book. The
            ' arguments are section, field name, hide, mandatory, default value, description and
            ' formula; an empty string leaves the stored value unchanged.
            UpdateFieldToPrefacturaCFDI33("E", "CondicionesPago", False, False, "", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaTraslado")
            UpdateFieldToPrefacturaCFDI33("E", "numIVA", True, False, "", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo MotivoDescuento")
            UpdateFieldToPrefacturaCFDI33("E", "MotivoDescuento", True, False, "", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo deDescuento")
            UpdateFieldToPrefacturaCFDI33("E", "deDescuento", True, False, "", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo TOT_Importe")
            ' TOT_Importe gets only a new description, SubTotal, along with its hide and mandatory
            ' flags.
            UpdateFieldToPrefacturaCFDI33("E", "TOT_Importe", False, False, "", "SubTotal", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaCalculado")
            ' The formula text is copied into the field as given and replaces any formula stored
            ' there.
            UpdateFieldToPrefacturaCFDI33("E", "IvaCalculado", False, False, "", "", "AN*1")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo Descuento")
            UpdateFieldToPrefacturaCFDI33("E", "Descuento", False, False, "", "", "AM*1")

            'Campos de Detalle
            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo Descuento Detalle")
            ' The detail fields get a default of "0". A non-empty default is the only way this
            ' helper changes DefaultValue.
            UpdateFieldToPrefacturaCFDI33("D", "DescuentoDET", False, False, "0", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaPorciento Detalle")
            UpdateFieldToPrefacturaCFDI33("D", "IvaPorcientoDET", False, False, "0", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaImporte Detalle")
            UpdateFieldToPrefacturaCFDI33("D", "IvaImporteDET", False, False, "0", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo ClaveProducto")
            UpdateFieldToPrefacturaCFDI33("D", "ClaveProducto", False, True, "", "", "")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo Moneda")
            ' The trailing 45 and 185 move Moneda. Calls without coordinates keep each field where
            ' it is, because only positive coordinates are applied.
            UpdateFieldToPrefacturaCFDI33("E", "Moneda", False, True, "", "", "", 45, 185)

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando campo TotalAPagar")
            ' The NotaCredito variant touches only series whose OperationType is Egreso, so
            ' TotalAPagar and Importe change only in those templates.
            UpdateFieldToPrefacturaCFDI33NotaCredito("E", "TotalAPagar", False, False, "", "", "I-F+J", 633, 263)

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando campo Importe")
            UpdateFieldToPrefacturaCFDI33NotaCredito("D", "Importe", False, False, "", "", "B*C")

            SplashScreenManager.Default.SetWaitFormDescription("Actualizando Book eFact_OperType")

            ' Each comprobante type is found by its description and given an operation type. Two
            ' descriptions map to Factura and two to Pago, and a description with no match is
            ' skipped.
            UpdateBookOperType("FACTURAS", TipoOperacion.Factura)
            UpdateBookOperType("NOTAS DE CRÉDITO", TipoOperacion.NotaCredito)
            UpdateBookOperType("FACTURAS RECIBIDAS", TipoOperacion.Factura)
            UpdateBookOperType("RETENCIONES", TipoOperacion.Retencion)
            UpdateBookOperType("TRASLADOS", TipoOperacion.Traslado)
            UpdateBookOperType("PAGOS", TipoOperacion.Pago)
            UpdateBookOperType("PAGOS RECIBIDOS", TipoOperacion.Pago)
            UpdateBookOperType("ANTICIPOS", TipoOperacion.Anticipos)

            Dim mOperacionBAL As New CLS_OperacionBAL
            mOperacionBAL.AlterFieldClaveProductoToPrefacturas()

            SplashScreenManager.Default.SetWaitFormDescription("Creando nuevas opciones de menú")

            ' AddItemToMenu swallows its own errors, so a failed menu option never reaches this
            ' method's catch.
            AddItemToMenu("Configuracion Básica", "Control de Folios", "EXE", "&USR &PASS AE3")

            Dim mRecepcionPagosBAL As New Satelites.Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL
            ' The emitted-payments menu entry needs the subset Id; when no subset comes back, that
            ' menu step is skipped.
            Dim mPagosEmitidosSub = mRecepcionPagosBAL.GetOrCreateSubset()

            If mPagosEmitidosSub IsNot Nothing Then AddItemToMenu("Diaria", "Pagos Emitidos", "SUBSET", mPagosEmitidosSub.Id.ToString)

            SplashScreenManager.Default.SetWaitFormDescription("Creando Accesos Rápidos")
            ' The ribbon step looks up the option "Pagos Emitidos" by name in the menu options
            ' table, so it depends on the menu step above. Unlike AddItemToMenu, a failure here
            ' reaches this method's catch.
            AddItemToRibbon("Operación Diaria", "Pagos Emitidos")

            SplashScreenManager.CloseForm()
        Catch ex As Exception
            ' Throw without an argument passes the original exception on with its stack trace. The
            ' wait form stays open, and DescargarCatalogosCfdi33 closes it in its own catch.
            If rethrow Then Throw
            MessageBox.Show($"ActualizarBooksCFDI33: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces every row of a catalog book's header table with the rows of tb. It reads the
    ''' table's schema, builds one new row per source row stamped with the book Id, NUM_DOC 0,
    ''' today's date and the user SISTEMA, and then copies each source column into that row by name.
    ''' Returns 1 on success. On failure it writes the message to the console and throws a new
    ''' exception whose message names the book.
    ''' </summary>
    Public Function SaveCatalogo(BookName As String, tb As DataTable) As Integer
        ' The connection lasts for the whole method and is disposed in Finally on every path.
        Dim mConnection As New SqlConnection(Procnasa.GLOBAL.CONFIG.SystemConnectionString)
        Try
            Dim mHeaderTableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
            ' The query is used only for its schema. Fill runs after TruncateLista in the same
            ' transaction, so it returns the table's columns and no rows.
            Dim mSql As String = String.Format("select * from {0} where num_doc >= 0", mHeaderTableName)
            ' The book Id, converted to text, goes into CVE_BLOQ of every row.
            Dim mCveBloq As String = CStr(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName).Id)
            ' Today's date, reduced to its date part and written with a two-digit day, a two-digit
            ' month and a four-digit year separated by slashes. The trip through ToShortDateString
            ' and CDate uses the current culture in both directions.
            Dim mFechaTrabajo As String = CDate(DateTime.Now.ToShortDateString).ToString("dd/MM/yyyy", DateTimeFormatInfo.InvariantInfo)

            mConnection.Open()
            ' Every command below is given this transaction, because SqlClient rejects a command
            ' on a connection that has a pending local transaction unless the command is enlisted
            ' in it.
            Dim mTransaction As SqlTransaction = mConnection.BeginTransaction()
            ' The table is emptied before its schema is read and the rows are inserted, so the new
            ' catalog never mixes with the old rows.
            TruncateLista(BookName, mTransaction)

            Dim mDataAdapter As SqlDataAdapter = New SqlDataAdapter(New SqlCommand(mSql, mConnection, mTransaction))
            Using mCommand As SqlCommandBuilder = New SqlCommandBuilder(mDataAdapter)

                ' Brackets quote table and column names in the commands the builder generates.
                mCommand.QuotePrefix = "["
                mCommand.QuoteSuffix = "]"
                mDataAdapter.InsertCommand = mCommand.GetInsertCommand(True).Clone
                mDataAdapter.DeleteCommand = mCommand.GetDeleteCommand(True).Clone
                mDataAdapter.UpdateCommand = mCommand.GetUpdateCommand(True).Clone

                Dim mSearch As New DataTable("Search")
                ' After Fill, mSearch has the header table's columns in table order, and BulkIns
                ' depends on that order.
                mDataAdapter.Fill(mSearch)

                For Each dr As DataRow In tb.Rows
                    Dim mRow = mSearch.NewRow
                    ' These four columns are set first. When tb has a column with one of these
                    ' names, the copy loop below overwrites the stamped value.
                    mRow("CVE_BLOQ") = mCveBloq
                    mRow("NUM_DOC") = 0
                    mRow("FHA_ALTA") = mFechaTrabajo
                    mRow("USUARIO") = "SISTEMA"
                    ' Every column of tb must exist in the header table under the same name;
                    ' otherwise the indexer throws and the whole catalog save fails.
                    For Each dc As DataColumn In dr.Table.Columns
                        mRow(dc.ColumnName) = dr(dc.ColumnName)
                    Next
                    mSearch.Rows.Add(mRow)
                Next

                ' The order matters. UpdateBulk numbers the rows and moves the folio, so it must
                ' run after the insert, in the same transaction.
                BulkIns(BookName, mSearch, mTransaction)
                UpdateBulk(BookName, mTransaction)
                mTransaction.Commit()
            End Using

            Return 1
        Catch ex As Exception
            ' Only the message of the original exception is kept. The book name is added so the
            ' message box in DescargarCatalogosCfdi33 shows which catalog failed.
            Dim mMessage As String = String.Format("Catalogos.Save {0}: {1}", BookName, ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        Finally
            ' Closing the connection rolls back a transaction that was not committed, so a
            ' failed save leaves the catalog's old rows in place.
            mConnection.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Empties the header table of the named book on the caller's connection and inside the
    ''' caller's transaction, so a later rollback restores the rows. The table name from
    ''' GetHeaderTableName is placed directly into the statement text.
    ''' </summary>
    Public Sub TruncateLista(BookName As String, mTransaction As SqlTransaction)
        Dim mm As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
        Dim sm As New SqlCommand("Truncate table " + mm, mTransaction.Connection, mTransaction)
        sm.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes every row of dt to the book's header table with SqlBulkCopy, on the caller's
    ''' connection and transaction. No column mappings are set, so columns are matched by position.
    ''' dt must therefore hold the destination's columns in the same order, which SaveCatalogo
    ''' ensures by filling dt from select * on the same table.
    ''' </summary>
    Public Sub BulkIns(BookName As String, dt As DataTable, mTransaction As SqlTransaction)
        Dim mm As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
        Using mBulk As New SqlBulkCopy(mTransaction.Connection, SqlBulkCopyOptions.Default, mTransaction)
            mBulk.DestinationTableName = mm
            mBulk.WriteToServer(dt)
            mBulk.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Sends one batch with two statements. The first sets each row's NUM_DOC to its CVE_ENC. The
    ''' second sets FOL_ACT in dbCONF_BLOQ for this book to the highest NUM_DOC plus one. For
    ''' example, if the highest CVE_ENC is 250, the top NUM_DOC becomes 250 and FOL_ACT becomes 251.
    ''' When the table is empty, MAX returns NULL and FOL_ACT is set to NULL.
    ''' </summary>
    Public Sub UpdateBulk(BookName As String, mTransaction As SqlTransaction)
        Dim mm As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Procnasa.GLOBAL.CONFIG.SystemConnectionString}.GetHeaderTableName(BookName)
        Dim cve_bloq As String = CStr(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(BookName).Id)
        Dim sd As New SqlCommand("UPDATE " + mm + " SET NUM_DOC = CVE_ENC UPDATE dbCONF_BLOQ SET FOL_ACT = (select MAX(num_doc)+1 from " + mm + ") WHERE CVE_BLOQ = @CveBloq", mTransaction.Connection, mTransaction)
        ' Only the book key is passed as a parameter; the table name is part of the command text.
        sd.Parameters.AddWithValue("@CveBloq", cve_bloq)
        sd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' For the template of each series' book, binds the detail field IvaPorcientoDET to the product
    ''' field Impuesto, takes the binding table from the product business object, and makes the
    ''' field editable and definitive. Templates that lack the field are skipped. When several
    ''' series share a book, the same field is found and saved again with the same values.
    ''' </summary>
    Public Sub BindingPorcentajeIVAPrefactura()
        Dim mBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim mSerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim mSeries = mSerieBAL.GetSeries()
        For Each s In mSeries
            Dim mBookInfo = mBook.GetBook(s.BookId)
            Dim mFieldReference As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            mFieldReference.FieldName = "IvaPorcientoDET"
            mFieldReference.SectionType = "D"c
            mFieldReference.TemplateId = mBookInfo.TemplateId
            Dim mFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mFieldReference)
            Dim mProductBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
            If mFields IsNot Nothing AndAlso mFields.Count > 0 Then
                mFieldReference = mFields(0)
                mFieldReference.BindingField = "Impuesto"
                mFieldReference.BindingTable = mProductBAL.GetBindingTable(mFieldReference.BindingField)
                mFieldReference.Read_Only = False
                mFieldReference.Definitive = True
                mFieldReference.Save()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies one field change to the template of every series' book. Hide and IsMandatory are
    ''' always written. DefaultValue, Description and Formula are written only when non-empty, so an
    ''' empty string cannot clear them. Coord_X and Coord_Y are written only when above zero, so the
    ''' default 0 keeps the current position. Only the first matching field in each template is
    ''' changed.
    ''' </summary>
    Private Sub UpdateFieldToPrefacturaCFDI33(SectionType As String, FieldName As String, Hide As Boolean, IsMandatory As Boolean, DefaultValue As String, Description As String, Formula As String, Optional Coord_X As Integer = 0, Optional Coord_Y As Integer = 0)
        Dim mBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim mSerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim mSeries = mSerieBAL.GetSeries()

        ' The loop runs over series rather than books, so a template shared by several series is
        ' updated once for each of them.
        For Each s In mSeries
            Dim mBookInfo = mBook.GetBook(s.BookId)

            'Controls
            Dim mFieldReference As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            mFieldReference.FieldName = FieldName
            mFieldReference.SectionType = SectionType
            mFieldReference.TemplateId = mBookInfo.TemplateId

            Dim mFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mFieldReference)

            If mFields IsNot Nothing AndAlso mFields.Count > 0 Then
                mFieldReference = mFields(0)
                mFieldReference.Hide = Hide
                mFieldReference.isMandatory = IsMandatory
                If Not String.IsNullOrEmpty(DefaultValue) Then mFieldReference.DefaultValue = DefaultValue
                If Not String.IsNullOrEmpty(Description) Then mFieldReference.Description = Description
                If Not String.IsNullOrEmpty(Formula) Then mFieldReference.Formula = Formula
                If Coord_X > 0 Then mFieldReference.Coord_X = Coord_X
                If Coord_Y > 0 Then mFieldReference.Coord_Y = Coord_Y
                mFieldReference.Save()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Follows the same rules as UpdateFieldToPrefacturaCFDI33, but only for series whose
    ''' OperationType equals TypeCFD.Egreso. Other series are skipped without any field lookup.
    ''' </summary>
    Private Sub UpdateFieldToPrefacturaCFDI33NotaCredito(SectionType As String, FieldName As String, Hide As Boolean, IsMandatory As Boolean, DefaultValue As String, Description As String, Formula As String, Optional Coord_X As Integer = 0, Optional Coord_Y As Integer = 0)
        Dim mBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim mSerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim mSeries = mSerieBAL.GetSeries()

        For Each s In mSeries
            Dim mBookInfo = mBook.GetBook(s.BookId)
            Dim mFieldReference As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            If s.OperationType = TypeCFD.Egreso Then
                mFieldReference.FieldName = FieldName
                mFieldReference.SectionType = SectionType
                mFieldReference.TemplateId = mBookInfo.TemplateId

                Dim mFields As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(mFieldReference)

                If mFields IsNot Nothing AndAlso mFields.Count > 0 Then
                    mFieldReference = mFields(0)
                    mFieldReference.Hide = Hide
                    mFieldReference.isMandatory = IsMandatory
                    If Not String.IsNullOrEmpty(DefaultValue) Then mFieldReference.DefaultValue = DefaultValue
                    If Not String.IsNullOrEmpty(Description) Then mFieldReference.Description = Description
                    If Not String.IsNullOrEmpty(Formula) Then mFieldReference.Formula = Formula
                    If Coord_X > 0 Then mFieldReference.Coord_X = Coord_X
                    If Coord_Y > 0 Then mFieldReference.Coord_Y = Coord_Y
                    mFieldReference.Save()
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Sets the operation type on the comprobante type that GetTipoComprobanteByDescription returns
    ''' for this description. When nothing is found, nothing changes and no error is raised.
    ''' </summary>
    Private Sub UpdateBookOperType(Description As String, TypeId As TipoOperacion)
        Dim mtipoComprobanteBAL As New Satelites.Facturak.BusinessLayer.CLS_TipoComprobanteBAL
        Dim mTipoComprobante As Satelites.Facturak.Entities.CLS_TipoComprobanteInfo
        mTipoComprobante = mtipoComprobanteBAL.GetTipoComprobanteByDescription(Description)
        If mTipoComprobante IsNot Nothing Then
            mTipoComprobante.TipoOperacion = TypeId
            mtipoComprobanteBAL.Save(mTipoComprobante)
        End If
    End Sub

    ''' <summary>
    ''' Adds OptionName under the menu option named ParentName, with both looked up under this
    ''' assembly's program code. The parent must already exist. The new option is created only when
    ''' the lookup by parent, program code and name returns Nothing, so an empty result collection
    ''' does not lead to creation. "EXE" passes the fixed executable name and Command. "SUBSET"
    ''' passes Command converted to Integer and an icon as PNG bytes. Any other action type does
    ''' nothing, and every exception is swallowed.
    ''' </summary>
    Public Sub AddItemToMenu(ParentName As String, OptionName As String, ActionType As String, Command As String)
        Try
            Dim mMenuInfo As New CoreFoundationEstuder.EntityObjects.CLS_MenuInfo
            Dim mMenuBAL As New CoreFoundationEstuder.BusinessLayer.CLS_MENU

            Dim mParentOptionId As Integer
            mMenuInfo.OptionName = ParentName
            ' ProgramCode limits the search to menu options that belong to this assembly.
            mMenuInfo.ProgramCode = My.Resources.AssemblyName
            Dim mParentInfo = mMenuBAL.FindBy(mMenuInfo)

            If mParentInfo IsNot Nothing AndAlso mParentInfo.Count > 0 Then
                mParentOptionId = mParentInfo.Item(0).Id

                mMenuInfo = New CoreFoundationEstuder.EntityObjects.CLS_MenuInfo
                mMenuInfo.ParentId = CInt(mParentInfo.Item(0).Id)
                mMenuInfo.ProgramCode = My.Resources.AssemblyName
                mMenuInfo.OptionName = OptionName

                mParentInfo = mMenuBAL.FindBy(mMenuInfo)

                If mParentInfo Is Nothing Then
                    Select Case ActionType
                        Case "EXE"
                            mMenuBAL.CreateMenuOption(mParentOptionId, OptionName, "", "EXE", $"{"eFacturas.exe"}", Command, Nothing, "", My.Resources.AssemblyName, "")
                        Case "SUBSET"
                            ' A non-numeric Command makes CInt throw, and the empty Catch below
                            ' hides that error.
                            mMenuBAL.CreateMenuOption(mParentOptionId, OptionName, "", "SUBSET", CInt(Command), Procnasa.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, Drawing.Imaging.ImageFormat.Png), "", My.Resources.AssemblyName, "")
                    End Select
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds a ribbon shortcut for the menu option named Element under the ribbon item named Parent,
    ''' both under this assembly's program code. Nothing happens when the ribbon table is empty, the
    ''' parent is missing, or Element already sits under that parent. The option is found by name in
    ''' the option menu table, where the first column is read as its Id and the second as its
    ''' description.
    ''' </summary>
    Private Sub AddItemToRibbon(Parent As String, Element As String)
        Dim mRibbonBAL As New CoreFoundationEstuder.BusinessLayer.CLS_RibbonConfiguration
        Dim mRibbonInfo As New CoreFoundationEstuder.EntityObjects.CLS_RibbonConfigurationInfo

        Dim mSimpleTable = mRibbonBAL.GetSimpleTable()

        If mSimpleTable IsNot Nothing AndAlso mSimpleTable.Rows.Count > 0 Then
            Dim mParentId As Integer
            ' Parent and the program code are inserted between quotes into a DataTable filter
            ' expression.
            Dim mParentRow = mSimpleTable.Select($"Description = '{Parent}' and ProgramCode = '{My.Resources.AssemblyName}'")

            If mParentRow.Count > 0 Then
                mParentId = CInt(mParentRow(0).Item("Id"))

                If mSimpleTable.Select($"Description = '{Element}' and ProgramCode = '{My.Resources.AssemblyName}' and ParentId={mParentId}").Count <= 0 Then
                    Dim mOptionsTable = mRibbonBAL.GetOptionMenu
                    mRibbonInfo = New CoreFoundationEstuder.EntityObjects.CLS_RibbonConfigurationInfo
                    ' GetValue(0) takes the first option with that name. When no option has the
                    ' name, the result array is empty, so this line throws, and because the method
                    ' has no Catch the exception goes to the caller.
                    Dim mDr As DataRow = mOptionsTable.Select($"Opcion = '{Element}'").GetValue(0)
                    Dim mOptionId As Integer = CInt(mDr(0))
                    Dim mOptionDef = CStr(mDr(1))
                    mRibbonInfo.Descripcion = mOptionDef
                    ' ItemType 2 and Order 0 are fixed for every shortcut this method creates.
                    mRibbonInfo.ItemType = 2
                    mRibbonInfo.MenuOptionId = mOptionId
                    mRibbonInfo.Order = 0
                    mRibbonInfo.ParentId = mParentId
                    mRibbonInfo.ProgramCode = My.Resources.AssemblyName
                    mRibbonBAL.InsertChild(mRibbonInfo)
                End If
            End If
        End If
    End Sub

End Class
End Namespace
