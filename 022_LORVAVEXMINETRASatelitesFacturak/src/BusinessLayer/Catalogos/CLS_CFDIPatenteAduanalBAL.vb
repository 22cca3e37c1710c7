' Declares the customs broker licence catalogue for the SAT catalogue base, with its validity
' columns and the resource copy used when the download fails.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIPatenteAduanal.</summary>
    Public Class CLS_CFDIPatenteAduanalBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIPatenteAduanal"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Patente Aduanal CFDI"
        ''' <summary>
        ''' The validity dates become text fields of length 100, because the base layout types only
        ''' the first column as a key.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "InicioVigencia", "FinVigencia"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiPatenteAduanal
            End Get
        End Property
    End Class
End Namespace
