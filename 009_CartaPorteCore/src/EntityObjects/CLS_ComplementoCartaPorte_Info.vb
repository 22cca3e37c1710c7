' Models a transport-document complement: header values such as version, international flag,
' totals and weight unit, plus related lists of locations and goods, a per-mode transport record
' and the transport figures. Nested classes group the mode-specific records and the four kinds of
' transport figures, while FieldName and TablasCartaPorte hold the column and table names under
' which these values are read or written. Clone builds a copy whose lists and nested objects are
' new instances, delegating to each child's own Clone, except that the figure lists are new lists
' whose entries are shared with the original.
Namespace EntityObjects
Public Class CLS_ComplementoCartaPorte_Info
    Implements ICloneable

#Region "Propiedades"
    Public Property Id As Integer 'HDR_NumDoc
    Public Property OperacionBookId As Integer 'OperacionBookId
    Public Property OperacionId As Integer 'OperacionId
    Public Property Version As String 'HDR_Version
    Public Property TransporteInternacional As Boolean 'HDR_TransporteInternacional
    Public Property EntradaSalidaMercancia As CartaPorteCore.General.CLS_Enumeradores.eEntradaSalidaMercancia 'HDR_EntradaSalidaMercancia
    Public Property ViaEntradaSalida As String 'HDR_ViaEntradaSalida
    Public Property PaisOrigenDestino As String 'HDR_PaisOrigenDestino
    ''' <summary>
    ''' Unlike its neighbours it has no source-column note, but FieldName still lists a constant for
    ''' it.
    ''' </summary>
    Public Property TotalDistanciaRecorrida As Decimal
    'ATTR
    Public Property FiguraCveTransporte As String 'HDR_FiguraTransporte
    Public Property PesoBrutoTotal As Decimal 'HDR_PesoBrutoTotal
    Public Property UnidadPeso As String 'HDR_UnidadPeso
    Public Property PesoNetoTotal As Decimal 'HDR_PesoNetoTotal
    Public Property NumTotalMercancias As Decimal 'HDR_NumTotalMercancias
    Public Property CargoPorTasacion As Decimal 'HDR_CargoPorTasacion - INVALIDO EN 4.0
    'RELATIONS
    Public Property Ubicaciones As List(Of CLS_CartaPorteUbicacion_Info)
    Public Property Mercancias As List(Of CLS_CartaPorteMercancia_Info)
    Public Property Transporte As CLS_TipoTransporte_Info
    Public Property FiguraTransporte As CLS_FiguraTransporte_Info
    'IMPL
    Public Property TipoTransporte As CartaPorteCore.General.CLS_Enumeradores.eTipoTransporte 'HDR_TipoTransporte
    'IMPL
    Public Property ComprobanteId As Integer 'HDR_ComprobanteId

#End Region

#Region "Enumeraciones"

    ''' <summary>
    ''' Only scalar header properties have a constant here, with Id mapped to NUM_DOC; the four
    ''' relation properties have none.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const OperacionBookId As String = "OperacionBookId"
        Public Const OperacionId As String = "OperacionId"
        Public Const Version As String = "Version"
        Public Const TransporteInternacional As String = "TransporteInternacional"
        Public Const EntradaSalidaMercancia As String = "EntradaSalidaMercancia"
        Public Const ViaEntradaSalida As String = "ViaEntradaSalida"
        Public Const PaisOrigenDestino As String = "PaisOrigenDestino"
        Public Const TotalDistanciaRecorrida As String = "TotalDistanciaRecorrida"
        Public Const FiguraCveTransporte As String = "FiguraCveTransporte"
        Public Const PesoBrutoTotal As String = "PesoBrutoTotal"
        Public Const UnidadPeso As String = "UnidadPeso"
        Public Const PesoNetoTotal As String = "PesoNetoTotal"
        Public Const NumTotalMercancias As String = "NumTotalMercancias"
        Public Const CargoPorTasacion As String = "CargoPorTasacion"
        Public Const TipoTransporte As String = "TipoTransporte"

        Public Const ComprobanteId As String = "ComprobanteId"
    End Class

    ''' <summary>
    ''' Holds one optional record per transport mode; any of the four may be Nothing.
    ''' </summary>
    Public Class CLS_TipoTransporte_Info
        Implements ICloneable
#Region "Propiedades"
        Public Property AutotransporteFederal As CLS_CartaPorteAutoTransporteFederal_Info
        Public Property TransporteMaritimo As CLS_CartaPorteTransporteMaritimo_Info
        Public Property TransporteAereo As CLS_CartaPorteTransporteAereo_Info
        Public Property TransporteFerroviario As CLS_CartaPorteTransporteFerroviario_Info
#End Region

        ''' <summary>
        ''' Starts from a member-wise copy, which would share the four mode records, then replaces
        ''' each non-Nothing one with the result of its own Clone so the copy can be edited
        ''' independently at this level.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim l_Instance As CLS_TipoTransporte_Info = CType(Me.MemberwiseClone(), CLS_TipoTransporte_Info)

            If Not l_Instance.AutotransporteFederal Is Nothing Then
                l_Instance.AutotransporteFederal = CType(l_Instance.AutotransporteFederal.Clone(), CLS_CartaPorteAutoTransporteFederal_Info)
            End If

            If Not l_Instance.TransporteAereo Is Nothing Then
                l_Instance.TransporteAereo = CType(l_Instance.TransporteAereo.Clone(), CLS_CartaPorteTransporteAereo_Info)
            End If

            If Not l_Instance.TransporteMaritimo Is Nothing Then
                l_Instance.TransporteMaritimo = CType(l_Instance.TransporteMaritimo.Clone(), CLS_CartaPorteTransporteMaritimo_Info)
            End If

            If Not l_Instance.TransporteFerroviario Is Nothing Then
                l_Instance.TransporteFerroviario = CType(l_Instance.TransporteFerroviario.Clone(), CLS_CartaPorteTransporteFerroviario_Info)
            End If

            Return l_Instance
        End Function

    End Class

    ''' <summary>
    ''' Lists of the four kinds of transport figures: operators, owners, lessees and notified
    ''' parties; any list may be Nothing.
    ''' </summary>
    Public Class CLS_FiguraTransporte_Info
        Implements ICloneable
