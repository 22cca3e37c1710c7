' Declares the currency catalogue for the SAT catalogue base, attaches its help to the pre-invoice
' books and gives each currency's decimal places. Decimales searches the list GetMonedas loads
' from the data layer, and that list is loaded again on every call.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIMoneda.</summary>
    Public Class CLS_CFDIMonedaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIMoneda"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Moneda CFDI"
        ''' <summary>
        ''' Decimales holds the decimal places read by the Decimales function below.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion", "Decimales"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiMoneda
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the pre-invoice template.</summary>
        Public Sub GetOrCreateMonedaAyuda()
            ' Targets field Moneda in section E of each series' book.
            SetHelpInSeries(New CLS_CFDIMonedaDAL().GetMonedaHelp(), "E"c, "Moneda")
        End Sub

        ''' <summary>
        ''' A new data-layer object and list are made on every call; nothing is cached.
        ''' </summary>
        Public Function GetMonedas() As List(Of EntityObjects.CLS_CFDIMonedaInfo)
            Return New CLS_CFDIMonedaDAL().GetMonedas()
        End Function

        ''' <summary>The decimals the SAT currency catalogue gives a currency key; 2 when the catalogue lacks the key.</summary>
        Public Function Decimales(Moneda As String) As Integer
            ' Keys are compared trimmed and ignoring case, with Nothing read as empty; for
            ' example, " usd" finds USD.
            Dim found As EntityObjects.CLS_CFDIMonedaInfo = GetMonedas().Find(Function(m) String.Equals(If(m.Clave, "").Trim(), If(Moneda, "").Trim(), StringComparison.OrdinalIgnoreCase))
            ' Falls back to 2 when no currency matches or its Decimales is not numeric; for
            ' example, a Decimales of 0 returns 0, not 2.
            If found Is Nothing OrElse Not IsNumeric(found.Decimales) Then Return 2
            Return CInt(found.Decimales)
        End Function
    End Class
End Namespace
