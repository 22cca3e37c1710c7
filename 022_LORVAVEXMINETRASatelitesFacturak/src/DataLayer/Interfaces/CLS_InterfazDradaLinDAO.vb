' Runs a configured SQL Server stored procedure as an import step and reads a document number from
' the same configuration. The table holding the configuration is resolved from the
' "InterfazDradaLinCfg" book name through eBOOK.DataLayer.CLS_MAESTRA. It is then queried over
' CONFIG.SystemConnectionString. The procedure itself runs on this DAO's own connection string.
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace DataLayer.Interfaces
''' <summary>
''' CLS_InterfazDradaLinDAO
''' </summary>
Public Class CLS_InterfazDradaLinDAO
    Inherits CLS_GenericSQLInterfaseDAO
    ''' <summary>
    ''' Key under which CLS_MAESTRA resolves the configuration header table name.
    ''' </summary>
    Public Const BookName As String = "InterfazDradaLinCfg"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub

    Public Sub ImportDocuments()
        Try
            'Consulta de registro de ejecución de procedimiento...
            If gSystemConfig IsNot Nothing Then
                Dim mStoreProcedure As String
                Dim mCLS_MAESTRA_DAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
                Dim mTableName As String = mCLS_MAESTRA_DAO.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(mTableName) Then
                    ' Only rows with num_doc greater than zero count as configuration; the first
                    ' such row is used.
                    Dim mSQL As String = String.Format("select top 1 * from {0} where num_doc > 0;", mTableName)
                    Dim mDataTable As DataTable = SqlHelper.ExecuteDatatable(mSQL, CONFIG.SystemConnectionString)
                    If mDataTable IsNot Nothing AndAlso mDataTable.Rows.Count > 0 Then
                        Try
                            ' The procedure name comes from the StoreProcedure column, trimmed.
                            mStoreProcedure = mDataTable.Rows(0)("StoreProcedure").ToString().Trim()
                            SetNewMensaje(String.Format("Realizando Importacion ({0})...", Now.ToShortTimeString()))
                            Using mSqlConnection As New SqlClient.SqlConnection(ConnectionString)
                                Using mSqlCommand As New SqlClient.SqlCommand(mStoreProcedure, mSqlConnection)
                                    mSqlConnection.Open()
                                    mSqlCommand.CommandType = CommandType.StoredProcedure
                                    ' Allows the procedure up to 360 seconds before the command
                                    ' times out.
                                    mSqlCommand.CommandTimeout = 360
                                    mSqlCommand.ExecuteNonQuery()
                                    mSqlConnection.Close()
                                End Using
                            End Using
                            SetNewMensaje(String.Format("Finalizando Importacion ({0})...", Now.ToShortTimeString()))
                        Catch ex As Exception
                            SetNewMensaje("Problema de Importacion: " & ex.Message)
                        End Try
                    Else
                        Throw New Exception("No existe registro de Configuración Interfase DradaLin.")
                    End If
                Else
                    Throw New Exception("No fue posible encontrar la tabla de Configuración Interfase DradaLin.")
                End If
            End If
        Catch ex As Exception
            Dim mMessage As String = String.Format("CLS_InterfazDradaLinDAO.ImportDocuments: {0}", ex.Message)
            Throw New Exception(mMessage)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first positive num_doc in the configuration table, or 0 when none exists, in one
    ''' batch so the caller never gets a null scalar.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim mCLS_MAESTRA_DAO As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }
            Dim mTableName As String = mCLS_MAESTRA_DAO.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(mTableName) Then
                Dim mStr As New Text.StringBuilder
                mStr.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", mTableName))
                mStr.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", mTableName))
                mStr.AppendLine("else")
                mStr.AppendLine("select 0;")
                Return CInt(SqlHelper.ExecuteScalar(mStr.ToString, CONFIG.SystemConnectionString))
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If
        Catch ex As Exception
            Dim mMessage As String = String.Format("CLS_InterfazDradaLinDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(mMessage)
            Throw New Exception(mMessage)
        End Try
    End Function
End Class
End Namespace
