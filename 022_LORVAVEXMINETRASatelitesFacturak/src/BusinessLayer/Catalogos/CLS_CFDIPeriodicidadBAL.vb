' Declares the periodicity catalogue for the SAT catalogue base: key and description, read from
' CFDIPeriodicidad.xlsx or from the resource copy.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIPeriodicidad.</summary>
    Public Class CLS_CFDIPeriodicidadBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIPeriodicidad"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Periodicidad CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                ' The resource has no Cfdi prefix, but the file downloaded is still
                ' CFDIPeriodicidad.xlsx.
                Return My.Resources.Periodicidad
            End Get
        End Property
    End Class
End Namespace
