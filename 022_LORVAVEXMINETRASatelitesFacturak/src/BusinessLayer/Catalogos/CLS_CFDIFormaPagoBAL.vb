' Declares the payment-form catalogue for the SAT catalogue base and attaches its help to the
' pre-invoice books. The help id comes from the data layer, and the base writes it on each series'
' book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIFormaPago.</summary>
    Public Class CLS_CFDIFormaPagoBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIFormaPago"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Forma de Pago CFDI"
        ''' <summary>
        ''' Five columns in file order; only Clave is the key. The rest are text fields placed 20
        ''' apart, down to Y 85.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion", "Bancarizado", "PatronCuentaOrdenante", "PatronCuentaBeneficiaria"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiFormaPago
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the pre-invoice template.</summary>
        Public Sub GetOrCreateFormaPagoAyuda()
            ' Targets field FormadePago in section E of each series' pre-invoice book; nothing
            ' changes when the help id is not positive.
            SetHelpInSeries(New CLS_CFDIFormaPagoDAL().GetFormaPagoHelp(), "E"c, "FormadePago")
        End Sub
    End Class
End Namespace
