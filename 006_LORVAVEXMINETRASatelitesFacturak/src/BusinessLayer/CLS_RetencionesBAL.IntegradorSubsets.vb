' Sets up, on first use, the records that let retention documents be browsed: a default
' integrator, its subset, one tab for each complement book that exists, help lookups and bindings
' on header fields, and an issue button. GetOrCreateDefaultIntegrador saves the integrator first.
' Its new Id then ties the subset link and the tabs to it, and
' AddEmitirRetnecionButtonToIntegrador takes an integrator Id to do the same for the button. The
' get-or-create methods look records up by a fixed code, name or filter before saving, so a second
' call returns or skips what is already stored instead of adding a copy. Their create paths need
' the book named by m_BookName, or the named template, to have an Id above zero; without it
' nothing is written and Nothing is returned.
Imports LORVAVEX.BussinessLayer
Imports LORVAVEX.MINETRA.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.FacturaCore.DataAccessLayer
Imports LORVAVEX.MINETRA.FacturaCore.eFacturas.EntityObjects
Imports LORVAVEX.MINETRA.FacturaCore.OutlookLogic
Imports LORVAVEX.MINETRA.Satelites.EntityLayer.Retenciones
Imports LORVAVEX.eFacturas.Components.DataAccess
Imports LORVAVEX.PROCNASA
Imports LorvavexOCR
Imports LORVAVEX.Core.BusinessLayer.Schema
Imports LORVAVEX.Core.EntityObjects.Schema

