' A Windows Forms control that lists certificate records from CLS_CertificadoBAL in a grid and
' lets the user save, delete, look up, export and browse SAT certificates. The grid is filled on
' load only when a system connection string is configured. LoadCertificates and InitData both
' replace the shared dt table and rebind the grid to it. Deleting works on the focused row and
' then reloads the grid, while a successful save can close the control.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.PROCNASA
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturaxK.CLS_eFacturak.BusinessLayer

Namespace Controls
Public Class xCertificados

    ''' <summary>
    ''' When False, SaveCertificates shows no confirmation and does not dispose the control, so a
    ''' caller can run several saves and handle each result itself.
    ''' </summary>
    Public AllowMessages As Boolean = True
    ''' <summary>
    ''' Holds the last table read from CLS_CertificadoBAL and is also the grid's data source, so
    ''' replacing it needs a rebind as LoadCertificates does.
    ''' </summary>
    Public dt As DataTable

    Private Sub xCertificados_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' Without a usable connection string the grid stays empty instead of failing, and any
            ' load error is shown rather than raised.
            If (CONFIG Is Nothing) = False AndAlso (String.IsNullOrEmpty(CONFIG.SystemConnectionString) = False) Then
                LoadCertificates()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the count from bal.Save, or 0 (the Integer default) when processing the private file
    ''' yields Nothing; exceptions go to the caller after the cursor is restored.
    ''' </summary>
    Function SaveCertificates(CertificadoInfo As CLS_CertificadoInfo) As Integer
        Dim bal As New CLS_CertificadoBAL
        Try
            Me.Cursor = Cursors.WaitCursor

            '1.Remover la llave privada del Certificado
            CertificadoInfo = bal.ProcessCertificatePrivateFile(CertificadoInfo)

            If CertificadoInfo IsNot Nothing Then

                '2.Encontrar el ID de la compañia
                Dim biz = New CLS_CompaniaBAL()
                Dim co = biz.GetCompaniaInfo()

                '3. Grabar Certificado.
                Dim result As Integer = bal.Save(CertificadoInfo)

                ' A positive result with messages allowed confirms and then disposes the control,
                ' so nothing should use it after this call returns.
                If result > 0 AndAlso AllowMessages = True Then
                    MessageBox.Show("Certificado registrado correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Dispose()
                End If
                Return result
            End If

        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    Sub ActivarDesactivar()
        Try
            Dim mng As New CLS_CertificadoBAL()
            Dim certInfo As New CLS_CertificadoInfo()
            Dim id As Integer
            Dim sn As String

            ' GetFocusedRow is Nothing when no row is focused, for example on an empty grid, so no
            ' prompt appears then.
            If CertificatesGridView.GetFocusedRow() IsNot Nothing Then
                If MessageBox.Show("¿Desea cambiar estado del Certificado seleccionado?", "Seleccione una opción para continuar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    id = CertificatesGridView.GetFocusedRowCellValue("NUM_DOC")
                    sn = CertificatesGridView.GetFocusedRowCellDisplayText("SerialNumer")
                    Dim info = mng.GetCertificado(id)

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    Sub DeleteCertificate()
        Dim mng As New CLS_CertificadoBAL()
        Dim info As New CLS_CertificadoInfo()
        Try


            If CertificatesGridView.GetFocusedRow() IsNot Nothing Then
                ' NUM_DOC is converted implicitly to Integer, so a null cell throws here and the
                ' error ends up in the message box below.
                Dim id As Integer = CertificatesGridView.GetFocusedRowCellValue("NUM_DOC")
                If MessageBox.Show("Desea eliminar el registro " & id, "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    info = mng.GetCertificado(id)
                    ' The grid reloads only when Delete reports at least one affected row;
                    ' otherwise the old rows stay on screen.
                    If mng.Delete(info) >= 1 Then
                        LoadCertificates()
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try


    End Sub


    Sub CertificadosSat()
        Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Sub ListadoSAT()
        Try
            Dim l As New xFEC230210

            l.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub


    Sub Export2Excel()
        CLS_Excel.ExportAndOpenExcelFile(CertificatesGridControl)
    End Sub

    Sub LoadCertificates()
        Dim mng As New CLS_CertificadoBAL()
        dt = mng.GetCertificadosTable()
        CertificatesGridControl.DataSource = dt
    End Sub


    ''' <summary>
    ''' Binds the grid the same way as LoadCertificates. It then offers the SAT download only when
    ''' SatCertificateTableExists returns False, and a No answer leaves the grid bound without it.
    ''' </summary>
    Sub InitData()
        Try
            Dim mng As New CLS_CertificadoBAL()
            dt = mng.GetCertificadosTable()
            CertificatesGridControl.DataSource = dt

            If mng.SatCertificateTableExists() = False Then
                If MessageBox.Show("La tabla de certificados publicado por el SAT no se ha descargado en este proyecto. ¿Desea descargar la tabla de certificados publicado por el SAT?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    CertificadosSat()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

End Class
End Namespace
