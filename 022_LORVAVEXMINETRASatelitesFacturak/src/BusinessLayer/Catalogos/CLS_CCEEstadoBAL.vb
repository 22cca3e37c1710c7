' Declares the SAT CCEEstado catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It binds the catalogue's help into the foreign trade
' book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEEstado.</summary>
    Public Class CLS_CCEEstadoBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEEstado"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Estado Comercio Exterior"
        ''' <summary>
        ''' Estado and Descripcion are also named when the help is built, so renaming them here
        ''' means renaming them there.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Estado", "Pais", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_Estado
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetOrCreateCCEEstadoAyuda()
            ' The help is keyed on Estado and shows Descripcion. It is applied in section E to
            ' Estado, EstadoEmisor and EstadoReceptor.
            SetHelp(GetOrCreateHelp(m_BookName, "Estado", "Descripcion"), CLS_ComercioExteriorDAO.BookName, "E"c, "Estado", "EstadoEmisor", "EstadoReceptor")
        End Sub
    End Class
End Namespace
