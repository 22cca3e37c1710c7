' Prepares the process at application startup. It sets Mexican Spanish culture on the thread and
' records the product name and file version. It loads configuration when none is present, then
' runs CSV import and folio sending. Finally, when no user is logged in, it takes login data, a
' license check and run parameters from the command line. Startup exceptions are shown in a
' message box instead of ending the application.
Imports LORVAVEX
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace My
    ' The following events are available for MyApplication:
    ' Startup: Raised when the application starts, before the startup form is created.
    ' Shutdown: Raised after all application forms are closed.  This event is not raised if the application terminates abnormally.
    ' UnhandledException: Raised if the application encounters an unhandled exception.
    ' StartupNextInstance: Raised when launching a single-instance application and the application is already active. 
    ' NetworkAvailabilityChanged: Raised when the network connection is connected or disconnected.
    Partial Friend Class MyApplication

        ''' <summary>
        ''' Set to the third command-line argument when at least three are given; otherwise it stays
        ''' empty.
        ''' </summary>
        Public AppParams As String = ""
        Public ExistParam As Boolean = False
        ''' <summary>
        ''' Stays Nothing unless more than three arguments are given, so readers must check for
        ''' Nothing.
        ''' </summary>
        Public OptionParameters As System.Collections.Specialized.StringCollection

        Private Sub MyApplication_Startup( _
                    ByVal sender As Object, _
                    ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs _
                  ) Handles Me.Startup
            Try

                ' Affects number and date formatting and parsing on the startup thread only.
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")
                PROCNASA.GLOBAL.SateliteProductName = "Facturak"
                PROCNASA.GLOBAL.SateliteProductVersion = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
                ' Configuration is rebuilt only when there is none or its system connection string
                ' is blank, so an already-loaded configuration is kept.
                If PROCNASA.GLOBAL.CONFIG Is Nothing OrElse PROCNASA.GLOBAL.CONFIG.SystemConnectionString.Trim = "" Then
                    PROCNASA.GLOBAL.CONFIG = New PROCNASA.BusinessLayer.CLS_Config99("Lorvavex", System.Environment.CurrentDirectory)


                    With PROCNASA.GLOBAL.CONFIG
                        ' Read must run first, because the CONN_STRING values below are copied
                        ' from properties it fills.
                        .Read()
                        .CONN_STRING_SIST = .EstuderConnectionString
                        .CONN_STRING_PASS = .PassConnectionString
                        .CONN_STRING_BOOK = .SystemConnectionString
                        .CLAVE_SISTEMA = "eFact"
                        Dim kk = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    End With
                End If
                ' Runs before StartSubProcesses, so the import and folio sending see the
                ' parameters it sets.
                MOD_General.SetInitialParamters()
                StartSubProcesses()
                ' The command-line login path is skipped entirely when a user with a non-blank
                ' login already exists.
                If PROCNASA.GLOBAL.gUsuario Is Nothing OrElse PROCNASA.GLOBAL.gUsuario.Login.Trim = "" Then

                    If e.CommandLine.Count > 0 Then
                        ' With only one argument, AndAlso short-circuits, the user message is
                        ' shown and the process ends.
                        If e.CommandLine.Count > 1 AndAlso PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(e.CommandLine(0), e.CommandLine(1)) Then
                            PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(e.CommandLine(0))
                        Else
                            MessageBox.Show("No existe el usuario", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End
                        End If
                        Dim rep As New Chk_Net.BusinessLayer.CLS_SatelliteBAL
                        Dim assembly As New BusinessLayer.AssemblyStructures.CLS_eFacturacion
                        ' The license is checked only on the command-line path, after the user has
                        ' been accepted.
                        If Not rep.VerifyProductExpiration(assembly.GetAssemblyName) Then
                            MessageBox.Show(String.Format("La licencia de {0} expiró favor de contactar a su distribuidor de minetra.", assembly.GetAssemblyName))
                            End
                        End If

                        ' For arguments "a b X c d", AppParams becomes "X" and OptionParameters
                        ' holds "c" and "d", trimmed.
                        If e.CommandLine.Count > 2 Then
                            AppParams = e.CommandLine(2)
                            If e.CommandLine.Count > 3 Then
                                OptionParameters = New System.Collections.Specialized.StringCollection
                                For i As Integer = 3 To e.CommandLine.Count - 1
                                    OptionParameters.Add(e.CommandLine(i).ToString.Trim)
                                Next
                            End If
                            CheckAndPerformAppParams(e)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Prefixes the message with the name of the method that threw, when it is known.
                MessageBox.Show(If(ex.TargetSite IsNot Nothing, ex.TargetSite.Name, "") & " : " & ex.Message)
            End Try
        End Sub

        Private Sub StartSubProcesses()
            ' Failures are only written to the console, so startup continues even if import or
            ' sending fails.
            Try
                ImportarArchivoCSV()
                ' Runs only after ImportarArchivoCSV returns without an exception.
                Dim cls As New CLS_FoliosConsumidos_BAL
                cls.SendFoliosToCentral()
            Catch ex As Exception
                Console.WriteLine("SubProcesses: {0}", ex.Message)

            End Try

        End Sub

        Private Sub ImportarArchivoCSV()
            Dim cls As New CLS_FieldsImport_BAL("")
            cls.ImportarCSV()
        End Sub
    End Class
End Namespace
