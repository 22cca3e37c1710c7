' Runs an import stored procedure named in a configuration table and reports that table's document
' number. The book lookup and the configuration query both go through
' CONFIG.SystemConnectionString. The procedure itself executes on this DAO's ConnectionString, so
' the configuration and the imported data may sit in different databases. ImportDocuments reads
' the procedure name from the first row with num_doc > 0 and runs it, posting progress and
' failures to the interface display. GetDocumentId returns that row's num_doc, or 0 when no such
' row exists.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer.Interfaces

    Public Class CLS_InterfazStoreProcedureDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "Miembros"

        ''' <summary>
        ''' Book key that both methods resolve to the configuration table.
        ''' </summary>
        Public Const BookName As String = "InterfazStoreProcCfg"

#End Region

#Region "Constructores"

        Public Sub New()
            'Creo una nueva instancia
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

#End Region

        ''' <summary>
        ''' Silently skips everything when MOD_General.gSystemConfig is Nothing. Missing
        ''' configuration throws to the caller with the wrapper's prefix, but a failing procedure is
        ''' only reported through SetNewMensaje.
        ''' </summary>
        Public Sub ImportDocuments()
            Dim ImportSQLCommand As String
            Dim HeaderTableName As String

            Try
                If MOD_General.gSystemConfig IsNot Nothing Then
                    ' The book is resolved against the system database here, while the procedure
                    ' call below uses ConnectionString.
                    Dim daoBook As New CLS_MAESTRA With {.ConnectionString = CONFIG.SystemConnectionString}
                    HeaderTableName = daoBook.GetHeaderTableName(CLS_InterfazStoreProcedureDAO.BookName)

                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        Dim dtConfiguration As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where num_doc > 0;", HeaderTableName), CONFIG.SystemConnectionString)

                        If dtConfiguration IsNot Nothing AndAlso dtConfiguration.Rows.Count > 0 Then
                            Try
                                ' Surrounding blanks are trimmed so they are not sent as part of
                                ' the procedure name.
                                ImportSQLCommand = dtConfiguration.Rows(0)("StoreProcedure").ToString.Trim

                                MOD_Interfase.SetNewMensaje("Realizando Importacion (" & Now.ToShortTimeString & ")...")
                                Using myConn As New SqlConnection(ConnectionString)
                                    Using myCmd As New SqlCommand(ImportSQLCommand, myConn)
                                        myConn.Open()
                                        myCmd.CommandType = CommandType.StoredProcedure
                                        ' A run longer than 360 seconds fails with an exception
                                        ' that the inner handler only reports.
                                        myCmd.CommandTimeout = 360
                                        myCmd.ExecuteNonQuery()
                                        myConn.Close()
                                    End Using
                                End Using
                                MOD_Interfase.SetNewMensaje("Finalizando Importacion (" & Now.ToShortTimeString & ")...")
                            Catch ex As Exception
                                MOD_Interfase.SetNewMensaje("Problema de Importacion: " & ex.Message)
                            End Try
                        Else
                            Throw New Exception(String.Format("No existe registro de Configuración Interfase DradaLin."))
                        End If
                    Else
                        Throw New Exception(String.Format("No fue posible encontrar la tabla de Configuración Interfase DradaLin."))
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_InterfazDradaLinDAO.ImportDocuments: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Returns 0, rather than throwing, when the table exists but holds no row with num_doc
        ''' &gt; 0. Only an empty table name from the book lookup makes it throw.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim DocumentId As Integer
            Dim THeaderTable As String
            Try
                Dim daoBook As New CLS_MAESTRA With {.ConnectionString = CONFIG.SystemConnectionString}

                THeaderTable = daoBook.GetHeaderTableName(CLS_InterfazStoreProcedureDAO.BookName)

                If Not String.IsNullOrEmpty(THeaderTable) Then
                    Dim mySQLCommand As New StringBuilder
                    ' IF EXISTS picks between the row's num_doc and a literal 0, so ExecuteScalar
                    ' always returns a value CInt can convert; rows 0 and 7 give 7, only 0 rows
                    ' give 0.
                    mySQLCommand.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", THeaderTable))
                    mySQLCommand.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", THeaderTable))
                    mySQLCommand.AppendLine("else")
                    mySQLCommand.AppendLine("select 0;")
                    DocumentId = CInt(SqlHelper.ExecuteScalar(mySQLCommand.ToString, CONFIG.SystemConnectionString))
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", CLS_InterfazStoreProcedureDAO.BookName))
                End If
            Catch ex As Exception
                ' Written to the console before the rewrapped exception is thrown.
                Dim ErrorMessage As String = String.Format("CLS_InterfazDradaLinDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return DocumentId
        End Function

    End Class

End Namespace
