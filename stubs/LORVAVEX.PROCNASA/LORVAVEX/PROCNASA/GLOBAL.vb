' Stand-in for the maker's framework module LORVAVEX.PROCNASA.GLOBAL (process-wide configuration and user).
' LORVAVEX.EVRERA.GLOBAL forwards to this same state.
Namespace LORVAVEX.PROCNASA
    Public Module [GLOBAL]
        Public Property CONFIG As BusinessLayer.CLS_Config99
        Public Property CONFIG_CORP As New BusinessLayer.CLS_ConfigCorp("MinetraCorp")
        Public Property gUsuario As Classes.CLS_USUARIO
        Public Property SateliteProductName As String
        Public Property SateliteProductVersion As String
        Public Property Customization As CLS_Customization

        ''' <summary>The connection strings of the current configuration, by the names the data classes import.</summary>
        Public Class DATOS
            Public Shared ReadOnly Property SystemConnectionString As String
                Get
                    Return CONFIG.SystemConnectionString
                End Get
            End Property
        End Class

        ''' <summary>Indexes of the Facturak user permissions in CLS_ELEMENTO.Permisos.</summary>
        Public Enum eFXPermisos
            USUARIO_TODAS_SUCURSALES = 0
            USUARIO_ES_PREFACTURISTA = 8
        End Enum
    End Module
End Namespace
