' Registers the capture lookups (helps) and default listings of the Carta Porte books through the
' eBook help functions. The Friend module holds the shared steps: Ayuda creates or fetches one
' help, and AyudaPermiso first stores a filter on the permit catalogue and binds the help to it.
' AyudasDomicilio chains the address helps, and SubsetPorDefecto saves a default listing. The
' partial classes then choose catalogues and options per book, the figure books through
' CrearAyudas and the transport books through direct calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General

Namespace BusinessLayer
    ' The capture helps of the Carta Porte books and the default listings of their catalogues, as the neighbouring
    ' books (CLS_CartaPorteUbicacion_BAL, CLS_CartaPorteAutoTransporteFederal_BAL, CLS_eUbicacion_BAL) set theirs.

    Friend Module ModAyudasCartaPorte
        ''' <summary>One help on FieldName of BookName: the fields of HelpBook (the first one the key), optionally filtered.</summary>
        Friend Sub Ayuda(BookName As String, HelpBook As String, Name As String, FieldName As String, Fields As String(), Optional FilterId As Integer = 0,
                         Optional ParentField As String = "", Optional FilterField As String = "")
            ' Arguments are reordered for GetOrCreateHelpFields, and Fields is passed as an
            ' ArrayList. FilterId 0 with empty ParentField and FilterField gives an unfiltered
            ' help.
            Call New CLS_Funciones().GetOrCreateHelpFields(BookName, HelpBook, Name, FieldName, New ArrayList(Fields), ParentField, FilterField, FilterId)
        End Sub

        ''' <summary>The SCT permits of one kind of transport (c_TipoPermiso rows whose CLAVE_TRANSPORTE holds it).</summary>
        Friend Sub AyudaPermiso(BookName As String, Name As String, ClaveTransporte As String, FieldName As String)
            ' Example: ClaveTransporte "01" stores the filter "[CLAVE_TRANSPORTE] LIKE '%01%'" on
            ' c_TipoPermiso, together with an @ftro1 LIKE parameter on CLAVE_TRANSPORTE valued 01.
            ' Any row whose CLAVE_TRANSPORTE contains 01 then matches.
            Dim id As Integer = New CLS_Funciones().GetOrCreateFilterHelp(Name, String.Format("[{0}] LIKE '%{1}%'", "CLAVE_TRANSPORTE", ClaveTransporte), "@ftro1",
                                                                          "CLAVE_TRANSPORTE", "Clave de Transporte", "TEXTO", "LIKE", ClaveTransporte, "c_TipoPermiso")
            ' The filter keeps the spaced name, while the help is named with hyphens, for example
            ' Permiso-SCT-TransporteAereo. The returned filter id links the two.
            Ayuda(BookName, "c_TipoPermiso", Name.Replace(" ", "-"), FieldName, {"CLAVE", "DESCRIPCION"}, id)
        End Sub

        ''' <summary>The address and tax residence of a figure.</summary>
        Friend Sub AyudasDomicilio(BookName As String)
            Ayuda(BookName, "CFDIPais", "Residencia-Fiscal", "ResidenciaFiscal", {"Clave", "Descripcion"})
            Ayuda(BookName, "CFDIPais", "País", "Pais", {"Clave", "Descripcion"})
            ' From here the helps chain: Estado narrows by Pais, Municipio and Localidad narrow by
            ' Estado, and Colonia narrows by CodigoPostal. Each call passes the same name as both
            ' parent field and filter field.
            Ayuda(BookName, "CCEEstado", "Estado", "Estado", {"Clave", "Pais", "NombreEstado"}, 0, "Pais", "Pais")
            Ayuda(BookName, "CCEMunicipio", "Municipio", "Municipio", {"Municipio", "Estado", "Descripcion"}, 0, "Estado", "Estado")
            Ayuda(BookName, "CCELocalidad", "Localidad", "Localidad", {"Localidad", "Estado", "Descripcion"}, 0, "Estado", "Estado")
            Ayuda(BookName, "CCEColonia", "Colonia", "Colonia", {"Colonia", "CodigoPostal", "NombreAsentamiento"}, 0, "CodigoPostal", "CodigoPostal")
        End Sub

        ''' <summary>The default listing (subset) of a catalogue book; 0 when the book is not registered.</summary>
        Friend Function SubsetPorDefecto(Code As String, Title As String, BookName As String) As Integer
            Dim oSubset As New CLS_SubSet
            ' An existing configuration for the code is reused, and its settings below are
            ' overwritten on each call.
            Dim info As CLS_SubsetInfo = oSubset.GetSubSetConfiguration(Code)
            Dim BookId As Integer = New CLS_Book().GetId(BookName)
            ' An unregistered book returns 0 before anything is saved.
            If BookId <= 0 Then Return 0
            If info Is Nothing Then info = New CLS_SubsetInfo
            With info
                .Code = Code : .Title = Title
                .AllowEdit = True : .AllowNew = True : .AllowDelete = True
                .DisplayEmailButton = False : .DisplayExcelButton = False : .DisplayPreviewButton = False
                ' The listing reads the book as a virtual book by its id. It can be edited in
                ' place and has no mail, Excel or preview buttons.
                .SourceId = BookId : .SourceType = CLS_SubsetInfo.eSubSetSourceType.VirtualBook
            End With
            Return oSubset.Save(info)
        End Function
    End Module

    Partial Public MustInherit Class CLS_CartaPorteFigura_BAL(Of T As {CLS_TipoFigura_Info, New})
        ''' <summary>The figure's RFC from its catalogue, its address, and (owner, lessee) the parts of transport.</summary>
        Protected Sub CrearAyudas(Catalogo As String, ConPartes As Boolean)
            ' Catalogue books pass Nothing, so they get no RFC help on themselves. The waybill
            ' books look up RFC and Nombre in their catalogue, whose name doubles as the help
            ' name.
            If Catalogo IsNot Nothing Then Ayuda(BookName, Catalogo, Catalogo, "RFC", {"RFC", "Nombre"})
            AyudasDomicilio(BookName)
            ' ParteTransporte is the template's detail field, so this help serves the detail rows.
            ' Among these callers, only owners and lessees pass ConPartes True.
            If ConPartes Then Ayuda(BookName, "c_ParteTransporte", "Parte-Transporte", CLS_TipoFigura_Info.FieldName.Details.ParteTransporte, {"CLAVE", "DESCRIPCION"})
        End Sub
    End Class

    Partial Public MustInherit Class CLS_eFigura_BAL(Of T As {CLS_TipoFigura_Info, New})
        Public Function GetOrCreateDefaultSubset() As Integer
            ' Code and title come from the CLS_eFigura_BAL constructor, for example
            ' Subset_ePropietarios with the title Propietarios registrados.
            Return SubsetPorDefecto(DefaultSubsetCode, SubsetTitle, BookName)
        End Function
    End Class

    Partial Public Class CLS_CartaPorteOperador_BAL
        Public Sub GetOrCreateHelpsOperador()
            ' Operators take RFC from the eOperadores catalogue and carry no parts of transport.
            CrearAyudas("eOperadores", False)
        End Sub
    End Class

    Partial Public Class CLS_CartaPortePropietario_BAL
        Public Sub GetOrCreateHelpsPropietario()
            CrearAyudas("ePropietarios", True)
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteArrendatario_BAL
        Public Sub GetOrCreateHelpsArrendatario()
            CrearAyudas("eArrendatarios", True)
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteNotificado_BAL
        Public Sub GetOrCreateHelpsNotificado()
            CrearAyudas("eNotificados", False)
        End Sub
    End Class

    Partial Public Class CLS_eOperador_BAL
        Public Sub GetOrCreateHelpsOperador()
            ' The catalogue itself gets only the address helps.
            CrearAyudas(Nothing, False)
        End Sub
    End Class

    Partial Public Class CLS_ePropietario_BAL
        Public Sub GetOrCreateHelpsPropietario()
            CrearAyudas(Nothing, True)
        End Sub
    End Class

    Partial Public Class CLS_eArrendatario_BAL
        Public Sub GetOrCreateHelpsArrendatario()
            CrearAyudas(Nothing, True)
        End Sub
    End Class

    Partial Public Class CLS_eNotificado_BAL
        Public Sub GetOrCreateHelpsNotificado()
            CrearAyudas(Nothing, False)
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteTransporteAereo_BAL
        Public Sub GetOrCreateHelpsTransporteAereo()
            ' "03" restricts the permit help to c_TipoPermiso rows whose CLAVE_TRANSPORTE contains
            ' 03.
            AyudaPermiso(BookName, "Permiso SCT-TransporteAereo", "03", "PermisoSCT")
            Ayuda(BookName, "c_CodigoTransporteAereo", "Código-Transportista", "CodigoTransportista", {"CLAVE", "NOMBRE_AEROLINEA"})
            ' Carrier and shipper residences are two separate helps on the same country catalogue.
            Ayuda(BookName, "CFDIPais", "Residencia-Fiscal-Transportista", "ResidenciaFiscalTransportista", {"Clave", "Descripcion"})
            Ayuda(BookName, "CFDIPais", "Residencia-Fiscal-Embarcador", "ResidenciaFiscalEmbarcador", {"Clave", "Descripcion"})
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteTransporteFerroviario_BAL
        Public Sub GetOrCreateHelpsTransporteFerroviario()
            Ayuda(BookName, "c_TipoDeServicio", "Tipo-de-Servicio", "TipoDeServicio", {"CLAVE", "DESCRIPCION"})
            Ayuda(BookName, "c_TipoDeTrafico", "Tipo-de-Tráfico", "TipoDeTrafico", {"CLAVE", "DESCRIPCION"})
            ' The right-of-way help shows the DERECHO_PASO key with its ENTRE and HASTA columns.
            Ayuda(BookName, "c_DerechosDePaso", "Derecho-de-Paso", "TipoDerechoDePaso", {"DERECHO_PASO", "ENTRE", "HASTA"})
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteTransporteFerroviarioCarro_BAL
        Public Sub GetOrCreateHelpsTransporteFerroviarioCarro()
            Ayuda(BookName, "c_TipoCarro", "Tipo-de-Carro", "TipoCarro", {"CLAVE", "TIPO", "DESCRIPCION"})
            Ayuda(BookName, "c_Contenedor", "Tipo-de-Contenedor", "TipoContenedor", {"TIPO", "DESCRIPCION"})
        End Sub
    End Class

    Partial Public Class CLS_eAutoTransporteFederal_BAL
        Public Function GetOrCreateDefaultSubset() As Integer
            ' Uses the same Subset_ plus book name code as the figure catalogues, titled
            ' Autotransportes registrados.
            Return SubsetPorDefecto("Subset_" & BookName, "Autotransportes registrados", BookName)
        End Function

        Public Sub GetOrCreateHelpsAutoTransporteFederal()
            AyudaPermiso(BookName, "Permiso SCT-eAutoTransporteFederal", "01", "PermisoSCT")
            ' The vehicle configuration help also shows axle and tyre counts beside the key.
            Ayuda(BookName, "c_ConfigAutoTransporte", "Configuración-de-Autotransporte", "ConfigVehicular", {"CLAVE", "DESCRIPCION", "NUMERO_EJES", "NUMERO_LLANTAS"})
            Ayuda(BookName, "c_SubTipoRem", "SubTipo_de_Remolque", "SubTipoRemolque", {"CLAVE", "DESCRIPCION"})
        End Sub
    End Class
End Namespace
