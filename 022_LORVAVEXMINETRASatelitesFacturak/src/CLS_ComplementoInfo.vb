' Bundles a CLS_VehiculoUsadoInfo and a CLS_ComercioExteriorInfo as two auto-properties, each
' Nothing until a caller assigns it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Public Class CLS_ComplementoInfo
    Public Property VehiculoUsado As CLS_VehiculoUsadoInfo
    Public Property CCE As CLS_ComercioExteriorInfo
End Class
