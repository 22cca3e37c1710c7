' Declares the payment-method catalogue for the SAT catalogue base. It attaches the catalogue's
' help to the pre-invoice books, and it tells whether a key exists by filtering the catalogue rows
' the data layer returns.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIMetodoPago.</summary>
    Public Class CLS_CFDIMetodoPagoBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIMetodoPago"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Metodo de Pago CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiMetodoPago
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the pre-invoice template.</summary>
        Public Sub GetOrCreateMetodoPagoAyuda()
            ' Targets field MetododePago in section E of each series' book; a series whose book is
            ' not found is skipped.
            SetHelpInSeries(New CLS_CFDIMetodoPagoDAL().GetMetodoPagoHelp(), "E"c, "MetododePago")
        End Sub

        ''' <summary>Whether the payment-method key is in the catalogue book.</summary>
        Public Function ExisteEnCatalogo(Clave As String) As Boolean
            ' A Nothing key is treated as an empty string, and single quotes are doubled so the
            ' key stays a literal in the Select filter; for example, key PUE gives the filter
            ' Clave = 'PUE'. The catalogue is read again on each call.
            Return New CLS_CFDIMetodoPagoDAL().GetCatalogo().Select(String.Format("Clave = '{0}'", If(Clave, "").Replace("'", "''"))).Length > 0
        End Function
    End Class
End Namespace
