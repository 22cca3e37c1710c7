' Provides data access for the Conf_Import_SP book, whose header table name is looked up through
' CLS_MAESTRA when the object is constructed. Every SQL statement here formats that table name in
' and runs against the system connection string through SqlHelper. Reads return DataTables or map
' a single row field by field into a CLS_Conf_Import_SPInfo, while Insert and Update build a
' field/value list and hand it to the book functions. Delete negates NUM_DOC instead of removing
' the row, which is why the reads filter on NUM_DOC > 0. Errors are printed to the console and
' rethrown with the method name prefixed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA

Namespace Data
Public Class CLS_Conf_Import_SPDAL

    ''' <summary>
    ''' Book identifier passed to CLS_MAESTRA to resolve the table name, and to
    ''' InsertinBook/UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "Conf_Import_SP"
    ''' <summary>
    ''' Stays empty unless the constructor finds a configuration, and is then formatted into every
    ''' SQL string as the table name.
    ''' </summary>
    Public HeaderTableName As String = ""
    Public Property ConnectionString As String

    Public Sub New()
        ' If the global config or its connection string is missing, both ConnectionString and
        ' HeaderTableName keep their defaults, so later queries are built with no table name.
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            Dim oMaestra As New CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(BookName)
        End If
    End Sub

    Public Function GetEntityObject() As DataTable

        Dim ErrMsg As String
        Try
            ' Rows with NUM_DOC of zero or below are treated as deleted (see Delete) and are left
            ' out.
            Dim Dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName), ConnectionString)
            ' An empty result is returned as Nothing, not as an empty table, so callers must test
            ' for Nothing.
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return Nothing
            Return Dt
        Catch ex As Exception
            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            ' Only the message text is carried into the new exception; the original exception type
            ' and inner exception are not attached.
            Throw New Exception(ErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Builds the entity from a row; a Nothing row yields a default entity, and a DBNull column
    ''' leaves that property at its default. The row must contain every named column, or Row.Item
    ''' throws and the error is rewrapped below.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_Conf_Import_SPInfo

        Dim ErrMsg As String
        Try
            Dim CLS_Conf_Import_SPInfo As New CLS_Conf_Import_SPInfo

            If Row IsNot Nothing Then

                With CLS_Conf_Import_SPInfo
                    ' The NUM_DOC key becomes the entity's Id, which Update later uses to pick the
                    ' row.
                    If IsDBNull(Row.Item("Num_Doc")) = False Then .Id = Row.Item("Num_Doc")
                    If IsDBNull(Row.Item("Servidor")) = False Then .Servidor = Row.Item("Servidor")
                    If IsDBNull(Row.Item("USR")) = False Then .USR = Row.Item("USR")
                    If IsDBNull(Row.Item("Password")) = False Then .Password = Row.Item("Password")
                    If IsDBNull(Row.Item("DataBase")) = False Then .DataBase = Row.Item("DataBase")
                    If IsDBNull(Row.Item("Service_Name")) = False Then .Service_Name = Row.Item("Service_Name")
                    If IsDBNull(Row.Item("Puerto")) = False Then .Puerto = Row.Item("Puerto")
                    If IsDBNull(Row.Item("Protocolo")) = False Then .Protocolo = Row.Item("Protocolo")
                    If IsDBNull(Row.Item("Origen")) = False Then .Origen = Row.Item("Origen")
                    If IsDBNull(Row.Item("Paquete")) = False Then .Paquete = Row.Item("Paquete")
                    If IsDBNull(Row.Item("Funcion")) = False Then .Funcion = Row.Item("Funcion")
                    If IsDBNull(Row.Item("Procedimiento")) = False Then .Procedimiento = Row.Item("Procedimiento")
                    If IsDBNull(Row.Item("MultiEmpresa")) = False Then .MultiEmpresa = Row.Item("MultiEmpresa")
                    If IsDBNull(Row.Item("Id_Proyecto")) = False Then .Id_Proyecto = Row.Item("Id_Proyecto")
                    If IsDBNull(Row.Item("LicenciaM")) = False Then .LicenciaM = Row.Item("LicenciaM")
                    ' The TipoAccion column is stored in the property spelled TipoAcccion.
                    If IsDBNull(Row.Item("TipoAccion")) = False Then .TipoAcccion = Row.Item("TipoAccion")
                    If IsDBNull(Row.Item("TablaCancelaciones")) = False Then .TablaCancelaciones = Row.Item("TablaCancelaciones")

                End With
            End If

            Return CLS_Conf_Import_SPInfo

        Catch ex As Exception

            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' A deleted record cannot be fetched: after Delete(5) the key is -5, and the NUM_DOC &gt; 0
    ''' test excludes it. When nothing matches, a new default entity is returned rather than
    ''' Nothing, unlike the DataTable overloads.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_Conf_Import_SPInfo
        Dim ErrMsg As String
        Try
            Dim Dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0", HeaderTableName, Id), ConnectionString)
            Dim CLS_Conf_Import_SPInfo As New CLS_Conf_Import_SPInfo
            ' Only the first row is mapped; NUM_DOC equality would normally match at most one row.
            If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then CLS_Conf_Import_SPInfo = GetEntityObject(Dt.Rows(0))
            Return CLS_Conf_Import_SPInfo
        Catch ex As Exception
            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try
    End Function

    ''' <summary>
    ''' Matches on MultiEmpresa, with NULL counted as 0, and only on rows whose TipoAccion is 0 or
    ''' NULL. For example, MultiEmpresa = 1 returns active rows stored with the 1 that Insert writes
    ''' for True.
    ''' </summary>
    Public Function GetEntityObjectList(ByVal MultiEmpresa As Integer) As DataTable

        Dim ErrMsg As String
        Try
            Dim Dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 and isnull(MultiEmpresa,0)={1} and isnull(TipoAccion,0)=0", HeaderTableName, MultiEmpresa), ConnectionString)
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return Nothing
            Return Dt
        Catch ex As Exception
            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.GetEntityObjectList: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try
    End Function
    ''' <summary>
    ''' The Id is not among the fields sent; the return value is whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(ByVal Conf_Import_SPInfo As CLS_Conf_Import_SPInfo) As Integer

        Dim ErrMsg As String
        Try

            If Conf_Import_SPInfo IsNot Nothing Then

                Dim ListFV As New List(Of CLS_FieldValues)

                With Conf_Import_SPInfo
                    ListFV.Add(New CLS_FieldValues("Servidor", .Servidor, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("USR", .USR, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Password", .Password, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("DataBase", .DataBase, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Service_Name", .Service_Name, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Puerto", .Puerto, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Protocolo", .Protocolo, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Paquete", .Paquete, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Funcion", .Funcion, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Procedimiento", .Procedimiento, ModEnums.FieldType.ft_Text))
                    ' The Boolean is stored as 1 or 0 so that the isnull(MultiEmpresa,0) filters
                    ' in the list queries can match it.
                    ListFV.Add(New CLS_FieldValues("MultiEmpresa", If(.MultiEmpresa, 1, 0), ModEnums.FieldType.ft_Numeric))
                    ListFV.Add(New CLS_FieldValues("Id_Proyecto", CInt(.Id_Proyecto), ModEnums.FieldType.ft_Numeric))
                    ListFV.Add(New CLS_FieldValues("LicenciaM", .LicenciaM, ModEnums.FieldType.ft_Text))
                    ' TipoAccion decides which list the record appears in: 0 for
                    ' GetEntityObjectList and 1 for GetEntityObjectListCancelados.
                    ListFV.Add(New CLS_FieldValues("TipoAccion", CInt(.TipoAcccion), ModEnums.FieldType.ft_Numeric))
                    ListFV.Add(New CLS_FieldValues("TablaCancelaciones", .TablaCancelaciones, ModEnums.FieldType.ft_Text))

                End With

                Return Functions.InsertinBook(BookName, ListFV, Nothing, ConnectionString)
            Else
                ' This is raised inside the Try, so it reaches the caller wrapped with the
                ' "CLS_Conf_Import_SPDAL.Insert:" prefix.
                Throw New Exception("No recibí el parámetro correcto.")
            End If

        Catch ex As Exception

            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.Insert: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)

        End Try

    End Function
    ''' <summary>
    ''' Sends the same sixteen fields as Insert; the target row is identified by
    ''' Conf_Import_SPInfo.Id, which is the NUM_DOC read by the row mapper.
    ''' </summary>
    Public Function Update(ByVal Conf_Import_SPInfo As CLS_Conf_Import_SPInfo) As Integer

        Dim ErrMsg As String
        Try

            If Conf_Import_SPInfo IsNot Nothing Then

                Dim ListFV As New List(Of CLS_FieldValues)

                With Conf_Import_SPInfo
                    ListFV.Add(New CLS_FieldValues("Servidor", .Servidor, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("USR", .USR, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Password", .Password, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("DataBase", .DataBase, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Service_Name", .Service_Name, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Puerto", .Puerto, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Protocolo", .Protocolo, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Paquete", .Paquete, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Funcion", .Funcion, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("Procedimiento", .Procedimiento, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("MultiEmpresa", If(.MultiEmpresa, 1, 0), ModEnums.FieldType.ft_Numeric))
                    ListFV.Add(New CLS_FieldValues("Id_Proyecto", CInt(.Id_Proyecto), ModEnums.FieldType.ft_Numeric))
                    ListFV.Add(New CLS_FieldValues("LicenciaM", .LicenciaM, ModEnums.FieldType.ft_Text))
                    ListFV.Add(New CLS_FieldValues("TipoAccion", CInt(.TipoAcccion), ModEnums.FieldType.ft_Numeric))
                    ListFV.Add(New CLS_FieldValues("TablaCancelaciones", .TablaCancelaciones, ModEnums.FieldType.ft_Text))

                End With

                ' The Id must be the current positive NUM_DOC, or the call targets a row the reads
                ' would not show.
                Return Functions.UpdateinBook(BookName, ListFV, Nothing, Conf_Import_SPInfo.Id, ConnectionString)
            Else
                Throw New Exception("No recibí el parámetro correcto.")
            End If

        Catch ex As Exception

            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.Update: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)

        End Try

    End Function
    Public Function Delete(ByVal Id As Integer) As Integer

        Return CInt(DataAccess.SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString))

    End Function

    ''' <summary>
    ''' Same filter as GetEntityObjectList, but it selects rows whose TipoAccion is 1; NULL counts
    ''' as 0 and is therefore excluded.
    ''' </summary>
    Public Function GetEntityObjectListCancelados(ByVal MultiEmpresa As Integer) As DataTable

        Dim ErrMsg As String
        Try
            Dim Dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 and isnull(MultiEmpresa,0)={1} and isnull(TipoAccion,0)=1", HeaderTableName, MultiEmpresa), ConnectionString)
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return Nothing
            Return Dt
        Catch ex As Exception
            ErrMsg = String.Format("CLS_Conf_Import_SPDAL.GetEntityObjectListCancelados: {0}", ex.Message)
            Console.WriteLine(ErrMsg)
            Throw New Exception(ErrMsg)
        End Try
    End Function
End Class
End Namespace
