Namespace eFacturasCore
    ''' <summary>
    ''' Enumeraciones de Facturak que las pantallas nombran por el nombre de la librería (eFacturasCore).
    ''' </summary>
    Public Class CLS_Enums

        ''' <summary>
        ''' Posiciones en CLS_PERMISOS (CLS_PermissionBAL.GetUserPermissionsOverFacturak) de los permisos
        ''' sobre las prefacturas.
        ''' </summary>
        Public Enum eFormatUserPermissionsOverFacturak
            Prefactura_Nuevas = 0
            Prefactura_Editar = 1
            Prefactura_VistaPrevia = 2
            Prefactura_Addendas = 3
            Prefactura_GenerarCFD = 4
        End Enum

    End Class
End Namespace
