' Manages signing certificates for digital invoices. It turns a user's key file, certificate file
' and password into a certificate record, saves that record or marks it deleted, writes the stored
' key file back to a temporary folder, checks a certificate number and issue date against SAT
' certificate rows, and emails the administrator when expiry is near. Most calls go through the
' m_CertificadoDAO field, and several methods replace that field with a fresh DAO before using it.
' ConnectionString reads and writes whichever DAO instance the field holds at that moment.
' DownloadCertificatesFromSAT fetches the SAT list file and passes it to
' CreateCertfSATDatabaseTables, while the two local validation methods query SAT rows by RFC
' through the DAO.
Imports System.Data.SqlTypes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.IO
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Public Class CLS_CertificadoBAL
    ''' <summary>
    ''' Stamped as the Version of the certificate book template built in
    ''' GetCertificateBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.0.8.3"

    ''' <summary>
    ''' Shared DAO for most calls. Delete, GetCertificado, GetCertificadosTable,
    ''' GetCertificadosSATTable and ExisteCertificado each assign a new instance here before
    ''' working. Only ExisteCertificado copies the current ConnectionString into its new instance;
    ''' the others create it without setting that property.
    ''' </summary>
    Private m_CertificadoDAO As CLS_CertificadoDAO
    ''' <summary>
    ''' Taken once, when the object is created, from the process's current directory.
    ''' RestoreCertificadoFileFromDb creates this folder if it is missing, and
    ''' DownloadCertificatesFromSAT builds its eFactTMP working folder under it.
    ''' </summary>
    Private m_TempPath As String = Environment.CurrentDirectory

    ''' <summary>
    ''' Has no backing field of its own: the value lives on the current DAO. After a method swaps
    ''' m_CertificadoDAO, this property returns the new instance's value.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_CertificadoDAO.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_CertificadoDAO.ConnectionString = Value
        End Set
    End Property

    Public Property TempPath() As String
        Get
            Return m_TempPath
        End Get
        Set(ByVal Value As String)
            m_TempPath = Value
        End Set
    End Property

    ''' <summary>
    ''' The DAO must exist before anything else runs, because ConnectionString reads and writes
    ''' through it.
    ''' </summary>
    Public Sub New()
        m_CertificadoDAO = New CLS_CertificadoDAO
    End Sub

    ''' <summary>
    ''' Inserts or updates, keyed on serial number. ExisteCertificado looks the serial up and writes
    ''' the stored Id, or 0, into CertificadoInfo, so Update targets the existing row and Insert
    ''' starts from Id 0. The caller's object is changed in both cases, and the DAO's Insert or
    ''' Update result is returned unchanged.
    ''' </summary>
    Public Function Save(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            If Not ExisteCertificado(CertificadoInfo) Then
                Return m_CertificadoDAO.Insert(CertificadoInfo)
            Else
                Return m_CertificadoDAO.Update(CertificadoInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function SatCertificateTableExists() As Boolean
        Return Me.m_CertificadoDAO.SatCertificateTableExists
    End Function

    ''' <summary>
    ''' Marks the record deleted without removing it. The record goes back through Update with
    ''' Active set to False and the sign of its Id flipped, so Id 7 is sent as -7. The caller's
    ''' object keeps both changes, so passing the same object again flips the Id back to 7.
    ''' </summary>
    Public Function Delete(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            m_CertificadoDAO = New CLS_CertificadoDAO
            CertificadoInfo.Id *= -1
            CertificadoInfo.Active = False
            Return m_CertificadoDAO.Update(CertificadoInfo)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Asks the current DAO for the certificate that applies to the given invoice date. Unlike the
    ''' neighbouring getters, it does not replace the DAO first.
    ''' </summary>
    Public Function GetCertificadoActivo(ByVal InvoiceDate As Date) As CLS_CertificadoInfo
        Try
            Return m_CertificadoDAO.GetCertificadoActivo(InvoiceDate)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Replaces the shared DAO with a new instance, created without setting ConnectionString, and
    ''' reads one certificate by its Id.
    ''' </summary>
    Public Function GetCertificado(ByVal IdCertificado As Integer) As CLS_CertificadoInfo
        Try
            m_CertificadoDAO = New CLS_CertificadoDAO
            Return m_CertificadoDAO.GetCertificado(IdCertificado)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as GetCertificado: a new DAO is assigned to the field, then the certificate
    ''' list is read from it as a DataTable.
    ''' </summary>
    Public Function GetCertificadosTable() As DataTable
        Try
            m_CertificadoDAO = New CLS_CertificadoDAO
            Return m_CertificadoDAO.GetCetificadosTable()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Regresa un data table con los certificados cargados del SAT.
    ''' </summary>
    Public Function GetCertificadosSATTable() As DataTable
        ' Also replaces the shared DAO before reading, so later calls on this object use that new
        ' instance.
        Try
            m_CertificadoDAO = New CLS_CertificadoDAO
            Return m_CertificadoDAO.GetListadoCertificatesSAT()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Besides answering yes or no, this sets CertificadoInfo.Id to the stored row's Id, or to 0
    ''' when no row has that serial. Save relies on that Id to choose between Insert and Update.
    ''' </summary>
    Private Function ExisteCertificado(ByVal CertificadoInfo As CLS_CertificadoInfo) As Boolean
        Try
            ' Me.ConnectionString is evaluated while the field still holds the old DAO, so the new
            ' instance inherits the old connection string before it replaces the old one.
            m_CertificadoDAO = New CLS_CertificadoDAO With {.ConnectionString = Me.ConnectionString}
            'Definir si existe el certificado
            Dim RegGuardar As CLS_CertificadoInfo = m_CertificadoDAO.GetCertificadoBySerial(CertificadoInfo.SerialNumber)
            If Not RegGuardar Is Nothing Then
                CertificadoInfo.Id = RegGuardar.Id
                Return True
            Else
                CertificadoInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns the user's key file, certificate file and password into a new certificate record. It
    ''' checks the three inputs, runs the cryptography component, and on a Completed state copies
    ''' the serial, validity dates, data, key length and generated file paths into a new object,
    ''' together with the raw bytes of both input files. Failure states become exceptions with
    ''' Spanish messages. A state that is neither Completed nor one of the listed failures returns
    ''' Nothing. The input object is only read, never changed.
    ''' </summary>
    Public Function ProcessCertificatePrivateFile(ByVal CertificadoInfo As CLS_CertificadoInfo) As CLS_CertificadoInfo
        ' Trae el proceso de procnasa para procesar el certificado

        Dim CertificadoInfoAProcesar As CLS_CertificadoInfo = Nothing
        Try
            'Procesar archivo de llave privada
            Dim CryptoFinSecured As New Cryptography.Components.FirebirdCryptography

            Dim LlavePrivadaPath As String = CertificadoInfo.KeyFile
            Dim PasswordArchivoLlavePrivada As String
            Dim ArchivoPublicoLlavePublica As String = CertificadoInfo.CetificateFile

            PasswordArchivoLlavePrivada = CertificadoInfo.Password

            ' Checked in this order, so when several inputs are blank only the first missing one
            ' is reported. Trim makes a value that is only whitespace count as empty.
            If CertificadoInfo.KeyFile.Trim = String.Empty Then
                Throw New Exception("Debe especificar archivo de llave publica (.key)")
            ElseIf CertificadoInfo.CetificateFile.Trim = String.Empty Then
                Throw New Exception("Debe especificar archivo de certificado (.cer)")
            ElseIf CertificadoInfo.Password.Trim = String.Empty Then
                Throw New Exception("Debe especificar contraseña del archivo")
            End If

            ' One call returns both the processing status and the extracted certificate data. The
            ' last argument is passed as Nothing.
            Dim CertificateInfo As Cryptography.Entities.CertificateInfo = CryptoFinSecured.ExtractAndEncryptPrivateKeyEx(LlavePrivadaPath, PasswordArchivoLlavePrivada, ArchivoPublicoLlavePublica, Nothing)

            ' Fields are copied only on Completed. Otherwise CertificadoInfoAProcesar stays
            ' Nothing, and the checks below decide between throwing and returning Nothing.
            If CertificateInfo IsNot Nothing AndAlso CertificateInfo.State = Cryptography.Enums.ProcessStatus.Completed Then
                CertificadoInfoAProcesar = New CLS_CertificadoInfo
                CertificadoInfoAProcesar.SerialNumber = CertificateInfo.SerialNumber
                CertificadoInfoAProcesar.ValidFrom = CertificateInfo.ValidFrom
                CertificadoInfoAProcesar.ValidTo = CertificateInfo.ValidTo
                CertificadoInfoAProcesar.Data = CertificateInfo.Data
                CertificadoInfoAProcesar.Active = CertificateInfo.Active
                CertificadoInfoAProcesar.ResultKeyFile = CertificateInfo.ResultKeyFile
                CertificadoInfoAProcesar.PfxFile = CertificateInfo.PfxFile
                ' The PFX password is the same password the user gave for the private key file.
                CertificadoInfoAProcesar.PfxPassword = PasswordArchivoLlavePrivada
                CertificadoInfoAProcesar.KeyFile = CertificadoInfo.KeyFile
                CertificadoInfoAProcesar.CetificateFile = CertificadoInfo.CetificateFile
                CertificadoInfoAProcesar.Password = CertificadoInfo.Password
                ' Both original files are read again from their trimmed paths, so their bytes can
                ' be stored with the record.
                CertificadoInfoAProcesar.CetificateFileBytes = CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.CetificateFile.Trim)
                CertificadoInfoAProcesar.KeyFileBytes = CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.KeyFile.Trim)
                CertificadoInfoAProcesar.PrivateKeyLength = CertificateInfo.PrivateKeyLength
            End If

            ' This check comes after the copy block, which is guarded by IsNot Nothing, so a
            ' Nothing result reaches this point and gets its own message.
            If CertificateInfo Is Nothing Then
                Throw New Exception("No fue posible extraer la información del certificado.")
            End If

            ' Completed has no case here, so it falls through and the filled object is returned.
            Select Case CertificateInfo.State
                Case Cryptography.Enums.ProcessStatus.PasswordIncorrect
                    Throw New Exception("Contraseña incorrecta")
                Case Cryptography.Enums.ProcessStatus.ProblemInGeneratingFile
                    Throw New Exception("Problema al generar archivo codigo TXT")
                Case Cryptography.Enums.ProcessStatus.ProblemWhileReadingFile
                    Throw New Exception("Problema al acceder archivo codigo TXT")
                Case Cryptography.Enums.ProcessStatus.PublicAndPrivateKeyNotMatch
                    Throw New Exception("Llave Publica y Privada no corresponden.")
                Case Cryptography.Enums.ProcessStatus.ProblemInGeneratingConfigFile
                    Throw New Exception("Problema al generar archivo codigo CONFIG")
                Case Cryptography.Enums.ProcessStatus.ProblemCreatingPemCertificateFile
                    Throw New Exception("Problemas al generar el archivo PEM del certificado.")
                Case Cryptography.Enums.ProcessStatus.ProblemCreatingPfxFileWithCertificateAndPrivateKey
                    Throw New Exception("Problemas al generar el archivo PFX del certificado.")
                Case Cryptography.Enums.ProcessStatus.ProblemReadingPfxFileWithCertificateAndPrivateKey
                    Throw New Exception("Problemas al leer el archivo PFX del certificado.")
            End Select

            ' Nothing when the state was not Completed and matched none of the cases above.
            Return CertificadoInfoAProcesar
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the path of a key file on disk for this certificate and writes the file from the
    ''' database only when it is not already in TempPath. For example, serial ABC and Id 5 give
    ''' keyconfABC5.fkey under TempPath. A file already at that path is returned as it is, without
    ''' comparing it to the stored bytes. When the database has no bytes, the general keyconf.fkey
    ''' path is returned whether or not that file exists. Any error is rethrown as a new exception
    ''' carrying this method's name and the original message.
    ''' </summary>
    Public Function RestoreCertificadoFileFromDb(ByVal CertificadoInfo As CLS_CertificadoInfo) As String
        Try
            'Desde el objeto de base de datos recuperar contenido key file
            Dim KeyFile As String
            Dim Certificadobytes As Byte()

            'Definir archivo key
            Dim CompaniaBAL As New CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
            ' The company record is only checked for Nothing; none of its fields are read here.
            Dim EmpresaEmisora As CLS_CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
            If EmpresaEmisora Is Nothing Then
                Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")
            End If
            If Not Directory.Exists(Me.TempPath) Then
                Directory.CreateDirectory(Me.TempPath)
            End If
            KeyFile = Path.Combine(Me.TempPath, String.Format("keyconf{0}{1}.fkey", CertificadoInfo.SerialNumber, CertificadoInfo.Id.ToString))

            If Not File.Exists(KeyFile) Then
                ' Uses the shared DAO as it stands; this method does not replace it.
                Certificadobytes = Me.m_CertificadoDAO.GetCertificadoFileFromDb(CertificadoInfo)
                If Certificadobytes IsNot Nothing Then
                    CLS_FileAccess.WriteFile(KeyFile, Certificadobytes)
                Else
                    KeyFile = Path.Combine(Me.TempPath, "keyconf.fkey")
                End If
            End If

            Return KeyFile

        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoBAL.RestoreCertificadoFileFromDb: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The two flags reduce to passing ChkifBookExists straight through: True And True gives True,
    ''' and True And False gives False.
    ''' </summary>
    Public Function CheckIfBookExists() As Boolean
        ' Valida que exista el book de certificados

        Dim blnExitoso As Boolean = True
        Dim blnFallido As Boolean = False
        Try
            Dim result As Boolean = True
            ' String.Format with a single {0} just turns the DAO's book name into a string.
            Dim BookName As String = String.Format("{0}", CLS_CertificadoDAO.BookName)

            Dim CertificateBookBAL As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            'Verificar si exite el book de certificados
            If CertificateBookBAL.ChkifBookExists(BookName) Then
                result = result And blnExitoso
            Else
                result = result And blnFallido
            End If

            Return result

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 and changes nothing when the book already exists. Otherwise it returns the result
    ''' of MOD_Funciones.CreateBook. Only a positive result leads to CheckFields on a new DAO bound
    ''' to the same connection string, so a create that returns zero or less skips the field step.
    ''' </summary>
    Public Function CreateBook() As Integer
        ' Crea book de certificados

        Dim Result As Integer
        Try
            Dim BookName As String = String.Format("{0}", CLS_CertificadoDAO.BookName)
            Dim CertificateBookBAL As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            If Not CertificateBookBAL.ChkifBookExists(BookName) Then

                Result = MOD_Funciones.CreateBook(BookName, "Certificados", True, False, 370, Me.ConnectionString)
                'Crear campos
                If Result > 0 Then
                    Dim CertificateDao As New CLS_CertificadoDAO With {.ConnectionString = Me.ConnectionString}
                    CertificateDao.CheckFields()
                End If

            End If

            Return Result

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the field check on the shared DAO. CreateBook runs the same step on a separate DAO.
    ''' </summary>
    Public Function CheckFields() As Integer
        Return Me.m_CertificadoDAO.CheckFields()
    End Function

    Public Function CreateCertfSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
        ' Calls a Shared method on the DAO class, so this object's DAO instance is not used.
        Return CLS_CertificadoDAO.CreateCertfSATDatabaseTables(completeLocalPath)
    End Function

    ''' <summary>
    ''' Returns an empty string when an active row for the RFC (edo_certificado 'A') has serial
    ''' numCertificado and the issue time falls within its start and end; otherwise it returns a
    ''' Spanish message. Dates are compared as text against the issue date formatted yyyy-MM-dd
    ''' HH:mm:ss, so the result is only right when the stored values use that same layout. A missing
    ''' table and an empty table give the same message.
    ''' </summary>
    Public Function CertificateIsValidForSAT(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As Date) As String
        Dim strResultado As String = ""
        Dim dtResultado As DataTable
        Dim intPos As Integer = 0

        Dim objDAO As New CLS_CertificadoDAO

        dtResultado = objDAO.GetCertificatesSATbyRFC(emisorRFC) 'Recuperar certificado buscando por número de certificado

        If Not dtResultado Is Nothing Then
            If dtResultado.Rows.Count > 0 Then
                Dim adrResult As DataRow() = dtResultado.Select("edo_certificado = 'A'")
                If Not adrResult Is Nothing AndAlso adrResult.Length > 0 Then

                    ' Worked case: active rows X then Y, where only Y matches the serial and Y's
                    ' dates exclude the issue time. Row X sets the serial-mismatch message because
                    ' the result is still empty, and row Y then overwrites it with the date
                    ' message. In the order Y then X, row X leaves the date message alone because
                    ' the result is no longer empty. A matching row that is in range returns at
                    ' once.
                    For intPos = 0 To adrResult.Length - 1
                        If adrResult(intPos)("no_serie").ToString.Trim = numCertificado Then
                            ' Both bounds are inclusive. Plain And evaluates both comparisons even
                            ' when the first one already fails.
                            If adrResult(intPos)("fec_inicial_cert").ToString.Trim <= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss") And adrResult(intPos)("fec_final_cert").ToString.Trim >= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss") Then
                                Return "" 'Se detiene si es candidato a válido
                            Else
                                strResultado = "La fecha de certificado está fuera del rango de fechas autorizado por el SAT para este certificado."
                            End If

                        ElseIf strResultado = "" Then
                            strResultado = "El número de certificado de este RFC no concuerda con el que está registrado en el sitio del SAT."
                        End If
                    Next intPos
                Else
                    strResultado = "Este RFC no tiene en estatus activo ningún certificado en el SAT."
                End If
            Else
                strResultado = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
            End If
        Else
            strResultado = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
        End If

        Return strResultado
    End Function

    ''' <summary>
    ''' Selects rows by serial with a filter expression instead of scanning active rows, so
    ''' edo_certificado is not checked. Only the first row that matches the serial is tested,
    ''' because intPos stays 0. When emisorRFC contains a run of four capital letters, six digits
    ''' and three capitals or digits, a missing table or missing serial returns an empty string for
    ''' issue years from the cutoff year onward. For earlier years it returns the not-registered
    ''' message.
    ''' </summary>
    Public Function CertificateIsValidForSATEx(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As Date) As String
        Dim strResultado As String = ""
        Dim dtResultado As DataTable
        Dim intPos As Integer = 0

        ' The pattern has no anchors, so it matches when such a run appears anywhere in the
        ' string, not only when the whole value has this shape.
        Dim objRegExp As New Regex("[A-Z]{4}[0-9]{6}[A-Z0-9]{3}")
        Dim objDAO As New CLS_CertificadoDAO

        ' Values that do not match take this stricter branch, where every failure yields a
        ' message.
        If Not objRegExp.IsMatch(emisorRFC) Then


            dtResultado = objDAO.GetCertificatesSATbyRFC(emisorRFC) 'Recuperar certificado buscando por número de certificado

            If Not dtResultado Is Nothing Then
                If dtResultado.Rows.Count > 0 Then
                    Dim adrResult As DataRow() = dtResultado.Select(String.Format("no_serie = '{0}'", numCertificado))
                    If Not adrResult Is Nothing AndAlso adrResult.Length > 0 Then

                        ' Not (end < issue) is the same as end >= issue, so the range is inclusive
                        ' at both ends, as in CertificateIsValidForSAT. AndAlso skips the end
                        ' check when the start check already fails.
                        If adrResult(intPos)("fec_inicial_cert").ToString.Trim <= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss") AndAlso Not adrResult(intPos)("fec_final_cert").ToString.Trim < Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss") Then
                            Return ""
                        Else
                            strResultado = "La fecha de Comprobante está fuera del rango de fechas autorizado por el SAT para este certificado."
                        End If

                    Else
                        strResultado = "El número de certificado de este RFC no concuerda con el que está registrado en el sitio del SAT."
                    End If
                Else
                    strResultado = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
                End If
            Else
                strResultado = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
            End If
        Else
            dtResultado = objDAO.GetCertificatesSATbyRFC(emisorRFC)
            If Not dtResultado Is Nothing AndAlso dtResultado.Rows.Count > 0 Then
                Dim adrResult As DataRow() = dtResultado.Select(String.Format("no_serie = '{0}'", numCertificado))
                If Not adrResult Is Nothing AndAlso adrResult.Length > 0 Then
                    If adrResult(intPos)("fec_inicial_cert").ToString.Trim <= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss") AndAlso Not adrResult(intPos)("fec_final_cert").ToString.Trim < Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss") Then
                        Return ""
                    Else
                        strResultado = "La fecha de Comprobante está fuera del rango de fechas autorizado por el SAT para este certificado."
                    End If

                Else
                    ' Not (year < cutoff) means the issue year is the cutoff year or later.
                    ' strResultado is already empty at this point, so the assignment only restates
                    ' it.
                    If Not (Year(fechaEmisionCFD) < 2014) Then
                        strResultado = ""
                    Else
                        strResultado = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
                    End If
                End If
            Else
                ' Same year rule as above, applied when the RFC returns no rows at all.
                If Not (Year(fechaEmisionCFD) < 2014) Then
                    strResultado = ""
                Else
                    strResultado = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
                End If
            End If
        End If

        Return strResultado
    End Function

    ''' <summary>
    ''' Returns False when the fourth character of emisorRFC is numeric and True otherwise; Mid
    ''' counts from 1. A value whose fourth character is 7 gives False, and one with a letter there
    ''' gives True. A value shorter than four characters makes Mid return an empty string, which
    ''' IsNumeric rejects, so it gives True.
    ''' </summary>
    Private Function RFCPersonaFisica(ByVal emisorRFC) As Boolean
        Try

            Dim homoclave As String = Mid(emisorRFC, 4, 1)
            If (IsNumeric(homoclave)) Then
                Return False
            Else
                Return True
            End If
        Catch excepcionMetodo As Exception
            Dim strMensajeError As String = String.Format("CLS_CertificadoBAL.RFCPersonaFisica: {0}", excepcionMetodo.Message)
            Console.WriteLine(strMensajeError)
            Throw New Exception(strMensajeError)
        End Try
    End Function

    ''' <summary>
    ''' Remote check: asks the service proxy instead of the local SAT rows. It first sets the
    ''' proxy's ActiveService from the proxy's own setting, then returns the proxy's string
    ''' unchanged.
    ''' </summary>
    Public Function ValidateCertificateWebService(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As Date) As String
        Dim objConexionSAT As New BusinessLayer.CLS_FacturakServiceProxy
        objConexionSAT.ActiveService = objConexionSAT.FacturakServiceActive
        Return objConexionSAT.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
    End Function

    Public Sub AlterTableCertificateTable()
        ' Uses a new DAO created without setting ConnectionString, not the shared one.
        Dim objDao As New CLS_CertificadoDAO
        objDao.AlterTableCertificateTable()
    End Sub

    ''' <summary>
    ''' Downloads the SAT certificate list by FTP into TempPath\eFactTMP\CSD.txt, copies it line by
    ''' line to CSD2.txt in the same folder, and loads the copy with CreateCertfSATDatabaseTables.
    ''' It returns True on success and throws on every failure, so it never returns False. A
    ''' database error is wrapped once with its own message, then wrapped again by the outer catch
    ''' with this method's name.
    ''' </summary>
    Public Function DownloadCertificatesFromSAT() As Boolean
        Try
            'Se debe de bajar el archivo de FTP
            'Crear los archivos temporales eFactTMP

            Dim strTMPDir As String = String.Format("{0}\", Me.m_TempPath)
            ' Example: TempPath C:\work gives C:\work\eFactTMP\. The trailing backslash lets the
            ' file names below be appended directly.
            Dim strFolder As String = strTMPDir.Trim + "eFactTMP\".Trim
            Dim strFTPfile As String
            Dim strFileLocalV2 As String

            If Not Directory.Exists(strFolder) Then
                Directory.CreateDirectory(strFolder)
            End If

            strFTPfile = String.Format("{0}CSD.txt", strFolder)
            strFileLocalV2 = String.Format("{0}CSD2.txt", strFolder)

            'Mandar llamar el ftp para bajar el archivo
            CLS_FTP.DownLoadFile("ftp://ftp2.sat.gob.mx/agti_ftp/cfds_ftp/CSD.txt", strFTPfile, "", "")

            ' ReadLine drops each line's terminator and WriteLine adds Environment.NewLine. The
            ' copy therefore has uniform line endings and a final newline even if the download did
            ' not. Both sides use Encoding.Default, and False makes the writer overwrite any
            ' earlier CSD2.txt.
            Using objWriter As New System.IO.StreamWriter(strFileLocalV2, False, System.Text.Encoding.Default)
                Using objStream As StreamReader = New StreamReader(strFTPfile, System.Text.Encoding.Default)
                    Do While objStream.EndOfStream = False
                        objWriter.WriteLine(objStream.ReadLine)
                    Loop
                End Using
            End Using

            Try

                ' Loads the rewritten copy, not the raw download.
                CreateCertfSATDatabaseTables(strFileLocalV2)

            Catch excepcionBaseDatos As Exception
                Throw New Exception(
                    String.Format("No fue posible cargar la informacion a SQL. El servidor regresó el siguiente error: {0}",
                                  excepcionBaseDatos.Message))
            End Try

            Return True
        Catch excepcionMetodo As Exception
            Dim strMensajeError As String = String.Format("CLS_CertificadoBAL.DownloadCertificatesFromSAT: {0}",
                                                          excepcionMetodo.Message)
            Console.WriteLine(strMensajeError)
            Throw New Exception(strMensajeError)
        End Try
    End Function

    ''' <summary>
    ''' Describes the certificate book for the book framework: an active internal book named
    ''' eFact_Certificates, with both folios starting at 1. It has six fields in section E, laid out
    ''' down one column at X 5 and Y 5, 25, 45, 65, 85 and 105, with tab order in steps of 5. The
    ''' field names match the CLS_CertificadoInfo properties filled in
    ''' ProcessCertificatePrivateFile. LastUser is read from the global gUsuario, and any error is
    ''' logged and rethrown with a prefix.
    ''' </summary>
    Public Function GetCertificateBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure

        Try
            Dim ReferenceVar As String = "Book para almacenar los datos de los certificados que se utilizan para generar el comprobante fiscal digital."
            Dim BookInfo As New CLS_BookInfo With {.ActualFolio = 1, _
                                                   .InitialFolio = 1, _
                                                   .LastUser = gUsuario.Login, _
                                                   .Name = "eFact_Certificates", _
                                                   .Description = "Certificados", _
                                                   .Status = CLS_BookInfo.eStatus.Activo, _
                                                   .IsInternalBook = True}

            ' The first instance assigned to InternalField is replaced before use. Each block
            ' below builds a new field and adds it to the collection.
            Dim TemplateFields As New CLS_Template_Field_Collection
            Dim InternalField As New CLS_Template_Fields

            'Crar campo de no serie
            InternalField = New CLS_Template_Fields With {.Coord_X = 5, _
                                                         .Coord_Y = 5, _
                                                         .Description = "No. Serie", _
                                                         .Documentation = "Número de serie del certificado.", _
                                                         .FieldName = "SerialNumber", _
                                                         .FieldType = "TEXTO", _
                                                         .isMandatory = True, _
                                                         .Length = 50, _
                                                         .Letter = "", _
                                                         .Read_Only = False, _
                                                         .SectionType = "E"c, _
                                                         .TabIndex = 0}
            TemplateFields.Add(InternalField)

            'Crear campo de fecha inicial de vigencia
            InternalField = New CLS_Template_Fields With {.Coord_X = 5, _
                                                         .Coord_Y = 25, _
                                                         .Description = "Fecha Inicio", _
                                                         .Documentation = "Fecha de inicio de la vigencia del certificado.", _
                                                         .FieldName = "ValidFrom", _
                                                         .FieldType = "FECHA", _
                                                         .isMandatory = True, _
                                                         .Length = 0, _
                                                         .Letter = "", _
                                                         .Read_Only = False, _
                                                         .SectionType = "E"c, _
                                                         .TabIndex = 5}
            TemplateFields.Add(InternalField)

            'Crear campo de fecha final de vigencia
            InternalField = New CLS_Template_Fields With {.Coord_X = 5, _
                                                         .Coord_Y = 45, _
                                                         .Description = "Fecha Expiración", _
                                                         .Documentation = "Fecha de expiración del certificado.", _
                                                         .FieldName = "ValidTo", _
                                                         .FieldType = "FECHA", _
                                                         .isMandatory = True, _
                                                         .Length = 0, _
                                                         .Letter = "", _
                                                         .Read_Only = False, _
                                                         .SectionType = "E"c, _
                                                         .TabIndex = 10}
            TemplateFields.Add(InternalField)

            'Crear el campo que indica si es activo o no
            InternalField = New CLS_Template_Fields With {.Coord_X = 5, _
                                                         .Coord_Y = 65, _
                                                         .Description = "Activo", _
                                                         .Documentation = "Indica si el certificado está activo para los usuarios.", _
                                                         .FieldName = "Active", _
                                                         .FieldType = "NUMERO", _
                                                         .isMandatory = True, _
                                                         .Length = 0, _
                                                         .Letter = "A", _
                                                         .Read_Only = False, _
                                                         .SectionType = "E"c, _
                                                         .TabIndex = 15}
            TemplateFields.Add(InternalField)

            'Crear campo que almacena los datos del certificado
            InternalField = New CLS_Template_Fields With {.Coord_X = 5, _
                                                         .Coord_Y = 85, _
                                                         .Description = "Datos", _
                                                         .Documentation = "Contiene los datos o caracteres que representan el certificado.", _
                                                         .FieldName = "Data", _
                                                         .FieldType = "TEXTO", _
                                                         .MultiLine = True, _
                                                         .isMandatory = True, _
                                                         .Length = 4000, _
                                                         .Letter = "", _
                                                         .Read_Only = False, _
                                                         .SectionType = "E"c, _
                                                         .TabIndex = 20, _
                                                         .Width = 500}
            TemplateFields.Add(InternalField)

            'Crear campo que indica la longitud en bytes de la llave privada.
            InternalField = New CLS_Template_Fields With {.Coord_X = 5, _
                                                         .Coord_Y = 105, _
                                                         .DefaultValue = "1024", _
                                                         .Description = "Longitud Llave", _
                                                         .Documentation = "Indica la longitud en bytes de la llave privada.", _
                                                         .FieldName = "PrivateKeyLength", _
                                                         .FieldType = "NUMERO", _
                                                         .isMandatory = True, _
                                                         .Length = 50, _
                                                         .Letter = "B", _
                                                         .Read_Only = False, _
                                                         .SectionType = "E"c, _
                                                         .TabIndex = 25, _
                                                         .Width = 112}
            TemplateFields.Add(InternalField)


            ' The template's Description reuses the book name, and its Version comes from
            ' TemplateVersion.
            Dim BookTemplate As New CLS_Template With {.Description = BookInfo.Name, _
                                                       .Fields = TemplateFields, _
                                                       .Version = TemplateVersion}

            Return New CLS_BookStructure(_AssemblyName, BookInfo, ReferenceVar, BookTemplate)

        Catch ex As Exception
            Dim strMessage As String = "eFact.GetCertificateBookStructure: " & ex.Message
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Function

    ''' <summary>
    ''' Sends at most one expiry warning per calendar day while ValidTo is earlier than two months
    ''' from now, which includes certificates that have already expired. The last day a warning went
    ''' out is kept in a project variable (section Certificados, name FechaCertificado); a missing
    ''' variable, or one whose date is not today, allows a send. With no administrator email nothing
    ''' happens. Returns True only when the email was sent and the variable saved. Any exception in
    ''' that step is swallowed and gives False, and the date is then not recorded.
    ''' </summary>
    Public Function NotifyCertificateExpiration(ByVal CertificateInfo As CLS_CertificadoInfo _
                                               , ByVal GeneralCfg As CLS_EstuderConfigurationInfo) As Boolean
        If CertificateInfo.ValidTo < Now.AddMonths(2) Then
            If Not String.IsNullOrEmpty(GeneralCfg.AdministratorEmail) Then
                Dim ProjectVariableBAL As New CLS_ProjectVariableBAL
                Dim variableInfo As CLS_ProjectVariableInfo = ProjectVariableBAL.GetProjectVariable("Facturak", "Certificados", "FechaCertificado")
                ' The default only matters when the variable is missing, and the Nothing test
                ' below already allows that case.
                Dim fechaVariable As Date = New Date(1, 1, 1)
                If variableInfo IsNot Nothing Then
                    ' Strips the time part, so the comparison below is by day only.
                    fechaVariable = New Date(variableInfo.FechaValue.Year, variableInfo.FechaValue.Month, variableInfo.FechaValue.Day)
                End If

                ' Example: a certificate 40 days from expiry passes the two-month test; the first
                ' call today sends and records today, and a second call today finds today's date
                ' and returns False.
                If variableInfo Is Nothing _
                    OrElse fechaVariable <> New Date(Now.Year, Now.Month, Now.Day) Then

                    Try
                        ' One-element array (upper bound 0) holding the administrator's address.
                        Dim EmailAccounts(0) As String
                        EmailAccounts(EmailAccounts.Length - 1) = GeneralCfg.AdministratorEmail

                        ' The day count in the body is DateDiff in days from now to ValidTo, so an
                        ' expired certificate shows zero or a negative number.
                        Call LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, _
                                                                                  GeneralCfg.SmtpPort, _
                                                                                  GeneralCfg.SmtpLogin, _
                                                                                  GeneralCfg.SmtpPass, _
                                                                                  GeneralCfg.SmtpLogin, _
                                                                                  "FACTURAK", _
                                                                                  EmailAccounts, _
                                                                                  "Certificados de Sellos", _
                                                                                  String.Format("IMPORTANTE: su certificado con numero {0} unicamente le restan {1} días. Considere la solicitud de un nuevo certificado, ya que no podrá facturar en el momento en que este se venza.", CertificateInfo.SerialNumber, DateDiff(DateInterval.Day, Now, CertificateInfo.ValidTo)), _
                                                                                  True, _
                                                                                  True, _
                                                                                  Nothing, _
                                                                                 GeneralCfg.SmtpSSL)

                        If variableInfo Is Nothing Then
                            variableInfo = New CLS_ProjectVariableInfo With {
                            .ProgramName = "Facturak",
                            .SectionName = "Certificados",
                            .VariableName = "FechaCertificado",
                            .ValueType = "FECHA"
                        }
                        End If

                        ' Stores the full current time; the check above compares only its date
                        ' part.
                        variableInfo.FechaValue = Now
                        ProjectVariableBAL.Save(variableInfo)
                        Return True
                    Catch ex As Exception
                        'Always ending email gsnd in a try/catch to avoid problems because of server email is not configured, es not reachable, or does not accept relaying.
                    End Try

                End If
            End If
        End If

        Return False
    End Function

End Class
