' Reads and writes the warehouse configuration rows kept in the book named by m_BookNamePrefix,
' and maps each row onto CLS_AlmacenInfo. Every read path first resolves the physical table name
' through CLS_MAESTRA on this object's ConnectionString. It then runs a plain SELECT limited to
' rows with num_doc above zero, and the typed getters are built on the two GetAlmacenInfoAsTable
' overloads. Writes go the other way: the nine text columns are packed into CLS_FieldValues for
' the base class's InsertinBook and UpdateinBook. GetExistenciaArticulo and IsFacturaProcesada
' instead query other tables, on a connection string the caller passes in.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_AlmacenDAO
    Inherits CLS_BaseDataObject
#Region "Miembros"

	#Region "CONSTANTES"
	''' <summary>
	''' Logical book name. GetHeaderTableName turns it into the real table name for every warehouse
	''' query here, and Insert, Update and the schema call pass it to the base class.
	''' </summary>
	Public Const m_BookNamePrefix As String = "eFact_Almacen"
	Private Const SucursalHelp As String = "AYUDA-eFactAlmacen"
	Private Const BindingSucursal As String = "Binding-eFactAlmacen"
	Public Const SubSetName As String = "SubSet-eFact_Almacen"
	#End Region

	#Region "PROPIEDADES"

	Public Shared ReadOnly Property BookName() As String
		Get
			Return m_BookNamePrefix
		End Get
	End Property
	#End Region

#End Region

#Region "Constructores"
	Public Sub New()
        MyBase.New()
	End Sub
#End Region

