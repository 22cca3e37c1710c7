' Declares the customs catalogue for the shared SAT catalogue base. The base reads its rows from
' CFDIAduana.xlsx in the SAT catalogue folder, and uses the resource copy below when that download
' fails.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIAduana.</summary>
    Public Class CLS_CFDIAduanaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIAduana"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Aduana CFDI"
        ''' <summary>
        ''' Clave comes first, so the base layout makes it the key field, with length 50.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiAduana
            End Get
        End Property
    End Class
End Namespace
