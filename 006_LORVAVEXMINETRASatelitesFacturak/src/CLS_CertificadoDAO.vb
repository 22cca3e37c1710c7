' Stores and reads certificate records in a header table whose real name
' CLS_MAESTRA.GetHeaderTableName resolves from the eFact_Certificates prefix, and reads a separate
' SATsellos table. Insert writes the scalar fields through Functions.InsertinBook, takes the
' returned num_doc as the record Id, then runs four separate UPDATE statements that fill the
' binary columns of that same row. Every reader queries a DataTable and maps a row to
' CLS_CertificadoInfo through GetCertificado(DataRow). CheckFields and AlterTableCertificateTable
' add missing columns, including the ones the insert helpers write, so they need to have run
' against the table before Insert.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG


''' <summary>
''' Me.ConnectionString and Me.ExecuteDatatable come from the base class; every header-table method
''' here rebuilds the table name from the prefix rather than caching it.
''' </summary>
Public Class CLS_CertificadoDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Book prefix passed to GetHeaderTableName, InsertinBook and UpdateinBook, and matched against
    ''' des_bloq in CheckFields to find the document type.
    ''' </summary>
    Private Const m_BookNamePrefix As String = "eFact_Certificates"
    ''' <summary>
    ''' Table name checked by SatCertificateTableExists against the system connection string, not
    ''' against the instance connection string.
    ''' </summary>
    Private Const m_BookNameCertificadosSAT As String = "SATSellos"


    ''' <summary>
    ''' Same prefix as m_BookNamePrefix, typed as Object; AlterTableCertificateTable passes it to
    ''' GetHeaderTableName.
    ''' </summary>
    Public Shared ReadOnly Property BookName As Object
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Public Shared ReadOnly Property BookNameSatSellos As Object
        Get
            Return m_BookNameCertificadosSAT
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the new num_doc. The row is created first and the binary columns are filled
    ''' afterwards by num_doc, so any exception from a helper leaves Insert after InsertinBook has
    ''' already run.
    ''' </summary>
    Public Function Insert(CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try

            Dim FieldsValues As New List(Of CLS_FieldValues)
            With CertificadoInfo
                FieldsValues.Add(New CLS_FieldValues("SerialNumber", .SerialNumber, ModEnums.FieldType.Texto))
                FieldsValues.Add(New CLS_FieldValues("ValidFrom", .ValidFrom, ModEnums.FieldType.Fecha))
                FieldsValues.Add(New CLS_FieldValues("ValidTo", .ValidTo, ModEnums.FieldType.Fecha))
                FieldsValues.Add(New CLS_FieldValues("Data", .Data, ModEnums.FieldType.Texto))
                ' IIf evaluates both branches and stores True as 1 and False as 0 in a numeric
                ' field.
                FieldsValues.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), ModEnums.FieldType.Numero))
                FieldsValues.Add(New CLS_FieldValues("PfxPassword", .PfxPassword, ModEnums.FieldType.Texto))

                '20220902 Agregue estos dos campos en la tabla
                FieldsValues.Add(New CLS_FieldValues("Password", .Password, ModEnums.FieldType.Texto))
                FieldsValues.Add(New CLS_FieldValues("PrivateKeyLength", .PrivateKeyLength, ModEnums.FieldType.Numero))

            End With

            Dim NumDoc As Integer
            ' InsertinBook returns the num_doc of the new header row.
            NumDoc = Functions.InsertinBook(m_BookNamePrefix, FieldsValues, Nothing)
            ' Must be set before the four helpers, because each one builds its WHERE clause from
            ' CertificadoInfo.Id.
            CertificadoInfo.Id = NumDoc

            ' Order is: KeyConfigFile read from disk, PfxFile, CetificateFileBytes, then
            ' KeyFileBytes; each helper runs its own statement.
            InsertCertificadoFileToDb(CertificadoInfo)
            InsertCertificadoPfxFile(CertificadoInfo)
            InsertOriginalCertificadoFile(CertificadoInfo)
            InsertOriginalKeyFile(CertificadoInfo)

            Return NumDoc

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends num_doc plus the listed scalar fields to UpdateinBook for the row with this Id; the
    ''' binary columns filled by the Insert helpers are not touched here.
    ''' </summary>
    Public Function Update(CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            Dim FieldsValues As New List(Of CLS_FieldValues)
            With CertificadoInfo
                FieldsValues.Add(New CLS_FieldValues("num_doc", .Id, ModEnums.FieldType.Numero))
                FieldsValues.Add(New CLS_FieldValues("SerialNumber", .SerialNumber, ModEnums.FieldType.Texto))
                FieldsValues.Add(New CLS_FieldValues("ValidFrom", .ValidFrom, ModEnums.FieldType.Fecha))
                FieldsValues.Add(New CLS_FieldValues("ValidTo", .ValidTo, ModEnums.FieldType.Fecha))
                FieldsValues.Add(New CLS_FieldValues("Data", .Data, ModEnums.FieldType.Texto))
                FieldsValues.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), ModEnums.FieldType.Numero))
                FieldsValues.Add(New CLS_FieldValues("PfxPassword", .PfxPassword, ModEnums.FieldType.Texto))
                FieldsValues.Add(New CLS_FieldValues("PrivateKeyLength", .PrivateKeyLength, ModEnums.FieldType.Numero))


            End With
            ' The return value is whatever UpdateinBook reports.
            Return Functions.UpdateinBook(m_BookNamePrefix, FieldsValues, Nothing, CertificadoInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file named by ResultKeyFile and stores its bytes in KeyConfigFile of row
    ''' num_doc = Id. Nothing happens when the path is blank or the file is absent. The Integer
    ''' result is always 0, since Nothing converts to 0.
    ''' </summary>
    Private Function InsertCertificadoFileToDb(CertificadoInfo As CLS_CertificadoInfo) As Integer
        'Este proceso hace un update directo de la cadena y el bookname en la tabla correspondiente
        If CertificadoInfo.ResultKeyFile.Trim <> String.Empty And IO.File.Exists(CertificadoInfo.ResultKeyFile) Then
            Dim _mae As String
            Dim _Book As New CLS_MAESTRA
            With _Book
                .ConnectionString = ConnectionString
                _mae = .GetHeaderTableName(m_BookNamePrefix)
            End With

            Dim ms As New IO.FileStream(CertificadoInfo.ResultKeyFile, IO.FileMode.Open, IO.FileAccess.Read)
            ' The upper bound is Length - 1, so a 1024-byte file gives Bytes(1023), which holds
            ' 1024 elements; an empty file gives a zero-length array.
            Dim Bytes(ms.Length - 1) As Byte
            ms.Read(Bytes, 0, Bytes.Length)
            ms.Close()
            ms = Nothing

            Dim sQuery As String
            ' Only the table name and Id go into the text, for example "update T set
            ' KeyConfigFile=@KeyConfigFile where (num_doc=15)"; the bytes travel as a parameter.
            sQuery = String.Format("update {0} set {1}=@{1} where (num_doc={2})", _mae, "KeyConfigFile", CertificadoInfo.Id.ToString)

            ExecuteNonQuery(sQuery, New String() {"@KeyConfigFile"}, New Object() {Bytes})

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Inserta el registro para almacenar el archivo PFX en el servidor
    ''' </summary>
    Private Function InsertCertificadoPfxFile(CertificadoInfo As CLS_CertificadoInfo) As Integer
        ' When PfxFile is Nothing no statement runs, so the column keeps whatever the insert left
        ' in it.
        If CertificadoInfo.PfxFile IsNot Nothing Then
            Dim Table = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' The interpolated constants expand to "update T set PfxFile=@PfxFile where
            ' (num_doc=7)" for Id 7.
            Dim Query = $"update {Table} set {"PfxFile"}=@{"PfxFile"} where (num_doc={CertificadoInfo.Id.ToString})"
            ExecuteNonQuery(Query, {$"@{"PfxFile"}"}, {CertificadoInfo.PfxFile})


        End If
    End Function

    ''' <summary>
    ''' Runs whenever the info object exists, so CetificateFileBytes is sent even when it holds
    ''' Nothing.
    ''' </summary>
    Private Function InsertOriginalCertificadoFile(CertificadoInfo As CLS_CertificadoInfo) As Integer

        If CertificadoInfo IsNot Nothing Then
            Dim Table = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = $"UPDATE {Table} SET {"CetificateFileBytes"}=@{"CetificateFileBytes"} WHERE (num_doc={CertificadoInfo.Id.ToString})"
            ExecuteNonQuery(Query, {$"@{"CetificateFileBytes"}"}, {CertificadoInfo.CetificateFileBytes})


        End If
    End Function

    ''' <summary>
    ''' Same pattern as the certificate bytes, writing KeyFileBytes for the row num_doc = Id.
    ''' </summary>
    Private Function InsertOriginalKeyFile(CertificadoInfo As CLS_CertificadoInfo) As Integer
        If CertificadoInfo IsNot Nothing Then
            Dim Table = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            Dim Query = $"UPDATE {Table} SET {"KeyFileBytes"}=@{"KeyFileBytes"} WHERE (num_doc={CertificadoInfo.Id.ToString})"
            ExecuteNonQuery(Query, {$"@{"KeyFileBytes"}"}, {CertificadoInfo.KeyFileBytes})
        End If
    End Function

    ''' <summary>
    ''' Returns the first active row with num_doc &gt; 0 whose validity window covers InvoiceDate,
    ''' mapped through GetCertificado(DataRow), or Nothing when no row matches.
    ''' </summary>
    Public Function GetCertificadoActivo(ByVal InvoiceDate As Date) As CLS_CertificadoInfo

        Dim CertificadoInfo As CLS_CertificadoInfo = Nothing
        Try
            Dim _info As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim _mae = _info.GetHeaderTableName(m_BookNamePrefix)
            ' Both bounds are strict. For a certificate valid from 01/01/2024 00:00:00, an invoice
            ' dated exactly 01/01/2024 00:00:00 does not match. The date literal uses the ISO
            ' form yyyy-MM-ddTHH:mm:ss with the invariant culture, which the server reads the
            ' same way under any date format setting. The
            ' query has no ORDER BY, so when several active rows cover the date, which one is
            ' returned is not fixed here.
            Dim _reader_info = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where (num_doc>0) AND ACTIVE = 1 and ValidFrom < '{1}' and ValidTo > '{1}';", _mae, InvoiceDate.ToString("yyyy-MM-dd'T'HH':'mm':'ss", Globalization.CultureInfo.InvariantCulture)), Me.ConnectionString)

            ' No matching row leaves CertificadoInfo as Nothing, and Nothing is returned instead
            ' of an error.
            If _reader_info IsNot Nothing Then
                If _reader_info.Rows.Count > 0 Then
                    Dim myrow As DataRow = _reader_info.Rows(0)
                    CertificadoInfo = GetCertificado(myrow)
                End If
            End If
            Return CertificadoInfo

        Catch ex As Exception
            ' Any failure, including one from row mapping, is rethrown as a plain Exception whose
            ' message starts with the method name.
            Throw New Exception(String.Format("CLS_CertificadoDAO.GetCertificadoActivo: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Row must contain every column read below, so callers pass rows from select *;
    ''' DataColumnCollection lookups fall back to case-insensitive matching, so "serialNumber" finds
    ''' SerialNumber. A DBNull in one of the unguarded columns makes the assignment throw, and that
    ''' exception is wrapped by the Catch below.
    ''' </summary>
    Public Function GetCertificado(ByVal Row As DataRow) As CLS_CertificadoInfo
        Try
            If Row IsNot Nothing Then
                Dim CertificadoInfo As New CLS_CertificadoInfo
                CertificadoInfo.Id = Row("num_doc")
                CertificadoInfo.SerialNumber = Row("serialNumber")
                CertificadoInfo.ValidFrom = Row("validFrom")
                CertificadoInfo.ValidTo = Row("validTo")
                CertificadoInfo.Active = Row("active")
                CertificadoInfo.Data = Row("data")
                ' Binary columns and PrivateKeyLength may be NULL; in that case the info object
                ' keeps its default for that property.
                If Not IsDBNull(Row("PfxFile")) Then
                    CertificadoInfo.PfxFile = Row("PfxFile")
                End If
                If Not IsDBNull(Row("KeyFileBytes")) Then
                    CertificadoInfo.KeyFileBytes = Row("KeyFileBytes")
                End If
                If Not IsDBNull(Row("CetificateFileBytes")) Then
                    CertificadoInfo.CetificateFileBytes = Row("CetificateFileBytes")
                End If

                ' DBNull.ToString returns an empty string, so a NULL password becomes "" rather
                ' than throwing.
                CertificadoInfo.Password = Row("Password").ToString.Trim
                CertificadoInfo.PfxPassword = Row("PfxPassword").ToString.Trim
                If Not IsDBNull(Row("PrivateKeyLength")) Then
                    CertificadoInfo.PrivateKeyLength = Row("PrivateKeyLength")
                End If


                Return CertificadoInfo
            Else
                ' This exception is caught just below, so the caller sees this text prefixed with
                ' "CLS_CertificadoDAO.GetCertificado: ".
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_CertificadoDAO.GetCertificado: {0}", ex.Message)
            ' The message is written to the console before being rethrown.
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try


    End Function

    ''' <summary>
    ''' Looks up one row by num_doc; the Integer is formatted straight into the SQL. Returns Nothing
    ''' when no row exists.
    ''' </summary>
    Public Function GetCertificado(ByVal IdCertificado As Integer) As CLS_CertificadoInfo
        Dim CertificadoInfo As CLS_CertificadoInfo = Nothing
        Try
            Dim _info As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim _mae = _info.GetHeaderTableName(m_BookNamePrefix)
            Dim _reader_info = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc={1});", _mae, IdCertificado.ToString), Me.ConnectionString)
            If _reader_info IsNot Nothing Then
                If _reader_info.Rows.Count > 0 Then

                    Dim myrow As DataRow = _reader_info.Rows(0)
                    CertificadoInfo = GetCertificado(myrow)

                End If
            End If
            Return CertificadoInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Trims the serial and doubles single quotes, so AB'C becomes 'AB''C' inside the literal. With
    ''' top 1 and no ORDER BY, which of several rows sharing a serial comes back is not fixed.
    ''' </summary>
    Public Function GetCertificadoBySerial(ByVal SerialNumber As String) As CLS_CertificadoInfo
        Dim CertificadoInfo As CLS_CertificadoInfo = Nothing
        Try
            Dim _info As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim _mae = _info.GetHeaderTableName(m_BookNamePrefix)
            Dim _reader_info = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where (num_doc>0) and (SerialNumber='{1}');", _mae, SerialNumber.Trim.Replace("'", "''")), Me.ConnectionString)
            If _reader_info IsNot Nothing Then
                If _reader_info.Rows.Count > 0 Then

                    Dim myrow As DataRow = _reader_info.Rows(0)
                    CertificadoInfo = GetCertificado(myrow)

                End If
            End If
            Return CertificadoInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns all rows with num_doc &gt; 0 as a raw DataTable, binary columns included, without
    ''' mapping them.
    ''' </summary>
    Public Function GetCetificadosTable() As DataTable
        Try

            Dim _info As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim _mae = _info.GetHeaderTableName(m_BookNamePrefix)
            Dim _reader_info = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0);", _mae), Me.ConnectionString)
            Return _reader_info

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the KeyConfigFile bytes for the certificate's Id, or Nothing when the row is missing
    ''' or the column is NULL; the CType throws if the column holds something other than a byte
    ''' array.
    ''' </summary>
    Public Function GetCertificadoFileFromDb(ByVal CertificadoInfo As CLS_CertificadoInfo) As Byte()
        Dim Result() As Byte = Nothing
        Try
            Dim _info As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim _mae = _info.GetHeaderTableName(m_BookNamePrefix)
            Dim _FieldName = "KeyConfigFile"
            ' The column literal here must match _FieldName, which is used to read the value back.
            Dim loTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select {0} from {1} where (num_doc={2})", "KeyConfigFile", _mae, CertificadoInfo.Id), Me.ConnectionString)
            If loTable.Rows.Count > 0 Then
                If Not IsDBNull(loTable.Rows(0)(_FieldName)) Then
                    Dim bytes() As Byte = CType(loTable.Rows(0)(_FieldName), Byte())
                    If bytes IsNot Nothing Then

                        Try
                            Result = bytes
                            Exit Try
                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Adds to the header table any of ten expected columns that its schema lacks, in one ALTER
    ''' TABLE. The method also calls CheckFieldinTemplate for each field. Nothing is done unless the
    ''' schema has columns and dbconf_bloq yields an active document type above 0. The function
    ''' never sets a return value, so it returns 0.
    ''' </summary>
    Public Function CheckFields() As Integer
        Dim Template As DataTable
        Dim sChangesDetected = ""
        Try

            Template = GetHeaderTableSchema(m_BookNamePrefix)

            Dim result = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("select cve_doc from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", m_BookNamePrefix), Me.ConnectionString)
            ' A missing lookup result converts to 0, which skips the whole block; the conversion
            ' throws if the column is DBNull.
            Dim HeaderDocumentType As Integer = result
            If Not Template Is Nothing AndAlso Template.Columns.Count > 0 AndAlso HeaderDocumentType > 0 Then
                ' nOrd runs from 0 to 9 and gives each field its order position in
                ' CheckFieldinTemplate.
                Dim nOrd As Integer = 0

                Const FieldName1 As String = "SerialNumber"
                Dim sSQL1 As String = "[" & FieldName1 & "] varchar (20)"
                Dim msg1 As String = "Número de serie del certificado asignado por SAT."
                If Not Template.Columns.Contains(FieldName1) Then
                    ' The IIf omits the comma before the first definition, so a missing ValidTo
                    ' and Active build "[ValidTo] datetime, [Active] bit".
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL1, ", " & sSQL1))
                End If
                ' CheckFieldinTemplate is called for every field, whether or not its column was
                ' missing from the table.
                CheckFieldinTemplate(nOrd, FieldType.Texto, FieldName1, HeaderDocumentType, msg1, 10)

                nOrd += 1
                Const FieldName2 As String = "ValidFrom"
                Dim sSQL2 As String = "[" & FieldName2 & "] datetime"
                Dim msg2 As String = "Fecha de inicio de vigencia."
                If Not Template.Columns.Contains(FieldName2) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL2, ", " & sSQL2))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Fecha, FieldName2, HeaderDocumentType, msg2, 0)

                nOrd += 1
                Const FieldName3 As String = "ValidTo"
                Dim sSQL3 As String = "[" & FieldName3 & "] datetime"
                Dim msg3 As String = "Fecha de vencimiento del certificado."
                If Not Template.Columns.Contains(FieldName3) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL3, ", " & sSQL3))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Fecha, FieldName3, HeaderDocumentType, msg3, 0)

                nOrd += 1
                Const FieldName4 As String = "Active"
                Dim sSQL4 As String = "[" & FieldName4 & "] bit"
                Dim msg4 As String = "Status que indica si el certificado esta activo."
                If Not Template.Columns.Contains(FieldName4) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL4, ", " & sSQL4))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Numero, FieldName4, HeaderDocumentType, msg4, 0)

                nOrd += 1
                Const FieldName5 As String = "Data"
                Dim sSQL5 As String = "[" & FieldName5 & "] varchar(8000)"
                Dim msg5 As String = "Campo para almacenar los datos del certificado."
                If Not Template.Columns.Contains(FieldName5) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL5, ", " & sSQL5))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Texto, FieldName5, HeaderDocumentType, msg5, 8000)

                nOrd += 1
                Const FieldName6 As String = "PfxPassword"
                Dim sSQL6 As String = "[" & FieldName6 & "] nvarchar(50)"
                Dim msg6 As String = "Almacena la contraseña del certificado."
                If Not Template.Columns.Contains(FieldName6) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL6, ", " & sSQL6))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Texto, FieldName6, HeaderDocumentType, msg6, 50)

                nOrd += 1
                Const FieldName7 As String = "KeyFileBytes"
                ' The column is typed image to hold raw bytes, while the template entry is
                ' registered as Texto with length 50.
                Dim sSQL7 As String = "[" & FieldName7 & "] image"
                Dim msg7 As String = "Almacena el archivo del KEY."
                If Not Template.Columns.Contains(FieldName7) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL7, ", " & sSQL7))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Texto, FieldName7, HeaderDocumentType, msg7, 50)

                nOrd += 1
                Const FieldName8 As String = "CetificateFileBytes"
                Dim sSQL8 As String = "[" & FieldName8 & "] image"
                Dim msg8 As String = "Almacena la archivo del CER."
                If Not Template.Columns.Contains(FieldName8) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL8, ", " & sSQL8))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Texto, FieldName8, HeaderDocumentType, msg8, 50)

                nOrd += 1
                Const FieldName9 As String = "Password"
                Dim sSQL9 As String = "[" & FieldName9 & "] nvarchar(50)"
                Dim msg9 As String = "Almacena la llave privada"
                If Not Template.Columns.Contains(FieldName9) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL9, ", " & sSQL9))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Texto, FieldName9, HeaderDocumentType, msg9, 50)

                nOrd += 1
                Const FieldName10 As String = "PrivateKeyLength"
                Dim sSQL10 As String = "[" & FieldName10 & "] int"
                Dim msg10 As String = "Almacena la longitud de la llave privada" ' 20221103 Este debí cambiarlo a Numero de Tipo Entero
                If Not Template.Columns.Contains(FieldName10) Then
                    sChangesDetected &= CStr(IIf(sChangesDetected.Trim = "", sSQL10, ", " & sSQL10))
                End If
                CheckFieldinTemplate(nOrd, FieldType.Numero, FieldName10, HeaderDocumentType, msg10, 50) ' 20221103 Este debí cambiarlo a Numero de Tipo Entero

                ' Runs only when at least one column is missing; all missing columns are added in
                ' the single statement "alter table T add <list>".
                If sChangesDetected.Trim <> "" Then
                    With New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                        Dim sHTableName = .GetHeaderTableName(m_BookNamePrefix)
                        Dim sSQL As String = String.Format("alter table {0} add {1}", sHTableName, sChangesDetected)
                        PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sSQL, ConnectionString)
                    End With
                End If

            End If

        Catch eError As Exception
            Throw eError
        End Try
    End Function

    Public Shared Function CreateCertfSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
        Try

            Dim sql As String = Replace(My.Resources.CertfSATBulkInsert, "@@FilePath", completeLocalPath)
            If Not String.IsNullOrEmpty(sql) Then
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sql, CONFIG.SystemConnectionString, 999)
                Return True
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_CertificadoDAO.CreateCertfSATDatabaseTables: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Returns the SATsellos rows whose rfc equals emisorRFC; single quotes are doubled, so O'X
    ''' becomes 'O''X'.
    ''' </summary>
    Public Function GetCertificatesSATbyRFC(ByVal emisorRFC As String) As DataTable
        Try
            Dim SatButton As String = "SATsellos"
            Dim sSQL As String = String.Format("SELECT * FROM {0} WHERE rfc='{1}'", SatButton, Replace(emisorRFC, "'", "''"))
            Return Me.ExecuteDatatable(sSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoDAO.GetCertificatesSATbyRFC: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of SATsellos with no filter, through the base ExecuteDatatable with no
    ''' parameters.
    ''' </summary>
    Public Function GetListadoCertificatesSAT() As DataTable
        Try
            Dim SatButton As String = "SATsellos"
            Dim sSQL As String = "SELECT * FROM " & SatButton & ""
            Return Me.ExecuteDatatable(sSQL, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoDAO.GetListadoCertificatesSAT: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Adds the KeyConfigFile and PfxFile image columns only when INFORMATION_SCHEMA.COLUMNS lacks
    ''' them, so the method can run any number of times. CheckFields does not add these two columns,
    ''' yet InsertCertificadoFileToDb and InsertCertificadoPfxFile write them.
    ''' </summary>
    Public Sub AlterTableCertificateTable()

        Try

            Dim _book As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim T_Name As String = _book.GetHeaderTableName(BookName)

            Dim SQL As New StringBuilder
            SQL.AppendLine($"if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{T_Name}')and(column_name='{"KeyConfigFile"}'))) ")
            SQL.AppendLine("begin ")
            SQL.AppendLine($"     ALTER TABLE {T_Name} ADD {"KeyConfigFile"} image ")
            SQL.AppendLine("end")

            SQL.AppendLine($"if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{T_Name}')and(column_name='{"PfxFile"}'))) ")
            SQL.AppendLine("begin ")
            SQL.AppendLine($"     ALTER TABLE {T_Name} ADD {"PfxFile"} image ")
            SQL.AppendLine("end")
            ' Both guarded blocks run as one batch in a single call.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(SQL.ToString, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Checks for the table named by m_BookNameCertificadosSAT through the system connection
    ''' string.
    ''' </summary>
    Public Function SatCertificateTableExists() As Boolean
        Return PROCNASA.DataAccess.SqlHelper.TableExists(m_BookNameCertificadosSAT, SystemConnectionString)
    End Function

End Class
