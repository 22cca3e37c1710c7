' A custom exception that writes a row to the dbInterfaseBitacora table each time it is
' constructed, plus shared helpers that move a failed document's input files into an error folder
' under gSystemConfig.InputDirectory and send an error e-mail. Each shared helper shown with a
' body, and the logging step, wraps its work in a Try with an empty Catch, so a failure inside
' them is dropped and never reaches the caller. The file movers use the current date and folio or
' file name to find the source files, delete any same-named files already in the error folder, and
' then move the new ones there.
Imports LORVAVEX.PROCNASA

Public Class CoreException : Inherits Exception

#Region " CONSTRUCTOR "

    ''' <summary>
    ''' The one-argument constructor leaves this at "", so its log row carries an empty Origen.
    ''' </summary>
    Private m_source As String = ""

    Public Sub New(Message As String)
        MyBase.New(Message)
        ' Logging runs after MyBase.New, so Me.Message already holds the message when the row is
        ' written.
        CoreExceptionPushBitacora()
    End Sub

    Public Sub New(Message As String, Source As String)
        MyBase.New(Message)
        m_source = Source
        CoreExceptionPushBitacora()

    End Sub

#End Region

#Region " PUSH DB "

    ''' <summary>
    ''' Opens its own connection from [GLOBAL].CONFIG.SystemConnectionString, not the shared
    ''' connection and transaction used by CLS_BaseDataObject. Any failure, such as missing config
    ''' or an unreachable database, is caught below, so constructing the exception never throws for
    ''' logging.
    ''' </summary>
    Private Sub CoreExceptionPushBitacora()
        Try

            Dim sql As String

            sql = "insert into dbInterfaseBitacora(Fecha, Hora, Origen, Mensaje) "
            sql = sql + "values (@Fecha, @Hora, @Origen, @Mensaje)"

            Using connection As New SqlClient.SqlConnection([GLOBAL].CONFIG.SystemConnectionString)
                Using command As New SqlClient.SqlCommand(sql, connection)
                    ' Date and time are sent as text, formatted MM/dd/yyyy and HH:mm:ss. Now is
                    ' read once and both values come from that single reading.
                    Dim ahora As DateTime = Now
                    command.Parameters.AddWithValue("@Fecha", Format(ahora.Date, "MM/dd/yyyy"))
                    command.Parameters.AddWithValue("@Hora", Format(ahora, "HH:mm:ss"))
                    ' If() turns Nothing into "", e.g. New CoreException("x", Nothing) stores an
                    ' empty Origen instead of a NULL.
                    command.Parameters.AddWithValue("@Origen", If(m_source, ""))
                    command.Parameters.AddWithValue("@Mensaje", If(Me.Message, ""))
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " INTERFACE "

    Public Shared Sub CoreException_ManejoErrores(ByVal SQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo, p_message As String)

    End Sub

    Public Shared Sub CoreException_MoverArchivosProcesados_AError(ByVal SQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo)
        Try
            Dim pathInput As String
            Dim pathOutput As String

            ' For Veldavik_To_Facturak the source is Input\_yyyyMM\_ddMM\_FolioSerie\, and
            ' otherwise it is Input\_yyyyMM\FolioSerie\. Both are built from Now, so only the
            ' current month's folder is searched.
            pathInput = If(gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak,
                            String.Format("{0}{1}\{2}\_{3}\", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), Format(Now, "_ddMM"), SQLOperationInfo.FolioSerie),
                            String.Format("{0}{1}\{2}\", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), SQLOperationInfo.FolioSerie))

            ' For Veldavik_To_Facturak the target is error\_ddMM\_FolioSerie under the input
            ' directory. Otherwise it is one flat error\ folder shared by every series, so files
            ' with the same name from different series replace each other there.
            pathOutput = If(gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak,
                            String.Format("{0}error\{1}\_{2}", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_ddMM"), SQLOperationInfo.FolioSerie),
                            String.Format("{0}error\", Funciones.mod_path_(gSystemConfig.InputDirectory)))

            ' CreateDirectory also creates any missing intermediate folders, such as error\_ddMM.
            If Not System.IO.Directory.Exists(pathOutput) Then System.IO.Directory.CreateDirectory(pathOutput)

            If gSystemConfig.ImportProcess = CLS_ConfiguracionInfo.eImportProcess.Veldavik_To_Facturak Then
                Dim fileNameTxt As String = SQLOperationInfo.FacturakFileNameTXT

                ' File.Move throws when the destination exists, so an older error file with the
                ' same name is deleted first and the newer one replaces it.
                If System.IO.File.Exists(String.Format("{0}{1}", Funciones.mod_path_(pathOutput), fileNameTxt)) Then System.IO.File.Delete(String.Format("{0}{1}", Funciones.mod_path_(pathOutput), fileNameTxt))
                System.IO.File.Move(pathInput & fileNameTxt, String.Format("{0}{1}", Funciones.mod_path_(pathOutput), fileNameTxt))
            Else
                Dim folio As String = SQLOperationInfo.FacturakFileNameTXT
                ' Drops the last four characters, the extension, to get the base name: "F123.TXT"
                ' becomes "F123", and then F123.CPO and F123.DIG are moved. A name shorter than
                ' four characters makes Mid throw, which the empty Catch swallows.
                folio = Mid(folio, 1, folio.Length - 4)

                If System.IO.File.Exists(pathOutput & folio & ".CPO") Then System.IO.File.Delete(pathOutput & folio & ".CPO")
                If System.IO.File.Exists(pathOutput & folio & ".DIG") Then System.IO.File.Delete(pathOutput & folio & ".DIG")

                ' CPO moves before DIG. If the CPO move throws, for example because the source is
                ' missing, the DIG file stays in the input folder.
                System.IO.File.Move(pathInput & folio & ".CPO", pathOutput & folio & ".CPO")
                System.IO.File.Move(pathInput & folio & ".DIG", pathOutput & folio & ".DIG")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The payment variant uses the fixed series "PAG": it reads from Input\_yyyyMM\PAG\ for the
    ''' current month and writes to error\PAG\, handling only the .PAG file.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosProcesados_AErrorPago(ByVal SQLOperationInfo As EntityObjects.CLS_InterfaseGenericOperationInfo)
        Try
            Dim serie = "PAG"
            Dim pathInput As String = String.Format("{0}{1}\{2}\", Funciones.mod_path_(gSystemConfig.InputDirectory), Format(Now, "_yyyyMM"), serie)
            Dim pathOutput As String = String.Format("{0}error\PAG\", Funciones.mod_path_(gSystemConfig.InputDirectory))

            If Not System.IO.Directory.Exists(pathOutput) Then System.IO.Directory.CreateDirectory(pathOutput)

            Dim folio As String = SQLOperationInfo.FacturakFileNameTXT
            folio = Mid(folio, 1, folio.Length - 4)

            If System.IO.File.Exists(pathOutput & folio & ".PAG") Then System.IO.File.Delete(pathOutput & folio & ".PAG")

            System.IO.File.Move(pathInput & folio & ".PAG", pathOutput & folio & ".PAG")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The source folder is found by checking the input root first for CPO, DIG or XML, then the
    ''' processed path for CPO or DIG only. TXT and COM files do not affect this choice, but they
    ''' are moved if present at the chosen source.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AError(p_fileNameTxt As String, p_ProcessedPath As String)
        Try

            Dim StrProcessedPath = Funciones.mod_path_(p_ProcessedPath)
            Dim strInputDirectory = Funciones.mod_path_(gSystemConfig.InputDirectory)
            Dim fileNameTxt As String = p_fileNameTxt

            fileNameTxt = Mid(fileNameTxt, 1, fileNameTxt.Length - 4)

            Dim pathSource = ""
            If System.IO.File.Exists(strInputDirectory & fileNameTxt & ".CPO") _
                OrElse System.IO.File.Exists(strInputDirectory & fileNameTxt & ".DIG") _
                OrElse System.IO.File.Exists(strInputDirectory & fileNameTxt & ".XML") Then
                pathSource = strInputDirectory
            ElseIf System.IO.File.Exists(String.Format("{0}{1}.CPO", StrProcessedPath, fileNameTxt)) _
                OrElse System.IO.File.Exists(StrProcessedPath & fileNameTxt & ".DIG") Then
                pathSource = StrProcessedPath
            End If

            Dim pathOutput = String.Format("{0}error\", Funciones.mod_path_(gSystemConfig.InputDirectory))

            If Not System.IO.Directory.Exists(pathOutput) Then System.IO.Directory.CreateDirectory(pathOutput)

            ' All five extensions are cleared from the error folder, even ones that will not be
            ' moved, so stale companions of an older failure with the same name do not remain
            ' beside the new set.
            If System.IO.File.Exists(pathOutput & fileNameTxt & ".CPO") Then System.IO.File.Delete(pathOutput & fileNameTxt & ".CPO")
            If System.IO.File.Exists(pathOutput & fileNameTxt & ".DIG") Then System.IO.File.Delete(pathOutput & fileNameTxt & ".DIG")
            If System.IO.File.Exists(pathOutput & fileNameTxt & ".XML") Then System.IO.File.Delete(pathOutput & fileNameTxt & ".XML")
            If System.IO.File.Exists(pathOutput & fileNameTxt & ".TXT") Then System.IO.File.Delete(pathOutput & fileNameTxt & ".TXT")
            If System.IO.File.Exists(pathOutput & fileNameTxt & ".COM") Then System.IO.File.Delete(pathOutput & fileNameTxt & ".COM")

            ' Each extension moves only if it exists at the source, so an incomplete set, e.g. CPO
            ' without XML, is still moved without error.
            If System.IO.File.Exists(pathSource & fileNameTxt & ".CPO") Then
                System.IO.File.Move(pathSource & fileNameTxt & ".CPO", pathOutput & fileNameTxt & ".CPO")
            End If

            If System.IO.File.Exists(pathSource & fileNameTxt & ".DIG") Then
                System.IO.File.Move(pathSource & fileNameTxt & ".DIG", pathOutput & fileNameTxt & ".DIG")
            End If

            If System.IO.File.Exists(pathSource & fileNameTxt & ".XML") Then
                System.IO.File.Move(pathSource & fileNameTxt & ".XML", pathOutput & fileNameTxt & ".XML")
            End If

            If System.IO.File.Exists(pathSource & fileNameTxt & ".TXT") Then
                System.IO.File.Move(pathSource & fileNameTxt & ".TXT", pathOutput & fileNameTxt & ".TXT")
            End If

            If System.IO.File.Exists(pathSource & fileNameTxt & ".COM") Then
                System.IO.File.Move(pathSource & fileNameTxt & ".COM", pathOutput & fileNameTxt & ".COM")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same search and move as the import variant, limited to the .PAG file and using error\PAG\ as
    ''' the destination.
    ''' </summary>
    Public Shared Sub CoreException_MoverArchivosImportacion_AErrorPago(p_fileNameTxt As String, p_ProcessedPath As String)
        Try
            Dim StrProcessedPath = Funciones.mod_path_(p_ProcessedPath)
            Dim strInputDirectory = Funciones.mod_path_(gSystemConfig.InputDirectory)
            Dim fileNameTxt As String = p_fileNameTxt
            fileNameTxt = Mid(fileNameTxt, 1, fileNameTxt.Length - 4)
            Dim pathSource = ""

            If System.IO.File.Exists(strInputDirectory & fileNameTxt & ".PAG") Then
                pathSource = strInputDirectory
            ElseIf System.IO.File.Exists(String.Format("{0}{1}.PAG", StrProcessedPath, fileNameTxt)) Then
                pathSource = StrProcessedPath
            End If

            Dim pathOutput = String.Format("{0}error\PAG\", Funciones.mod_path_(gSystemConfig.InputDirectory))
            If Not System.IO.Directory.Exists(pathOutput) Then System.IO.Directory.CreateDirectory(pathOutput)

            If System.IO.File.Exists(pathOutput & fileNameTxt & ".PAG") Then System.IO.File.Delete(pathOutput & fileNameTxt & ".PAG")

            If System.IO.File.Exists(pathSource & fileNameTxt & ".PAG") Then
                System.IO.File.Move(pathSource & fileNameTxt & ".PAG", pathOutput & fileNameTxt & ".PAG")
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub CoreException_EnviarCorreoError(p_sourceError As String, p_ErrorMessage As String)

        Try
            ' Nothing is sent when ErrorMailAdmon is blank. Otherwise it is split on ';', so
            ' "a@x;b@y" gives two To recipients.
            If gSystemConfig.ErrorMailAdmon.Trim <> String.Empty Then

                Dim config = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()
                Dim aListTo = gSystemConfig.ErrorMailAdmon.Split(";"c)
                ' Chr(13)+Chr(10) is CRLF. The body opens with a heading and a blank line, then
                ' lines for the project and the record.
                Dim body As String = String.Format("Error en Interfase Facturak{0}{0}", Chr(13) + Chr(10))
                body = String.Format("{0}Proyecto: {1}{2}", body, [GLOBAL].CONFIG.ProjectName, Chr(13) + Chr(10))
                body += "El registro: " & p_sourceError & Chr(13) & Chr(10)
                ' An empty message gives a generic phrase. Otherwise a label line is written and
                ' the message follows on its own line.
                If p_ErrorMessage = "" Then
                    body += "Está enviando Error "
                Else
                    body = String.Format("{0}Está enviando el siguiente error: {1}", body, Chr(13) + Chr(10))
                    body += p_ErrorMessage
                End If


                ' Sending also requires AutomaticSendToMailFactura to be true.
                If gSystemConfig.AutomaticSendToMailFactura Then
                    ' An upper bound of -1 declares a zero-length array, so no Bcc recipients are
                    ' passed.
                    Dim aListBcc(-1) As String
                    ' SMTP server, port, login, password and SSL setting all come from the
                    ' CLS_ClientConfiguration loaded above. Any send failure is swallowed by the
                    ' Catch.
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(config.SmtpServer, config.SmtpPort, config.SmtpLogin, config.SmtpPass, "Facturak@Facturak", "Interfase Facturak", aListTo, "Interfase Facturak Error", body, False, True, aListBcc, config.SmtpSSL)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub


#End Region

End Class
