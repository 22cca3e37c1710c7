' The kinds of voucher xFEC660010 tells apart when it imports a CFD: the number of the CFD's
' tipoDeComprobante (ingreso = 0, egreso = 1 in every cfdv* schema the lib reads).
Namespace cfd4
    Public Class ResourceFile
        Public Enum Items
            tdeFactura = 0
            tdeNotasDeCredito = 1
        End Enum
    End Class
End Namespace
