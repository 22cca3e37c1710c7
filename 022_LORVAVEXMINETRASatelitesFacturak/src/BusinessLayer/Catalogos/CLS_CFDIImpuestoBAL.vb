' Declares the tax catalogue for the SAT catalogue base: its book name, its columns and the
' resource copy used when its file cannot be downloaded.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIImpuesto.</summary>
    Public Class CLS_CFDIImpuestoBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIImpuesto"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Impuesto CFDI"
        ''' <summary>
        ''' These names must follow the order of the catalogue file; Clave, the first, becomes the
        ''' key field.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion", "Retencion", "Traslado", "LocalFederal"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiImpuesto
            End Get
        End Property
    End Class
End Namespace
