' Declares the relation-type catalogue for the SAT catalogue base. It also reads a separate CFDI
' 4.0 file whose name and resource do not follow the book name.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CFDITipoRelacion.</summary>
    Public Class CLS_CFDITipoRelacionBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CFDITipoRelacion"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Tipo Relacion CFDI"
        Protected Overrides ReadOnly Property Columns As String() = {"Clave", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CfdiTipoRelacion
            End Get
        End Property

        ''' <summary>The CFDI 4.0 catalogue.</summary>
        Public Function GetData40() As DataTable
            ' Downloads TipoRelacion.xlsx and falls back to its own resource, independently of the
            ' CFDITipoRelacion.xlsx that GetData uses.
            Return ReadCatalogo("TipoRelacion.xlsx", My.Resources.TipoRelacion)
        End Function
    End Class
End Namespace
