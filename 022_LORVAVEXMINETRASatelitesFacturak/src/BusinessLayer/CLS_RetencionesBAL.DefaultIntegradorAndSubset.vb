' Sets up the default Retenciones configuration on demand. It creates an integrador linked to a
' default subset and to a set of complement tabs, subsets built over query templates, and help and
' binding settings on header fields of the book's template. Each GetOrCreate method first looks up
' a record by its code and returns it if found. Otherwise it builds and saves the record, but only
' when the book or template it depends on has a positive id; if not, it returns Nothing.
' GetOrCreateDefaultIntegrador calls GetOrCreateDefaultSubset, so building the integrador also
' builds its subset and that subset's filter. The methods share the class fields
' m_DefaultIntegradorCode, m_DefaultSubsetCode and m_BookName as lookup keys.
Imports Minetra.Application
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks


Namespace BusinessLayer

    Partial Public Class CLS_RetencionesBAL

        ''' <summary>
        ''' Returns the stored integrador for m_DefaultIntegradorCode when it has a positive Id.
        ''' Otherwise it builds and saves one, links it to the default subset, and adds one tab per
        ''' complement book found. Returns Nothing when the book named by m_BookName has no positive
        ''' id, so callers must handle a missing result.
        ''' </summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Dim result As CLS_IntegradorConfigInfo = Nothing
            Dim integradorBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL

            ' The lookup is by code, not by id. A record counts as existing only when the object
            ' is non-Nothing and its Id is above zero.
            Dim integradorsave As CLS_IntegradorConfigInfo = integradorBAL.GetEntityObject(m_DefaultIntegradorCode)
            If integradorsave IsNot Nothing AndAlso integradorsave.Id > 0 Then
                Return integradorsave
            Else
                Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                ' GetId yields a non-positive value when the book is not registered. In that case
                ' nothing is created and result stays Nothing.
                Dim bookid As Integer = bookBAL.GetId(m_BookName)
                'Verificar si el libro Existe 
                If bookid > 0 Then
                    ' An object returned with Id 0 or less is reused and filled in, rather than
                    ' replaced. A new instance is made only when the lookup returned Nothing.
                    If integradorsave Is Nothing Then
                        integradorsave = New CLS_IntegradorConfigInfo()
                    End If

                    'Crear el Tipo de Integración inicial
                    With integradorsave
                        .BookId = bookid
                        .Clave = m_DefaultIntegradorCode
                        .Descripcion = "Integrador default del sistema para ver Retenciones."
                        .Nombre = "Integrador Retenciones"
                        ' ScheduleId 0 together with UsarAgenda False saves the integrador without
                        ' any schedule attached.
                        .ScheduleId = 0
                        .UsarAgenda = False
                    End With
                    ' Save returns the new key, which is written back into Id. The subset link and
                    ' every tab below use integradorsave.Id, so this assignment must come before
                    ' them.
                    integradorsave.Id = integradorBAL.Save(integradorsave)

                    'Crear Subconjunto Retenciones
                    Dim subsetRetenciones = GetOrCreateDefaultSubset()

                    'Ahora crear la conexión con el Subconjunto Retenciones
                    Dim subConjuntoIntegradorBAL As New CLS_SubConjuntosIntegradorBAL
                    ' The link record joins the integrador id to the subset id and also copies the
                    ' subset title as its display name.
                    Dim subConjuntoIntegrador As New CLS_SubConjuntosIntegradorInfo With {
                            .IntegradorId = integradorsave.Id,
                            .SubconjuntoId = subsetRetenciones.Id,
                            .SubconjuntoName = subsetRetenciones.Title
                        }
                    subConjuntoIntegradorBAL.Save(subConjuntoIntegrador)

                    'Crear las Pestañas Iniciales
                    Dim retencionesBookId = bookBAL.GetId(CLS_Retencion_ImpRetenidosBAL.BookName)
                    If retencionesBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = retencionesBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        ' The probe object is also the object that gets saved. If FindBy returns
                        ' Nothing or an empty list, the same instance is filled in below and
                        ' persisted.
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            ' BookId and IdConfiguracion are set again to the same values the
                            ' probe already held, so the saved tab matches the search key.
                            With integradorPestanas
                                .BookId = retencionesBookId
                                .IdConfiguracion = integradorsave.Id
                                ' OrderIndex sets the tab position, from 1 here up to 12 for
                                ' Sector Financiero. Books that are missing are skipped without
                                ' renumbering. For example, with no Dividendos book the tabs run
                                ' 1, 2, 4, 5 and so on.
                                .OrderIndex = 1
                                .PageDescription = "Pestaña de Impuestos Retenidos en la Retencion."
                                .PageName = "Impuestos Retenidos"
                                ' This is the only tab with MasterDetail; all the others use
                                ' OneToOne. It is related through the field idRet.
                                .RelationFieldName = "idRet"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.MasterDetail
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Arrendamiento en Fideicomiso, tab 2. This is the first of the OneToOne
                    ' complement tabs.
                    Dim arrendamientoBookId = bookBAL.GetId(CLS_ArrendamientoenFideicomisoBAL.BookName)
                    If arrendamientoBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = arrendamientoBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = arrendamientoBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 2
                                .PageDescription = "Pestaña de complemento Arrendamiento en Fideicomiso."
                                .PageName = "Arrendamiento en Fideicomiso"
                                ' Most complement tabs use the relation field name NoRetencin
                                ' exactly as spelled here. Operaciones con Derivados and Sector
                                ' Financiero use different names, so the strings are not
                                ' interchangeable.
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Dividendos, tab 3. Same find-then-save pattern, keyed on the Dividendos book
                    ' id and this integrador's id.
                    Dim dividendosBookId = bookBAL.GetId(CLS_DividendosBAL.BookName)
                    If dividendosBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = dividendosBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = dividendosBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 3
                                .PageDescription = "Pestaña de complemento Dividendos."
                                .PageName = "Dividendos"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Enajenacion de Acciones, tab 4. Same find-then-save pattern.
                    Dim enajenacionAccionesBookId = bookBAL.GetId(CLS_EnajenaciondeAccionesBAL.BookName)
                    If enajenacionAccionesBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = enajenacionAccionesBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = enajenacionAccionesBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 4
                                .PageDescription = "Pestaña de complemento Enajenacion de Acciones."
                                .PageName = "Enajenacion de Acciones"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Fideicomiso no Empresarial, tab 5. Same find-then-save pattern.
                    Dim fideicomisoNoempresarialBookId = bookBAL.GetId(CLS_FideicomisoNoEmpresarialBAL.BookName)
                    If fideicomisoNoempresarialBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = fideicomisoNoempresarialBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = fideicomisoNoempresarialBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 5
                                .PageDescription = "Pestaña de complemento Fideicomiso no Empresarial."
                                .PageName = "Fideicomiso no Empresarial"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Intereses, tab 6. Same find-then-save pattern.
                    Dim interesesBookId = bookBAL.GetId(CLS_InteresesBAL.BookName)
                    If interesesBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = interesesBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = interesesBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 6
                                .PageDescription = "Pestaña de complemento Intereses"
                                .PageName = "Intereses"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Intereses Hipotecarios, tab 7. Same find-then-save pattern.
                    Dim interesesHypotBookId = bookBAL.GetId(CLS_InteresesHipotecariosBAL.BookName)
                    If interesesHypotBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = interesesHypotBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = interesesHypotBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 7
                                .PageDescription = "Pestaña de complemento Intereses Hipotecarios"
                                .PageName = "Intereses Hipotecarios"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Operaciones con Derivados, tab 8. Same find-then-save pattern.
                    Dim operderivadosBookId = bookBAL.GetId(CLS_OperacionesConDerivadosBAL.BookName)
                    If operderivadosBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = operderivadosBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = operderivadosBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 8
                                .PageDescription = "Pestaña de complemento Operaciones con Derivados"
                                .PageName = "Operaciones con Derivados"
                                ' This tab relates through NoVersion instead of NoRetencin.
                                .RelationFieldName = "NoVersion"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Pagos a Extranjeros, tab 9. Same find-then-save pattern.
                    Dim pagosaextBookId = bookBAL.GetId(CLS_PagosaExtranjerosBAL.BookName)
                    If pagosaextBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = pagosaextBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = pagosaextBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 9
                                .PageDescription = "Pestaña de complemento Pagos a Extranjeros"
                                .PageName = "Pagos a Extranjeros"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Planes de Retiro, tab 10. Same find-then-save pattern.
                    Dim planesdeRetiroBookId = bookBAL.GetId(CLS_PlanesDeRetiroBAL.BookName)
                    If planesdeRetiroBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = planesdeRetiroBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = planesdeRetiroBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 10
                                .PageDescription = "Pestaña de complemento Planes de Retiro"
                                .PageName = "Planes de Retiro"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Premios, tab 11. Same find-then-save pattern.
                    Dim premiosBookId = bookBAL.GetId(CLS_PremiosBAL.BookName)
                    If premiosBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = premiosBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = premiosBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 11
                                .PageDescription = "Pestaña de complemento Premios"
                                .PageName = "Premios"
                                .RelationFieldName = "NoRetencin"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' Sector Financiero, tab 12. This is the last tab.
                    Dim sectorfinancieroBookId = bookBAL.GetId(CLS_SectorFinacieroBAL.BookName)
                    If sectorfinancieroBookId > 0 Then
                        Dim integradorPestanasBAL As New CLS_IntegradorPestanasBAL
                        Dim integradorPestanas As New CLS_IntegradorPestanasInfo With {
                            .BookId = sectorfinancieroBookId,
                            .IdConfiguracion = integradorsave.Id
                        }
                        Dim listIngresos = integradorPestanasBAL.FindBy(integradorPestanas)
                        If listIngresos Is Nothing OrElse listIngresos.Count <= 0 Then
                            With integradorPestanas
                                .BookId = sectorfinancieroBookId
                                .IdConfiguracion = integradorsave.Id
                                .OrderIndex = 12
                                .PageDescription = "Pestaña de complemento Sector Financiero"
                                .PageName = "Sector Financiero"
                                ' This tab's relation field is NoRetencion, spelled differently
                                ' from the NoRetencin used by most other tabs.
                                .RelationFieldName = "NoRetencion"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToOne
                            End With
                            integradorPestanasBAL.Save(integradorPestanas)
                        End If
                    End If

                    ' result is set only on the creation path. The existing-record path has
                    ' already returned at the top.
                    result = integradorsave
                Else
                End If
            End If


            ' Nothing here means the book named by m_BookName has no positive id.
            Return result
        End Function

        ''' <summary>
        ''' Returns the subset stored under m_DefaultSubsetCode, or creates an editable,
        ''' book-sourced subset for m_BookName. Returns Nothing when that book has no positive id.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim result As CLS_SubsetInfo = Nothing

            Dim subsetBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            ' Any non-Nothing configuration counts as existing. Unlike the integrador lookup, its
            ' Id is not checked.
            Dim subset = subsetBAL.GetSubSetConfiguration(m_DefaultSubsetCode)
            If subset IsNot Nothing Then
                Return subset
            Else
                Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim bookid As Integer = bookBAL.GetId(m_BookName)
                'Verificar si el libro Existe 
                If bookid > 0 Then
                    subset = New CLS_SubsetInfo
                    With subset
                        .AllowEdit = True
                        .AllowNew = True
                        .Code = m_DefaultSubsetCode
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .SourceId = bookid
                        ' eLibro marks SourceId as a book id, here the id of m_BookName.
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.eLibro
                        .Title = "Retenciones e información de pagos"
                        ' The filter is fetched or created while the subset is being filled in, so
                        ' its id is available before the subset is saved.
                        .FilterId = GetOrCreatePreRetencionesFilter()
                    End With
                    ' Save returns the generated key, which is stored on the instance so callers
                    ' such as GetOrCreateDefaultIntegrador can link to it.
                    subset.Id = subsetBAL.Save(subset)

                    result = subset
                Else
                End If
            End If
            ' Nothing only when the book lookup above failed.
            Return result
        End Function

        ''' <summary>
        ''' Returns or creates a subset over the query template named ViewName. The code is formed
        ''' as "SubSet-" followed by the name; for example, ViewName "Pagos" gives "SubSet-Pagos".
        ''' Returns Nothing when no template with that name has a positive id.
        ''' </summary>
        Public Function GetOrCreateSubset(ViewName As String) As CLS_SubsetInfo
            Dim result As CLS_SubsetInfo = Nothing

            Dim subsetBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            ' The lookup code must be built the same way as the Code assigned below, so that a
            ' second call finds the record the first call saved.
            Dim subset = subsetBAL.GetSubSetConfiguration("SubSet-" & ViewName)
            If subset IsNot Nothing Then
                Return subset
            Else
                ' The template is resolved by name through its constructor. Its Id is then read,
                ' and a non-positive value means the query does not exist.
                Dim templateBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template(ViewName)
                Dim templateId As Integer = templateBAL.Id
                'Verificar si la consulta existe
                If templateId > 0 Then
                    subset = New CLS_SubsetInfo
                    With subset
                        .Code = "SubSet-" & ViewName
                        ' eConsulta makes SourceId a template id rather than a book id.
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.eConsulta
                        .SourceId = templateId
                        .Title = ViewName
                        .DisplayEmailButton = False
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        ' New and Edit are turned off, but ReadOnly is set to False and
                        ' MultiSelect to True. Rows can be selected but not created or edited
                        ' through this subset.
                        .AllowNew = False
                        .AllowEdit = False
                        .ReadOnly = False
                        ' This uses GetOrCreateretencionesFilter, which differs from the
                        ' GetOrCreatePreRetencionesFilter attached to the default subset.
                        .FilterId = GetOrCreateretencionesFilter()
                        .MultiSelect = True
                    End With
                    subset.Id = subsetBAL.Save(subset)

                    result = subset
                Else
                End If
            End If
            ' Nothing only when the template lookup failed.
            Return result
        End Function

        ''' <summary>
        ''' Attaches help lists and table bindings to header fields of the template of the
        ''' m_BookName book. Each field is found by name with SectionType "E", and only the first
        ''' match is updated and saved. Fields that are not found are skipped silently, and the
        ''' method returns True in every case that completes.
        ''' </summary>
        Public Function VerifyHelpInFields() As Boolean
            Dim tipobal As New CLS_TipoRetencion_BAL
            ' The help is fetched or created before the field is searched, so its id is ready to
            ' be assigned.
            Dim tipoHelp = tipobal.GetOrCreateHelp()

            Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            ' Every field search below uses bookinf.TemplateId, so all the fields edited belong to
            ' this book's template.
            Dim bookinf = bookBAL.GetBook(m_BookName)

            ' A Template_Fields instance serves as a query probe for the shared FindBy. The probe
            ' is then replaced by the first record found, which is the one modified and saved.
            Dim template_fieldsBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            template_fieldsBAL.FieldName = "CveRet"
            ' "E"c is a Char literal. It limits each search to fields whose SectionType is E.
            template_fieldsBAL.SectionType = "E"c
            template_fieldsBAL.TemplateId = bookinf.TemplateId
            Dim result = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(template_fieldsBAL)
            If result IsNot Nothing AndAlso
                result.Count > 0 Then

                ' If several fields match, only result(0) is changed.
                template_fieldsBAL = result(0)
                template_fieldsBAL.HelpId = tipoHelp
                template_fieldsBAL.Save()
            End If

            Dim serieBal As New CLS_SerieBAL
            ' The series help id, which is assigned to the serie field.
            Dim serieHelp = serieBal.GetOrCreateSeriesRetencionesHelp()

            template_fieldsBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            template_fieldsBAL.FieldName = "serie"
            template_fieldsBAL.SectionType = "E"c
            template_fieldsBAL.TemplateId = bookinf.TemplateId
            result = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(template_fieldsBAL)
            If result IsNot Nothing AndAlso
                result.Count > 0 Then

                template_fieldsBAL = result(0)
                template_fieldsBAL.HelpId = serieHelp
                template_fieldsBAL.Save()
            End If

            Dim BalNacHelp As New CLS_TipoNacionalidad_BAL
            ' The nationality help id, which is assigned to the NacionalidadRec field.
            Dim nachelp = BalNacHelp.GetOrCreateHelp()
            template_fieldsBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            template_fieldsBAL.FieldName = "NacionalidadRec"
            template_fieldsBAL.SectionType = "E"c
            template_fieldsBAL.TemplateId = bookinf.TemplateId
            result = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(template_fieldsBAL)
            If result IsNot Nothing AndAlso
                result.Count > 0 Then
                template_fieldsBAL = result(0)
                template_fieldsBAL.HelpId = nachelp
                template_fieldsBAL.Save()
            End If


            ' CveRet is searched a second time rather than reusing the object saved earlier, and
            ' its binding settings are then applied on top.
            template_fieldsBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            template_fieldsBAL.FieldName = "CveRet"
            template_fieldsBAL.SectionType = "E"c
            template_fieldsBAL.TemplateId = bookinf.TemplateId
            result = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(template_fieldsBAL)
            If result IsNot Nothing AndAlso
                result.Count > 0 Then
                template_fieldsBAL = result(0)
                ' BindingField must be set before BindingTable, because GetBindingTable receives
                ' BindingField to work out the table.
                template_fieldsBAL.BindingField = "Clave"
                template_fieldsBAL.BindingTable = tipobal.GetBindingTable(template_fieldsBAL.BindingField)
                ' CveRet is marked as the key field bound to Clave. CveDescript below is bound to
                ' Descripcion through the same GetBindingTable call and is not a key.
                template_fieldsBAL.isKeyField = True
                template_fieldsBAL.Save()
            End If

            template_fieldsBAL = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
            template_fieldsBAL.FieldName = "CveDescript"
            template_fieldsBAL.SectionType = "E"c
            template_fieldsBAL.TemplateId = bookinf.TemplateId
            result = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(template_fieldsBAL)
            If result IsNot Nothing AndAlso
                result.Count > 0 Then
                template_fieldsBAL = result(0)
                ' The description field takes its value from the Descripcion column of the same
                ' binding source as CveRet.
                template_fieldsBAL.BindingField = "Descripcion"
                template_fieldsBAL.BindingTable = tipobal.GetBindingTable(template_fieldsBAL.BindingField)
                template_fieldsBAL.isKeyField = False
                template_fieldsBAL.Save()
            End If

            ' The return value is constant, so it does not report whether any field was found or
            ' saved.
            Return True
        End Function

    End Class
End Namespace
