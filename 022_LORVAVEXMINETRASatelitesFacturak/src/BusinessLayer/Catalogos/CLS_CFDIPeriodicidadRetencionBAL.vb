' Declares the withholding periodicity catalogue for the SAT catalogue base: key and description,
' read from CFDIPeriodicidadRetencion.xlsx or from the resource copy.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIPeriodicidadRetencion.</summary>
    Public Class CLS_CFDIPeriodicidadRetencionBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIPeriodicidadRetencion"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Periodicidad Retencion CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                ' The resource has no Cfdi prefix; the download name comes from the book name, not
                ' from this resource.
                Return My.Resources.PeriodicidadRetencion
            End Get
        End Property
    End Class
End Namespace
