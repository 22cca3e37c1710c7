Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
    ''' <summary>Adjustments CLS_CHK_BAL makes before it verifies the module's books and procedures.</summary>
    Public Class CLS_Fixes_DAL
        Private Shared ReadOnly Property ConnectionString As String
            Get
                Return If(LORVAVEX.EVRERA.[GLOBAL].CONFIG Is Nothing, "", LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
            End Get
        End Property

        ''' <summary>
        ''' The module's add-on entry (dbSATELITES) takes the module's own spelling of its name (e.g. "CARTAPORTE" becomes
        ''' "CartaPorte"), the name its menus and the project check look it up by.
        ''' </summary>
        Public Shared Sub FixSatelliteName(ByVal AssemblyName As String)
            Try
                If Not SqlHelper.TableExists("dbSATELITES", ConnectionString) Then Return
                Dim Compartida = SqlHelper.GetCHKConnections(ConnectionString)
                Dim cn As SqlConnection = If(Compartida IsNot Nothing, Compartida.Item1, New SqlConnection(ConnectionString))
                Try
                    If cn.State <> ConnectionState.Open Then cn.Open()
                    Using cmd As New SqlCommand("UPDATE dbSATELITES SET PROGRAM_CODE = @Nombre WHERE UPPER(PROGRAM_CODE) = UPPER(@Nombre)", cn, If(Compartida IsNot Nothing, Compartida.Item2, Nothing))
                        cmd.Parameters.AddWithValue("@Nombre", AssemblyName)
                        cmd.ExecuteNonQuery()
                    End Using
                Finally
                    If Compartida Is Nothing Then cn.Dispose()
                End Try
            Catch ex As Exception
                Throw New Exception(String.Format("FixSatelliteName: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' The table type of a Carta Porte address (the fields of a location's or figure's Domicilio), which the address
        ''' procedure of the printed voucher takes; made when missing.
        ''' </summary>
        Public Shared Sub CreateTableTypeDomilio()
            Try
                Dim Existe = SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM sys.types WHERE is_table_type = 1 AND name = 'TT_CP_Domicilio'", ConnectionString)
                If Existe IsNot Nothing AndAlso Not IsDBNull(Existe) AndAlso CInt(Existe) > 0 Then Return
                SqlHelper.ExecuteNonQuery("CREATE TYPE TT_CP_Domicilio AS TABLE (Calle nvarchar(100), NumeroExterior nvarchar(55), NumeroInterior nvarchar(55), " &
                                          "Colonia nvarchar(120), Localidad nvarchar(120), Referencia nvarchar(250), Municipio nvarchar(120), Estado nvarchar(30), " &
                                          "Pais nvarchar(3), CodigoPostal nvarchar(12))", ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CreateTableTypeDomilio: {0}", ex.Message))
            End Try
        End Sub
    End Class
End Namespace
