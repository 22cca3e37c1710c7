' Checks a target database before an export, then copies company, branch, department and position
' keys from incoming rows onto eEmployee rows. The two check functions query dbCAT_GRUPOS through
' the connection string passed in and turn any exception into False. The three import functions
' each build one UPDATE from a DataRow, pass every value through EscaparSql, and run it on the
' system connection from [GLOBAL].CONFIG. Every update touches only employees whose
' EstatusMigracionEspirit is 0. The branch update matches only employees whose clave_empresa
' already equals the row's value, which ImportaClaveEmpresa sets.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Data
Public Class CLS_ExportarEspirit_DAL

#Region "OBTENER CAMPOS"

	''' <summary>
	''' OBTENER GRUPOS / CLAVE, DESCRIPCION
	''' </summary>
	Public Function VerificaConexionEspirit(ByVal StringConexionEspirit As String) As Boolean

		' Success means only that the query ran: any exception, such as a bad connection string or
		' a missing dbCAT_GRUPOS table, yields False, and the rows read are not inspected.
		Try
			Dim _Sql As String = String.Format("SELECT * FROM dbCAT_GRUPOS;")
			Dim resultado As DataTable = SqlHelper.ExecuteDatatable(_Sql, StringConexionEspirit)

			Return True
		Catch ex As Exception
			Return False
		End Try

	End Function

	''' <summary>
	''' es necesario que la base de datos destino, no tenga información
	''' </summary>
	Public Function CompruebaBaseVaciaEspirit(ByVal StringConexionEspirit As String) As Boolean

		' Returns True when dbCAT_GRUPOS has no rows. When it has rows, it returns True only if
		' one of them has CLAVE 'XML001', and False otherwise. A failing query also yields False.
		Try

			Dim _Sql As String = String.Format("SELECT * FROM dbCAT_GRUPOS;")
			Dim resultado As DataTable = SqlHelper.ExecuteDatatable(_Sql, StringConexionEspirit)

			If resultado IsNot Nothing AndAlso resultado.Rows.Count > 0 Then


				_Sql = String.Format("SELECT * FROM dbCAT_GRUPOS WHERE (CLAVE = 'XML001');")
				resultado = SqlHelper.ExecuteDatatable(_Sql, StringConexionEspirit)

				If resultado IsNot Nothing AndAlso resultado.Rows.Count > 0 Then
					'Base con datos
					Return True
				Else
					'Base vacia sin datos
					Return False
				End If

			Else
				'Base vacia sin datos
				Return True
			End If

		Catch ex As Exception
			Return False
		End Try

	End Function

#End Region

#Region "OBTENER CAMPOS"

	Public Function ImportaClaveEmpresa(ByVal Row As DataRow) As Integer

		'Actualizacion de ClaveEmpresa en Facturaék
		Dim _Sql As String = String.Format("update eEmployee set CLAVE_EMPRESA = '{0}' where (RFCEmpresa = '{1}') and (EstatusMigracionEspirit = 0) ;", EscaparSql(Row("clave_empresa")), EscaparSql(Row("rfc")))
		' The table returned by ExecuteDatatable is not read, and the function returns 0 whatever
		' the number of rows changed.
		Dim res As DataTable = SqlHelper.ExecuteDatatable(_Sql, [GLOBAL].CONFIG.SystemConnectionString)

		'Creo que no requiere actualizar las CLAVES de la sucursal

		Return 0

	End Function


	Public Function ImportaClaveSucursal(ByVal Row As DataRow) As Integer

		'Actualizacion de ClaveSucursal en Facturaék
		Dim _Sql As String = String.Format("update eEmployee set CLAVE_SUCURSAL = '{0}' where (RazonSocial = '{1}') and (clave_empresa = '{2}') and (RFCEmpresa = '{3}') and (EstatusMigracionEspirit = 0) ;", EscaparSql(Row("clave_sucursal")), EscaparSql(Row("nombre")), EscaparSql(Row("clave_empresa")), EscaparSql(Row("rfc")))
		Dim res As DataTable = SqlHelper.ExecuteDatatable(_Sql, [GLOBAL].CONFIG.SystemConnectionString)

		Return 0

	End Function

	''' <summary>
	''' Department, position and CLAVE_CENTROC keys are set together for employees matching both
	''' names. The match compares upper(departamento) and upper(puesto) with nom_depto and nom_pue
	''' as given, so lowercase values in the row never match.
	''' </summary>
	Public Function ImportaClaveDeptoPuesto(ByVal Row As DataRow) As Integer

		'Actualizacion de ClaveDepto y Cve_Puesto en Facturaék
		Dim _Sql As String = String.Format("update eEmployee set CLAVE_DEPARTAMENTO = '{0}', CLAVE_PUESTO = '{1}', CLAVE_CENTROC = '{2}' where (upper(departamento) = '{3}') and (upper(puesto) = '{4}') and (RFCEmpresa = '{5}') and (EstatusMigracionEspirit = 0) ;", EscaparSql(Row("clave_depto")), EscaparSql(Row("cve_pue")), EscaparSql(Row("clave_centroc")), EscaparSql(Row("nom_depto")), EscaparSql(Row("nom_pue")), EscaparSql(Row("rfc")))
		Dim res As DataTable = SqlHelper.ExecuteDatatable(_Sql, [GLOBAL].CONFIG.SystemConnectionString)

		Return 0

	End Function

#End Region

	''' <summary>
	''' Doubles each single quote so a value stays inside its quoted SQL literal, e.g. O'Neil
	''' becomes O''Neil. Nothing or DBNull convert to an empty string.
	''' </summary>
	Private Function EscaparSql(ByVal valor As Object) As String
		Return Convert.ToString(valor).Replace("'", "''")
	End Function

End Class
End Namespace
