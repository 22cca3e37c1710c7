' Reads and writes project records with a Clave and a Descripcion, stored in the book named by
' BookName, through the eBOOK data-layer functions. Reads look up the book's header table name at
' call time, query it by id or by a caller's SQL condition, and copy the first row into a
' CLS_ProyectosInfo. Insert and Update pack the fields into CLS_FieldValues lists for InsertinBook
' and UpdateinBook. The overloads that take a connection string let Replicate write to another
' database, choosing Update or Insert by whether the id already exists there. Truncate empties the
' header table and restarts the book's folio block.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Public Class CLS_ProyectosDAO

#Region "Constantes"
    'Constantes
#Region "Nombres de Libros"
    ''' <summary>
    ''' Book key passed to every eBOOK call here; Truncate repeats the same literal in its own
    ''' constant, so a rename must change both.
    ''' </summary>
    Public Const BookName As String = "INV_Proyectos"
#End Region
#Region "Nombres de Tablas"
    Public Const HeaderTableName As String = "INV_ProyectosENC"
    Public Const DetailTableName As String = "INV_ProyectosDET"
#End Region
#Region "Nombres de Bidings"
    Public Const BindingName As String = "Binding-INV_Proyectos"
#End Region
#Region "Nombres de SubSets"
    Public Const SubSetName As String = "SubSet-INV_Proyectos"
#End Region

#End Region

#Region "Métodos Generados"
#Region "GetEntityObject"
    ''' <summary>
    ''' Optiene las propiedades del Proyecto de la BD y las asiga al la entidad(Tabla tipo Objeto)
    ''' </summary>
    ''' <param name="Num_Doc">Identificador único del Proyecto a Cargar</param>
    ''' <returns>Objeto con Propiedades cargadas</returns>
    ''' <remarks></remarks>
    Public Overloads Function GetEntityObject(ByVal Num_Doc As Integer) As CLS_ProyectosInfo
        Try
            ' The physical table name is resolved from the book on every call instead of being
            ' taken from HeaderTableName.
            Dim tableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            Dim strQuery As String = String.Format("Select * from {0} where num_doc = {1}", tableName, Num_Doc)
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)
            Dim EntityObject As CLS_ProyectosInfo = New CLS_ProyectosInfo

            ' With no matching row, a new CLS_ProyectosInfo is returned with none of its fields
            ' set; the method never returns Nothing, so callers must check the fields.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                With dt
                    EntityObject.Id = .Rows(0)("num_doc")
                    ' IIf evaluates both branches, which here only reads the column twice; a
                    ' DBNull becomes an empty string.
                    EntityObject.Clave = IIf(IsDBNull(.Rows(0)("Clave")) = True, "", .Rows(0)("Clave"))
                    EntityObject.Descripcion = IIf(IsDBNull(.Rows(0)("Descripcion")) = True, "", .Rows(0)("Descripcion"))
                End With
            End If
            Return EntityObject
        Catch ex As Exception
            ' Errors are written to the console and then rethrown with the prefixed message only.
            Dim msg As String = String.Format("CLS_ProyectosDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Optiene las propiedades del Proyecto de la BD y las asiga al la entidad(Tabla tipo Objeto)
    ''' </summary>
    ''' <param name="Filtro">Condición de búsqueda del Proyecto a Cargar</param>
    ''' <returns>Objeto con Propiedades cargadas</returns>
    ''' <remarks></remarks>
    Public Overloads Function GetEntityObject(ByVal Filtro As String) As CLS_ProyectosInfo
        Try
            Dim tableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, CONFIG.SystemConnectionString)
            Dim strQuery As String = String.Format("Select * from {0} where num_doc > {1} and {2}", tableName, "0", Filtro)
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)
            Dim EntityObject As CLS_ProyectosInfo = New CLS_ProyectosInfo

            ' Only the first returned row is used, and the query has no ORDER BY, so with several
            ' matches which row wins is up to the database.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                With dt
                    EntityObject.Id = IIf(IsDBNull(.Rows(0)("num_doc")) = True, 0, .Rows(0)("num_doc"))
                    EntityObject.Clave = IIf(IsDBNull(.Rows(0)("Clave")) = True, "", .Rows(0)("Clave"))
                    EntityObject.Descripcion = IIf(IsDBNull(.Rows(0)("Descripcion")) = True, "", .Rows(0)("Descripcion"))
                End With
            End If

            Return EntityObject
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ConfigGeneralInfo.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


#End Region

