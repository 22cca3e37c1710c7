Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDIClaveUnidad.</summary>
    Public Class CLS_CFDIClaveUnidadBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDIClaveUnidad"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Clave Unidad CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Nombre", "Descripcion", "Simbolo"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiClaveUnidad
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the products template.</summary>
        Public Sub GetOrCreateClaveUnidadAyuda()
            SetHelp(New CLS_CFDIClaveUnidadDAL().GetClaveUnidadHelp(), "eProduct", "E"c, "ClaveUnidad")
        End Sub

        ''' <summary>Sets the catalogue's help on the pre-invoice details template.</summary>
        Public Sub GetOrCreateClaveUnidadAyudaDET()
            SetHelpInSeries(New CLS_CFDIClaveUnidadDAL().GetClaveUnidadHelp(), "D"c, "ClaveUnidad")
        End Sub

        ''' <summary>The Nombre of a unit key, or an empty string when the catalogue lacks it.</summary>
        Public Function GetNombre(Clave As String) As String
            Dim rows As DataRow() = New CLS_CFDIClaveUnidadDAL().GetCatalogo().Select(String.Format("Clave = '{0}'", If(Clave, "").Replace("'", "''")))
            Return If(rows.Length > 0, rows(0)("Nombre").ToString(), String.Empty)
        End Function
    End Class
End Namespace
