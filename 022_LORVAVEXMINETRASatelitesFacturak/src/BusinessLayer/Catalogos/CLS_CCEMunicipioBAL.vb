' Declares the SAT CCEMunicipio catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It attaches a help to fields of the foreign trade book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEMunicipio.</summary>
    Public Class CLS_CCEMunicipioBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEMunicipio"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Municipio Comercio Exterior"
        ''' <summary>
        ''' The help call below does not refer to these column names; its help comes from
        ''' CLS_CCEMunicipioDAL.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"Municipio", "Estado", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_Municipio
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetOrCreateCCEMunicipioAyuda()
            ' The help id is supplied by CLS_CCEMunicipioDAL, not by the shared GetOrCreateHelp.
            ' It is applied in section E to Municipio, MunicipioEmisor and MunicipioReceptor.
            SetHelp(New CLS_CCEMunicipioDAL().GetCCEMunicipioHelp(), CLS_ComercioExteriorDAO.BookName, "E"c, "Municipio", "MunicipioEmisor", "MunicipioReceptor")
        End Sub
    End Class
End Namespace
