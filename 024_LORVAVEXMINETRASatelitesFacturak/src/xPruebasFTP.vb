Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Data.SqlClient
Imports System.IO

Public Class xPruebasFTP

    Dim serverName As String
    Dim serverUser As String
    Dim serverPass As String
    Dim bddName As String
    Dim backUpPath As String

    Private Sub xPruebasFTP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sólo ejecuto el código la primera vez que la forma es cargada, 
        ' no me sirve que se ejecute cada vez que la forma sea mostrada.
        If Me.bStart Then
            Me.bStart = False
            ' Si se tiene activado el manejo de eventos aplico el siguiente código,
            ' en ocasiones quiero evitar que se ejecute lo que contiene BeforeShown
            ' debido a que puede contener código que ralentize la carga de la forma,
            ' es por ello que se encuentra encapsulado con el IF.
            If Me.bEnableEvents Then
                ' Deshabilito momentáneamente el manejo de eventos para evitar 
                ' que algún control dispare sus eventos no programados en esta sección de código
                Me.bEnableEvents = False
                ' Actualizo el cursor y pongo el reloj de arena mientras se ejecuta la carga.
                Me.Cursor = Cursors.WaitCursor
                Try
                    ' Si el FormName es diferente de nulo se actualiza en la barra estática
                    ' del sistema la informacion de la forma activa.
                    StatusMinetraXtraStatusBar.FormName = Me.Name

                    ' Realizamos la limpieza de mensajes públicos
                    SetProgramMessage("")

                    Dim oCertificateBAL As CLS_CertificadoBAL
                    oCertificateBAL = New CLS_CertificadoBAL

                    oCertificateBAL.CertificateIsValidForSAT(LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""), LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt(""), Now)

                    Dim challengeResponse, FileURI As String
                    Dim ItemCSD As String

                    ' https://www.sat.gob.mx/consultas/19040/consulta-el-archivo-generado-con-todos-los-numeros-de-serie-de-los-certificados-vigentes-emitidos-por-el-sat

                    FileURI = "ftp://files.example/Facturak/facturaPDF.xml"
                    challengeResponse = "C:\respaldoSQLpruebas\pruebaFtp.xml"
                    CLS_FTP.DownLoadFile(FileURI, challengeResponse, "<FTP_USER>", "<FTP_PASSWORD>")
                    MessageBox.Show("Descargué del FTP LORVAVEX correctamente.")

                    ' Desargar archivo del SAT de certificados -> ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/CSD.txt
                    FileURI = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/CSD.txt"
                    ItemCSD = "C:\respaldoSQLpruebas\CSD.txt"
                    CLS_FTP.DownLoadFile(FileURI, ItemCSD, "", "")
                    MessageBox.Show("Descargué SELLOS del FTP SAT correctamente.")

                    ' FOLIOS ->  ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/foliosCFD.txt
                    FileURI = "ftp://ftp2.sat.gob.mx/agti_servicio_ftp/verifica_comprobante_ftp/foliosCFD.txt"
                    ItemCSD = "C:\respaldoSQLpruebas\FoliosFCD.txt"
                    CLS_FTP.DownLoadFile(FileURI, ItemCSD, "", "")
                    MessageBox.Show("Descargué FOLIOS del FTP SAT correctamente.")

                Catch ex As Exception
                    MessageBox.Show(String.Format("xPruebasFTP_Load: {0}", ex.Message))
                Finally
                    ' Pongo el mensaje de información de progrma a vacío.
                    SetProgramMessage("")
                    ' Activo el manejo de eventos debido a que ya se ha ejecutado la lógica de carga.
                    Me.bEnableEvents = True
                    ' Restablezco el cursor
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub


    Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Dispose()
    End Sub

    Private Sub ExaminarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExaminarLargeButtonItem.ItemClick

    End Sub

    Private Sub SearchBarButtonItemItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick

        Dim sr As New StreamReader("C:\respaldoSQLpruebas\CSD.txt")
        Dim linea As String
        Dim output As String = ""
        linea = sr.ReadLine()
        Do While linea IsNot Nothing
            output = output & linea & vbCrLf
            linea = sr.ReadLine()
        Loop
        sr.Close()
        sr.Dispose()
        MessageBox.Show("terminé de leer línea por línea el txt")
    End Sub

    Private Sub ValidateBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ValidateBarLargeButtonItem.ItemClick

        Dim sr2 As New StreamReader("C:\respaldoSQLpruebas\CSD.txt")
        Dim textoCSD As String = sr2.ReadToEnd
        RichTextBox1.Text = textoCSD
        sr2.Close()

    End Sub

    Private Sub BackUpBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BackUpBarLargeButtonItem.ItemClick
        Dim sToFind As String = "AAA010101AAA"
        Dim i As Integer = RichTextBox1.Find(sToFind)
        MessageBox.Show("El texto a buscar:  " & sToFind & " se encuentra en al posición " & CType(i, String))
    End Sub

    Private Sub RestoreBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RestoreBarLargeButtonItem.ItemClick

        Dim cmdSEARCH As String = "dbAlumnos"
        Dim pathBAK As String = "C:\respaldoSQLpruebas\_pruebas\"
        Dim Consulta As String = "RESTORE DATABASE " & cmdSEARCH & " FROM DISK = '" & pathBAK & "' WITH REPLACE"
        Dim builder As SqlClient.SqlConnectionStringBuilder = New SqlClient.SqlConnectionStringBuilder()
        builder.DataSource = "SQLSERVER01\SQLEXPRESS"
        builder.InitialCatalog = "master"
        builder.IntegratedSecurity = True
        Using Conexion As SqlClient.SqlConnection = New SqlClient.SqlConnection(builder.ConnectionString)
            Try

                Conexion.Open()

                Dim EjecutaSql As SqlClient.SqlCommand = New SqlClient.SqlCommand(Consulta, Conexion)
                EjecutaSql.ExecuteNonQuery()
                MessageBox.Show("Se ha restaurado la copia de la base de datos.", "Restaurar base de datos", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Conexion.Close()

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error al restaurar la base de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using

    End Sub

End Class
