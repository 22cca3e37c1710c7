' Links one user to one grouping by id and carries the grouping's name, with FieldName giving each
' property's source column.
Imports CS 'Contiene a CS_Constantes
Imports DRAMELOR.Minetra.DataHelper
Imports System.Data.OleDb
Imports System.Data.Common

Namespace EntityObjects


    Public Class CLS_UsuarioAgrupacion_Info

      Public Class FieldName

        ''' <summary>
        ''' Id is read from the column "NUM_DOC"; the other keys match their property names.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const IdUsuario As String = "IdUsuario"
        Public Const IdAgrupacion As String = "IdAgrupacion"
        Public Const NombreAgrupacion As String = "NombreAgrupacion"

      End Class

#Region "PROPIEDADES"

      Public Property Id() As Integer
      Public Property IdUsuario() As String
      Public Property IdAgrupacion() As Integer
      Public Property NombreAgrupacion() As String

#End Region

    End Class
End Namespace
