' Reads and writes project records (Clave, Descripcion) of the INV_Proyectos book. Reads resolve
' the header table name at run time through GetHeaderTableName, and writes go through InsertinBook
' and UpdateinBook. Each write has an overload that takes a connection string, which lets
' Replicate copy a record into another database by checking there for its Id and then choosing
' update or insert. Truncate empties the header table and resets the book's dbconf_bloq entry.
' Failures are written to the console and rethrown with a prefix, except in Truncate, which
' returns 0.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation

Public Class CLS_ProyectosDAO
    ''' <summary>
    ''' Every method below passes BookName to the book helpers and resolves the header table from it
    ''' at run time.
    ''' </summary>
    Public Const BookName As String = "INV_Proyectos"
    Public Const HeaderTableName As String = "INV_ProyectosENC"
    Public Const DetailTableName As String = "INV_ProyectosDET"
    Public Const BindingName As String = "Binding-INV_Proyectos"
    Public Const SubSetName As String = "SubSet-INV_Proyectos"

    ''' <summary>
    ''' la función regresa un objeto del tipo CLS_ProyectosInfo.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetEntityObject(Num_Doc As Integer) As CLS_ProyectosInfo
        ' When no row has this num_doc, a new CLS_ProyectosInfo with nothing assigned is returned
        ' instead of Nothing; a NULL Clave or Descripcion reads as an empty string.
        Try
            Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", TableName, Num_Doc), [GLOBAL].CONFIG.SystemConnectionString)
            Dim Datos As New CLS_ProyectosInfo
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Datos.Id = CInt(dt.Rows(0).Item("num_doc"))
                Datos.Clave = CStr(IIf(IsDBNull(dt.Rows(0).Item("Clave")), "", dt.Rows(0).Item("Clave")))
                Datos.Descripcion = CStr(IIf(IsDBNull(dt.Rows(0).Item("Descripcion")), "", dt.Rows(0).Item("Descripcion")))
            End If
            Return Datos
        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.GetEntityObject: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Filtro is appended as a raw SQL condition after num_doc &gt; 0, so it must be valid SQL
    ''' text. When several rows match, only the first is mapped; when none match, a fresh unfilled
    ''' object is returned.
    ''' </summary>
    Public Function GetEntityObject(Filtro As String) As CLS_ProyectosInfo
        Try
            Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)
            ' The interpolated {"0"} only inserts the literal 0.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable($"Select * from {TableName} where num_doc > {"0"} and {Filtro}", [GLOBAL].CONFIG.SystemConnectionString)
            Dim Datos As New CLS_ProyectosInfo
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Datos.Id = CInt(IIf(IsDBNull(dt.Rows(0).Item("num_doc")), 0, dt.Rows(0).Item("num_doc")))
                Datos.Clave = CStr(IIf(IsDBNull(dt.Rows(0).Item("Clave")), "", dt.Rows(0).Item("Clave")))
                Datos.Descripcion = CStr(IIf(IsDBNull(dt.Rows(0).Item("Descripcion")), "", dt.Rows(0).Item("Descripcion")))
            End If
            Return Datos
        Catch ex As Exception
            Dim msg = $"CLS_ConfigGeneralInfo.GetEntityObject: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Sends only Clave and Descripcion, so the entity's Id is not passed, and returns the
    ''' InsertinBook result. A Nothing argument throws, and that exception is caught below and
    ''' rethrown with the Insert prefix.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_ProyectosInfo) As Integer
        Try
            If Not (EntityObject Is Nothing) Then
                Dim Fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject

                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                End With
                Dim Result = eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing, [GLOBAL].CONFIG.SystemConnectionString)
                Return Result
            Else
                Throw New Exception($"No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.Insert: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Same as the Insert above, but it runs against ConnString instead of the system connection;
    ''' Replicate calls it.
    ''' </summary>
    Public Function Insert(EntityObject As CLS_ProyectosInfo, ConnString As String) As Integer
        Try
            If Not (EntityObject Is Nothing) Then
                Dim Fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject

                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                    Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                End With
                Dim Result = eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing, ConnString)
                Return Result
            Else
                Throw New Exception($"No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.Insert: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' la función actualiza un registro en función del objeto que se le pasa como parámetro.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Update(EntityObject As CLS_ProyectosInfo) As Integer
        ' Sends num_doc with flag 2 together with Clave and Descripcion, and also passes Id as the
        ' record key to UpdateinBook, returning its result. A Nothing entity throws and is
        ' rethrown with the Update prefix.
        Try
            If Not (EntityObject Is Nothing) Then
                With EntityObject
                    Dim Fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With EntityObject
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", .Id, 2))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    End With

                    Dim res = eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, (.Id), [GLOBAL].CONFIG.SystemConnectionString)
                    Return res
                End With
            Else
                Throw New Exception($"No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.Update: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Same as the Update above, but it runs against ConnString; Replicate calls it for rows that
    ''' already exist there.
    ''' </summary>
    Public Function Update(EntityObject As CLS_ProyectosInfo, ConnString As String) As Integer
        Try
            If Not (EntityObject Is Nothing) Then
                With EntityObject
                    Dim Fields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With EntityObject
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("num_doc", .Id, 2))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Clave", .Clave))
                        Fields.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
                    End With

                    Dim res = eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, (.Id), ConnString)
                    Return res
                End With
            Else
                Throw New Exception($"No recibí el parámetro de Estatus.")
            End If

        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.Update: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Looks up EntityObject.Id in the target's header table and calls Update on a match or Insert
    ''' otherwise. For example, Id 7 absent from ConnString's database leads to Insert, which does
    ''' not pass 7 along. A Nothing entity fails at .Id and is rethrown with the Replicate prefix.
    ''' </summary>
    Public Function Replicate(EntityObject As CLS_ProyectosInfo, ConnString As String) As Integer
        Dim Result As Integer = 0
        Try
            Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, ConnString)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1}", TableName, EntityObject.Id), ConnString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Result = Update(EntityObject, ConnString)
            Else
                Result = Insert(EntityObject, ConnString)
            End If
            Return Result
        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.Replicate: {ex.Message}"
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Returns 1 when both statements succeed and 0 on any failure, which is only logged. The
    ''' table-name lookup sits outside the Try, so a failure there propagates to the caller.
    ''' </summary>
    Public Function Truncate() As Integer
        Dim TableName As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)
        Try
            ' Removes every header row; the detail table is not touched here.
            SqlHelper.ExecuteNonQuery($"TRUNCATE TABLE {TableName}", [GLOBAL].CONFIG.SystemConnectionString)
            ' Sets fol_act to 1 on this book's dbconf_bloq row; this does not run if the truncate
            ' fails.
            SqlHelper.ExecuteNonQuery($"Update dbconf_bloq set fol_act = 1 where des_bloq = '{BookName}'", [GLOBAL].CONFIG.SystemConnectionString)
            Return 1
        Catch ex As Exception
            Dim msg = $"CLS_ProyectosDAL.Update: {ex.Message}"
            System.Console.WriteLine(msg)
            Return 0
        End Try
    End Function
End Class
