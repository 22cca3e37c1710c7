' Defines the exception type the interface raises and the shared routines that clean up after a
' failed operation. Each constructor stores the message and optional source, then writes a row to
' dbInterfaseBitacora over the system connection string. The shared Mover routines rebuild the
' folder a document's files were stored in, clear same-named files out of an error folder and move
' the files there; the Pago variants do the same for .PAG files under error\PAG\.
' CoreException_EnviarCorreoError mails an error summary to the configured addresses. The logging,
' move and mail routines each catch and discard their own exceptions, so callers get no signal
' when one fails.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataObjects
Imports System.Data.SqlClient
Imports System.IO
Public Class CoreException
    Inherits System.Exception

#Region "Declaraciones"
    ''' <summary>
    ''' Defaults to an empty string, so the one-argument constructor logs an empty Origen.
    ''' </summary>
    Dim m_source As String = ""
#End Region

#Region "Constructores"

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
        ' Logging runs in the constructor, so each instance created writes one row even if it is
        ' never thrown.
        CoreExceptionPushBitacora()
    End Sub

    Public Sub New(ByVal Message As String, ByVal Source As String)
        MyBase.New(Message)
        m_source = Source
        CoreExceptionPushBitacora()
    End Sub

#End Region

    Private Sub CoreExceptionPushBitacora()
        Try

            Dim sql As String = ""
            ' Message and source go through sqlEscape because both are spliced straight into the
            ' INSERT text rather than passed as parameters.
            Dim mensaje As String = sqlEscape(Message)
            '<Descripción>CoreExceptionPushBitacora
            Dim origen_d As String = sqlEscape(m_source)
            sql = "insert into dbInterfaseBitacora(Fecha, Hora, Origen, Mensaje) "
            ' Date and time go in separate text columns, the date as month/day/year and the time
            ' as a 24-hour clock, both taken from one reading of the current clock.
            Dim ahora As DateTime = Now
            sql &= String.Format("values ('{0}','{1}','{2}','{3}')", Format(ahora.Date, "MM/dd/yyyy"), Format(ahora, "HH:mm:ss"), origen_d, mensaje)
            '</Descripción>CoreExceptionPushBitacora

            '///////////////////////////////////////////////////////////////
            '<conn>local
            Dim local_resp As Integer = Nothing
            ' This opens its own connection from the global system connection string instead of
            ' going through CLS_BaseDataObject, so the row is written outside the shared
            ' connections that class may join.
            Using local_cnn As New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                Using local_cmm As New SqlCommand(sql, local_cnn)
                    local_cnn.Open()
                    local_resp = local_cmm.ExecuteNonQuery()
                    local_cnn.Close()
                End Using
            End Using
            '</conn>local
            '///////////////////////////////////////////////////////////////

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Realiza el manejo de errores de la interface.
    ''' Se mandara la alerta.
    ''' </summary>
    Public Shared Sub CoreException_ManejoErrores(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal p_message As String)

    End Sub

    ''' <summary>
    ''' Mueve los achivos procesados en caso de ser error cuando la
    ''' transferencia de la operación de Zaltatec a facturak.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosProcesados_AError(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo)
        Try
            ' The source folder is rebuilt from the current date. In Veldavik_To_Facturak mode it
            ' is <input>_yyyyMM\_ddMM\_<FolioSerie>\, otherwise <input>_yyyyMM\<FolioSerie>\, so
            ' it must match the date under which the files were stored.
            Dim v_current_path As String =
                If(MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak,
                 String.Format("{0}{1}\{2}\_{3}\", mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Format(Now, "_ddMM"), SQLOperationInfo.FolioSerie),
                 String.Format("{0}{1}\{2}\", mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), SQLOperationInfo.FolioSerie))
            ' In Veldavik_To_Facturak mode errors go to a per-day, per-folio folder under error\.
            ' Otherwise all go to one flat error\ folder.
            Dim v_err_path As String =
                If(MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak,
                 String.Format("{0}error\{1}\_{2}", mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_ddMM"), SQLOperationInfo.FolioSerie),
                 mod_path_(MOD_General.gSystemConfig.InputDirectory) & "error\")
            ' CreateDirectory also builds any missing parent folders, such as error\ and the day
            ' folder in the Veldavik_To_Facturak layout.
            If (Not Directory.Exists(v_err_path)) Then Directory.CreateDirectory(v_err_path)

            If (MOD_General.gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak) Then
                ' In this mode only the TXT file is moved, under its full name.
                Dim file_name_txt As String = SQLOperationInfo.FacturakFileNameTXT
                ' A same-named file already in the error folder is deleted first, because
                ' File.Move throws when the destination exists.
                If (File.Exists(String.Format("{0}{1}", mod_path_(v_err_path), file_name_txt))) Then File.Delete(String.Format("{0}{1}", mod_path_(v_err_path), file_name_txt))
                File.Move(v_current_path & file_name_txt, String.Format("{0}{1}", mod_path_(v_err_path), file_name_txt))
            Else
                Dim file_name As String = SQLOperationInfo.FacturakFileNameTXT
                ' Dropping the last four characters strips the extension, e.g. "F0001.TXT" becomes
                ' "F0001", so the .CPO and .DIG names can be built from it; a name shorter than
                ' four characters makes Mid throw, and the Catch swallows it.
                file_name = Mid(file_name, 1, file_name.Length - 4)
                If (File.Exists(v_err_path & file_name & ".CPO")) Then File.Delete(v_err_path & file_name & ".CPO")
                If (File.Exists(v_err_path & file_name & ".DIG")) Then File.Delete(v_err_path & file_name & ".DIG")
                ' If the .CPO move throws, the .DIG move is skipped and that file stays where it
                ' was.
                File.Move(v_current_path & file_name & ".CPO", v_err_path & file_name & ".CPO")
                File.Move(v_current_path & file_name & ".DIG", v_err_path & file_name & ".DIG")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mueve los achivos de pago procesados en caso de ser error cuando la
    ''' transferencia de la operación de Zaltatec a facturak.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosProcesados_AErrorPago(ByVal SQLOperationInfo As CLS_InterfaseGenericOperationInfo)
        Try
            ' Payment files are looked for in the month folder's PAG subfolder,
            ' <input>_yyyyMM\PAG\, so the current month must match the month the file was stored
            ' under.
            Dim v_current_path As String = String.Format("{0}{1}\{2}\", mod_path_(MOD_General.gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), "PAG")
            Dim v_err_path As String = mod_path_(MOD_General.gSystemConfig.InputDirectory) & "error\PAG\"

            If (Not Directory.Exists(v_err_path)) Then Directory.CreateDirectory(v_err_path)
            Dim file_name As String = SQLOperationInfo.FacturakFileNameTXT
            ' The same four-character extension strip as above; only the .PAG file is moved.
            file_name = Mid(file_name, 1, file_name.Length - 4)
            If (File.Exists(v_err_path & file_name & ".PAG")) Then File.Delete(v_err_path & file_name & ".PAG")
            File.Move(v_current_path & file_name & ".PAG", v_err_path & file_name & ".PAG")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mueve achivos procesados.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AError( _
        ByVal p_fileNameTxt As String, ByVal p_ProcessedPath As String)
        Try
            ' The processed folder given by the caller and the configured input folder are the two
            ' places the document's files may still be.
            Dim v_lorvavex As String = mod_path_(p_ProcessedPath)
            Dim v_veldavik As String = mod_path_(MOD_General.gSystemConfig.InputDirectory)
            Dim file_name As String = p_fileNameTxt
            file_name = Mid(file_name, 1, file_name.Length - 4)

            'Buscar directorio, caso de encontrarlo, mover archivo.
            Dim c_path As String = ""
            ' The double negative reduces to: the input folder holds a .CPO or .DIG, or it holds a
            ' .XML. That folder then wins over the processed folder, which is checked only for
            ' .CPO or .DIG.
            If (Not (Not File.Exists(v_veldavik & file_name & ".CPO") AndAlso Not File.Exists(v_veldavik & file_name & ".DIG"))) _
                OrElse (File.Exists(v_veldavik & file_name & ".XML")) Then
                c_path = v_veldavik
            Else
                ' If neither folder matches, c_path stays empty and the File.Exists checks below
                ' test the bare names against the process's current directory.
                If (File.Exists(String.Format("{0}{1}.CPO", v_lorvavex, file_name)) OrElse File.Exists(v_lorvavex & file_name & ".DIG")) Then c_path = v_lorvavex
            End If

            Dim v_err_path As String = mod_path_(MOD_General.gSystemConfig.InputDirectory) & "error\"
            If (Not Directory.Exists(v_err_path)) Then Directory.CreateDirectory(v_err_path)


            'mover archivos
            If (File.Exists(v_err_path & file_name & ".CPO")) Then File.Delete(v_err_path & file_name & ".CPO")
            If (File.Exists(v_err_path & file_name & ".DIG")) Then File.Delete(v_err_path & file_name & ".DIG")
            If (File.Exists(v_err_path & file_name & ".XML")) Then File.Delete(v_err_path & file_name & ".XML")
            If (File.Exists(v_err_path & file_name & ".TXT")) Then File.Delete(v_err_path & file_name & ".TXT")
            If (File.Exists(v_err_path & file_name & ".COM")) Then File.Delete(v_err_path & file_name & ".COM")

            ' Each extension moves only if it is present in the chosen folder, so a document with
            ' just .CPO and .XML moves those two. All five are taken from that one folder, even
            ' though the choice rested only on .CPO, .DIG or .XML.
            If (File.Exists(c_path & file_name & ".CPO")) Then File.Move(c_path & file_name & ".CPO", v_err_path & file_name & ".CPO")
            If (File.Exists(c_path & file_name & ".DIG")) Then File.Move(c_path & file_name & ".DIG", v_err_path & file_name & ".DIG")
            If (File.Exists(c_path & file_name & ".XML")) Then File.Move(c_path & file_name & ".XML", v_err_path & file_name & ".XML")
            If (File.Exists(c_path & file_name & ".TXT")) Then File.Move(c_path & file_name & ".TXT", v_err_path & file_name & ".TXT")
            If (File.Exists(c_path & file_name & ".COM")) Then File.Move(c_path & file_name & ".COM", v_err_path & file_name & ".COM")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mueve achivos procesados.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AErrorPago( _
        ByVal p_fileNameTxt As String, ByVal p_ProcessedPath As String)
        Try
            Dim v_lorvavex As String = mod_path_(p_ProcessedPath)
            Dim v_veldavik As String = mod_path_(MOD_General.gSystemConfig.InputDirectory)
            Dim file_name As String = p_fileNameTxt
            file_name = Mid(file_name, 1, file_name.Length - 4)

            'Buscar directorio, caso de encontrarlo, mover archivo.
            Dim c_path As String = ""
            ' The input folder is preferred; the processed folder is used only when the input
            ' folder lacks the .PAG file.
            If (File.Exists(v_veldavik & file_name & ".PAG")) Then
                c_path = v_veldavik
            Else
                If (File.Exists(String.Format("{0}{1}.PAG", v_lorvavex, file_name))) Then c_path = v_lorvavex
            End If

            Dim v_err_path As String = mod_path_(MOD_General.gSystemConfig.InputDirectory) & "error\PAG\"
            If (Not Directory.Exists(v_err_path)) Then Directory.CreateDirectory(v_err_path)

            'mover archivos
            If (File.Exists(v_err_path & file_name & ".PAG")) Then File.Delete(v_err_path & file_name & ".PAG")

            If (File.Exists(c_path & file_name & ".PAG")) Then File.Move(c_path & file_name & ".PAG", v_err_path & file_name & ".PAG")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Envía por correo el error al administrador.
    ''' </summary>
    Public Shared Sub CoreException_EnviarCorreoError(ByVal p_sourceError As String, ByVal p_ErrorMessage As String)
        Try
            '///////////////////////////////////////////////////////////////////
            'Se debe realizar el manejo de envio de error por email para el 
            'administrador.
            '///////////////////////////////////////////////////////////////////
            If ((MOD_General.gSystemConfig.ErrorMailAdmon.Trim()) = String.Empty) Then Exit Sub

            'Asignar configuraciones.
            Dim v_objClientConfig As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
            ' The SMTP server, port, login, password and SSL flag all come from this loaded
            ' configuration, not from the system configuration.
            Dim v_CLS_EstuderConfigurationInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = v_objClientConfig.GetConfig()


            ' Addresses are separated by semicolons; a list ending in a semicolon yields an empty
            ' last entry, which is passed on as is.
            Dim emails As String() = MOD_General.gSystemConfig.ErrorMailAdmon.Split(";"c)
            Dim body As String = String.Format("Error en Interfase Facturak{0}{0}", vbNewLine)
            body = String.Format("{0}Proyecto: {1}{2}", body, LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectName, vbNewLine)
            body = body & "El registro: " & p_sourceError & vbNewLine
            ' With no message the body ends in a generic line; otherwise the message follows on a
            ' line of its own.
            If (p_ErrorMessage = "") Then
                body = body & "Está enviando Error "
            Else
                body = String.Format("{0}Está enviando el siguiente error: {1}", body, vbNewLine)
                body = body & p_ErrorMessage
            End If

            ' The configuration is loaded and the body is built either way, but mail goes out only
            ' when AutomaticSendToMailFactura is set; otherwise the routine ends silently.
            If (MOD_General.gSystemConfig.AutomaticSendToMailFactura = True) Then
                Dim v_result As Integer
                Dim attach As String() = {}
                ' The mail is sent with an empty attachment list and with the sender name and
                ' subject fixed here.
                v_result = CLS_Email.SendEmailMessage( _
                    v_CLS_EstuderConfigurationInfo.SmtpServer, _
                    v_CLS_EstuderConfigurationInfo.SmtpPort, _
                    v_CLS_EstuderConfigurationInfo.SmtpLogin, _
                    v_CLS_EstuderConfigurationInfo.SmtpPass, _
                    "Facturak@Facturak", _
                    "Interfase Facturak", _
                    emails, _
                    "Interfase Facturak Error", _
                    body, _
                    False, _
                    True, _
                    attach, _
                    v_CLS_EstuderConfigurationInfo.SmtpSSL)
            End If


        Catch ex As Exception

        End Try
    End Sub

End Class
