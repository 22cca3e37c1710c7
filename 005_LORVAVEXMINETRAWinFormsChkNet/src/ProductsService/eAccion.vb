' The action of an installation rule (CLS_ReglaInfo.Accion) that the installer reads.
Namespace ProductsService
    Public Enum eAccion
        InstallDependence = 1
        CHK = 2
    End Enum
End Namespace
