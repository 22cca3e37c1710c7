' Declares the SAT CCECodigoPostal catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and the embedded resource with its rows. It also attaches the catalogue's help
' to fields of the foreign trade book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCECodigoPostal.</summary>
    Public Class CLS_CCECodigoPostalBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCECodigoPostal"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Codigo Postal Comercio Exterior"
        ''' <summary>
        ''' CodigoPostal and Estado reappear as the help's two columns in GetorCreateHelp, so
        ''' renaming either column here needs the same change there.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"CodigoPostal", "Estado", "Municipio", "Localidad"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_CodigoPostal
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetorCreateHelp()
            ' Qualified call to the shared GetOrCreateHelp, keyed on CodigoPostal and showing
            ' Estado. Its result is applied in section E to CodigoPostal, CodigoPostalEmisor and
            ' CodigoPostalReceptor.
            SetHelp(CLS_CatalogoSATBAL.GetOrCreateHelp(m_BookName, "CodigoPostal", "Estado"), CLS_ComercioExteriorDAO.BookName, "E"c, "CodigoPostal", "CodigoPostalEmisor", "CodigoPostalReceptor")
        End Sub
    End Class
End Namespace
