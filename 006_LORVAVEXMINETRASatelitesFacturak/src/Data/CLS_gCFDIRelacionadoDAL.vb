' Data access for the "gCFDIRelacionado" book, which links UUID values to an operation. It looks
' up the book's physical table through CLS_MAESTRA, loads the rows of one operation into
' CLS_gCFDIRelacionadoInfo objects, and writes records through the shared Functions book helpers.
' Reads and deletes go ahead only when a table name comes back. Without one they return an empty
' list or 0. GetEntityObjects lists only rows whose num_doc is positive. DeleteByOperacionId
' negates num_doc, so deleted rows drop out of later reads without being removed.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Logs
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.ProSatelites
Imports System.Linq
Namespace Data
	Public Class CLS_gCFDIRelacionadoDAL
		Inherits CLS_BaseDataObject

		Public Const m_BookName As String = "gCFDIRelacionado"

#Region "Constructors"
		''' <summary>
		''' Holds the column-name set built in the constructor. FieldName returns it typed, and both
		''' row mapping and the insert and update field lists take their column names from it.
		''' </summary>
		Private m_FieldName
#End Region

		Public Sub New()
			m_FieldName = New CLS_gCFDIRelacionadoInfo.FieldNames
		End Sub

#Region "Accessors"
		Public Overridable ReadOnly Property BookName() As String
			Get
				Return m_BookName
			End Get
		End Property

		Public Overridable ReadOnly Property FieldName() As CLS_gCFDIRelacionadoInfo.FieldNames
			Get
				Return m_FieldName
			End Get
		End Property
#End Region

#Region "Public Methods"
		''' <summary>
		''' Obtiene el nombre de la tabla del libro
		''' </summary>
		''' <param name="book"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Private Function GetHeaderTableName(ByVal book As String) As String
			Dim tableName As String = String.Empty
			' The table is looked up only when global configuration exists and a connection string
			' is set. Otherwise the empty string is returned, and callers treat that as having no
			' work to do.
			If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString) Then
				Dim cls = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
				tableName = cls.GetHeaderTableName(book)
			End If
			Return tableName
		End Function

		''' <summary>
		''' Obtiene listado completo de registros
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function GetEntityObjects(OperacionId As Integer) As List(Of CLS_gCFDIRelacionadoInfo)
			Dim dt As New DataTable
			Dim sql As String
			Dim itms As New List(Of CLS_gCFDIRelacionadoInfo)
			Try
				Dim table As String = GetHeaderTableName(BookName)
				If Not String.IsNullOrEmpty(table) Then
					' The operation id is formatted straight into the SQL. The num_doc > 0
					' condition hides rows that DeleteByOperacionId has negated.
					sql = String.Format("select * from {0} where num_doc > 0 and OperacionId={1}", table, OperacionId)
					dt = ExecuteDatatable(sql, Nothing, Nothing)
					' With no rows or no table, the caller gets an empty list, never Nothing.
					If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
						For Each row As DataRow In dt.Rows
							itms.Add(GetEntityObjectByRow(row))
						Next
					End If
				End If
				Return itms
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Obtiene el objeto desde un registro
		''' </summary>
		''' <param name="row"></param>
		''' <returns></returns>
		''' <remarks></remarks>

		Private Function GetEntityObjectByRow(ByVal row As DataRow) As CLS_gCFDIRelacionadoInfo
			Dim oTraslado As CLS_gCFDIRelacionadoInfo = Nothing
			If row IsNot Nothing Then
				oTraslado = New CLS_gCFDIRelacionadoInfo
				' Only Id, UUID and OperacionId are mapped, and any other column in the select *
				' result is ignored.
				oTraslado.Id = row.Item(Me.FieldName.Id)
				oTraslado.UUID = row.Item(Me.FieldName.UUID)
				oTraslado.OperacionId = row.Item(Me.FieldName.OperacionId)
			End If
			Return oTraslado
		End Function

		''' <summary>
		''' Agrega un nuevo registro
		''' </summary>
		''' <param name="gCFDIRelacionado"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function Insert(ByVal gCFDIRelacionado As CLS_gCFDIRelacionadoInfo) As Integer
			Try
				Dim oFields As New List(Of CLS_FieldValues)
				With gCFDIRelacionado
					' Id is not sent, and the method returns whatever InsertinBook returns.
					oFields.Add(New CLS_FieldValues(FieldName.OperacionId, .OperacionId, ModEnums.FieldType.Docto))
					oFields.Add(New CLS_FieldValues(FieldName.UUID, .UUID, ModEnums.FieldType.Texto))
				End With

				Return Functions.InsertinBook(BookName, oFields, Nothing, ConnectionString)
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Actualiza la informacion del registro
		''' </summary>
		''' <param name="gCFDIRelacionado"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function Update(ByVal gCFDIRelacionado As CLS_gCFDIRelacionadoInfo) As Integer
			Try
				Dim oFields As New List(Of CLS_FieldValues)
				With gCFDIRelacionado
					oFields.Add(New CLS_FieldValues(FieldName.Id, .Id, ModEnums.FieldType.Docto))
					oFields.Add(New CLS_FieldValues(FieldName.OperacionId, .OperacionId, ModEnums.FieldType.Docto))
					oFields.Add(New CLS_FieldValues(FieldName.UUID, .UUID, ModEnums.FieldType.Texto))
				End With

				' UpdateinBook finds the record by gCFDIRelacionado.Id. For example, with Id 42
				' and one or more rows reported changed, the result is 42. If it reports 0, the
				' result is 0.
				Return CType(IIf(Functions.UpdateinBook(BookName, oFields, Nothing, gCFDIRelacionado.Id, ConnectionString) > 0, gCFDIRelacionado.Id, 0), Integer)
			Catch ex As Exception
				Throw ex
			End Try
		End Function

		''' <summary>
		''' Id here is the operation id, not a record Id.
		''' </summary>
		Public Function DeleteByOperacionId(ByVal Id As Integer) As Integer
			Try
				Dim table As String = GetHeaderTableName(BookName)
				If Not String.IsNullOrEmpty(table) Then
					' Soft delete: NUM_DOC turns negative, so GetEntityObjects stops listing these
					' rows. Running it again on the same operation leaves rows that are already
					' negative as they are. Returns the number of rows updated.
					Dim varResult = SqlHelper.ExecuteScalar(String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE OPERACIONID = {1} AND NUM_DOC > 0; SELECT @@RowCount ", table, Id), ConnectionString, 0)
					Return CInt(varResult)
				End If
			Catch ex As Exception
				' Callers get a new plain Exception that carries only the message text.
				Throw New Exception(ex.Message)
			End Try
			' Reached only when no table name was resolved, so nothing was updated.
			Return 0
		End Function

#End Region

	End Class
End Namespace
