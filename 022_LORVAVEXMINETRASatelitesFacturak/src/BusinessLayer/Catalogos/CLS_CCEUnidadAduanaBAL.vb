' Declares the SAT CCEUnidadAduana catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It attaches a help to one foreign trade field in section
' D.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEUnidadAduana.</summary>
    Public Class CLS_CCEUnidadAduanaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEUnidadAduana"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Unidad Aduana Comercio Exterior"
        ''' <summary>
        ''' These columns are not named in the help call below, whose help is built by
        ''' CLS_CCEUnidadAduanaDAL.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"UnidadAduana", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_UnidadAduana
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade goods template.</summary>
        Public Sub GetOrCreateCCEUnidadAduanaAyuda()
            ' The help id comes from CLS_CCEUnidadAduanaDAL rather than GetOrCreateHelp. It is set
            ' on the UnidadAduana field in section D, not E.
            SetHelp(New CLS_CCEUnidadAduanaDAL().GetCCEUnidadAduanaHelp(), CLS_ComercioExteriorDAO.BookName, "D"c, "UnidadAduana")
        End Sub
    End Class
End Namespace
