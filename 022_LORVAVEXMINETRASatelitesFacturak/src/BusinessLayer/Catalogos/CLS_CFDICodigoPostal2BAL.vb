' Declares a second postal-code catalogue with the same columns and description as
' CFDICodigoPostal but its own book name. Its rows therefore download from CFDICodigoPostal2.xlsx
' and fall back to their own resource.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDICodigoPostal2.</summary>
    Public Class CLS_CFDICodigoPostal2BAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDICodigoPostal2"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Codigo Postal CFDI"
        ''' <summary>
        ''' The key column is CodigoPostal, not Clave; the base makes the first column the key
        ''' whatever its name, and places the four fields at Y 5, 25, 45 and 65.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"CodigoPostal", "Estado", "Municipio", "Localidad"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiCodigoPostal2
            End Get
        End Property
    End Class
End Namespace