Namespace BusinessLayer
Partial Public Class CLS_RetencionesBAL

    ''' <summary>
    ''' Lookup key of the default integrator. GetOrCreateDefaultIntegrador finds the record by this
    ''' code and also writes it as Clave on creation, so changing the text leaves the stored record
    ''' unfound and a second one is created on the next call.
    ''' </summary>
    Public Const m_DefaultIntegradorCode As String = "eIntegradorRetenciones"
    ''' <summary>
    ''' Same role for the default subset: GetOrCreateDefaultSubset searches by this code and writes
    ''' it as the subset Code when it has to create one.
    ''' </summary>
    Public Const m_DefaultSubsetCode As String = "eSubconjuntoretenciones"

    ''' <summary>
    ''' Returns the integrator stored under m_DefaultIntegradorCode. If that integrator has no Id
    ''' above zero yet, the method creates it together with its subset link and complement tabs.
    ''' Returns Nothing when the integrator is missing and the main book has no Id above zero. Tabs
    ''' are added only during this creation run; an integrator that already exists is returned
    ''' untouched, so a complement book installed later gets no tab from here.
    ''' </summary>
    Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo

        Dim mReturnValue As CLS_IntegradorConfigInfo = Nothing

        Dim IntegradorDAL As New CLS_IntegradorConfigBAL
        Dim DefaultInfoConfig As CLS_IntegradorConfigInfo = IntegradorDAL.GetEntityObject(m_DefaultIntegradorCode)


        ' A record with Id 0 or less counts as not stored yet. It falls through to the create
        ' branch, which fills and saves that same object rather than a new one.
        If (DefaultInfoConfig IsNot Nothing AndAlso DefaultInfoConfig.Id > 0) Then

            'No se requiere

            mReturnValue = DefaultInfoConfig

        Else

            'Se requiere crearlo

            Dim _BookDal As New CLS_Book
            ' A book Id of zero or below means the book is not installed. The whole creation is
            ' then skipped and the method returns Nothing.
            Dim BookId As Integer = _BookDal.GetId(m_BookName)

            If BookId > 0 Then

                'se requiere crear el Integrador 

                If DefaultInfoConfig Is Nothing Then
                    DefaultInfoConfig = New CLS_IntegradorConfigInfo
                End If

                DefaultInfoConfig.BookId = BookId
                DefaultInfoConfig.Clave = m_DefaultIntegradorCode
                DefaultInfoConfig.Descripcion = "Integrador default del sistema para ver Retenciones."
                DefaultInfoConfig.Nombre = "Integrador Retenciones"
                ' ScheduleId 0 together with UsarAgenda False saves the integrator with no
                ' schedule attached. All fields are set before Save because its return value
                ' becomes the Id that every later step in this branch relies on.
                DefaultInfoConfig.ScheduleId = 0
                DefaultInfoConfig.UsarAgenda = False

                'Se genera el Integrador
                DefaultInfoConfig.Id = IntegradorDAL.Save(DefaultInfoConfig)

                'Cargamos los subset de este integrador
                Dim DefultSubset As CLS_SubsetInfo = GetOrCreateDefaultSubset()
                ' The link row ties the subset from GetOrCreateDefaultSubset to the integrator Id
                ' that Save has just returned. That Save must run first, or IntegradorId would not
                ' hold the new Id.
                Dim intgSubDal As New CLS_SubConjuntosIntegradorBAL
                Dim intgSubInfo As New CLS_SubConjuntosIntegradorInfo
                intgSubInfo.IntegradorId = DefaultInfoConfig.Id
                intgSubInfo.SubconjuntoId = DefultSubset.Id
                ' SubconjuntoName copies the subset Title. For a newly created default subset the
                ' link therefore carries "Retenciones e información de pagos".
                intgSubInfo.SubconjuntoName = DefultSubset.Title

                intgSubDal.Save(intgSubInfo)


                'CARGAMOS los book complementos si existen
                Dim ImpRetBook As Integer = _BookDal.GetId(CLS_Retencion_ImpRetenidosBAL.BookName)

                ' Each complement block below follows one pattern. It looks up the complement's
                ' book and, only if that book exists, searches for a tab with that book and this
                ' integrator, adding one if none is found. A missing book leaves its OrderIndex
                ' unused: if only Dividendos is absent, the saved tabs run 1, 2, 4, 5 and on up to
                ' 12.
                If ImpRetBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info
                    Dim impRetDal As New CLS_IntegradorPestanasBAL
                    ' The same object serves first as the search filter and then, filled in, as
                    ' the record that is saved. BookId and IdConfiguracion therefore carry over
                    ' from the search into the new tab.
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = ImpRetBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim impRetresults As List(Of CLS_IntegradorPestanasInfo) = impRetDal.FindBy(FilterInfo)


                    ' A Nothing result is treated like an empty list, so a tab is created in both
                    ' cases. One or more matches means the tab exists and is left as it is.
                    If impRetresults Is Nothing OrElse impRetresults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = ImpRetBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 1
                        FilterInfo.PageDescription = "Pestaña de Impuestos Retenidos en la Retencion."
                        FilterInfo.PageName = "Impuestos Retenidos"
                        ' RelationFieldName "idRet" with a Detail relation makes this the only tab
                        ' in the method linked as a detail; every later tab uses Complement.
                        FilterInfo.RelationFieldName = "idRet"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Detail

                        impRetDal.Save(FilterInfo)


                    End If

                End If


                'CARGAMOS los book complementos si existen
                Dim ArrendamientoBook As Integer = _BookDal.GetId(CLS_ArrendamientoenFideicomisoBAL.BookName)

                ' Same pattern as the block above, at tab position 2, with a Complement relation
                ' on "NoRetencin".
                If ArrendamientoBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = ArrendamientoBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = ArrendamientoBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 2
                        FilterInfo.PageDescription = "Pestaña de complemento Arrendamiento en Fideicomiso."
                        FilterInfo.PageName = "Arrendamiento en Fideicomiso"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim DividendosBook As Integer = _BookDal.GetId(CLS_DividendosBAL.BookName)

                ' Position 3 in the tab order; the relation field is again "NoRetencin".
                If DividendosBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = DividendosBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = DividendosBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 3
                        FilterInfo.PageDescription = "Pestaña de complemento Dividendos."
                        FilterInfo.PageName = "Dividendos"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim EnajenacionBook As Integer = _BookDal.GetId(CLS_EnajenaciondeAccionesBAL.BookName)

                ' Position 4, with the same relation field and Complement type as the blocks
                ' before it.
                If EnajenacionBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = EnajenacionBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = EnajenacionBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 4
                        FilterInfo.PageDescription = "Pestaña de complemento Enajenacion de Acciones."
                        FilterInfo.PageName = "Enajenacion de Acciones"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim FiduciaBook As Integer = _BookDal.GetId(CLS_FideicomisoNoEmpresarialBAL.BookName)

                ' Position 5, same relation settings.
                If FiduciaBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = FiduciaBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = FiduciaBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 5
                        FilterInfo.PageDescription = "Pestaña de complemento Fideicomiso no Empresarial."
                        FilterInfo.PageName = "Fideicomiso no Empresarial"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim InteresesBook As Integer = _BookDal.GetId(CLS_InteresesBAL.BookName)

                ' Position 6, same relation settings.
                If InteresesBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = InteresesBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = InteresesBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 6
                        FilterInfo.PageDescription = "Pestaña de complemento Intereses"
                        FilterInfo.PageName = "Intereses"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim InteresesHipotecariosBook As Integer = _BookDal.GetId(CLS_InteresesHipotecariosBAL.BookName)

                ' Position 7, same relation settings.
                If InteresesHipotecariosBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = InteresesHipotecariosBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = InteresesHipotecariosBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 7
                        FilterInfo.PageDescription = "Pestaña de complemento Intereses Hipotecarios"
                        FilterInfo.PageName = "Intereses Hipotecarios"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If


                'CARGAMOS los book complementos si existen
                Dim DerivadosBook As Integer = _BookDal.GetId(CLS_OperacionesConDerivadosBAL.BookName)

                ' Position 8. The relation field here is "NoVersion", unlike the neighbouring
                ' blocks that use "NoRetencin".
                If DerivadosBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = DerivadosBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = DerivadosBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 8
                        FilterInfo.PageDescription = "Pestaña de complemento Operaciones con Derivados"
                        FilterInfo.PageName = "Operaciones con Derivados"
                        FilterInfo.RelationFieldName = "NoVersion"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If


                'CARGAMOS los book complementos si existen
                Dim ToExtranjeroBook As Integer = _BookDal.GetId(CLS_PagosaExtranjerosBAL.BookName)

                ' Position 9, back to the "NoRetencin" relation field.
                If ToExtranjeroBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = ToExtranjeroBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = ToExtranjeroBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 9
                        FilterInfo.PageDescription = "Pestaña de complemento Pagos a Extranjeros"
                        FilterInfo.PageName = "Pagos a Extranjeros"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If


                'CARGAMOS los book complementos si existen
                Dim PlanesDeRetiroBook As Integer = _BookDal.GetId(CLS_PlanesDeRetiroBAL.BookName)

                ' Position 10, same relation settings as position 9.
                If PlanesDeRetiroBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = PlanesDeRetiroBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = PlanesDeRetiroBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 10
                        FilterInfo.PageDescription = "Pestaña de complemento Planes de Retiro"
                        FilterInfo.PageName = "Planes de Retiro"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim PremiosBook As Integer = _BookDal.GetId(CLS_PremiosBAL.BookName)

                ' Position 11, same relation settings.
                If PremiosBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = PremiosBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = PremiosBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 11
                        FilterInfo.PageDescription = "Pestaña de complemento Premios"
                        FilterInfo.PageName = "Premios"
                        FilterInfo.RelationFieldName = "NoRetencin"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                'CARGAMOS los book complementos si existen
                Dim sectorFinancieroBook As Integer = _BookDal.GetId(CLS_SectorFinacieroBAL.BookName)

                ' Position 12, the last tab. Its relation field is written "NoRetencion", which
                ' differs from the "NoRetencin" used by most other complements.
                If sectorFinancieroBook > 0 Then
                    'Existe el Complemento

                    'Obtenemos el info 
                    Dim recibidoDal As New CLS_IntegradorPestanasBAL
                    Dim FilterInfo As New CLS_IntegradorPestanasInfo

                    FilterInfo.BookId = sectorFinancieroBook
                    FilterInfo.IdConfiguracion = DefaultInfoConfig.Id

                    Dim recibirResults As List(Of CLS_IntegradorPestanasInfo) = recibidoDal.FindBy(FilterInfo)


                    If recibirResults Is Nothing OrElse recibirResults.Count <= 0 Then
                        'No existe y se crea

                        FilterInfo.BookId = sectorFinancieroBook
                        FilterInfo.IdConfiguracion = DefaultInfoConfig.Id
                        FilterInfo.OrderIndex = 12
                        FilterInfo.PageDescription = "Pestaña de complemento Sector Financiero"
                        FilterInfo.PageName = "Sector Financiero"
                        FilterInfo.RelationFieldName = "NoRetencion"

                        FilterInfo.RelationType = CLS_IntegradorPestanasInfo.eRelationType.Complement

                        recibidoDal.Save(FilterInfo)


                    End If

                End If

                ' Reached only after the integrator was saved. Tab searches that find an existing
                ' row add nothing, so the returned object is the saved integrator carrying its new
                ' Id.
                mReturnValue = DefaultInfoConfig
            End If

        End If


        Return mReturnValue

    End Function
    ''' <summary>
    ''' Returns the subset stored under m_DefaultSubsetCode, or builds and saves one over the main
    ''' book when none is found. Returns Nothing if the subset is missing and the book has no Id
    ''' above zero.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo

        Dim mReturnValue As CLS_SubsetInfo = Nothing

        Dim DefaultDal As New CLS_SubSet
        Dim DefaultInfoSubset As CLS_SubsetInfo = DefaultDal.GetSubSetConfiguration(m_DefaultSubsetCode)

        ' Unlike the integrator lookup, any non-Nothing result is accepted here, whatever its Id.
        If DefaultInfoSubset IsNot Nothing Then

            'No se requiere

            mReturnValue = DefaultInfoSubset

        Else

            'Se requiere crear el subset

            Dim _BookDal As New CLS_Book
            Dim BookId As Integer = _BookDal.GetId(m_BookName)

            If BookId > 0 Then

                'se requiere crear el Subset

                Dim NewSubset As New CLS_SubsetInfo
                ' The new default subset allows adding and editing rows and shows the Excel and
                ' preview buttons but not the e-mail button.
                NewSubset.AllowEdit = True
                NewSubset.AllowNew = True
                NewSubset.Code = m_DefaultSubsetCode
                NewSubset.DisplayEmailButton = False
                NewSubset.DisplayExcelButton = True
                NewSubset.DisplayPreviewButton = True
                NewSubset.SourceId = BookId

                ' ECommand as source type, with SourceId set to the book Id. GetOrCreateSubset
                ' instead uses ETable with a template Id.
                NewSubset.SourceType = CLS_SubsetInfo.eSubSetSourceType.ECommand
                NewSubset.Title = "Retenciones e información de pagos"

                'BUSCAMOS o CREAMOS el filtro por defecto de retenciones
                NewSubset.FilterId = GetOrCreatePreRetencionesFilter()

                'Se graba
                NewSubset.Id = DefaultDal.Save(NewSubset)

                ' The returned object carries the Id from Save, because Save's result is written
                ' back into it before it is returned.
                mReturnValue = NewSubset

            End If

        End If

        Return mReturnValue

    End Function
    ''' <summary>
    ''' Gets or creates the subset for one view, keyed as "SubSet-" followed by the view name. For
    ''' ViewName "Resumen", the code that is looked up and, if needed, saved is "SubSet-Resumen".
    ''' </summary>
    Public Function GetOrCreateSubset(ViewName As String) As CLS_SubsetInfo

        Dim mReturnValue As CLS_SubsetInfo = Nothing

        Dim DefaultDal As New CLS_SubSet
        Dim DefaultInfoSubset As CLS_SubsetInfo = DefaultDal.GetSubSetConfiguration("SubSet-" & ViewName)

        If DefaultInfoSubset IsNot Nothing Then

            'No se requiere

            mReturnValue = DefaultInfoSubset

        Else

            ' The template is built from the view name. An Id of zero or below means there is no
            ' such template, and the method returns Nothing without saving anything.
            Dim ViewDal As New CLS_Template(ViewName)

            If ViewDal.Id > 0 Then

                'Se requiere crear el subset

                Dim NewSubset As New CLS_SubsetInfo
                NewSubset.Code = "SubSet-" & ViewName
                NewSubset.SourceType = CLS_SubsetInfo.eSubSetSourceType.ETable
                NewSubset.SourceId = ViewDal.Id

                ' Title is the bare view name, without the "SubSet-" prefix used for Code.
                NewSubset.Title = ViewName
                NewSubset.DisplayEmailButton = False
                NewSubset.DisplayExcelButton = True
                NewSubset.DisplayPreviewButton = True
                ' AllowNew and AllowEdit are off while ReadOnly stays False, the opposite of the
                ' default subset, which allows both.
                NewSubset.AllowNew = False
                NewSubset.AllowEdit = False
                NewSubset.ReadOnly = False

                'BUSCAMOS o CREAMOS el filtro por defecto de retenciones
                NewSubset.FilterId = GetOrCreateretencionesFilter()
                ' The filter above comes from GetOrCreateretencionesFilter, a different method
                ' from the GetOrCreatePreRetencionesFilter used for the default subset.
                NewSubset.MultiSelect = True

                'Se graba
                NewSubset.Id = DefaultDal.Save(NewSubset)

                mReturnValue = NewSubset

            End If

        End If

        Return mReturnValue

    End Function

    ''' <summary>
    ''' Ties help lookups and bindings to header fields of the book's template. Each help Id is
    ''' fetched or created first; then the field is searched by name, section "E" and template Id,
    ''' and only the first match is changed and saved. Fields that are not found are skipped
    ''' silently, and the method returns True on every path, so the result does not show what was
    ''' updated.
    ''' </summary>
    Public Function VerifyHelpInFields() As Boolean

        'eTablaTipoRetencion
        Dim DalTipoRet As New CLS_TipoRetencion_BAL
        Dim TipoRetHelp As Integer = DalTipoRet.GetOrCreateHelp

        ' bookInfo comes from the book named m_BookName, and its TemplateId feeds every field
        ' search below.
        Dim bookInfo As CLS_BookInfo = New CLS_Book().GetBook(m_BookName)

        'Campos
        Dim fieldDal As New CLS_Template_Fields
        fieldDal.FieldName = "CveRet"
        ' "E"c is a Char literal. All five searches in this method use this same section.
        fieldDal.SectionType = "E"c
        fieldDal.TemplateId = bookInfo.TemplateId

        ' FindBy is called on the type itself; fieldDal serves here only as the search filter.
        Dim fieldsCollection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(fieldDal)


        If fieldsCollection IsNot Nothing AndAlso fieldsCollection.Count > 0 Then
            'Los ejemplificadores esperados

            fieldDal = fieldsCollection(0)
            ' fieldDal now refers to the found field rather than the filter, so Save writes the
            ' HelpId to that field.
            fieldDal.HelpId = TipoRetHelp
            fieldDal.Save()

        End If

        '---------------------------------
        'eTablaSeries
        Dim DalSeries As New CLS_SerieBAL
        ' The series help comes from a retention-specific method on CLS_SerieBAL, while the other
        ' lookups use GetOrCreateHelp.
        Dim SeriesHelp As Integer = DalSeries.GetOrCreateSeriesRetencionesHelp


        ' Starting from a new object keeps the properties of the previous match, such as its
        ' HelpId, out of the next filter.
        fieldDal = New CLS_Template_Fields
        fieldDal.FieldName = "serie"
        fieldDal.SectionType = "E"c
        fieldDal.TemplateId = bookInfo.TemplateId


        fieldsCollection = CLS_Template_Fields.FindBy(fieldDal)


        If fieldsCollection IsNot Nothing AndAlso fieldsCollection.Count > 0 Then
            'Los ejemplificadores esperados

            fieldDal = fieldsCollection(0)
            fieldDal.HelpId = SeriesHelp
            fieldDal.Save()

        End If

        '---------------------------------
        'eCatalogoNacionalidad
        Dim DalCatalogoNacionalidades As New CLS_TipoNacionalidad_BAL
        ' The nationality catalogue help is obtained before its field is searched, so it is
        ' fetched or created even when no "NacionalidadRec" field exists.
        Dim CatalogoNacionalidades As Integer = DalCatalogoNacionalidades.GetOrCreateHelp

        'Campos
        fieldDal = New CLS_Template_Fields
        fieldDal.FieldName = "NacionalidadRec"
        fieldDal.SectionType = "E"c
        fieldDal.TemplateId = bookInfo.TemplateId

        fieldsCollection = CLS_Template_Fields.FindBy(fieldDal)


        If fieldsCollection IsNot Nothing AndAlso fieldsCollection.Count > 0 Then
            'Los ejemplificadores esperados

            fieldDal = fieldsCollection(0)
            fieldDal.HelpId = CatalogoNacionalidades
            fieldDal.Save()

        End If

        '---------------------------------
        'Finalmente los campos de etiquetas en las retenciones ------------------------------------

        'CveRet
        fieldDal = New CLS_Template_Fields
        ' CveRet is searched again here; its HelpId was already saved above. This pass adds the
        ' binding to the "Clave" column of the table DalTipoRet reports for that column, and marks
        ' the field as the key.
        fieldDal.FieldName = "CveRet"
        fieldDal.SectionType = "E"c
        fieldDal.TemplateId = bookInfo.TemplateId

        fieldsCollection = CLS_Template_Fields.FindBy(fieldDal)


        If fieldsCollection IsNot Nothing AndAlso fieldsCollection.Count > 0 Then
            'Los ejemplificadores esperados

            fieldDal = fieldsCollection(0)
            fieldDal.BindingField = "Clave"
            ' The binding table is looked up by the binding field name, so BindingField must be
            ' set before this line.
            fieldDal.BindingTable = DalTipoRet.GetBindingTable(fieldDal.BindingField)
            fieldDal.isKeyField = True

            fieldDal.Save()

        End If

        'CveDescript
        fieldDal = New CLS_Template_Fields
        ' CveDescript binds to "Descripcion" in the same lookup as CveRet and is not a key field,
        ' forming a pair with the key set above.
        fieldDal.FieldName = "CveDescript"
        fieldDal.SectionType = "E"c
        fieldDal.TemplateId = bookInfo.TemplateId

        fieldsCollection = CLS_Template_Fields.FindBy(fieldDal)


        If fieldsCollection IsNot Nothing AndAlso fieldsCollection.Count > 0 Then
            'Los ejemplificadores esperados

            fieldDal = fieldsCollection(0)
            fieldDal.BindingField = "Descripcion"
            fieldDal.BindingTable = DalTipoRet.GetBindingTable(fieldDal.BindingField)
            fieldDal.isKeyField = False

            fieldDal.Save()

        End If


        Return True

    End Function
    ''' <summary>
    ''' Adds the "Emitir Retención" button to the main section of the given integrator, unless a
    ''' button with the same integrator, program, section and prompt already exists. An Id of zero
    ''' or below does nothing, and True is returned on every path, including when no button is
    ''' saved.
    ''' </summary>
    Public Function AddEmitirRetnecionButtonToIntegrador(IntegradorId As Integer) As Boolean

        'Icono
        Dim mIconoFilePath As String = String.Empty
        ' Stays 0 unless a button is saved; it is used only for the icon upload and is not
        ' returned.
        Dim NewButtonId As Integer = 0

        If IntegradorId > 0 Then

            Dim buttonDAL As New CLS_Button
            Dim filter As New CLS_ButtonInfo
            filter.IdConfiguracion = IntegradorId
            filter.ProgramName = "Integrador"
            filter.ProgramSectionName = "IntegradorPrincipal"
            filter.Prompt = "Emitir Retención"

            ' The duplicate check uses exactly these four values. Changing the Prompt text leaves
            ' existing buttons unmatched, so another button gets added.
            Dim buttonResult As List(Of CLS_ButtonInfo) = buttonDAL.FindBy(filter)

            If buttonResult Is Nothing OrElse buttonResult.Count <= 0 Then


                ' The filter object is reused as the new record. These four values are set again
                ' with the same content before the remaining fields are filled.
                filter.IdConfiguracion = IntegradorId
                filter.ProgramName = "Integrador"
                filter.ProgramSectionName = "IntegradorPrincipal"
                filter.Prompt = "Emitir Retención"
                filter.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Report
                filter.Description = "Mediante esta opción usted podrá timbrar las retenciones generadas."
                filter.ExeFullPath = "eFacturas.exe"
                ' The executable name and the parameter string, including its "&" tokens, are
                ' stored as plain text in the button record.
                filter.ExeParameters = "&USR &PASS RETENCION &NUM_DOC"
                ' OptionTypeId holds the same enum value as MinetraOptionType, stored as its
                ' numeric text through CStr.
                filter.OptionTypeId = CStr(CLS_OptionTypeInfo.eMinetraElement.Report)
                filter.Order = 1
                filter.ProcessType = CLS_ButtonInfo.eType.GeneraDoctoEnBDReport
                filter.UpdateAfterExecution = True
                filter.Code = "INTERT"
                filter.Enabled = True

                ' The icon path may come back empty. IconPath is set only when the path is
                ' non-empty and the file exists on disk; without an icon the button is still
                ' saved.
                mIconoFilePath = GetResourceIcon_Path("BtnTimbRet")

                If Not String.IsNullOrEmpty(mIconoFilePath) AndAlso IO.File.Exists(mIconoFilePath) Then
                    filter.IconPath = mIconoFilePath
                End If


                NewButtonId = buttonDAL.Save(filter)

                ' The upload needs NewButtonId from the Save above, so it cannot move before it.
                ' The existence check is repeated right before the upload, which also records
                ' gUsuario.Iniciales with the image.
                If Not String.IsNullOrEmpty(mIconoFilePath) AndAlso IO.File.Exists(mIconoFilePath) Then
                    'Se asigna la imagen cargada A NIVEL CORE

                    buttonDAL.UploadIconImageFile(NewButtonId, mIconoFilePath, gUsuario.Iniciales)
                End If


            End If

        End If

        'Se hizo

        Return True
    End Function

End Class
End Namespace
