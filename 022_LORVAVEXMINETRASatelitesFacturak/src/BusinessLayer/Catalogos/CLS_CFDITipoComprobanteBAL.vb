' Declares the voucher-type catalogue for the SAT catalogue base: key and description, with the
' resource copy used when its file cannot be downloaded.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDITipoComprobante.</summary>
    Public Class CLS_CFDITipoComprobanteBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDITipoComprobante"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Tipo de Comprobante CFDI"
        ''' <summary>
        ''' Clave becomes the key field of length 50 at Y 5; Descripcion is a text field at Y 25.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiTipoComprobante
            End Get
        End Property
    End Class
End Namespace