#Region "Propiedades"
        Public Property Operadores As List(Of CLS_CartaPorteOperador_Info)
        Public Property Propietarios As List(Of CLS_CartaPortePropietario_Info)
        Public Property Arrendatarios As List(Of CLS_CartaPorteArrendatario_Info)
        Public Property Notificados As List(Of CLS_CartaPorteNotificado_Info)
#End Region
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim l_Instance As CLS_FiguraTransporte_Info = CType(Me.MemberwiseClone(), CLS_FiguraTransporte_Info)

            If Not l_Instance.Operadores Is Nothing Then
                ' Copies the list, not its items: adding or removing entries in the clone leaves
                ' the original alone, but changing a property of a shared entry shows in both.
                l_Instance.Operadores = New List(Of CLS_CartaPorteOperador_Info)(l_Instance.Operadores)
            End If

            If Not l_Instance.Propietarios Is Nothing Then
                l_Instance.Propietarios = New List(Of CLS_CartaPortePropietario_Info)(l_Instance.Propietarios)
            End If

            If Not l_Instance.Arrendatarios Is Nothing Then
                l_Instance.Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)(l_Instance.Arrendatarios)
            End If

            If Not l_Instance.Notificados Is Nothing Then
                l_Instance.Notificados = New List(Of CLS_CartaPorteNotificado_Info)(l_Instance.Notificados)
            End If

            Return l_Instance
        End Function
    End Class

    ''' <summary>
    ''' A Structure used only to group constants naming the header table and each child table; it
    ''' has no instance members.
    ''' </summary>
    Public Structure TablasCartaPorte
        Public Const CartaPorte As String = "CartaPorte"
        Public Const Ubicaciones As String = "Ubicaciones"
        Public Const Mercancias As String = "Mercancias"
        Public Const CantidadesTransportadas As String = "CantidadesTransportadas"
        Public Const Pedimentos As String = "Pedimentos"
        Public Const GuiasIdentificacion As String = "GuiasIdentificacion"
        Public Const AutoTransporteFederal As String = "AutoTransporteFederal"
        Public Const AutoTransporteFederalRemolques As String = "AutoTransporteFederalRemolques"
        Public Const TransporteMaritimo As String = "TransporteMaritimo"
        Public Const TransporteMaritimoContenedores As String = "TransporteMaritimoContenedores"
        Public Const TransporteAereo As String = "TransporteAereo"
        Public Const TransporteFerroviario As String = "TransporteFerroviario"
        Public Const TransporteFerroviarioDerechosDePaso As String = "TransporteFerroviarioDerechosDePaso"
        Public Const TransporteFerroviarioCarros As String = "TransporteFerroviarioCarros"
        Public Const TransporteFerroviarioCarrosContenedores As String = "TransporteFerroviarioCarrosContenedores"
        Public Const Operadores As String = "Operadores"
        Public Const Propietarios As String = "Propietarios"
        Public Const PropietariosPartesTransporte As String = "PropietariosParteTransporte"
        Public Const Arrendatarios As String = "Arrendatarios"
        Public Const ArrendatariosPartesTransporte As String = "ArrendatariosParteTransporte"
        Public Const Notificados As String = "Notificados"
    End Structure

#End Region

    ''' <summary>
    ''' The member-wise copy duplicates every scalar header value and enum; each non-Nothing
    ''' reference member is then swapped for a new instance so the copy does not share lists or
    ''' nested objects with the original.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim l_Instance As CLS_ComplementoCartaPorte_Info = CType(Me.MemberwiseClone(), CLS_ComplementoCartaPorte_Info)

        If Not l_Instance.Ubicaciones Is Nothing Then
            ' Builds a new list by calling each location's Clone; ToList runs the query at once,
            ' so later changes to the source list do not reach the copy.
            l_Instance.Ubicaciones = (From x In l_Instance.Ubicaciones Select CType(x.Clone(), CLS_CartaPorteUbicacion_Info)).ToList()
        End If

        If Not l_Instance.Mercancias Is Nothing Then
            l_Instance.Mercancias = (From x In l_Instance.Mercancias Select CType(x.Clone(), CLS_CartaPorteMercancia_Info)).ToList()
        End If

        ' Transporte and FiguraTransporte delegate to the nested Clone methods above, which differ
        ' in depth: mode records are cloned, while figure entries are shared.
        If Not l_Instance.Transporte Is Nothing Then
            l_Instance.Transporte = CType(l_Instance.Transporte.Clone(), CLS_TipoTransporte_Info)
        End If

        If Not l_Instance.FiguraTransporte Is Nothing Then
            l_Instance.FiguraTransporte = CType(l_Instance.FiguraTransporte.Clone(), CLS_FiguraTransporte_Info)
        End If

        Return l_Instance

    End Function

End Class
End Namespace