#Region "Insert"
    ''' <summary>
    ''' Inserta un nuevo registro en la BD 
    ''' </summary>
    ''' <param name="EntityObject">Objto(Tabla tipo Objeto) con los datos a insertar</param>
    ''' <returns>Número de registros Insertados</returns>
    ''' <remarks></remarks>
    Public Overloads Function Insert(ByVal EntityObject As CLS_ProyectosInfo) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    Dim ControlDel As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    With EntityObject
                        ControlDel.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                        ControlDel.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                    End With
                    Return eBOOK.DataLayer.Functions.InsertinBook(BookName, ControlDel, Nothing, CONFIG.SystemConnectionString)
                End With
            Else
                ' A Nothing argument throws here; the Catch below rewraps it as
                ' "CLS_ProyectosDAL.Insert: ..." before rethrowing.
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ProyectosDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' Inserta un nuevo registro en la BD 
    ''' </summary>
    ''' <param name="EntityObject">Objto(Tabla tipo Objeto) con los datos a insertar</param>
    ''' <returns>Número de registros Insertados</returns>
    ''' <remarks></remarks>
    Public Overloads Function Insert(ByVal EntityObject As CLS_ProyectosInfo, ByVal ConnString As String) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    Dim ControlDel As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    With EntityObject
                        ControlDel.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                        ControlDel.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                    End With
                    Return eBOOK.DataLayer.Functions.InsertinBook(BookName, ControlDel, Nothing, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ProyectosDAL.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
#End Region

#Region "Update"
    ''' <summary>
    ''' Actualiza un registro en la BD
    ''' </summary>
    ''' <param name="EntityObject">Objto(Tabla tipo Objeto) con los datos a actualizar</param>
    ''' <returns>Número de registros actualizados</returns>
    ''' <remarks></remarks>
    Public Overloads Function Update(ByVal EntityObject As CLS_ProyectosInfo) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    Dim ControlDel As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    With EntityObject
                        ControlDel.Add(New CLS_FieldValues("num_doc", .Id, eBOOK.DataLayer.ModEnums.FieldType.clsIdentity))
                        ControlDel.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                        ControlDel.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                    End With
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, ControlDel, Nothing, .Id, CONFIG.SystemConnectionString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ProyectosDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Actualiza un registro en la BD
    ''' </summary>
    ''' <param name="EntityObject">Objto(Tabla tipo Objeto) con los datos a actualizar</param>
    ''' <returns>Número de registros actualizados</returns>
    ''' <remarks></remarks>
    Public Overloads Function Update(ByVal EntityObject As CLS_ProyectosInfo, ByVal ConnString As String) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    Dim ControlDel As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                    With EntityObject
                        ControlDel.Add(New CLS_FieldValues("num_doc", .Id, eBOOK.DataLayer.ModEnums.FieldType.clsIdentity))
                        ControlDel.Add(New CLS_FieldValues("Clave", .Clave, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                        ControlDel.Add(New CLS_FieldValues("Descripcion", .Descripcion, eBOOK.DataLayer.ModEnums.FieldType.clsString))
                    End With
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, ControlDel, Nothing, .Id, ConnString)
                End With
            Else
                Throw New Exception("No recibí el parámetro de Estatus.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ProyectosDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
#End Region

#Region "Replicate"
    ''' <summary>
    ''' Replicación de registros en la BD, inserta o actualiza 
    ''' </summary>
    ''' <param name="EntityObject">Objto(Tabla tipo Objeto) con los datos a actualizar</param>
    ''' <returns>Número de registros afectados</returns>
    ''' <remarks></remarks>
    Public Overloads Function Replicate(ByVal EntityObject As CLS_ProyectosInfo, ByVal ConnString As String) As Integer
        Dim Total As Integer = 0
        Try
            Dim tableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
            Dim strQuery As String = String.Format("Select * from {0} where num_doc = {1}", tableName, EntityObject.Id)
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(strQuery, ConnString)
            ' A lookup that returns Nothing or no rows counts as "not there", so the Insert branch
            ' runs.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Total = Update(EntityObject, ConnString)
            Else
                Total = Insert(EntityObject, ConnString)
            End If
            Return Total
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ProyectosDAL.Replicate: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
#End Region

#Region "Truncate"
    ''' <summary>
    ''' Borra todos los datos insertados a la Tabla y libro y reinicia el bloque de folios
    ''' </summary>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Overloads Function Truncate() As Integer
        Const LibraryName As String = "INV_Proyectos"
        Dim headerTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(LibraryName, CONFIG.SystemConnectionString)

        Dim strQuery As String
        Try
            'Borrando Todo
            strQuery = String.Format("TRUNCATE TABLE {0}", headerTable)
            DataAccess.SqlHelper.ExecuteNonQuery(strQuery, CONFIG.SystemConnectionString)
            'Reseteando Bloque
            strQuery = String.Format("Update dbconf_bloq set fol_act = 1 where des_bloq = '{0}'", LibraryName)
            DataAccess.SqlHelper.ExecuteNonQuery(strQuery, CONFIG.SystemConnectionString)

            Return 1
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_ProyectosDAL.Update: {0}", ex.Message)
            Console.WriteLine(msg)
            Return 0
        End Try
    End Function
#End Region


#End Region

End Class
