' Declares the customs entry-number catalogue for the SAT catalogue base, with four columns and
' the resource copy used when the download fails.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDINumPedimentoAduana.</summary>
    Public Class CLS_CFDINumPedimentoAduanaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDINumPedimentoAduana"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Numero de Pedimento Aduana CFDI"
        ''' <summary>
        ''' Clave becomes the key field; Patente, Ejercicio and Cantidad are text fields at Y 25, 45
        ''' and 65.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Patente", "Ejercicio", "Cantidad"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiNumPedimentoAduana
            End Get
        End Property
    End Class
End Namespace
