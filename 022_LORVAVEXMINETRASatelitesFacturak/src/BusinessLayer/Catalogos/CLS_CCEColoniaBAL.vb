' Declares the SAT CCEColonia catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It attaches its help to the foreign trade book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEColonia.</summary>
    Public Class CLS_CCEColoniaBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEColonia"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Colonia Comercio Exterior"
        ''' <summary>
        ''' Colonia and Descripcion are reused as the help's columns below, so they must stay in
        ''' step with this list.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Colonia", "CodigoPostal", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_Colonia
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetOrCreateCCEColoniaAyuda()
            ' The help is keyed on Colonia and shows Descripcion. It is set in section E for
            ' Colonia, ColoniaEmisor and ColoniaReceptor.
            SetHelp(GetOrCreateHelp(m_BookName, "Colonia", "Descripcion"), CLS_ComercioExteriorDAO.BookName, "E"c, "Colonia", "ColoniaEmisor", "ColoniaReceptor")
        End Sub
    End Class
End Namespace
