' Defines catalog enums and string code constants as nested types of the partial class
' CLS_Enumeradores, which the entity file imports to reach them by short name. Each enum member
' carries a DescriptionAttribute with its display text or code. The constant classes hold the
' codes as strings. Enum integer values start at 0 and do not equal those codes.
Imports System.ComponentModel

Namespace General


    ''' <summary>
    ''' Códigos considerados en este diccionario:
    ''' SOLO SE CONSIDERAN LOS CÓDIGOS SAT ACTUALIZADOS A FEBRERO 2015.
    ''' </summary>
    Partial Public Class CLS_Enumeradores

#If False Then ' repeats of CLS_Enumeradores.SeccionesCatalogos.vb's enums (the members callers use)
        ''' <summary>
        ''' This sits inside an #If False block, so it is not compiled and defines no types; the
        ''' enums here have no effect on the build.
        ''' </summary>
        Enum eNavegacionTrafico
            <Description("internacional")> _
            Internacional
            <Description("cabotaje")> _
            Cabotaje
        End Enum

        Enum eTipoUbicacion
            <Description("Origen")> _
            Origen
            <Description("Destino")> _
            Destino
        End Enum
#End If

        ''' <summary>
        ''' Año is displayed as Años through its description, so the member name and the display
        ''' text differ.
        ''' </summary>
        Enum eTipoMedidaTiempo
            <Description("Años")> _
            Año
            <Description("Meses")> _
            Meses
            <Description("Días")> _
            Dias
        End Enum

        ''' <summary>
        ''' Values run from 0 to 3 while the codes in the descriptions run from 01 to 04. For
        ''' example, Propietario is 1 as an Integer but 02 as a code; ClavesTipoFigura holds the
        ''' codes as strings.
        ''' </summary>
        Enum eTipoFiguraTransporte
            <Description("01 - Operador")> _
            Operador
            <Description("02 - Propietario")> _
            Propietario
            <Description("03 - Arrendador")> _
            Arrendador
            <Description("04 - Notificado")> _
            Notificado
        End Enum

        ''' <summary>
        ''' Pendiente is first, so an unset status variable reads as Pendiente.
        ''' </summary>
        Enum eEstatusTransporte
            <Description("Pendiente")> _
            Pendiente
            <Description("Activo")> _
            Activo
            <Description("Finalizado")> _
            Finalizado
            <Description("Cancelado")> _
            Cancelado
        End Enum

        ''' <summary>
        ''' Ninguno comes first with an empty description, so an unset variable of this enum is
        ''' Ninguno and shows no text.
        ''' </summary>
        Enum eTipoNavegacionTrafico
            <Description("")> _
            Ninguno
            <Description("Internacional")> _
            Internacional
            <Description("Cabotaje")> _
            Cabotaje
        End Enum


#Region "CONSTANTES"

        Public Class ClavesTipoFigura
            Public Const Operador As String = "01"
            Public Const Propietario As String = "02"
            Public Const Arrendador As String = "03"
            Public Const Notificado As String = "04"
        End Class

        Public Class NombresTipoFigura
            Public Const Operador As String = "Operador"
            Public Const Propietario As String = "Propietario"
            Public Const Arrendador As String = "Arrendador"
            Public Const Notificado As String = "Notificado"
        End Class


        Public Class ClavesTipoMaterialPeligroso
            'Esta constante es necesaria
            Public Const Ninguno As String = ""
            Public Const ClaseUno_Explosivos As String = "01"
            Public Const ClaseDos_GasesComprimidosNoInflamable As String = "21"
            Public Const ClaseDos_GasesComprimidosTóxicos As String = "22"
            Public Const ClaseDos_Inflamables As String = "23"
            Public Const ClaseTres_LíquidosInflamables As String = "31"
            Public Const ClaseCuatro_SólidosInflamables As String = "41"
            Public Const ClaseCuatro_SólidosEspontáneos As String = "42"
            Public Const ClaseCuatro_SólidosPeligrosos As String = "43"
            Public Const ClaseCinco_Comburentes As String = "51"
            Public Const ClaseCinco_PeróxidosOrgánicos As String = "52"
            Public Const ClaseSeis_Tóxicas As String = "61"
            Public Const ClaseSeis_Infecciosas As String = "62"
            Public Const ClaseSiete_MaterialesRadioactivos As String = "71"
            Public Const ClaseOcho_Corrosivos As String = "81"

        End Class

        Public Class CveTipoMaterialPeligroso

            ''' <summary>
            ''' The descriptions repeat the ClavesTipoMaterialPeligroso codes, but this enum has no
            ''' Ninguno member, so an unset value is Uno and reads as 01.
            ''' </summary>
            Enum eTipoMaterialPeligroso
                <Description("01")> _
                 Uno
                <Description("21")> _
                 DosUno
                <Description("22")> _
                DosDos
                <Description("23")> _
                 DosTres
                <Description("31")> _
                 Tres
                <Description("41")> _
                 CuatroUno
                <Description("42")> _
                CuatroDos
                <Description("43")> _
                 CuatroTres
                <Description("51")> _
                 CincoUno
                <Description("52")> _
                 CincoDos
                <Description("61")> _
                 SeisUno
                <Description("62")> _
                 SeisDos
                <Description("71")> _
                Siete
                <Description("81")> _
                Ocho
            End Enum

        End Class


#End Region
    End Class
End Namespace
