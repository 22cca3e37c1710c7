Namespace EntityObjects
    ''' <summary>
    ''' The interface settings of the customer build (017's CLS_ConfiguracionBAL/DAL, forks of Facturak's): Facturak's
    ''' settings entity under the name its callers give it.
    ''' </summary>
    Public Class CLS_ConfiguracionInfo
        Inherits LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo
    End Class
End Namespace
