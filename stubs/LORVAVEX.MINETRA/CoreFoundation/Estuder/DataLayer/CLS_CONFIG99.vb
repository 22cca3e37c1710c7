' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer.CLS_CONFIG99: the client
' configuration of the Estuder database, the one that CLS_ClientConfiguration keeps.
Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
    Public Class CLS_CONFIG99
        Public Function GetConfig() As EntityObjects.CLS_EstuderConfigurationInfo
            Return New BusinessLayer.CLS_ClientConfiguration().GetConfig()
        End Function
    End Class
End Namespace
