' Models the carta porte complement of a document: header values such as version,
' international-transport flags, distance, weights and totals, plus lists of locations, goods and
' customs regimes, a per-mode transport block and the transport figures. FieldName names the
' header columns and TablasCartaPorte the related tables. Clone returns a copy whose collections
' can change independently of the source, but depth differs: locations, goods and transport modes
' are cloned item by item, while regimes and figures get new lists that still share their items.
Imports CartaPorteCore.General.CLS_Enumeradores

Namespace EntityObjects
Public Class CLS_ComplementoCartaPorte_Info
    Implements ICloneable

    ''' <summary>
    ''' Header column names; Id reads the NUM_DOC column and the rest match their property names,
    ''' while the nested lists, Transporte and FiguraTransporte have no entry.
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
        Public Const IdCCP As String = "IdCCP"
        Public Const RegistroISTMO As String = "RegistroISTMO"
        Public Const UbicacionPoloOrigen As String = "UbicacionPoloOrigen"
        Public Const UbicacionPoloDestino As String = "UbicacionPoloDestino"
        Public Const FiguraCveTransporte As String = "FiguraCveTransporte"
        Public Const PesoBrutoTotal As String = "PesoBrutoTotal"
        Public Const UnidadPeso As String = "UnidadPeso"
        Public Const PesoNetoTotal As String = "PesoNetoTotal"
        Public Const NumTotalMercancias As String = "NumTotalMercancias"
        Public Const CargoPorTasacion As String = "CargoPorTasacion"
        Public Const LogisticaInversaRecoleccionDevolucion As String = "LogisticaInversaRecoleccionDevolucion"
        Public Const TipoTransporte As String = "TipoTransporte"
        Public Const ComprobanteId As String = "ComprobanteId"
    End Class

    ''' <summary>
    ''' Names of the child tables, grouped as goods data, one block per transport mode with its
    ''' sub-tables, and figures. PropietariosPartesTransporte and ArrendatariosPartesTransporte hold
    ''' the singular ParteTransporte spelling, so use the constant instead of retyping the string.
    ''' </summary>
    Public Structure TablasCartaPorte
        Public Const CartaPorte As String = "CartaPorte"
        Public Const Ubicaciones As String = "Ubicaciones"
        Public Const Mercancias As String = "Mercancias"
        Public Const CantidadesTransportadas As String = "CantidadesTransportadas"
        Public Const Pedimentos As String = "Pedimentos"
        Public Const GuiasIdentificacion As String = "GuiasIdentificacion"
        Public Const DocumentacionAduaneras As String = "DocumentacionAduaneras"

        Public Const AutoTransporteFederal As String = "AutoTransporteFederal"
        Public Const AutoTransporteFederalRemolques As String = "AutoTransporteFederalRemolques"
        Public Const TransporteMaritimo As String = "TransporteMaritimo"
        Public Const TransporteMaritimoContenedores As String = "TransporteMaritimoContenedores"
        Public Const TransporteMaritimoRemolquesCCP As String = "TransporteMaritimoRemolquesCCP"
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

    Public Property Id As Integer
    Public Property OperacionBookId As Integer
    Public Property OperacionId As Integer
    Public Property Version As String
    Public Property TransporteInternacional As Boolean
    Public Property EntradaSalidaMercancia As eEntradaSalidaMercancia
    Public Property ViaEntradaSalida As String
    Public Property PaisOrigenDestino As String
    Public Property TotalDistanciaRecorrida As Decimal
    Public Property IdCCP As String
    Public Property RegistroISTMO As Boolean
    Public Property UbicacionPoloOrigen As String
    Public Property UbicacionPoloDestino As String
    Public Property FiguraCveTransporte As String
    Public Property PesoBrutoTotal As Decimal
    Public Property UnidadPeso As String
    Public Property PesoNetoTotal As Decimal
    Public Property NumTotalMercancias As Decimal
    Public Property CargoPorTasacion As Decimal
    Public Property LogisticaInversaRecoleccionDevolucion As Boolean
    Public Property RegimenesAduaneros As List(Of CLS_CartaPorteRegimenAduaneroCCP_Info)
    Public Property Ubicaciones As List(Of CLS_CartaPorteUbicacion_Info)
    Public Property Mercancias As List(Of CLS_CartaPorteMercancia_Info)
    ''' <summary>
    ''' Transporte has a slot for each of four modes while TipoTransporte is a separate enum; this
    ''' class does not link them, so keeping them consistent falls to the code that sets them.
    ''' </summary>
    Public Property Transporte As CLS_TipoTransporte_Info
    Public Property FiguraTransporte As CLS_FiguraTransporte_Info
    Public Property TipoTransporte As eTipoTransporte
    Public Property ComprobanteId As Integer

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies every scalar and every reference; the steps below replace the
        ' references that must not be shared. Strings stay shared, which is harmless since they
        ' are immutable.
        Dim Complemento As CLS_ComplementoCartaPorte_Info = MemberwiseClone()

        If Complemento.Ubicaciones IsNot Nothing Then
            ' Locations and goods are cloned element by element, so a list of 3 becomes a new list
            ' of 3 distinct copies and edits to one element in the clone do not reach the source.
            Complemento.Ubicaciones = Complemento.Ubicaciones.Select(Function(x) x.Clone()).Cast(Of CLS_CartaPorteUbicacion_Info)().ToList()
        End If
        If Complemento.Mercancias IsNot Nothing Then
            Complemento.Mercancias = Complemento.Mercancias.Select(Function(x) x.Clone()).Cast(Of CLS_CartaPorteMercancia_Info)().ToList()
        End If
        If Complemento.RegimenesAduaneros IsNot Nothing Then
            ' Only the list is copied: regimes can be added or removed independently, but changing
            ' a field of one regime shows in both objects.
            Complemento.RegimenesAduaneros = New List(Of CLS_CartaPorteRegimenAduaneroCCP_Info)(Complemento.RegimenesAduaneros)
        End If

        If Complemento.Transporte IsNot Nothing Then
            ' Uses CLS_TipoTransporte_Info.Clone below, which clones each mode that is present.
            Complemento.Transporte = Complemento.Transporte.Clone()
        End If

        If Complemento.FiguraTransporte IsNot Nothing Then
            ' Goes through CLS_FiguraTransporte_Info.Clone below, which copies only its lists, so
            ' the individual figure objects stay shared with the source.
            Complemento.FiguraTransporte = Complemento.FiguraTransporte.Clone()
        End If

        Return Complemento
    End Function

    ''' <summary>
    ''' One slot per transport mode; any slot may be Nothing, and Clone skips those, so an empty
    ''' slot stays empty in the copy.
    ''' </summary>
    Public Class CLS_TipoTransporte_Info
        Implements ICloneable
        Public Property AutotransporteFederal As CLS_CartaPorteAutoTransporteFederal_Info
        Public Property TransporteMaritimo As CLS_CartaPorteTransporteMaritimo_Info
        Public Property TransporteAereo As CLS_CartaPorteTransporteAereo_Info
        Public Property TransporteFerroviario As CLS_CartaPorteTransporteFerroviario_Info

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim TipoTransporte As CLS_TipoTransporte_Info = MemberwiseClone()

            If TipoTransporte.AutotransporteFederal IsNot Nothing Then
                ' Each present mode is cloned through its own Clone, giving the copy distinct mode
                ' objects; how deep that goes depends on each mode's class.
                TipoTransporte.AutotransporteFederal = TipoTransporte.AutotransporteFederal.Clone()
            End If
            If TipoTransporte.TransporteAereo IsNot Nothing Then
                TipoTransporte.TransporteAereo = TipoTransporte.TransporteAereo.Clone()
            End If
            If TipoTransporte.TransporteMaritimo IsNot Nothing Then
                TipoTransporte.TransporteMaritimo = TipoTransporte.TransporteMaritimo.Clone()
            End If
            If TipoTransporte.TransporteFerroviario IsNot Nothing Then
                TipoTransporte.TransporteFerroviario = TipoTransporte.TransporteFerroviario.Clone()
            End If

            Return TipoTransporte
        End Function
    End Class

    Public Class CLS_FiguraTransporte_Info
        Implements ICloneable
        Public Property Operadores As List(Of CLS_CartaPorteOperador_Info)
        Public Property Propietarios As List(Of CLS_CartaPortePropietario_Info)
        Public Property Arrendatarios As List(Of CLS_CartaPorteArrendatario_Info)
        Public Property Notificados As List(Of CLS_CartaPorteNotificado_Info)

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim FiguraTransporte As CLS_FiguraTransporte_Info = MemberwiseClone()

            If FiguraTransporte.Operadores IsNot Nothing Then
                ' Each non-null list is rebuilt with the List copy constructor, which copies
                ' references only: the clone can add or drop figures freely, yet changing a field
                ' of an operator through the clone changes it in the original too.
                FiguraTransporte.Operadores = New List(Of CLS_CartaPorteOperador_Info)(FiguraTransporte.Operadores)
            End If
            If FiguraTransporte.Propietarios IsNot Nothing Then
                FiguraTransporte.Propietarios = New List(Of CLS_CartaPortePropietario_Info)(FiguraTransporte.Propietarios)
            End If
            If FiguraTransporte.Arrendatarios IsNot Nothing Then
                FiguraTransporte.Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)(FiguraTransporte.Arrendatarios)
            End If
            If FiguraTransporte.Notificados IsNot Nothing Then
                FiguraTransporte.Notificados = New List(Of CLS_CartaPorteNotificado_Info)(FiguraTransporte.Notificados)
            End If

            Return FiguraTransporte
        End Function
    End Class

End Class
End Namespace
