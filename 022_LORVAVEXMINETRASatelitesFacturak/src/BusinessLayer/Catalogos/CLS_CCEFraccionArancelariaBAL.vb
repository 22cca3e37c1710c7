' Declares the SAT CCEFraccionArancelaria catalogue to CLS_CatalogoSATBAL through overrides: book
' name, caption, columns and embedded resource. Its help is attached to one field of the foreign
' trade book, in section D rather than E.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEFraccionArancelaria.</summary>
    Public Class CLS_CCEFraccionArancelariaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEFraccionArancelaria"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Fraccion Arancelaria Comercio Exterior"
        ''' <summary>
        ''' FraccionArancelaria and Descripcion feed the help below; UMT is stored but is not part
        ''' of the help.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"FraccionArancelaria", "Descripcion", "UMT"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_FraccionArancelaria
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade goods template.</summary>
        Public Sub GetOrCreateCCEFraccionArancelariaAyuda()
            ' The help is keyed on FraccionArancelaria and shows Descripcion. Unlike most
            ' siblings, it targets section D and a single field.
            SetHelp(GetOrCreateHelp(m_BookName, "FraccionArancelaria", "Descripcion"), CLS_ComercioExteriorDAO.BookName, "D"c, "FraccionArancelaria")
        End Sub
    End Class
End Namespace
