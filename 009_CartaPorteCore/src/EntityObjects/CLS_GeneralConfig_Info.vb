' Holds general CFDI generation settings as plain properties, plus a nested FieldName class with
' the string keys for some of them. Not every property has a key: CFDVersion, HideExchangeRateXML,
' IdIntegrador, SendCFDIToMinetra, SeEnviaAlGenerar and SeImprimeAlGenerar have none. Code that
' reads or writes settings by key therefore covers only the keyed properties.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo

Namespace EntityObjects

    Public Class CLS_GeneralConfig_Info

#Region "Propiedades"

        Public Property Id As Integer

        ''' <summary>
        ''' Only this property has an initializer; it is CFDI33 unless set, while the others start
        ''' at their type defaults.
        ''' </summary>
        Public Property CFDVersion As eCFDVersion = eCFDVersion.CFDI33

        Public Property EnProduccion As Boolean

        Public Property NoDecimalesCFD As Integer

        Public Property HideExchangeRateXML As Boolean

        Public Property IdIntegrador As String

        Public Property SendCFDIToMinetra As Boolean

        Public Property PSECFDI As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI

        Public Property MostrarFhaGenerarCFD As Boolean

        Public Property SeEnviaAlGenerar As Boolean

        Public Property SeImprimeAlGenerar As Boolean

        Public Property RegimenFiscal As String

        ''' <summary>
        ''' Enviar XML/PDF a Proyecto de Facturak
        ''' </summary>
        Public Property EnviarAFacturak As Boolean

        ''' <summary>
        ''' Id del proyecto de Facturak
        ''' </summary>
        Public Property FacturakProjectId As Integer

#End Region

        ''' <summary>
        ''' String keys for the settings; each matches its property name except Id.
        ''' </summary>
        Public Class FieldName

            ''' <summary>
            ''' Id is keyed as "NUM_DOC", the same key the other entity classes use for Id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"

            Public Const EnProduccion As String = "EnProduccion"

            Public Const NoDecimalesCFD As String = "NoDecimalesCFD"

            Public Const PSECFDI As String = "PSECFDI"

            Public Const MostrarFhaGenerarCFD As String = "MostrarFhaGenerarCFD"

            Public Const RegimenFiscal As String = "RegimenFiscal"

            Public Const EnviarAFacturak As String = "EnviarAFacturak"

            Public Const FacturakProjectId As String = "FacturakProjectId"

        End Class

    End Class

End Namespace
