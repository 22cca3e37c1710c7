' Declares the SAT CCEMotivoTraslado catalogue to CLS_CatalogoSATBAL through overrides: book name,
' caption, columns and embedded resource. It binds a help to a single field of the foreign trade
' book.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer
    ''' <summary>SAT catalogue CCEMotivoTraslado.</summary>
    Public Class CLS_CCEMotivoTrasladoBAL
        Inherits CLS_CatalogoSATBAL

        Public Const m_BookName As String = "CCEMotivoTraslado"

        Protected Overrides ReadOnly Property BookName As String = m_BookName
        Protected Overrides ReadOnly Property Description As String = "Motivo Traslado Comercio Exterior"
        ''' <summary>
        ''' The help call below does not use these names; its help comes from
        ''' CLS_CCEMotivoTrasladoDAL.
        ''' </summary>
        Protected Overrides ReadOnly Property Columns As String() = {"MotivoTraslado", "Descripcion"}
        Protected Overrides ReadOnly Property ResourceFile As Byte()
            Get
                Return My.Resources.CCE_MotivoTraslado
            End Get
        End Property

        ''' <summary>Sets the catalogue's help on the foreign trade template.</summary>
        Public Sub GetOrCreateCCEMotivoTrasladoAyuda()
            ' The help id is obtained from CLS_CCEMotivoTrasladoDAL instead of GetOrCreateHelp. It
            ' is set only on the MotivoTraslado field, section E.
            SetHelp(New CLS_CCEMotivoTrasladoDAL().GetCCEMotivoTrasladoHelp(), CLS_ComercioExteriorDAO.BookName, "E"c, "MotivoTraslado")
        End Sub
    End Class
End Namespace
