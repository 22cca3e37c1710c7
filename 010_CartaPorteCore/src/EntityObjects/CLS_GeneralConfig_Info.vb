Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace EntityObjects
    Public Class CLS_GeneralConfig_Info

        ''' <summary>
        ''' Only some settings have a key here. CFDVersion, HideExchangeRateXML, IdIntegrador,
        ''' SendCFDIToMinetra, SeEnviaAlGenerar and SeImprimeAlGenerar have none.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const EnProduccion As String = "EnProduccion"
            Public Const NoDecimalesCFD As String = "NoDecimalesCFD"
            Public Const PSECFDI As String = "PSECFDI"
            Public Const MostrarFhaGenerarCFD As String = "MostrarFhaGenerarCFD"
            Public Const RegimenFiscal As String = "RegimenFiscal"
            Public Const EnviarAFacturak As String = "EnviarAFacturak"
            Public Const FacturakProjectId As String = "FacturakProjectId"
        End Class

        Public Property Id As Integer
        ''' <summary>
        ''' Every new instance starts at v4_0. The other settings start at False, 0 or Nothing.
        ''' </summary>
        Public Property CFDVersion As CLS_GeneralConfigInfo.eCFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33
        Public Property EnProduccion As Boolean
        Public Property NoDecimalesCFD As Integer
        Public Property HideExchangeRateXML As Boolean
        Public Property IdIntegrador As String
        Public Property SendCFDIToMinetra As Boolean
        Public Property PSECFDI As CLS_GeneralConfigInfo.ePSECFDI
        Public Property MostrarFhaGenerarCFD As Boolean
        Public Property SeEnviaAlGenerar As Boolean
        Public Property SeImprimeAlGenerar As Boolean
        ''' <summary>
        ''' Indica el regimen fiscal con el que se configura Carta Porte
        ''' </summary>
        ''' <remarks>Este dato viene de la configuración general de facturación eBook</remarks>
        Public Property RegimenFiscal As String
        Public Property EnviarAFacturak As Boolean
        ''' <summary>
        ''' Stays 0 unless assigned. EnviarAFacturak likewise starts False.
        ''' </summary>
        Public Property FacturakProjectId As Integer

        Public Sub New()

        End Sub
    End Class
End Namespace
