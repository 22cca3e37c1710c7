' Keeps the CFDIRegimenFiscal catalog and queries it by example. The constructor resolves the
' book's header and detail table names once, and FindBy depends on that header name, while
' VerifyData and the catalog readers use the table named by m_BookName. VerifyData merges incoming
' rows and realigns the folios. FindBy builds a filter from the fields of a
' CLS_CFDIRegimenFiscalInfo that differ from a fresh instance and maps each result row through
' GetEntityObject.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
Public Class CLS_CFDIRegimenFiscalDAL
	Private m_BookName As String = "CFDIRegimenFiscal"
	''' <summary>
	''' Filled by the constructor from the book service; FindBy reads this table.
	''' </summary>
	Public HeadertableName As String = String.Empty
	Public DetalTableName As String = String.Empty

	Public Property ConnectionString As String

	Public Sub New()
		' Without a configured connection string the constructor throws. Field initializers run
		' before this body, so the empty-name check below always passes and both table names are
		' always looked up.
		If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
			ConnectionString = [GLOBAL].CONFIG.SystemConnectionString

			'if not already retrieved from config file then
			If String.IsNullOrWhiteSpace(HeadertableName) Then
				'retrieve it from database:
				Dim DBSettings As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
				DBSettings.ConnectionString = ConnectionString
                'Obtiene Header
                HeadertableName = DBSettings.GetHeaderTableName(m_BookName)

                'Obtine Detalle
                DetalTableName = DBSettings.GetDetailTableName(m_BookName)

			End If
		Else
			Throw New Exception("No Recibí el String de Conexion")
		End If
	End Sub

	''' <summary>
	''' Columns 0 to 3 map to Clave, Descripcion, Fisica and Moral, each quoted with its single
	''' quotes doubled. A Clave repeated in the input is inserted once, since every check runs in
	''' the same batch after the earlier inserts.
	''' </summary>
	Public Function VerifyData(TablaRegimenFiscal As DataTable) As Boolean
		Dim Query As New Text.StringBuilder
		'verificando tabla tipo
		If TablaRegimenFiscal IsNot Nothing AndAlso TablaRegimenFiscal.Rows.Count > 0 Then
			' Prepare Query
			For Each DRU As DataRow In TablaRegimenFiscal.Rows
				Query.AppendLine(String.Format("if not exists(select num_doc from {1} where Clave = '{0}') ", DRU(0).ToString.Replace("'", "''"), m_BookName))
				Query.AppendLine(String.Format("insert into {0}(Usuario, Clave, Descripcion, Fisica, Moral)", m_BookName))
				Query.AppendLine(String.Format("values('{0}', '{1}', '{2}', '{3}', '{4}')", Convert.ToString(CObj([GLOBAL].gUsuario.Iniciales)).Replace("'", "''"), DRU(0).ToString.Replace("'", "''"), DRU(1).ToString.Replace("'", "''"), DRU(2).ToString.Replace("'", "''"), DRU(3).ToString.Replace("'", "''")))
			Next
			' Cerrar con el query de actualización de los folios
			Query.AppendLine(String.Format("update {0} set num_doc = cve_enc where num_doc is null", m_BookName))
			' Rows still without num_doc take cve_enc, and the book's fol_act in dbconf_bloq
			' becomes the highest num_doc plus one.
			Query.AppendLine("declare @NextFolio int")
			Query.AppendLine(String.Format("select @NextFolio = Max(num_doc) from {0} ", m_BookName))
			Query.AppendLine(String.Format("update dbconf_bloq set fol_act = @NextFolio + 1 where des_bloq = '{0}'", m_BookName))
		End If
		SqlHelper.ExecuteNonQuery(Query.ToString(), ConnectionString)
		Return True
	End Function

	Public Function GetCatalogo() As DataTable
		Return SqlHelper.ExecuteDatatable(String.Format("select {1} from {0} where num_doc > 0", m_BookName, "Clave"), Me.ConnectionString)
	End Function
	Public Function GetCatalogoClaveDesc() As DataTable
		Return SqlHelper.ExecuteDatatable(String.Format("select {1}, {2} from {0} where num_doc > 0", m_BookName, "Clave", "Descripcion"), Me.ConnectionString)
	End Function

	''' <summary>
	''' Returns Nothing when the filter is Nothing, and otherwise a list that may be empty. Each
	''' property is compared case-insensitively with a new instance, and only those that differ add
	''' an equality condition: Clave set to 601 with the rest at defaults gives (id &gt; 0) and
	''' Clave = '601'. A value that differs from the default only in letter case adds no condition.
	''' </summary>
	Public Function FindBy(MessageInfo As CLS_CFDIRegimenFiscalInfo) As List(Of CLS_CFDIRegimenFiscalInfo)
		FindBy = Nothing
		If MessageInfo IsNot Nothing Then 'Si no hay filtro se va por todos los reoportes
			Dim whereclause As String
			' QUERY SECTION BEGIN:

			whereclause = "(id > 0)"
			Dim DefaultInfo As New CLS_CFDIRegimenFiscalInfo
			With MessageInfo
				If String.Compare(.Clave, DefaultInfo.Clave, True) <> 0 Then whereclause &= String.Format(" and {0} = '{1}'", "Clave", Funciones.sqlEscape(.Clave))
				If String.Compare(.Descripcion, DefaultInfo.Descripcion, True) <> 0 Then whereclause &= String.Format(" and {0} = '{1}'", "Descripcion", Funciones.sqlEscape(.Descripcion))
				If String.Compare(.Fisica, DefaultInfo.Fisica, True) <> 0 Then whereclause &= String.Format(" and {0} = '{1}'", "Fisica", Funciones.sqlEscape(.Fisica))
				If String.Compare(.Moral, DefaultInfo.Moral, True) <> 0 Then whereclause &= String.Format(" and {0} = '{1}'", "Moral", Funciones.sqlEscape(.Moral))
			End With

			' Queries the header table resolved in the constructor, not the table named by
			' m_BookName.
			Dim Table As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where {1}", HeadertableName, whereclause), Me.ConnectionString)

			Dim EntityList As List(Of CLS_CFDIRegimenFiscalInfo) = New List(Of CLS_CFDIRegimenFiscalInfo)
			If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
				For Each rw As DataRow In Table.Rows
					EntityList.Add(GetEntityObject(rw))
				Next
			End If

			FindBy = EntityList
		End If
	End Function

	''' <summary>
	''' Columns holding database null are skipped, so the entity keeps its defaults there, and
	''' NUM_DOC fills Id. A null row, or any error while reading, is written to the console and
	''' rethrown as a plain Exception whose message starts with GetEntityObject:.
	''' </summary>
	Private Function GetEntityObject(Row As DataRow) As CLS_CFDIRegimenFiscalInfo
		Try
			If Row IsNot Nothing Then

				Dim oEntity As New CLS_CFDIRegimenFiscalInfo
				With oEntity
					If Not IsDBNull(Row("NUM_DOC")) Then .Id = Row("NUM_DOC")
					If Not IsDBNull(Row("Clave")) Then .Clave = Row("Clave")
					If Not IsDBNull(Row("Descripcion")) Then .Descripcion = Row("Descripcion")
					If Not IsDBNull(Row("Fisica")) Then .Fisica = Row("Fisica")
					If Not IsDBNull(Row("Moral")) Then .Moral = Row("Moral")
				End With
				Return oEntity
			End If
			Throw New Exception("No recibó los parámetros necesarios para ejecutar esta función.")
		Catch ex As Exception
			Dim errMessage As String = String.Format("GetEntityObject: {0}", ex.Message)
			Console.WriteLine(errMessage)
			Throw New Exception(errMessage)
		End Try
	End Function

End Class
End Namespace
