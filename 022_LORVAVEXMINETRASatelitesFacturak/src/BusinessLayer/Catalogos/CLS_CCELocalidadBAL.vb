' Declares the SAT CCELocalidad catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It binds a help into the foreign trade book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCELocalidad.</summary>
    Public Class CLS_CCELocalidadBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCELocalidad"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Localidad Comercio Exterior"
        ''' <summary>
        ''' These columns are not referenced by the help call below, which obtains its help from
        ''' CLS_CCELocalidadDAL instead.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Localidad", "Estado", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_Localidad
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetOrCreateCCELocalidadAyuda()
            ' The help id comes from CLS_CCELocalidadDAL rather than the shared GetOrCreateHelp.
            ' It is applied in section E to Localidad, LocalidadEmisor and LocalidadReceptor.
            SetHelp(New CLS_CCELocalidadDAL().GetCCELocalidadHelp(), CLS_ComercioExteriorDAO.BookName, "E"c, "Localidad", "LocalidadEmisor", "LocalidadReceptor")
        End Sub
    End Class
End Namespace
