' Reads and writes warehouse connection records stored in an eBOOK book, plus a few related
' lookups. The book's physical header table is not fixed: each call resolves it from the prefix
' "eFact_Almacen" through a fresh CLS_MAESTRA given this object's inherited ConnectionString. The
' reads go through GetAlmacenInfoAsTable, which keeps rows with num_doc > 0, and then map columns
' onto CLS_AlmacenInfo. The single-record overloads keep only the first row, while the list method
' keeps every row. Insert and Update send the same nine text fields to the book helpers.
' GetExistenciaArticulo and IsFacturaProcesada use a caller-supplied connection string instead.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_AlmacenDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Logical book name. GetHeaderTableName, InsertinBook, UpdateinBook and the schema lookup all
    ''' take this prefix, never a literal table name.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Almacen"
    Private Const SucursalHelp As String = "AYUDA-eFactAlmacen"
    Private Const BindingSucursal As String = "Binding-eFactAlmacen"
    Public Const SubSetName As String = "SubSet-eFact_Almacen"

    ''' <summary>
    ''' Shared access to the book name, so callers need no instance. It returns the prefix
    ''' unchanged.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Returns Nothing when the table is Nothing or empty. With several records, only row 0 is
    ''' mapped. The query has no ORDER BY, so which record that is depends on the order the database
    ''' returns.
    ''' </summary>
    Public Function GetAlmacenInfo() As CLS_AlmacenInfo
        Dim AlmacenInfo As CLS_AlmacenInfo = Nothing
        Try
            Dim dt As DataTable = GetAlmacenInfoAsTable()
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                AlmacenInfo = New CLS_AlmacenInfo
                ' Id takes the raw column object and relies on implicit conversion. The remaining
                ' fields use ToString, so a DBNull column becomes an empty string rather than
                ' failing.
                AlmacenInfo.Id = dr("num_doc")
                AlmacenInfo.Servidor = dr("Servidor").ToString
                AlmacenInfo.UsuarioConexion = dr("UsuarioConexion").ToString
                AlmacenInfo.Pass = dr("Pass").ToString
                AlmacenInfo.BaseDatos = dr("BaseDatos").ToString
                AlmacenInfo.Departamento = dr("Departamento").ToString
                AlmacenInfo.Documento = dr("Documento").ToString
                AlmacenInfo.IDAlmacen = dr("IDAlmacen").ToString
                AlmacenInfo.NombreAlmacen = dr("NombreAlmacen").ToString
                AlmacenInfo.SerieFactura = dr("SerieFactura").ToString
            End If
            Return AlmacenInfo
        Catch ex As Exception
            ' Wraps any failure with the method name as a prefix. Only the message is kept; the
            ' original exception is not attached as inner.
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenInfo: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' filtro is appended verbatim after "and", so it must be a complete SQL boolean condition,
    ''' e.g. "IDAlmacen = '01'" gives "... where (num_doc&gt;0) and IDAlmacen = '01'".
    ''' </summary>
    Public Function GetAlmacenInfo(filtro As String) As CLS_AlmacenInfo
        Dim AlmacenInfo As CLS_AlmacenInfo = Nothing
        Try
            Dim dt As DataTable = GetAlmacenInfoAsTable(filtro)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                AlmacenInfo = New CLS_AlmacenInfo
                AlmacenInfo.Id = dr("num_doc")
                AlmacenInfo.Servidor = dr("Servidor").ToString
                AlmacenInfo.UsuarioConexion = dr("UsuarioConexion").ToString
                AlmacenInfo.Pass = dr("Pass").ToString
                AlmacenInfo.BaseDatos = dr("BaseDatos").ToString
                AlmacenInfo.Departamento = dr("Departamento").ToString
                AlmacenInfo.Documento = dr("Documento").ToString
                AlmacenInfo.IDAlmacen = dr("IDAlmacen").ToString
                AlmacenInfo.NombreAlmacen = dr("NombreAlmacen").ToString
                AlmacenInfo.SerieFactura = dr("SerieFactura").ToString
            End If
            Return AlmacenInfo
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenInfo: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike GetAlmacenInfo, this returns an empty list rather than Nothing when there are no
    ''' rows. It maps every row, not just the first.
    ''' </summary>
    Public Function GetAlmacenesInfo() As List(Of CLS_AlmacenInfo)
        Try
            Dim Almacenes As New List(Of CLS_AlmacenInfo)
            Dim AlmacenInfo As CLS_AlmacenInfo = Nothing
            Dim dt As DataTable = GetAlmacenInfoAsTable()
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    AlmacenInfo = New CLS_AlmacenInfo
                    AlmacenInfo.Id = dr("num_doc")
                    ' IIf evaluates both branches but only returns dr(...) when the column is not
                    ' DBNull. Null columns become "", the same outcome as the ToString mapping in
                    ' GetAlmacenInfo.
                    AlmacenInfo.Servidor = IIf(Not IsDBNull(dr("Servidor")), dr("Servidor"), "")
                    AlmacenInfo.UsuarioConexion = IIf(Not IsDBNull(dr("UsuarioConexion")), dr("UsuarioConexion"), "")
                    AlmacenInfo.Pass = IIf(Not IsDBNull(dr("Pass")), dr("Pass"), "")
                    AlmacenInfo.BaseDatos = IIf(Not IsDBNull(dr("BaseDatos")), dr("BaseDatos"), "")
                    AlmacenInfo.Departamento = IIf(Not IsDBNull(dr("Departamento")), dr("Departamento"), "")
                    AlmacenInfo.Documento = IIf(Not IsDBNull(dr("Documento")), dr("Documento"), "")
                    AlmacenInfo.IDAlmacen = IIf(Not IsDBNull(dr("IDAlmacen")), dr("IDAlmacen"), "")
                    AlmacenInfo.NombreAlmacen = IIf(Not IsDBNull(dr("NombreAlmacen")), dr("NombreAlmacen"), "")
                    AlmacenInfo.SerieFactura = IIf(Not IsDBNull(dr("SerieFactura")), dr("SerieFactura"), "")
                    Almacenes.Add(AlmacenInfo)
                Next
            End If
            Return Almacenes
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenesInfo: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works on the "eProduct" book, resolving its table through Functions.GetHeaderTableName with
    ''' the given connection string rather than this object's.
    ''' </summary>
    Public Function GetExistenciaArticulo(filtro As String, ConnString As String) As DataTable
        Dim sQuery As String = ""
        Dim HeaderTableName As String = ""
        Dim Existencia As Double = 0
        Dim dt As New DataTable
        Try
            HeaderTableName = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", ConnString)

            ' The four columns have no aliases, so callers must read them by position. The
            ' defaults are: stock 0, AfectaExistencia 'S', impuesto 0 and ieps 0. filtro must be a
            ' full SQL condition.
            sQuery = String.Format("select isnull(exis_teoru,0), isnull(AfectaExistencia,'S'), isnull(impuesto,0), isnull(ieps,0) from {0} where num_doc>0 and {1}", HeaderTableName, filtro)

            dt = SqlHelper.ExecuteDatatable(sQuery, ConnString)

            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetExistenciaArticulo: {0}", ex.Message))
        End Try
        Return Nothing
    End Function


    Public Function GetAlmacenInfoAsTable() As DataTable
        Try
            Dim Sql As String
            ' A new CLS_MAESTRA is built on every call, so the table name is looked up again each
            ' time rather than cached.
            Dim MaestraDB As New CLS_MAESTRA
            MaestraDB.ConnectionString = Me.ConnectionString
            Dim HeaderTableName As String = MaestraDB.GetHeaderTableName(m_BookNamePrefix)

            Sql = String.Format("select * from {0} where (num_doc>0)", HeaderTableName)

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenesAsTable: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    Public Function GetAlmacenInfoAsTable(filtro As String) As DataTable
        Try
            Dim Sql As String
            Dim MaestraDB As New CLS_MAESTRA
            MaestraDB.ConnectionString = Me.ConnectionString
            Dim HeaderTableName As String = MaestraDB.GetHeaderTableName(m_BookNamePrefix)

            ' Same query as the parameterless overload with filtro ANDed on. An empty or partial
            ' filtro leaves a trailing "and" and the query fails, surfacing as the wrapped
            ' exception.
            Sql = String.Format("select * from {0} where (num_doc>0) and {1}", HeaderTableName, filtro)

            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenesAsTable: {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    Public Function GetAlmacenTableSchema() As DataTable
        ' The schema comes from MOD_Funciones using only the prefix; this object's connection
        ' string is not passed.
        Return MOD_Funciones.GetHeaderTableSchema(m_BookNamePrefix)
    End Function


    ''' <summary>
    ''' Counts matching rows in INV_DocumentoGeneralENC using the caller's connection string and
    ''' filtro condition. It returns the count itself, so 0 means no match. There is no Try block,
    ''' so database errors reach the caller unwrapped.
    ''' </summary>
    Public Function IsFacturaProcesada(ByVal filtro As String, ConnString As String) As Integer
        Dim sQuery As String = String.Format("Select count(*) from INV_DocumentoGeneralENC where {0} ", filtro)

        Dim Count As Integer = SqlHelper.ExecuteScalar(sQuery, ConnString)

        Return Count
    End Function

    ''' <summary>
    ''' Returns the num_doc of one record with num_doc &gt; 0, or 0 when the table is empty. With no
    ''' ORDER BY, the row chosen is not fixed when several exist.
    ''' </summary>
    Public Function GetDocumentNumber() As Integer
        Dim DocumentNumber As Integer
        Dim DaoMaestra As New CLS_MAESTRA
        DaoMaestra.ConnectionString = Me.ConnectionString
        Dim HeaderTableName As String = DaoMaestra.GetHeaderTableName(m_BookNamePrefix)
        Dim Sql As String = String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HeaderTableName)
        Dim CommandResult As Object = SqlHelper.ExecuteScalar(Sql, ConnectionString)
        ' ExecuteScalar yields Nothing when no row matches. That case and any non-numeric result
        ' leave DocumentNumber at its Integer default of 0.
        If Not CommandResult Is Nothing AndAlso IsNumeric(CommandResult) Then
            Dim id As Integer = CommandResult

            If id > 0 Then
                DocumentNumber = id
            Else
            End If
        Else
        End If
        Return DocumentNumber
    End Function

    ''' <summary>
    ''' Id is not sent; only the nine text fields are. The return value is whatever InsertinBook
    ''' returns.
    ''' </summary>
    Public Function Insert(ByVal AlmacenInfo As CLS_AlmacenInfo) As Integer
        Try
            Dim HeaderFieldValueList As New List(Of CLS_FieldValues)
            With AlmacenInfo
                HeaderFieldValueList.Add(New CLS_FieldValues("Servidor", .Servidor, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("UsuarioConexion", .UsuarioConexion, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("Pass", .Pass, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("BaseDatos", .BaseDatos, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("Documento", .Documento, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("IDAlmacen", .IDAlmacen, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("SerieFactura", .SerieFactura, ModEnums.FieldType.Text))
            End With
            Return Functions.InsertinBook(m_BookNamePrefix, HeaderFieldValueList, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Sends all nine fields, not only changed ones, so blank properties on AlmacenInfo are passed
    ''' as empty text. The target record is selected by AlmacenInfo.Id.
    ''' </summary>
    Public Function Update(ByVal AlmacenInfo As CLS_AlmacenInfo) As Integer
        Try
            Dim HeaderFieldValueList As New List(Of CLS_FieldValues)
            With AlmacenInfo
                HeaderFieldValueList.Add(New CLS_FieldValues("Servidor", .Servidor, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("UsuarioConexion", .UsuarioConexion, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("Pass", .Pass, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("BaseDatos", .BaseDatos, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("Documento", .Documento, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("IDAlmacen", .IDAlmacen, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, ModEnums.FieldType.Text))
                HeaderFieldValueList.Add(New CLS_FieldValues("SerieFactura", .SerieFactura, ModEnums.FieldType.Text))
            End With
            Return Functions.UpdateinBook(m_BookNamePrefix, HeaderFieldValueList, Nothing, AlmacenInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
        Return 0
    End Function

End Class
