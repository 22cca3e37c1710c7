' Shows the stored certificates in a grid and offers actions that a host calls: save, delete,
' export to Excel and download the SAT certificate list. Each action creates its own
' CLS_CertificadoBAL. LoadCertificates and InitData fetch the certificate table into the public dt
' field and bind that same table to the grid. Delete reloads through LoadCertificates after a
' successful delete. On Load the grid is filled only when the global configuration has a system
' connection string, so without one the grid stays empty. InitData also checks that the SAT table
' exists and offers to download it, and that download runs only on the database server machine.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Namespace Controls
Public Class xCertificados
    ''' <summary>
    ''' When False, SaveCertificates shows no confirmation and does not dispose the control.
    ''' </summary>
    Public AllowMessages As Boolean = True
    ''' <summary>
    ''' Holds the table last fetched by LoadCertificates or InitData, the same object bound to the
    ''' grid.
    ''' </summary>
    Public dt As DataTable

    Private Sub xCertificados_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Load errors are shown as an information box rather than raised.
            If Not IsNothing([GLOBAL].CONFIG) AndAlso
                    Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                LoadCertificates()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns the count from Save, where a positive value means the certificate was stored. It
    ''' returns 0 when processing the private file yields Nothing.
    ''' </summary>
    Public Function SaveCertificates(CertificadoInfo As CLS_CertificadoInfo) As Integer
        Dim I4 As New CLS_CertificadoBAL
        Dim Result As Integer
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The parameter is ByVal, so the processed object replaces only the local reference
            ' and the caller's variable keeps the original.
            CertificadoInfo = I4.ProcessCertificatePrivateFile(CertificadoInfo)

            If Not IsNothing(CertificadoInfo) Then
                Dim C1 As New MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim C2 As MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = C1.GetCompaniaInfo()
                Result = I4.Save(CertificadoInfo)
                If Result > 0 Then
                    If AllowMessages Then
                        MessageBox.Show("Certificado registrado correctamente.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' After a successful save with messages on, the control disposes itself.
                        Dispose(True)
                    End If
                End If
            End If
            Return Result
        Catch ex As Exception
            ' Rethrown with its stack trace, and the Finally block still restores the cursor.
            Throw
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    Public Sub ActivarDesactivar()
        Try
            Dim I1 As New CLS_CertificadoBAL
            Dim I2 As New CLS_CertificadoInfo
            '       PROCESS OPTION
            If CertificatesGridView.GetFocusedRow IsNot Nothing Then
                If MessageBox.Show("¿Desea cambiar estado del Certificado seleccionado?", "Seleccione una opción para continuar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' The focused row's NUM_DOC serves as the folio key that GetCertificado uses.
                    Dim Folio As Integer = CertificatesGridView.GetFocusedRowCellValue("NUM_DOC")
                    Dim Serial As String = CertificatesGridView.GetFocusedRowCellDisplayText("SerialNumer")
                    I2 = I1.GetCertificado(Folio)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation that shows the folio, loads the entity by folio and deletes it. The
    ''' grid reloads only when at least one row was affected.
    ''' </summary>
    Public Sub DeleteCertificate()
        Dim Accessor As New CLS_CertificadoBAL
        Dim Entity As New CLS_CertificadoInfo
        Try
            '       PROCESS OPTION
            If CertificatesGridView.GetFocusedRow IsNot Nothing Then
                Dim Folio As Integer = CertificatesGridView.GetFocusedRowCellValue("NUM_DOC")
                If MessageBox.Show($"Desea eliminar el registro {Folio}", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Entity = Accessor.GetCertificado(Folio)
                    Dim Result As Integer = Accessor.Delete(Entity)
                    If Result >= 1 Then
                        LoadCertificates()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Public Sub CertificadosSat()
        Try
            ' The download is allowed only when this machine is the database server, which is
            ' checked with the configured server, credentials and system database.
            If CLS_SQL.MachineIsDatabaseServer([GLOBAL].CONFIG.Server, [GLOBAL].CONFIG.Username, [GLOBAL].CONFIG.Password, [GLOBAL].CONFIG.DbSystem) Then
                If MessageBox.Show("Este proceso se conectará al Sitio Web del SAT y descargará la consulta de los Sellos Digitales dados de Alta fiscalmente (esta consulta puede tardar hasta un minuto) ¿Desea ejecutar el proceso?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim Accessor As New CLS_CertificadoBAL
                    ' A False result ends silently with no message.
                    Dim Completed As Boolean = Accessor.DownloadCertificatesFromSAT()
                    If Completed Then
                        MessageBox.Show("Consulta de Sellos del FTP SAT descargados correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("Esta opción solo puede ser ejecutada desde la misma computadora donde se encuentra el servidor de base de datos.")
            End If
        Catch ex As Exception
            ' The error text is prefixed with the originating menu item name.
            MessageBox.Show($"btnCertfSAT_ItemClick: {ex.Message}")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Public Sub ListadoSAT()
        Try
            Dim f As New xFEC230210
            ' The dialog is modal, so InitData runs after it closes. InitData reloads the grid and
            ' repeats the SAT table check.
            f.ShowDialog(Me)
            InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
    Public Sub Export2Excel()
        CLS_Excel.ExportAndOpenExcelFile(CertificatesGridControl)
    End Sub
    ''' <summary>
    ''' It has no Try block, so its errors reach the caller: Load and DeleteCertificate catch them.
    ''' </summary>
    Public Sub LoadCertificates()
        Dim Accessor As New CLS_CertificadoBAL
        dt = Accessor.GetCertificadosTable

        CertificatesGridControl.DataSource = dt
    End Sub
    Public Sub InitData()
        Try
            Dim Accessor As New CLS_CertificadoBAL
            dt = Accessor.GetCertificadosTable
            CertificatesGridControl.DataSource = dt
            '
            'Revisa si existe la tabla de certificdos publicado por el SAT
            If Not Accessor.SatCertificateTableExists Then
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
