' Declares the SAT CCEIncoterm catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It attaches the catalogue's help to the foreign trade
' book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEIncoterm.</summary>
    Public Class CLS_CCEIncotermBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEIncoterm"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Incoterm Comercio Exterior"
        ''' <summary>
        ''' Both columns are reused by the help, Incoterm as key and Descripcion as display, so keep
        ''' them aligned with GetOrCreateCCEIncotermAyuda.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Incoterm", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_Incoterm
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetOrCreateCCEIncotermAyuda()
            ' Only the Incoterm field in section E receives the help; there are no issuer or
            ' receiver variants here.
            SetHelp(GetOrCreateHelp(m_BookName, "Incoterm", "Descripcion"), CLS_ComercioExteriorDAO.BookName, "E"c, "Incoterm")
        End Sub
    End Class
End Namespace
