Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIMoneda.</summary>
    Public Class CLS_CFDIMonedaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIMoneda"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Moneda CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion", "Decimales"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiMoneda
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the pre-invoice template.</summary>
        Public Sub GetOrCreateMonedaAyuda()
            SetHelpInSeries(New CLS_CFDIMonedaDAL().GetMonedaHelp(), "E"c, "Moneda")
        End Sub

        Public Function GetMonedas() As List(Of EntityObjects.CLS_CFDIMonedaInfo)
            Return New CLS_CFDIMonedaDAL().GetMonedas()
        End Function
    End Class
End Namespace
