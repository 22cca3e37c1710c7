' Defines the enumerations the carta porte core uses for step status, obligation type, document
' sections, direction of goods, navigation traffic, catalog kinds, hazardous status, location
' type, transport type and transport figure. CLS_Enumeradores is Partial, so other declarations
' can add members to the same class. Most enums take implicit values counted from 0. The few
' explicit values matter wherever members are stored or compared as integers.
Namespace General
    Partial Public Class CLS_Enumeradores

        Public Enum eStatusStepType
            WAITING
            PROCESSING
            COMPLETED
            ''' <summary>
            ''' Brackets escape the reserved word Error so it can be a member name; the value is
            ''' still 3.
            ''' </summary>
            [ERROR]
        End Enum

        Public Enum eTipoObligacion
            OPCIONAL
            OBLIGATORIO
            ''' <summary>
            ''' OPCIONAL is 0 and OBLIGATORIO is 1, so the integer 2 casts to no named member.
            ''' </summary>
            CONDICIONAL = 3
        End Enum

        ''' <summary>
        ''' Values follow declaration order, from CARTAPORTE = 0 to NOTIFICADO_DOMICILIO = 27, so
        ''' inserting a member shifts every later value.
        ''' </summary>
        Public Enum eCartaPorteSeccion
            CARTAPORTE
            UBICACION
            ORIGEN
            DESTINO
            UBICACION_DOMICILIO
            MERCANCIAS
            MERCANCIA
            CANTIDAD_TRANSPORTA
            DETALLE_MERCANCIA
            AUTOTRANSPORTE_FEDERAL
            IDENTIFICACION_VEHICULAR
            REMOLQUE
            TRANSPORTE_MARITIMO
            CONTENEDOR_MARITIMO
            TRANSPORTE_AEREO
            TRANSPORTE_FERROVIARIO
            DERECHOS_DE_PASO
            CARRO
            CONTENEDOR
            FIGURA_TRANSPORTE
            OPERADOR
            OPERADOR_DOMICILIO
            PROPIETARIO
            PROPIETARIO_DOMICILIO
            ARRENDATARIO
            ARRENDATARIO_DOMICILIO
            NOTIFICADO
            NOTIFICADO_DOMICILIO
        End Enum

        Public Enum eEntradaSalidaMercancia
            SIN_DEFINIR
            ENTRADA
            SALIDA
        End Enum

        Public Enum eNavegacionTrafico
            SIN_DEFINIR
            ALTURA
            CABOTAJE
        End Enum

        Public Enum eCatalogo
            VERSIONES
            CLAVE_TRANSPORTE
            TIPO_ESTACION
            ESTACIONES
            CLAVE_UNIDAD_PESO
            CLAVE_PROD_SERV_CP
            MATERIAL_PELIGROSO
            TIPO_EMBALAJE
            TIPO_PERMISO
            COLONIA
            LOCALIDAD
            MUNICIPIO
            CONFIG_AUTOTRANSPORTE
            SUB_TIPO_REM
            CONFIG_MARITIMA
            CLAVE_TIPO_CARGA
            CONTENEDOR_MARITIMO
            NUM_AUTORIZACION_NAVIERO
            CODIGO_TRANSPORTE_AEREO
            CLAVE_PROD_STCC
            TIPO_SERVICIO
            DERECHOS_PASO
            TIPO_CARRO
            CONTENEDOR
        End Enum

        Public Enum eEstatusPeligroso
            ''' <summary>
            ''' The default value of this enum is 0, which is NO, so an unassigned field reads as NO
            ''' rather than SIN_DEFINIR.
            ''' </summary>
            SIN_DEFINIR = -1
            NO = 0
            SI = 1
        End Enum

        Public Enum eTipoUbicacion
            SIN_DEFINIR
            ORIGEN
            DESTINO
        End Enum

        Public Enum eTipoTransporte
            SIN_DEFINIR
            AUTOTRANSPORTE_FEDERAL
            TRANSPORTE_MARITIMO
            TRANSPORTE_AEREO
            TRANSPORTE_FERROVIARIO
            DUCTO
            NACIONAL
        End Enum

        Public Enum eFiguraTransporte
            ''' <summary>
            ''' OPERADOR starts at 1, so the others are 2, 3 and 4, and an unassigned field (0)
            ''' matches no member.
            ''' </summary>
            OPERADOR = 1
            PROPIETARIO
            ARRENDATARIO
            NOTIFICADO
        End Enum
    End Class
End Namespace
