' Starts a database-side import for one interface and reads the document number kept in that
' interface's configuration table. Both methods first resolve the configuration table name from
' the book. They then look only at rows whose num_doc is greater than 0. ImportDocuments takes the
' stored procedure name from the first such row and executes it, posting start, finish and failure
' messages to the interface display. GetDocumentId returns that row's num_doc, or 0 when there is
' none, and an empty table name from the book lookup makes either method throw.
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace DataLayer.Interfaces

    ''' <summary>
    ''' Runs the import stored procedure named in the configuration book "InterfazDradaLinCfg". The
    ''' book is looked up through this DAO's ConnectionString, the configuration row is read through
    ''' the system connection string, and the procedure runs on ConnectionString.
    ''' </summary>
    Public Class CLS_InterfazDradaLinDAO
        Inherits CLS_GenericSQLInterfaseDAO

#Region "Miembros"

        ''' <summary>
        ''' Key passed to GetHeaderTableName by both methods; it decides which configuration table
        ''' is read.
        ''' </summary>
        Public Const BookName As String = "InterfazDradaLinCfg"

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
        ''' Does nothing at all when MOD_General.gSystemConfig is Nothing. A missing table name or
        ''' configuration row throws, and the outer handler rewraps it with the method name. A
        ''' failure while running the procedure is only posted through SetNewMensaje and never
        ''' reaches the caller.
        ''' </summary>
        Public Sub ImportDocuments()
            Dim ImportSQLCommand As String
            Dim HeaderTableName As String

            Try
                If MOD_General.gSystemConfig IsNot Nothing Then
                    Dim daoBook As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    HeaderTableName = daoBook.GetHeaderTableName(CLS_InterfazDradaLinDAO.BookName)

                    If Not String.IsNullOrEmpty(HeaderTableName) Then
                        ' The table name is spliced into the SQL text, so it is used exactly as
                        ' the book lookup returns it.
                        Dim dtConfiguration As DataTable = SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where num_doc > 0;", HeaderTableName), CONFIG.SystemConnectionString)

                        If dtConfiguration IsNot Nothing AndAlso dtConfiguration.Rows.Count > 0 Then
                            Try
                                ' Trim removes surrounding blanks, which would otherwise be sent
                                ' as part of the procedure name.
                                ImportSQLCommand = dtConfiguration.Rows(0)("StoreProcedure").ToString.Trim

                                MOD_Interfase.SetNewMensaje("Realizando Importacion (" & Now.ToShortTimeString & ")...")
                                Using myConn As New SqlConnection(ConnectionString)
                                    Using myCmd As New SqlCommand(ImportSQLCommand, myConn)
                                        myConn.Open()
                                        myCmd.CommandType = CommandType.StoredProcedure
                                        ' Allows the procedure 360 seconds; a longer run raises an
                                        ' exception that the inner handler only reports.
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
                ' Only the message text survives the rewrap; the original exception type and stack
                ' trace are dropped.
                Throw New Exception(String.Format("CLS_InterfazDradaLinDAO.ImportDocuments: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Unlike ImportDocuments, this runs even when MOD_General.gSystemConfig is Nothing.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim DocumentId As Integer
            Dim THeaderTable As String
            Try
                Dim daoBook As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

                THeaderTable = daoBook.GetHeaderTableName(CLS_InterfazDradaLinDAO.BookName)

                If Not String.IsNullOrEmpty(THeaderTable) Then
                    Dim mySQLCommand As New StringBuilder
                    ' The IF EXISTS batch always yields one value, so CInt never receives Nothing.
                    ' With num_doc rows 0 and 7 the result is 7; with only 0 rows it is 0.
                    mySQLCommand.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", THeaderTable))
                    mySQLCommand.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", THeaderTable))
                    mySQLCommand.AppendLine("else")
                    mySQLCommand.AppendLine("select 0;")
                    DocumentId = CInt(SqlHelper.ExecuteScalar(mySQLCommand.ToString, CONFIG.SystemConnectionString))
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", CLS_InterfazDradaLinDAO.BookName))
                End If
            Catch ex As Exception
                ' Logs to the console before rethrowing, so the missing-table case is logged too.
                Dim ErrorMessage As String = String.Format("CLS_InterfazDradaLinDAO.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(ErrorMessage)
                Throw New Exception(ErrorMessage)
            End Try
            Return DocumentId
        End Function

    End Class

End Namespace
