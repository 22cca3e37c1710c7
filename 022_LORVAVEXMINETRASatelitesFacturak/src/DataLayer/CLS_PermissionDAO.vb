Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' Acceso al book eFact_UserPermission: un registro por permiso de Facturak. Permiso es la
    ''' posición del permiso en CLS_PERMISOS, Permitido su valor (SINO). Un registro con
    ''' AsignadoAUsuario vacío es el valor por omisión; uno con el login de un usuario lo sustituye
    ''' para ese usuario.
    ''' </summary>
    Public Class CLS_PermissionDAO
        Inherits CLS_BaseDataObject

#Region "Declaraciones"
        Public Const m_BookNamePrefix As String = "eFact_UserPermission"
#End Region

        ''' <summary>
        ''' Tabla de encabezado del book; vacío cuando el book aún no existe.
        ''' </summary>
        Public Function GetHeaderTableName() As String
            Dim oBook As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Return oBook.GetHeaderTableName(m_BookNamePrefix)
        End Function

        ''' <summary>
        ''' Los permisos por omisión y los del usuario (Permiso, Descripcion, Permitido,
        ''' AsignadoAUsuario), los del usuario al final. Nothing cuando el book no existe.
        ''' </summary>
        ''' <param name="Usuario">Login del usuario; vacío para leer sólo los valores por omisión.</param>
        Public Function GetPermissions(Usuario As String) As DataTable
            Try
                Dim HeaderTableName As String = GetHeaderTableName()
                If String.IsNullOrEmpty(HeaderTableName) Then Return Nothing

                Dim m_Statement As String = String.Format("select Permiso, Descripcion, Permitido, AsignadoAUsuario from {0} " &
                                                          "where (num_doc>0) and (isnull(AsignadoAUsuario,'') = '' or AsignadoAUsuario = @Usuario) " &
                                                          "order by case when isnull(AsignadoAUsuario,'') = '' then 0 else 1 end, Permiso;", HeaderTableName)
                Return ExecuteDatatable(m_Statement, {"@Usuario"}, {If(Usuario, "")})
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_PermissionDAO.GetPermissions: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New System.Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Agrega un permiso al book; Usuario vacío lo guarda como valor por omisión.
        ''' </summary>
        ''' <returns>NUM_DOC del registro insertado</returns>
        Public Function Insert(Permiso As Integer, Descripcion As String, Permitido As Boolean, Usuario As String) As Integer
            Try
                Dim fldlst As New List(Of CLS_FieldValues)
                fldlst.Add(New CLS_FieldValues("AsignadoAUsuario", If(Usuario, ""), ModEnums.FieldType.dtCHAR))
                fldlst.Add(New CLS_FieldValues("Permiso", Permiso, ModEnums.FieldType.Numero))
                fldlst.Add(New CLS_FieldValues("Descripcion", Descripcion, ModEnums.FieldType.dtCHAR))
                fldlst.Add(New CLS_FieldValues("Permitido", Permitido, ModEnums.FieldType.SiNo))

                Return Functions.InsertinBook(m_BookNamePrefix, fldlst, Nothing, ConnectionString)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_PermissionDAO.Insert: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New System.Exception(msg)
            End Try
        End Function
    End Class
End Namespace
