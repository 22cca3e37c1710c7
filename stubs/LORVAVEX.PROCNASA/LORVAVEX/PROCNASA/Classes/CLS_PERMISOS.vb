' Stand-in for the maker's LORVAVEX.PROCNASA.Classes.CLS_PERMISOS: a user's permission flags over a product, by index.
Namespace LORVAVEX.PROCNASA.Classes
    Public Class CLS_PERMISOS
        Inherits List(Of Boolean)

        Public Enum Permisos
            Nuevo = 0
            Editar = 1
            Imprimir = 2
            configurar = 3
            OpcionesAvanzadas = 4
        End Enum
    End Class
End Namespace