#Region "Métodos"


	#Region "NEGOCIOS"

	''' <summary>
	''' Builds an info object from the first row returned, or returns Nothing when no row has a
	''' positive num_doc. Text columns go through ToString, so a DBNull becomes an empty string, but
	''' a DBNull num_doc makes CInt throw.
	''' </summary>
	Public Function GetAlmacenInfo() As CLS_AlmacenInfo
        Dim infoListObject As CLS_AlmacenInfo = Nothing
        Try
            Dim dtOrdVentas As DataTable = Me.GetAlmacenInfoAsTable()
            If dtOrdVentas IsNot Nothing AndAlso dtOrdVentas.Rows.Count > 0 Then
                Dim drSucursal As DataRow = dtOrdVentas.Rows(0)

                infoListObject = New CLS_AlmacenInfo()
                infoListObject.Id = CInt(drSucursal.Item("num_doc"))
                infoListObject.Servidor = drSucursal.Item("Servidor").ToString()
                infoListObject.UsuarioConexion = drSucursal.Item("UsuarioConexion").ToString()
                infoListObject.Pass = drSucursal.Item("Pass").ToString()
                infoListObject.BaseDatos = drSucursal.Item("BaseDatos").ToString()
                infoListObject.Departamento = drSucursal.Item("Departamento").ToString()
                infoListObject.Documento = drSucursal.Item("Documento").ToString()
                infoListObject.IDAlmacen = drSucursal.Item("IDAlmacen").ToString()
                infoListObject.NombreAlmacen = drSucursal.Item("NombreAlmacen").ToString()
                infoListObject.SerieFactura = drSucursal.Item("SerieFactura").ToString()

            End If
            Return infoListObject
        Catch ex As Exception
            ' Any failure, including one from the query, is rethrown as a plain Exception that
            ' carries only the message prefixed with the method name; the original exception is
            ' not attached as inner.
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenInfo: {0}", ex.Message))
        End Try
	End Function

    ''' <summary>
    ''' Same mapping as the parameterless overload, but the row must also satisfy filtro, a SQL
    ''' condition appended after "and". For example, filtro "IDAlmacen = '01'" produces "... where
    ''' (num_doc&gt;0) and IDAlmacen = '01'". With several matches only the first is used; with none
    ''' the result is Nothing.
    ''' </summary>
    Public Function GetAlmacenInfo(filtro As String) As CLS_AlmacenInfo
        Dim infoListObject As CLS_AlmacenInfo = Nothing
        Try
            Dim dtOrdVentas As DataTable = Me.GetAlmacenInfoAsTable(filtro)
            If dtOrdVentas IsNot Nothing AndAlso dtOrdVentas.Rows.Count > 0 Then
                Dim drSucursal As DataRow = dtOrdVentas.Rows(0)

                infoListObject = New CLS_AlmacenInfo()
                infoListObject.Id = CInt(drSucursal.Item("num_doc"))
                infoListObject.Servidor = drSucursal.Item("Servidor").ToString()
                infoListObject.UsuarioConexion = drSucursal.Item("UsuarioConexion").ToString()
                infoListObject.Pass = drSucursal.Item("Pass").ToString()
                infoListObject.BaseDatos = drSucursal.Item("BaseDatos").ToString()
                infoListObject.Departamento = drSucursal.Item("Departamento").ToString()
                infoListObject.Documento = drSucursal.Item("Documento").ToString()
                infoListObject.IDAlmacen = drSucursal.Item("IDAlmacen").ToString()
                infoListObject.NombreAlmacen = drSucursal.Item("NombreAlmacen").ToString()
                infoListObject.SerieFactura = drSucursal.Item("SerieFactura").ToString()

            End If
            Return infoListObject
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenInfo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps every row with a positive num_doc into a list. Unlike GetAlmacenInfo, it returns an
    ''' empty list, not Nothing, when no rows come back.
    ''' </summary>
    Public Function GetAlmacenesInfo() As List(Of CLS_AlmacenInfo)
        Try
            Dim infoListObject As CLS_AlmacenInfo
            Dim infoObjectList As New List(Of CLS_AlmacenInfo)
            Dim dtOrdVentas As DataTable = Me.GetAlmacenInfoAsTable()
            If dtOrdVentas IsNot Nothing AndAlso dtOrdVentas.Rows.Count > 0 Then
                For Each drSucursal As DataRow In dtOrdVentas.Rows
                    infoListObject = New CLS_AlmacenInfo()
                    infoListObject.Id = CInt(drSucursal.Item("num_doc"))
                    ' IIf evaluates both branches before choosing, so the column is always read. A
                    ' DBNull becomes an empty string; any other value passes through as Object and
                    ' is converted on assignment.
                    infoListObject.Servidor = IIf(Not IsDBNull(drSucursal.Item("Servidor")), drSucursal.Item("Servidor"), "")
                    infoListObject.UsuarioConexion = IIf(Not IsDBNull(drSucursal.Item("UsuarioConexion")), drSucursal.Item("UsuarioConexion"), "")
                    infoListObject.Pass = IIf(Not IsDBNull(drSucursal.Item("Pass")), drSucursal.Item("Pass"), "")
                    infoListObject.BaseDatos = IIf(Not IsDBNull(drSucursal.Item("BaseDatos")), drSucursal.Item("BaseDatos"), "")
                    infoListObject.Departamento = IIf(Not IsDBNull(drSucursal.Item("Departamento")), drSucursal.Item("Departamento"), "")
                    infoListObject.Documento = IIf(Not IsDBNull(drSucursal.Item("Documento")), drSucursal.Item("Documento"), "")
                    infoListObject.IDAlmacen = IIf(Not IsDBNull(drSucursal.Item("IDAlmacen")), drSucursal.Item("IDAlmacen"), "")
                    infoListObject.NombreAlmacen = IIf(Not IsDBNull(drSucursal.Item("NombreAlmacen")), drSucursal.Item("NombreAlmacen"), "")
                    infoListObject.SerieFactura = IIf(Not IsDBNull(drSucursal.Item("SerieFactura")), drSucursal.Item("SerieFactura"), "")

                    infoObjectList.Add(infoListObject)
                Next
            End If
            Return infoObjectList
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenesInfo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per product matching filtro, with four unnamed columns: exis_teoru,
    ''' AfectaExistencia, impuesto and ieps, with NULLs replaced by 0, 'S', 0 and 0. Because the
    ''' columns carry no names, read them by position. The table name is resolved for the eProduct
    ''' book, and everything runs on ConnString, not on this object's ConnectionString.
    ''' </summary>
    Public Function GetExistenciaArticulo(filtro As String, ConnString As String) As DataTable
        Dim BDName As String = String.Empty
        Dim dt As New DataTable

        Try
            BDName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct", ConnString)
            dt = SqlHelper.ExecuteDatatable(String.Format("select isnull(exis_teoru,0), isnull(AfectaExistencia,'S'), isnull(impuesto,0), isnull(ieps,0) from {0} where num_doc>0 and {1}", BDName, filtro), ConnString)
            Return dt
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetExistenciaArticulo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns all rows of the warehouse table whose num_doc is above zero; GetAlmacenInfo and
    ''' GetAlmacenesInfo both depend on this. Errors are reported with the prefix
    ''' CLS_AlmacenDAO.GetAlmacenesAsTable, which is the text to search for in logs.
    ''' </summary>
    Public Function GetAlmacenInfoAsTable() As DataTable
        Try

            Dim OBJMaestra = New CLS_MAESTRA()
            ' The helper uses this DAO's connection, so the table name comes from the same
            ' database the query then runs against.
            OBJMaestra.ConnectionString = ConnectionString
            Dim BDName As String = OBJMaestra.GetHeaderTableName(m_BookNamePrefix)

            Dim dtAlmacens As DataTable
            dtAlmacens = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)", BDName), ConnectionString)
            Return dtAlmacens
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenesAsTable: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Filtered variant. filtro is inserted verbatim after "and", so it must be a complete SQL
    ''' condition over this table's columns; an empty filtro leaves a dangling "and" and the query
    ''' fails.
    ''' </summary>
    Public Function GetAlmacenInfoAsTable(filtro As String) As DataTable
        Try
            Dim OBJMaestra = New CLS_MAESTRA()
            OBJMaestra.ConnectionString = ConnectionString
            Dim BDName As String = OBJMaestra.GetHeaderTableName(m_BookNamePrefix)

            Dim dtAlmacens As DataTable
            dtAlmacens = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and {1}", BDName, filtro), ConnectionString)
            Return dtAlmacens
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_AlmacenDAO.GetAlmacenesAsTable: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Schema of the warehouse table, obtained from the base class by book name.
    ''' </summary>
    Public Function GetAlmacenTableSchema() As DataTable
        Return GetHeaderTableSchema(m_BookNamePrefix)
    End Function

    ''' <summary>
    ''' Counts the rows in INV_DocumentoGeneralENC that match filtro on ConnString. Any value above
    ''' zero means at least one matching row exists, and the scalar is converted implicitly to
    ''' Integer.
    ''' </summary>
    Public Function IsFacturaProcesada(filtro As String, ConnString As String) As Integer

        Return SqlHelper.ExecuteScalar(String.Format("Select count(*) from INV_DocumentoGeneralENC where {0} ", filtro), ConnString)

    End Function

    ''' <summary>
    ''' Returns the num_doc of the first row the server yields with num_doc above zero. There is no
    ''' ORDER BY, so when several rows qualify, the server decides which one comes back. If nothing
    ''' qualifies, the function reaches its end without a Return and yields Integer's default, 0.
    ''' </summary>
    Public Function GetDocumentNumber() As Integer
        Dim BDName As String = (New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(m_BookNamePrefix)
        Dim docReturned As Object = SqlHelper.ExecuteScalar(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", BDName), Me.ConnectionString)

        If docReturned IsNot Nothing AndAlso IsNumeric(docReturned) AndAlso CInt(docReturned) > 0 Then
            Return CType(docReturned, Integer)

        End If
    End Function

    ''' <summary>
    ''' Packs the nine text columns in a fixed order and returns whatever InsertinBook returns.
    ''' num_doc is not in the list, so the caller does not supply it. Keep this list in step with
    ''' the columns that GetAlmacenInfo reads.
    ''' </summary>
    Public Function Insert(ByVal AlmacenInfo As CLS_AlmacenInfo) As Integer
        Try
            Dim values As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With AlmacenInfo
                values.Add(New CLS_FieldValues("Servidor", .Servidor, FieldType.Text))
                values.Add(New CLS_FieldValues("UsuarioConexion", .UsuarioConexion, FieldType.Text))
                values.Add(New CLS_FieldValues("Pass", .Pass, FieldType.Text))
                values.Add(New CLS_FieldValues("BaseDatos", .BaseDatos, FieldType.Text))
                values.Add(New CLS_FieldValues("Departamento", .Departamento, FieldType.Text))
                values.Add(New CLS_FieldValues("Documento", .Documento, FieldType.Text))
                values.Add(New CLS_FieldValues("IDAlmacen", .IDAlmacen, FieldType.Text))
                values.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, FieldType.Text))
                values.Add(New CLS_FieldValues("SerieFactura", .SerieFactura, FieldType.Text))

            End With
            Return InsertinBook(m_BookNamePrefix, values, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Writes the same nine columns as Insert. The row to change is chosen by AlmacenInfo.Id, which
    ''' GetAlmacenInfo fills from num_doc, so pass either an object read through this DAO or one
    ''' whose Id has been set.
    ''' </summary>
    Public Function Update(ByVal AlmacenInfo As CLS_AlmacenInfo) As Integer
        Try
            Dim values As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With AlmacenInfo
                values.Add(New CLS_FieldValues("Servidor", .Servidor, FieldType.Text))
                values.Add(New CLS_FieldValues("UsuarioConexion", .UsuarioConexion, FieldType.Text))
                values.Add(New CLS_FieldValues("Pass", .Pass, FieldType.Text))
                values.Add(New CLS_FieldValues("BaseDatos", .BaseDatos, FieldType.Text))
                values.Add(New CLS_FieldValues("Departamento", .Departamento, FieldType.Text))
                values.Add(New CLS_FieldValues("Documento", .Documento, FieldType.Text))
                values.Add(New CLS_FieldValues("IDAlmacen", .IDAlmacen, FieldType.Text))
                values.Add(New CLS_FieldValues("NombreAlmacen", .NombreAlmacen, FieldType.Text))
                values.Add(New CLS_FieldValues("SerieFactura", .SerieFactura, FieldType.Text))

            End With
            Return UpdateinBook(m_BookNamePrefix, values, Nothing, AlmacenInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region 

#End Region

End Class
