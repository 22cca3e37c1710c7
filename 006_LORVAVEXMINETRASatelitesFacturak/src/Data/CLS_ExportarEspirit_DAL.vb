' Checks a second database through a caller-supplied connection string, and copies key values from
' DataRows into eEmployee rows of the system database at CONFIG.SystemConnectionString. Both
' checks query dbCAT_GRUPOS and turn any exception into False. The three import methods build
' UPDATE statements by string formatting, passing every value through EscapaSql. They touch only
' employees whose EstatusMigracionEspirit is 0. ImportaClaveSucursal filters on clave_empresa, the
' column ImportaClaveEmpresa fills in, so for those rows it matches only after that method has
' run.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Global

Namespace Data
    Public Class CLS_ExportarEspirit_DAL
        ''' <summary>
        ''' Success means only that the query ran without throwing; the row count is never looked
        ''' at, so an empty dbCAT_GRUPOS still returns True.
        ''' </summary>
        Public Function VerificaConexionEspirit(ByVal StringConexionEspirit As String) As Boolean
            Dim dtDatos As DataTable
            Dim sQuery As String
            Try
                sQuery = String.Format("SELECT * FROM dbCAT_GRUPOS;")
                dtDatos = SqlHelper.ExecuteDatatable(sQuery, StringConexionEspirit)

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Returns True when dbCAT_GRUPOS has no rows, or has rows and one of them has CLAVE
        ''' 'XML001'. Returns False when rows exist without that key, or when either query throws.
        ''' Example: three rows with no XML001 row gives False.
        ''' </summary>
        Public Function CompruebaBaseVaciaEspirit(ByVal StringConexionEspirit As String) As Boolean
            Dim dtDatos As DataTable
            Dim sQuery As String
            Try
                sQuery = String.Format("SELECT * FROM dbCAT_GRUPOS;")
                dtDatos = SqlHelper.ExecuteDatatable(sQuery, StringConexionEspirit)
                If dtDatos IsNot Nothing Then
                    If dtDatos.Rows.Count > 0 Then
                        ' Runs only when the table is not empty; the XML001 row decides the
                        ' result.
                        sQuery = String.Format("SELECT * FROM dbCAT_GRUPOS WHERE (CLAVE = 'XML001');")
                        dtDatos = SqlHelper.ExecuteDatatable(sQuery, StringConexionEspirit)
                        If dtDatos IsNot Nothing Then
                            If dtDatos.Rows.Count > 0 Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                        Return False
                    Else
                        Return True
                    End If
                End If

                ' Reached only if the first query returns Nothing, which is treated the same as an
                ' empty table.
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Fills CLAVE_EMPRESA on every unmigrated employee whose RFCEmpresa equals the row's rfc.
        ''' It returns 0 however many rows change. Exceptions are not caught here.
        ''' </summary>
        Public Function ImportaClaveEmpresa(Row As DataRow) As Integer
            Dim sQuery As String

            sQuery = String.Format("update eEmployee set CLAVE_EMPRESA = '{0}' where (RFCEmpresa = '{1}') and (EstatusMigracionEspirit = 0) ;", EscapaSql(Row("clave_empresa")), EscapaSql(Row("rfc")))

            SqlHelper.ExecuteDatatable(sQuery, CONFIG.SystemConnectionString)
            Return 0
        End Function
        ''' <summary>
        ''' Narrows the match by RazonSocial, clave_empresa and RFCEmpresa together, so one rfc can
        ''' carry several sucursal keys, one per name.
        ''' </summary>
        Public Function ImportaClaveSucursal(Row As DataRow) As Integer
            Dim sQuery As String

            sQuery = String.Format("update eEmployee set CLAVE_SUCURSAL = '{0}' where (RazonSocial = '{1}') and (clave_empresa = '{2}') and (RFCEmpresa = '{3}') and (EstatusMigracionEspirit = 0) ;", EscapaSql(Row("clave_sucursal")), EscapaSql(Row("nombre")), EscapaSql(Row("clave_empresa")), EscapaSql(Row("rfc")))

            SqlHelper.ExecuteDatatable(sQuery, CONFIG.SystemConnectionString)
            Return 0
        End Function
        ''' <summary>
        ''' Only the column side is uppercased. The row's nom_depto and nom_pue are compared exactly
        ''' as given, so under a case-sensitive collation lowercase input matches nothing. One call
        ''' sets three keys at once.
        ''' </summary>
        Public Function ImportaClaveDeptoPuesto(Row As DataRow) As Integer
            Dim sQuery As String

            sQuery = String.Format("update eEmployee set CLAVE_DEPARTAMENTO = '{0}', CLAVE_PUESTO = '{1}', CLAVE_CENTROC = '{2}' where (upper(departamento) = '{3}') and (upper(puesto) = '{4}') and (RFCEmpresa = '{5}') and (EstatusMigracionEspirit = 0) ;", EscapaSql(Row("clave_depto")), EscapaSql(Row("cve_pue")), EscapaSql(Row("clave_centroc")), EscapaSql(Row("nom_depto")), EscapaSql(Row("nom_pue")), EscapaSql(Row("rfc")))
            SqlHelper.ExecuteDatatable(sQuery, CONFIG.SystemConnectionString)
            Return 0
        End Function
        ''' <summary>
        ''' Doubles every single quote so the value stays inside its quoted literal, so O'Neil
        ''' becomes O''Neil. Values are not checked for length or type.
        ''' </summary>
        Private Shared Function EscapaSql(ByVal valor As Object) As String
            Return Convert.ToString(valor).Replace("'", "''")
        End Function
    End Class
End Namespace
