' Manages signing certificates for the invoicing module. It reads a key and certificate pair
' through FirebirdCryptography into a CLS_CertificadoInfo, and stores it through
' CLS_CertificadoDAO as an insert or an update keyed by serial number. It can restore the stored
' file into TempPath and check a certificate against a SAT list that it downloads and loads into
' the database. It also builds the certificate book template and sends expiry alerts by email. The
' methods share one DAO field, which several of them replace with a fresh instance before use.
Imports System.IO
Imports System.Text.RegularExpressions

Imports MinetraCore.CoreFoundation.CLS_Exception
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports Cryptography.Entities
Imports Cryptography.Components

Public Class CLS_CertificadoBAL

#Region "Membervariables"

    ''' <summary>
    ''' Shared data access object. Save (through ExisteCertificado), Delete, GetCertificado and the
    ''' table getters replace it with a new instance, so the DAO the ConnectionString property
    ''' reaches can change between calls.
    ''' </summary>
    Private m_CertificadoDAO As CLS_CertificadoDAO
    ''' <summary>
    ''' Folder for restored key files and SAT downloads; it defaults to the process's current
    ''' directory at construction.
    ''' </summary>
    Private m_TempPath As String

#End Region

#Region "Mainbody"

    ''' <summary>
    ''' Version stamped on the template that GetCertificateBookStructure builds.
    ''' </summary>
    Public Const TemplateVersion As String = "4.0.8.3"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Passes straight through to whichever DAO m_CertificadoDAO holds at the moment, and is also
    ''' handed to the company, book and second DAO objects that some methods create.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_CertificadoDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_CertificadoDAO.ConnectionString = value
        End Set
    End Property

    Public Property TempPath() As String
        Get
            Return m_TempPath
        End Get
        Set(ByVal value As String)
            m_TempPath = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()

        Me.m_TempPath = System.Environment.CurrentDirectory
        Me.m_CertificadoDAO = New CLS_CertificadoDAO()

    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Inserts or updates by serial number. ExisteCertificado runs first and writes the stored Id
    ''' (or 0) into CertificadoInfo, so Update targets the existing row; the DAO's integer result is
    ''' returned unchanged.
    ''' </summary>
    Public Function Save(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer

        Try

            If Not ExisteCertificado(CertificadoInfo) Then
                Return Me.m_CertificadoDAO.Insert(CertificadoInfo)
            Else
                Return Me.m_CertificadoDAO.Update(CertificadoInfo)
            End If


        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function SatCertificateTableExists() As Boolean

        Return m_CertificadoDAO.SatCertificateTableExists()

    End Function

    ''' <summary>
    ''' Soft delete: negates the Id and clears Active on the caller's own object, then updates it,
    ''' e.g. Id 7 becomes -7. The caller's object keeps these changes after the call.
    ''' </summary>
    Public Function Delete(ByVal CertificadoInfo As CLS_CertificadoInfo) As Integer

        Try

            m_CertificadoDAO = New CLS_CertificadoDAO()

            CertificadoInfo.Id = CertificadoInfo.Id * -1
            CertificadoInfo.Active = False

            Return Me.m_CertificadoDAO.Update(CertificadoInfo)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Asks the DAO for the certificate that applies to InvoiceDate, using the DAO already held
    ''' rather than a new one.
    ''' </summary>
    Public Function GetCertificadoActivo(ByVal InvoiceDate As DateTime) As CLS_CertificadoInfo

        Try
            Return Me.m_CertificadoDAO.GetCertificadoActivo(InvoiceDate)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetCertificado(ByVal IdCertificado As Integer) As CLS_CertificadoInfo

        Try

            Me.m_CertificadoDAO = New CLS_CertificadoDAO()
            Return Me.m_CertificadoDAO.GetCertificado(IdCertificado)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetCertificadosTable() As DataTable

        Try

            Me.m_CertificadoDAO = New CLS_CertificadoDAO()

            Return Me.m_CertificadoDAO.GetCetificadosTable()

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns the DAO's listing of the loaded SAT certificates, read through a new DAO instance.
    ''' </summary>
    Public Function GetCertificadosSATTable() As DataTable

        Try

            Me.m_CertificadoDAO = New CLS_CertificadoDAO()

            Return Me.m_CertificadoDAO.GetListadoCertificatesSAT()
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Looks the row up by SerialNumber and, as a side effect that Save depends on, copies its Id
    ''' into CertificadoInfo or resets the Id to 0 when no row is found.
    ''' </summary>
    Private Function ExisteCertificado(ByVal CertificadoInfo As CLS_CertificadoInfo) As Boolean

        Try

            '-- Verificamos si el certificado existe --
            Me.m_CertificadoDAO = New CLS_CertificadoDAO()

            Dim CertificadoDB As CLS_CertificadoInfo = Me.m_CertificadoDAO.GetCertificadoBySerial(CertificadoInfo.SerialNumber)

            If (Not CertificadoDB Is Nothing) Then

                CertificadoInfo.Id = CertificadoDB.Id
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
    ''' Checks that the key file, certificate file and password are not blank, then has
    ''' FirebirdCryptography extract the key. State 0 builds a new CLS_CertificadoInfo from the
    ''' extraction result plus the input paths, the password and the raw file bytes. States 1 to 8
    ''' raise their matching message. A nonzero state outside that list returns Nothing, so callers
    ''' must check the result.
    ''' </summary>
    Public Function ProcessCertificatePrivateFile(ByVal CertificadoInfo As CLS_CertificadoInfo) As CLS_CertificadoInfo

        Dim certInfo As CertificateInfo

        Dim certificado As CLS_CertificadoInfo = Nothing
        Dim FBCryptography As FirebirdCryptography

        Try

            'Extraemos la información de los certificados
            FBCryptography = New FirebirdCryptography()

            'Extraemos la información del certificado
            Dim keyFile As String = CertificadoInfo.KeyFile
            Dim Password As String
            Dim certificateFile As String = CertificadoInfo.CetificateFile
            Password = CertificadoInfo.Password


            ' Blank or whitespace-only values stop here with a message; a Nothing value fails at
            ' Trim instead.
            If CertificadoInfo.KeyFile.Trim() = String.Empty Then
                Throw New Exception("Debe especificar archivo de llave publica (.key)")
            End If

            If CertificadoInfo.CetificateFile.Trim() = String.Empty Then
                Throw New Exception("Debe especificar archivo de certificado (.cer)")
            End If

            If CertificadoInfo.Password.Trim() = String.Empty Then
                Throw New Exception("Debe especificar contraseña del archivo")
            End If


            ' The returned State separates success (0) from the failures handled below.
            certInfo = FBCryptography.ExtractAndEncryptPrivateKeyEx(keyFile, Password, certificateFile, Nothing)

            If certInfo IsNot Nothing AndAlso certInfo.State = 0 Then

                certificado = New CLS_CertificadoInfo()
                certificado.SerialNumber = certInfo.SerialNumber
                certificado.ValidFrom = certInfo.ValidFrom
                certificado.ValidTo = certInfo.ValidTo
                certificado.Data = certInfo.Data
                certificado.Active = certInfo.Active
                certificado.ResultKeyFile = certInfo.ResultKeyFile
                certificado.PfxFile = certInfo.PfxFile
                ' The PFX password is the same password given for the key file.
                certificado.PfxPassword = Password

                certificado.KeyFile = CertificadoInfo.KeyFile
                certificado.CetificateFile = CertificadoInfo.CetificateFile
                certificado.Password = CertificadoInfo.Password
                ' Both source files are read from disk so that their bytes travel with the record.
                certificado.CetificateFileBytes = CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.CetificateFile.Trim())
                certificado.KeyFileBytes = CLS_FileAccess.GetFileAsByteArray(CertificadoInfo.KeyFile.Trim())
                certificado.PrivateKeyLength = certInfo.PrivateKeyLength

            End If

            ' Checked after the success block because a Nothing result skips that block and
            ' reaches this point.
            If certInfo Is Nothing Then
                Throw New Exception("No fue posible extraer la información del certificado.")
            End If

            Select Case certInfo.State
                Case 1
                    Throw New Exception("Contraseña incorrecta")
                Case 2
                    Throw New Exception("Problema al generar archivo codigo TXT")
                Case 3
                    Throw New Exception("Problema al acceder archivo codigo TXT")
                Case 4
                    Throw New Exception("Llave Publica y Privada no corresponden.")
                Case 5
                    Throw New Exception("Problema al generar archivo codigo CONFIG")
                Case 6
                    Throw New Exception("Problemas al generar el archivo PEM del certificado.")
                Case 7
                    Throw New Exception("Problemas al generar el archivo PFX del certificado.")
                Case 8
                    Throw New Exception("Problemas al leer el archivo PFX del certificado.")
            End Select

            Return certificado

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Returns a local path to the stored certificate file and writes the file from the database
    ''' only when TempPath does not already hold it. The name joins serial and Id, e.g. serial 123
    ''' and Id 5 give keyconf1235.fkey. When the database has no file, the generic keyconf.fkey path
    ''' is returned without checking that it exists. Any failure is rethrown with the method name as
    ''' a prefix.
    ''' </summary>
    Public Function RestoreCertificadoFileFromDb(ByVal CertificadoInfo As CLS_CertificadoInfo) As String

        Try

            Dim cfgDAO As CLS_CompaniaBAL = New CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
            ' Company data must exist before any file work; if it is missing, the restore stops.
            If (cfgDAO.GetCompaniaInfo() Is Nothing) Then Throw New Exception("No existen datos de la compañia. Favor de revisar su configuración.")

            If Not System.IO.Directory.Exists(Me.TempPath) Then System.IO.Directory.CreateDirectory(Me.TempPath)
            Dim FName As String = Path.Combine(Me.TempPath, String.Format("keyconf{0}{1}.fkey", CertificadoInfo.SerialNumber, CertificadoInfo.Id.ToString()))

            ' Buscar el archivo no restaurar si lo tenemos ya en disco.
            If Not System.IO.File.Exists(FName) Then

                ' 1= El archivo no existe en el disco, hay que ir a rescatarlo
                ' de la BDs.

                Dim archivo As [Byte]() = Me.m_CertificadoDAO.GetCertificadoFileFromDb(CertificadoInfo)

                If Not archivo Is Nothing Then

                    ' El certificado existe así que hay que escribirlo en un archivo
                    CLS_FileAccess.WriteFile(FName, archivo)

                Else

                    FName = Path.Combine(Me.TempPath, "keyconf.fkey")

                End If


            End If

            Return FName


        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoBAL.RestoreCertificadoFileFromDb: {0}", ex.Message))
        End Try


    End Function

    ''' <summary>
    ''' iret starts True and is ANDed with True or False, so the result is simply whether the
    ''' certificate book exists.
    ''' </summary>
    Public Function CheckIfBookExists() As Boolean

        Dim RetExists As Boolean = True
        Dim RetNotExists As Boolean = False

        Try

            Dim iret As Boolean = True

            ' Checamos que el book exista
            Dim bname As String = String.Format("{0}", CLS_CertificadoDAO.BookName)
            Dim FBook As New CLS_Book With {.ConnectionString = Me.ConnectionString}
            If FBook.ChkifBookExists(bname) Then
                ' 0= El book existe
                iret = iret And RetExists
            Else
                ' 1= El book NO existe
                iret = iret And RetNotExists
            End If

            Return iret

        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Creates the certificate book only when it is absent. An existing book returns True, which VB
    ''' converts to -1 for the Integer result. Otherwise the creator's result is returned, and a
    ''' positive result triggers CheckFields on a DAO bound to this ConnectionString.
    ''' </summary>
    Public Function CreateBook() As Integer


        Try
            Dim iret As Integer

            Dim bname As String = String.Format("{0}", CLS_CertificadoDAO.BookName)
            Dim FBook As New CLS_Book With {.ConnectionString = Me.ConnectionString}

            If FBook.ChkifBookExists(bname) Then Return True

            iret = MOD_Funciones.CreateBook(bname, "Certificados", True, False, 370, Me.ConnectionString)

            If iret > 0 Then

                Dim FBDao As New CLS_CertificadoDAO With {.ConnectionString = Me.ConnectionString}
                FBDao.CheckFields()

            End If

            Return iret
        Catch ex As Exception
            Throw ex
        End Try


    End Function

    Public Function CheckFields() As Integer
        Return m_CertificadoDAO.CheckFields()
    End Function

    ''' <summary>
    ''' Loads the downloaded SAT list file at completeLocalPath through a shared DAO method;
    ''' DownloadCertificatesFromSAT calls this after writing the file.
    ''' </summary>
    Public Function CreateCertfSATDatabaseTables(completeLocalPath As String) As Boolean

        Return CLS_CertificadoDAO.CreateCertfSATDatabaseTables(completeLocalPath)

    End Function

    ''' <summary>
    ''' Scans the RFC's rows marked 'A' for numCertificado, and an empty string means valid. A
    ''' serial match whose date range holds fechaEmisionCFD returns the empty string at once.
    ''' Otherwise the loop goes on and each row overwrites msg, so the message returned describes
    ''' the last active row checked.
    ''' </summary>
    Public Function CertificateIsValidForSAT(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As DateTime) As String

        Dim msg As String = ""
        Dim dtCertificatesSAT As DataTable
        Dim foundRows As DataRow()
        Dim index As Integer = 0
        Dim certificatesSatDAO As New CLS_CertificadoDAO()

        dtCertificatesSAT = certificatesSatDAO.GetCertificatesSATbyRFC(emisorRFC)

        If (Not dtCertificatesSAT Is Nothing) AndAlso (dtCertificatesSAT.Rows.Count > 0) Then

            foundRows = dtCertificatesSAT.Select("edo_certificado = 'A'")
            If (Not foundRows Is Nothing) AndAlso (foundRows.Length > 0) Then
                For index = 0 To foundRows.Length - 1
                    If (foundRows(index)("no_serie").ToString().Trim() = numCertificado) Then
                        ' Dates are compared as text against fechaEmisionCFD in yyyy-MM-dd
                        ' HH:mm:ss form, so the order is chronological only if the stored columns
                        ' use the same layout, e.g. 2015-03-01 00:00:00 <= 2015-06-10 12:00:00.
                        If ((foundRows(index)("fec_inicial_cert").ToString().Trim() <= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss")) And (foundRows(index)("fec_final_cert").ToString().Trim() >= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss"))) Then
                            Return ""
                        Else
                            msg = "La fecha de certificado está fuera del rango de fechas autorizado por el SAT para este certificado."
                        End If
                    Else
                        msg = "El número de certificado de este RFC no concuerda con el que está registrado en el sitio del SAT."
                    End If
                Next index
            Else
                msg = "Este RFC no tiene en estatus activo ningún certificado en el SAT."
            End If

        Else
            msg = "Este RFC no tiene dado de alta ningún Certificado en el SAT."
        End If

        Return msg

    End Function

    ''' <summary>
    ''' Works like CertificateIsValidForSAT, but filters rows by serial directly, looks only at the
    ''' first matching row and ignores edo_certificado. When emisorRFC contains a run of four
    ''' capitals, six digits and three capitals or digits, a missing serial or a missing RFC passes
    ''' for documents issued in 2014 or later. For other RFCs those cases return a message.
    ''' </summary>
    Public Function CertificateIsValidForSATEx(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As DateTime) As String
        Dim msg As String = ""
        Dim dtCertificatesSAT As DataTable
        Dim foundRows As DataRow()
        Dim index As Integer = 0
        ' IsMatch searches anywhere in the string, so extra characters around the pattern still
        ' match.
        Dim regex As New Regex("[A-Z]{4}[0-9]{6}[A-Z0-9]{3}")
        Dim certificatesSatDAO As New CLS_CertificadoDAO()


        If Not regex.IsMatch(emisorRFC) Then

            dtCertificatesSAT = certificatesSatDAO.GetCertificatesSATbyRFC(emisorRFC)

            If (Not dtCertificatesSAT Is Nothing) AndAlso (dtCertificatesSAT.Rows.Count > 0) Then
                ' Single quotes in numCertificado are doubled so the DataTable filter stays a
                ' valid string literal, e.g. 12'3 becomes '12''3'.
                foundRows = dtCertificatesSAT.Select($"no_serie = '{Replace(numCertificado, "'", "''")}'")
                If (Not foundRows Is Nothing) AndAlso (foundRows.Length > 0) Then
                    ' index never changes from 0, so only the first matching row's dates are
                    ' compared, again as text.
                    If ((foundRows(index)("fec_inicial_cert").ToString().Trim() <= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss")) AndAlso (foundRows(index)("fec_final_cert").ToString().Trim() >= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss"))) Then
                        Return ""
                    Else
                        Return "La fecha de Comprobante está fuera del rango de fechas autorizado por el SAT para este certificado."
                    End If
                Else
                    Return "El número de certificado de este RFC no concuerda con el que está registrado en el sitio del SAT."
                End If
            Else
                Return "Este RFC no tiene dado de alta ningún Certificado en el SAT."
            End If

        Else

            dtCertificatesSAT = certificatesSatDAO.GetCertificatesSATbyRFC(emisorRFC)

            If (Not dtCertificatesSAT Is Nothing) AndAlso (dtCertificatesSAT.Rows.Count > 0) Then
                foundRows = dtCertificatesSAT.Select($"no_serie = '{Replace(numCertificado, "'", "''")}'")
                If (Not foundRows Is Nothing) AndAlso (foundRows.Length > 0) Then
                    If ((foundRows(index)("fec_inicial_cert").ToString().Trim() <= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss")) AndAlso (foundRows(index)("fec_final_cert").ToString().Trim() >= Format(fechaEmisionCFD, "yyyy-MM-dd HH:mm:ss"))) Then
                        Return ""
                    Else
                        Return "La fecha de Comprobante está fuera del rango de fechas autorizado por el SAT para este certificado."
                    End If
                Else
                    If Year(fechaEmisionCFD) >= 2014 Then
                        Return ""
                    Else
                        Return "Este RFC no tiene dado de alta ningún Certificado en el SAT."
                    End If
                End If
            Else
                If Year(fechaEmisionCFD) >= 2014 Then
                    Return ""
                Else
                    Return "Este RFC no tiene dado de alta ningún Certificado en el SAT."
                End If

            End If
        End If

    End Function

    ''' <summary>
    ''' Returns False when the fourth character of emisorRFC is a digit and True otherwise, e.g.
    ''' ABC1... gives False and ABCD1... gives True. A string shorter than four characters makes Mid
    ''' return an empty string, which is not numeric, so it gives True.
    ''' </summary>
    Private Function RFCPersonaFisica(emisorRFC) As Boolean
        Try


            If IsNumeric(Mid(emisorRFC, 4, 1)) Then Return False
            Return True

        Catch ex As Exception
            Dim msg As String = $"CLS_CertificadoBAL.RFCPersonaFisica: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the web service proxy after setting its ActiveService flag from the proxy's own
    ''' availability check; the string result is returned unchanged.
    ''' </summary>
    Public Function ValidateCertificateWebService(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As DateTime) As String

        Dim fBal As CLS_FacturakServiceProxy = New CLS_FacturakServiceProxy()
        fBal.ActiveService = fBal.FacturakServiceActive()

        Return fBal.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)

    End Function

    ''' <summary>
    ''' Alters the certificate table through a fresh DAO rather than the shared field.
    ''' </summary>
    Public Sub AlterTableCertificateTable()
        Dim certificacionDAO As CLS_CertificadoDAO
        certificacionDAO = New CLS_CertificadoDAO()

        certificacionDAO.AlterTableCertificateTable()

    End Sub

    ''' <summary>
    ''' Downloads the SAT certificate list by FTP with empty credentials into TempPath\eFactTMP,
    ''' copies it to CSD2.txt and loads that copy into the database. A load failure is wrapped with
    ''' the SQL message and then wrapped again by the outer handler, so callers see both prefixes.
    ''' It returns True only when every step finishes.
    ''' </summary>
    Public Function DownloadCertificatesFromSAT() As Boolean

        Try

            ' With TempPath C:\tmp this gives C:\tmp\eFactTMP\; a TempPath that already ends in a
            ' backslash yields a doubled separator.
            Dim direcDir As String = String.Format("{0}\", m_TempPath).Trim() + "eFactTMP\".Trim()
            If Not Directory.Exists(direcDir) Then
                Directory.CreateDirectory(direcDir)
            End If

            Dim localPath As String = String.Format("{0}CSD.txt", direcDir)
            Dim completeLocalPath As String = String.Format("{0}CSD2.txt", direcDir)

            CLS_FTP.DownLoadFile("ftp://ftp2.sat.gob.mx/agti_ftp/cfds_ftp/CSD.txt", localPath, "", "")

            ' The writer overwrites, so CSD2.txt holds only the newly downloaded lines, and the
            ' whole file is loaded each time. Both sides use the system
            ' ANSI code page.
            Using reader2 As StreamWriter = New StreamWriter(completeLocalPath, False, System.Text.Encoding.Default)
                Using reader As StreamReader = New StreamReader(localPath, System.Text.Encoding.Default)
                    While (reader.EndOfStream = False)
                        reader2.WriteLine(reader.ReadLine())
                    End While
                End Using
            End Using

            Try
                CreateCertfSATDatabaseTables(completeLocalPath)
            Catch ex As Exception
                Throw New Exception($"No fue posible cargar la informacion a SQL. El servidor regresó el siguiente error: {ex.Message}")
            End Try

            Return True

        Catch ex As Exception
            Dim msg As String = $"CLS_CertificadoBAL.DownloadCertificatesFromSAT: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    ''' <summary>
    ''' Describes the certificate book and its template: six header fields stacked 20 units apart
    ''' from Y=5 to Y=105, with tab order in steps of 5. The template description is the book name
    ''' eFact_Certificates, and the template carries TemplateVersion. gUsuario must already be set
    ''' because its Login is read here.
    ''' </summary>
    Public Function GetCertificateBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim Fields As CLS_Template_Field_Collection
            Dim Field As CLS_Template_Fields
            Dim Description As String

            Description = "Book para almacenar los datos de los certificados que se utilizan para generar el " _
                    & "comprobante fiscal digital."

            Dim _Book As New CLS_BookInfo
            _Book.ActualFolio = 1
            _Book.InitialFolio = 1
            _Book.LastUser = gUsuario.Login
            _Book.Name = "eFact_Certificates"
            _Book.Description = "Certificados"
            _Book.Status = 0
            _Book.IsInternalBook = True

            Fields = New CLS_Template_Field_Collection

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 5
            Field.Description = "No. Serie"
            Field.Documentation = "Número de serie del certificado."
            Field.FieldName = "SerialNumber"
            Field.FieldType = "TEXTO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 0
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 25
            Field.Description = "Fecha Inicio"
            Field.Documentation = "Fecha de inicio de la vigencia del certificado."
            Field.FieldName = "ValidFrom"
            Field.FieldType = "FECHA"
            Field.isMandatory = True
            Field.Length = 0
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 5
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 45
            Field.Description = "Fecha Expiración"
            Field.Documentation = "Fecha de expiración del certificado."
            Field.FieldName = "ValidTo"
            Field.FieldType = "FECHA"
            Field.isMandatory = True
            Field.Length = 0
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 10
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 65
            Field.Description = "Activo"
            Field.Documentation = "Indica si el certificado está activo para los usuarios."
            Field.FieldName = "Active"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 0
            Field.Letter = "A"
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 15
            Fields.Add(Field)

            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 85
            Field.Description = "Datos"
            Field.Documentation = "Contiene los datos o caracteres que representan el certificado."
            Field.FieldName = "Data"
            Field.FieldType = "TEXTO"
            Field.MultiLine = True
            Field.isMandatory = True
            Field.Length = 4000
            Field.Letter = ""
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 20
            Field.Width = 500
            Fields.Add(Field)

            ' PrivateKeyLength has the text 1024 as its default value.
            Field = New CLS_Template_Fields
            Field.Coord_X = 5
            Field.Coord_Y = 105
            Field.DefaultValue = "1024"
            Field.Description = "Longitud Llave"
            Field.Documentation = "Indica la longitud en bytes de la llave privada."
            Field.FieldName = "PrivateKeyLength"
            Field.FieldType = "NUMERO"
            Field.isMandatory = True
            Field.Length = 50
            Field.Letter = "B"
            Field.Read_Only = False
            Field.SectionType = "E"c
            Field.TabIndex = 25
            Field.Width = 112
            Fields.Add(Field)

            Dim tmpl As New CLS_Template
            tmpl.Description = _Book.Name
            tmpl.Fields = Fields
            tmpl.Version = TemplateVersion

            Return New CLS_BookStructure(_AssemblyName, _Book, Description, tmpl)

        Catch ex As Exception
            Dim msg As String = "eFact.GetCertificateBookStructure: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Emails the administrator, at most once per calendar day, when the certificate expires within
    ''' two months; the Facturak/Certificados/FechaCertificado project variable keeps the day of the
    ''' last send. E.g. with ValidTo 45 days ahead and no send today, one email says 45 days remain,
    ''' the variable is set to now and the result is True. It returns False when there is no
    ''' address, the certificate is outside the window, an email already went today, or the send or
    ''' save fails.
    ''' </summary>
    Public Function NotifyCertificateExpiration(ByVal CertificateInfo As CLS_CertificadoInfo, ByVal GeneralCfg As CLS_EstuderConfigurationInfo) As Boolean

        Dim dtPvDate As Date

        '-- Verificamos si estamos a dos meses de expirar el certificado y apenas se mando la alerta, con esto
        '   logramos que el correo no salga todos los dias por toda la eternidad. --
        If CertificateInfo.ValidTo < Now.AddMonths(2) Then

            If Not String.IsNullOrEmpty(GeneralCfg.AdministratorEmail) Then

                Dim PvBal As New CLS_ProjectVariableBAL
                Dim Pv As CLS_ProjectVariableInfo = PvBal.GetProjectVariable("Facturak", "Certificados", "FechaCertificado")

                If Pv IsNot Nothing Then

                    ' Only the date part is kept so the comparison below ignores the time of day.
                    dtPvDate = New Date(Pv.FechaValue.Year, Pv.FechaValue.Month, Pv.FechaValue.Day)

                End If

                If Pv Is Nothing OrElse Not dtPvDate = New Date(Now.Year, Now.Month, Now.Day) Then

                    Try

                        '-- Enviamos el correo ---
                        Dim Recepients() As String = {GeneralCfg.AdministratorEmail}
                        CLS_Email.SendEmailMessage(GeneralCfg.SmtpServer, GeneralCfg.SmtpPort, GeneralCfg.SmtpLogin, GeneralCfg.SmtpPass, GeneralCfg.SmtpLogin, _
                                                   "FACTURAK", Recepients, "Certificados de Sellos", _
                                                   String.Format("IMPORTANTE: su certificado con numero {0} unicamente le restan {1} días. Considere la solicitud de un nuevo certificado, " _
                                                          & "ya que no podrá facturar en el momento en que este se venza.", CertificateInfo.SerialNumber, DateDiff(DateInterval.Day, Now, CertificateInfo.ValidTo)), True, True, Nothing, GeneralCfg.SmtpSSL)

                        '-- Guardamos la variable --

                        If Pv Is Nothing Then Pv = New CLS_ProjectVariableInfo With {.ProgramName = "Facturak", .SectionName = "Certificados", .VariableName = "FechaCertificado", .ValueType = "FECHA"}
                        ' Saved only after the email call returns, so a failed send leaves the
                        ' variable unchanged and the next call tries again.
                        Pv.FechaValue = Now
                        PvBal.Save(Pv)

                        Return True

                    Catch ex As Exception

                    End Try

                End If

            End If

        End If

        Return False

    End Function

#End Region

End Class
