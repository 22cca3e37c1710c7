' Stores and reads certificate records in a header table whose real name comes from
' CLS_MAESTRA.GetHeaderTableName, given the eFact_Certificates prefix. Insert writes the scalar
' fields through InsertinBook and copies the returned document number into the info object's Id.
' It then fills the binary columns with separate parameterised UPDATEs keyed on num_doc, so the Id
' must be set before those steps run. The readers build a SELECT, take the first row and map it
' through GetCertificado(DataRow). CheckFields and AlterTableCertificateTable add missing columns
' to the header table, and a second group of methods reads a separate SATsellos table.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions

Public Class CLS_CertificadoDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Passed to GetHeaderTableName to find the physical table. CheckFields also matches it against
    ''' des_bloq in dbconf_bloq to find the book's id.
    ''' </summary>
    Private Const m_BookNamePrefix As String = "eFact_Certificates"
    ''' <summary>
    ''' Used only by SatCertificateTableExists. The two SATsellos query methods write the table name
    ''' as a literal instead of using this constant.
    ''' </summary>
    Private Const m_BookNameCertificadosSAT As String = "SATSellos"

    ''' <summary>
    ''' The property is declared without a type, so callers receive the prefix as Object.
    ''' </summary>
    Public Shared ReadOnly Property BookName
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Public Shared ReadOnly Property BookNameSatSellos
        Get
            Return m_BookNameCertificadosSAT
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns the new document number. Password is written here, but Update never writes it, so
    ''' the stored value stays as inserted by this method.
    ''' </summary>
    Public Function Insert(CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            Dim iDoc As Integer
            Dim Header As New List(Of CLS_FieldValues)
            With CertificadoInfo
                Header.Add(New CLS_FieldValues("SerialNumber", .SerialNumber))
                Header.Add(New CLS_FieldValues("ValidFrom", .ValidFrom, FieldType.Fecha))
                Header.Add(New CLS_FieldValues("ValidTo", .ValidTo, FieldType.Fecha))
                Header.Add(New CLS_FieldValues("Data", .Data))
                ' IIf returns Object, so Active is stored as the number 1 or 0 rather than as a
                ' Boolean.
                Header.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), FieldType.Numero))
                Header.Add(New CLS_FieldValues("PfxPassword", .PfxPassword))
                Header.Add(New CLS_FieldValues("Password", .Password))
                Header.Add(New CLS_FieldValues("PrivateKeyLength", .PrivateKeyLength, FieldType.Numero))
            End With
            ' The Id is assigned before the four helpers run, because each one updates the row
            ' WHERE num_doc equals CertificadoInfo.Id. Without it they would target whatever Id
            ' the object held before.
            iDoc = InsertinBook(m_BookNamePrefix, Header)
            CertificadoInfo.Id = iDoc
            ' Each binary column is written by its own statement after the header row exists. If
            ' one of them fails, the exception propagates and the row keeps the columns already
            ' written.
            InsertCertificadoFileToDb(CertificadoInfo)
            InsertCertificadoPfxFile(CertificadoInfo)
            InsertOriginalCertificadoFile(CertificadoInfo)
            InsertOriginalKeyFile(CertificadoInfo)
            Return iDoc
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends num_doc in the field list and also passes the Id to UpdateinBook. Password and all
    ''' binary columns are left untouched, so changing the key or certificate files needs Insert or
    ''' direct column updates.
    ''' </summary>
    Public Function Update(CertificadoInfo As CLS_CertificadoInfo) As Integer
        Try
            Dim Header As New List(Of CLS_FieldValues)
            With CertificadoInfo
                Header.Add(New CLS_FieldValues("num_doc", .Id, FieldType.Numero))
                Header.Add(New CLS_FieldValues("SerialNumber", .SerialNumber))
                Header.Add(New CLS_FieldValues("ValidFrom", .ValidFrom, FieldType.Fecha))
                Header.Add(New CLS_FieldValues("ValidTo", .ValidTo, FieldType.Fecha))
                Header.Add(New CLS_FieldValues("Data", .Data))
                Header.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), FieldType.Numero))
                Header.Add(New CLS_FieldValues("PfxPassword", .PfxPassword))
                Header.Add(New CLS_FieldValues("PrivateKeyLength", .PrivateKeyLength, FieldType.Numero))
            End With
            Return UpdateinBook(m_BookNamePrefix, Header, Nothing, CertificadoInfo.Id)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the file named by ResultKeyFile from disk and stores its bytes in KeyConfigFile. It
    ''' does nothing when the path is blank or the file does not exist. ResultKeyFile must not be
    ''' Nothing, because Trim is called on it first. The Integer result is never assigned.
    ''' </summary>
    Private Function InsertCertificadoFileToDb(CertificadoInfo As CLS_CertificadoInfo) As Integer
        If CertificadoInfo.ResultKeyFile.Trim <> String.Empty And System.IO.File.Exists(CertificadoInfo.ResultKeyFile) Then
            Dim Bookbuilder As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilder.GetHeaderTableName(m_BookNamePrefix)
            Dim Stream As New System.IO.FileStream(CertificadoInfo.ResultKeyFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            ' VB array bounds are inclusive, so Length - 1 gives exactly Length elements; a
            ' 1,200-byte file yields indices 0 to 1199.
            Dim ImageData(Stream.Length - 1) As Byte
            Dim lReturn As Integer
            lReturn = Stream.Read(ImageData, 0, ImageData.Length)
            Stream.Close()
            ' The column name serves both as the column and as the parameter name, for example
            ' "update T set KeyConfigFile=@KeyConfigFile where (num_doc=5)". Only the Id is
            ' formatted into the text, and the file bytes travel as a parameter.
            Dim strSQL As String = String.Format("update {0} set {1}=@{1} where (num_doc={2})", TableName, "KeyConfigFile", CertificadoInfo.Id.ToString)
            Dim paramName() As String = {"@KeyConfigFile"}
            Dim paramvalue() As Object = {ImageData}
            lReturn = ExecuteNonQuery(strSQL, paramName, paramvalue)
        End If
    End Function

    ''' <summary>
    ''' Guarded on the byte array itself, so a certificate inserted without a PFX keeps the column
    ''' as it was after InsertinBook.
    ''' </summary>
    Private Function InsertCertificadoPfxFile(CertificadoInfo As CLS_CertificadoInfo) As Integer
        If CertificadoInfo.PfxFile IsNot Nothing Then
            Dim Bookbuilder As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilder.GetHeaderTableName(m_BookNamePrefix)
            Dim strSQL As String = String.Format("update {0} set {1}=@{1} where (num_doc={2})", TableName, "PfxFile", CertificadoInfo.Id.ToString)
            Dim paramName() As String = {String.Format("@{0}", "PfxFile")}
            Dim paramvalue() As Object = {CertificadoInfo.PfxFile}
            Dim lReturn As Integer = ExecuteNonQuery(strSQL, paramName, paramvalue)
        End If
    End Function

    Private Function InsertOriginalCertificadoFile(CertificadoInfo As CLS_CertificadoInfo) As Integer
        ' Unlike the PFX step, this tests only the info object, not CetificateFileBytes, so the
        ' UPDATE runs even when that array is Nothing. The column name spelling must match the one
        ' used in CheckFields and GetCertificado.
        If CertificadoInfo IsNot Nothing Then
            Dim Bookbuilder As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilder.GetHeaderTableName(m_BookNamePrefix)
            Dim strSQL As String = String.Format("UPDATE {0} SET {1}=@{1} WHERE (num_doc={2})", TableName, "CetificateFileBytes", CertificadoInfo.Id.ToString)
            Dim paramName() As String = {String.Format("@{0}", "CetificateFileBytes")}
            Dim paramvalue() As Object = {CertificadoInfo.CetificateFileBytes}
            Dim lReturn As Integer = ExecuteNonQuery(strSQL, paramName, paramvalue)
        End If
    End Function

    ''' <summary>
    ''' Same pattern as the certificate file step, writing KeyFileBytes for the row whose num_doc
    ''' equals the Id.
    ''' </summary>
    Private Function InsertOriginalKeyFile(CertificadoInfo As CLS_CertificadoInfo) As Integer
        If CertificadoInfo IsNot Nothing Then
            Dim Bookbuilder As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilder.GetHeaderTableName(m_BookNamePrefix)
            Dim strSQL As String = String.Format("UPDATE {0} SET {1}=@{1} WHERE (num_doc={2})", TableName, "KeyFileBytes", CertificadoInfo.Id.ToString)
            Dim paramName() As String = {String.Format("@{0}", "KeyFileBytes")}
            Dim paramvalue() As Object = {CertificadoInfo.KeyFileBytes}
            Dim lReturn As Integer = ExecuteNonQuery(strSQL, paramName, paramvalue)
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when no active certificate covers InvoiceDate. Any failure is rethrown as a
    ''' plain Exception carrying only the prefixed message, so the original exception type is not
    ''' kept.
    ''' </summary>
    Public Function GetCertificadoActivo(InvoiceDate As DateTime) As CLS_CertificadoInfo
        Dim Certificado As CLS_CertificadoInfo = Nothing
        Try
            Dim Bookbuilter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilter.GetHeaderTableName(m_BookNamePrefix)
            ' Both date bounds are strict, so a certificate is not picked on the exact instant of
            ' its ValidFrom or ValidTo. The date is sent in the ISO form yyyy-MM-ddTHH:mm:ss, which
            ' the server reads the same way under any date format setting. With no ORDER BY,
            ' which of several overlapping active certificates comes back is not fixed. Nothing is
            ' returned when none matches.
            Dim sqlCmd As String = String.Format("select top 1 * from {0} where (num_doc>0) AND ACTIVE = 1 and ValidFrom < '{1}' and ValidTo > '{1}';", TableName, InvoiceDate.ToString("yyyy-MM-dd'T'HH':'mm':'ss", Globalization.CultureInfo.InvariantCulture))

            Dim oDt As DataTable = SqlHelper.ExecuteDatatable(sqlCmd, Me.ConnectionString)
            ' Only the first row is mapped, and a null or empty table leaves the result as
            ' Nothing.
            If oDt IsNot Nothing AndAlso oDt.Rows.Count > 0 Then
                Dim oRow As DataRow = oDt.Rows(0)
                Certificado = GetCertificado(oRow)
            End If
            Return Certificado
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoDAO.GetCertificadoActivo: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Maps a row that must contain every column named below, which select * on the header table
    ''' provides; a missing column makes the indexer throw. CInt, CStr, CDate and CBool throw on
    ''' DBNull, so those columns must hold values. The binary columns and PrivateKeyLength are
    ''' checked for DBNull and keep their defaults when empty. KeyConfigFile is not mapped;
    ''' GetCertificadoFileFromDb reads it separately.
    ''' </summary>
    Public Function GetCertificado(Row As DataRow) As CLS_CertificadoInfo
        Try
            If Row IsNot Nothing Then
                Dim CertificadoInfo As New CLS_CertificadoInfo
                CertificadoInfo.Id = CInt(Row("num_doc"))
                CertificadoInfo.SerialNumber = CStr(Row("serialNumber"))
                CertificadoInfo.ValidFrom = CDate(Row("validFrom"))
                CertificadoInfo.ValidTo = CDate(Row("validTo"))
                CertificadoInfo.Active = CBool(Row("active"))
                CertificadoInfo.Data = CStr(Row("data"))
                If Not IsDBNull(Row("PfxFile")) Then
                    CertificadoInfo.PfxFile = CType(Row("PfxFile"), Byte())
                End If
                If Not IsDBNull(Row("KeyFileBytes")) Then
                    CertificadoInfo.KeyFileBytes = CType(Row("KeyFileBytes"), Byte())
                End If
                If Not IsDBNull(Row("CetificateFileBytes")) Then
                    CertificadoInfo.CetificateFileBytes = CType(Row("CetificateFileBytes"), Byte())
                End If
                ' ToString turns DBNull into an empty string, so the two password fields come back
                ' as "" rather than failing when empty.
                CertificadoInfo.Password = Row("Password").ToString.Trim()
                CertificadoInfo.PfxPassword = Row("PfxPassword").ToString.Trim()
                If Not IsDBNull(Row("PrivateKeyLength")) Then CertificadoInfo.PrivateKeyLength = CInt(Row("PrivateKeyLength"))

                Return CertificadoInfo
            Else
                ' This throw is caught by the handler below, which wraps it again with the method
                ' prefix and writes it to the console.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            Dim MessageError As String = String.Format("CLS_CertificadoDAO.GetCertificado: {0}", ex.Message)
            Console.WriteLine(MessageError)
            Throw New Exception(MessageError)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this num_doc. The Integer is formatted directly into the
    ''' statement.
    ''' </summary>
    Public Function GetCertificado(IdCertificado As Integer) As CLS_CertificadoInfo
        Dim Certificado As CLS_CertificadoInfo = Nothing
        Try
            Dim Bookbuilter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilter.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlCmd As String = String.Format("select * from {0} where (num_doc={1});", TableName, IdCertificado.ToString)

            Dim oDt As DataTable = SqlHelper.ExecuteDatatable(sqlCmd, Me.ConnectionString)
            If oDt IsNot Nothing AndAlso oDt.Rows.Count > 0 Then
                Dim oRow As DataRow = oDt.Rows(0)
                Certificado = GetCertificado(oRow)
            End If
            Return Certificado
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetCertificadoBySerial(SerialNumber As String) As CLS_CertificadoInfo
        Dim Certificado As CLS_CertificadoInfo = Nothing
        Try
            Dim Bookbuilter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilter.GetHeaderTableName(m_BookNamePrefix)
            ' The serial is trimmed and its single quotes are doubled before it goes into the
            ' literal. Rows with num_doc of zero or below are never matched. With top 1 and no
            ' ORDER BY, duplicate serials return an unspecified row.
            Dim sqlCmd As String = String.Format("select top 1 * from {0} where (num_doc>0) and (SerialNumber='{1}');", TableName, SerialNumber.Trim.Replace("'", "''"))

            Dim oDt As DataTable = SqlHelper.ExecuteDatatable(sqlCmd, Me.ConnectionString)
            If oDt IsNot Nothing AndAlso oDt.Rows.Count > 0 Then
                Dim oRow As DataRow = oDt.Rows(0)
                Certificado = GetCertificado(oRow)
            End If
            Return Certificado
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw rows with num_doc above zero, unmapped, for callers that need the whole
    ''' list; each row can be passed to GetCertificado(DataRow).
    ''' </summary>
    Public Function GetCetificadosTable() As DataTable
        Try
            Dim Bookbuilter As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilter.GetHeaderTableName(m_BookNamePrefix)
            Dim sqlCmd As String = String.Format("select * from {0} where (num_doc>0);", TableName)
            Return SqlHelper.ExecuteDatatable(sqlCmd, Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Only CertificadoInfo.Id is used, so the object must not be Nothing. The result is Nothing
    ''' when the row is missing or KeyConfigFile is DBNull; otherwise it is the stored byte array as
    ''' written by InsertCertificadoFileToDb.
    ''' </summary>
    Public Function GetCertificadoFileFromDb(CertificadoInfo As CLS_CertificadoInfo) As Byte()
        Dim FileBytes As Byte() = Nothing
        Try
            Dim Bookbuilder As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilder.GetHeaderTableName(m_BookNamePrefix)
            Dim ColumnName As String = "KeyConfigFile"
            Dim sqlCmd As String = String.Format("select {0} from {1} where (num_doc={2})", "KeyConfigFile", TableName, CertificadoInfo.Id)

            Dim dTable As DataTable = SqlHelper.ExecuteDatatable(sqlCmd, Me.ConnectionString)
            If dTable.Rows.Count > 0 Then
                If Not IsDBNull(dTable.Rows(0)(ColumnName)) Then
                    Dim Data As Byte() = CType(dTable.Rows(0)(ColumnName), Byte())
                    If Data IsNot Nothing Then
                        Try
                            FileBytes = Data
                        Catch ex As Exception
                            Dim s = Nothing
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return FileBytes
    End Function

    ''' <summary>
    ''' Makes sure ten columns exist in the header table and are registered in the book template. It
    ''' does this only when the schema has columns and dbconf_bloq holds an active (estatus 'A')
    ''' entry for the prefix. KeyConfigFile and PfxFile are not covered here;
    ''' AlterTableCertificateTable adds those.
    ''' </summary>
    Public Function CheckFields() As Integer
        Dim ret As Integer
        Dim ColNames As String = ""
        Dim sColName As String
        Dim sColStatement As String
        Dim sColCaption As String
        Dim Position As Integer
        ' The schema is fetched outside the Try, so a failure here propagates directly rather than
        ' through the catch below.
        Dim BookSchema As DataTable = GetHeaderTableSchema(m_BookNamePrefix)
        Try
            Dim strSQL As String = String.Format("select cve_doc from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", m_BookNamePrefix)
            ' If the scalar query yields Nothing, CType produces 0 and the whole block is skipped.
            Dim BookId As Integer = CType(SqlHelper.ExecuteScalar(strSQL, ConnectionString), Integer)

            If BookSchema IsNot Nothing AndAlso BookSchema.Columns.Count > 0 AndAlso BookId > 0 Then
                ' Position runs from 0 for SerialNumber to 9 for PrivateKeyLength. The order of
                ' the blocks sets each field's template position, so inserting a block shifts
                ' every later one.
                Position = 0

                sColName = "SerialNumber"
                sColStatement = String.Format("[{0}] varchar (20)", sColName)
                sColCaption = "Número de serie del certificado asignado por SAT."
                ' Missing definitions are collected into one comma-separated list. For example, if
                ' only ValidFrom and Active were absent, ColNames would end as "[ValidFrom]
                ' datetime, [Active] bit".
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                ' Called for every column, whether or not it was just added, so the template entry
                ' is checked even for existing columns.
                CheckFieldinTemplate(Position, FieldType.Texto, sColName, BookId, sColCaption, 10)
                Position += 1

                sColName = "ValidFrom"
                sColStatement = "[" & sColName & "] datetime"
                sColCaption = "Fecha de inicio de vigencia."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Fecha, sColName, BookId, sColCaption)
                Position += 1

                sColName = "ValidTo"
                sColStatement = "[" & sColName & "] datetime"
                sColCaption = "Fecha de vencimiento del certificado."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Fecha, sColName, BookId, sColCaption)
                Position += 1

                sColName = "Active"
                sColStatement = "[" & sColName & "] bit"
                sColCaption = "Status que indica si el certificado esta activo."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Numero, sColName, BookId, sColCaption)
                Position += 1

                sColName = "Data"
                sColStatement = "[" & sColName & "] varchar(8000)"
                sColCaption = "Campo para almacenar los datos del certificado."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Texto, sColName, BookId, sColCaption, 8000)
                Position += 1

                sColName = "PfxPassword"
                sColStatement = "[" & sColName & "] nvarchar(50)"
                sColCaption = "Almacena la contraseña del certificado."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Texto, sColName, BookId, sColCaption, 50)
                Position += 1

                ' The image column is registered in the template as Texto with length 50, while
                ' the table column itself is created as image.
                sColName = "KeyFileBytes"
                sColStatement = "[" & sColName & "] image"
                sColCaption = "Almacena el archivo del KEY."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Texto, sColName, BookId, sColCaption, 50)
                Position += 1

                sColName = "CetificateFileBytes"
                sColStatement = "[" & sColName & "] image"
                sColCaption = "Almacena la archivo del CER."
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Texto, sColName, BookId, sColCaption, 50)
                Position += 1

                sColName = "Password"
                sColStatement = "[" & sColName & "] nvarchar(50)"
                sColCaption = "Almacena la llave privada"
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                CheckFieldinTemplate(Position, FieldType.Texto, sColName, BookId, sColCaption, 50)
                Position += 1

                sColName = "PrivateKeyLength"
                sColStatement = "[" & sColName & "] int"
                sColCaption = "Almacena la longitud de la llave privada"
                If Not BookSchema.Columns.Contains(sColName) Then ColNames = ColNames & IIf(ColNames.Trim = "", sColStatement, ", " & sColStatement)
                ' Last column, so Position is not advanced after it.
                CheckFieldinTemplate(Position, FieldType.Numero, sColName, BookId, sColCaption, 50)

                ' All missing columns are added in a single ALTER TABLE, for example "alter table
                ' T add [ValidFrom] datetime, [Active] bit". Nothing runs when the schema already
                ' had them all.
                If ColNames.Trim <> "" Then
                    Dim Bookbuildeer As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim BookTable As String = Bookbuildeer.GetHeaderTableName(m_BookNamePrefix)
                    strSQL = String.Format("alter table {0} add {1}", BookTable, ColNames)
                    SqlHelper.ExecuteNonQuery(strSQL, ConnectionString)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Shared Function CreateCertfSATDatabaseTables(completeLocalPath As String) As Boolean
        Try
            Dim response As Boolean = False
            Dim strSQL As String
            strSQL = Replace(My.Resources.CertfSATBulkInsert, "@@FilePath", completeLocalPath)
            If Not String.IsNullOrEmpty(strSQL) Then
                SqlHelper.ExecuteNonQuery(strSQL, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 999)
                response = True
            End If
            Return response
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_CertificadoDAO.CreateCertfSATDatabaseTables: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' The RFC has its single quotes doubled before it is placed in the literal. The query runs
    ''' through the inherited ExecuteDatatable with no parameter arrays.
    ''' </summary>
    Public Function GetCertificatesSATbyRFC(emisorRFC As String) As DataTable
        Try
            Dim TableName As String = "SATsellos"
            Dim sqlCmd As String = String.Format("SELECT * FROM {0} WHERE rfc='{1}'", TableName, Replace(emisorRFC, "'", "''"))
            Return ExecuteDatatable(sqlCmd, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoDAO.GetCertificatesSATbyRFC: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns every row of SATsellos without a filter, through the same inherited helper as the
    ''' RFC lookup.
    ''' </summary>
    Public Function GetListadoCertificatesSAT() As DataTable
        Try
            Dim TableName As String = "SATsellos"
            Dim sqlCmd As String = "SELECT * FROM " & TableName & ""
            Return ExecuteDatatable(sqlCmd, Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_CertificadoDAO.GetListadoCertificatesSAT: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Adds the KeyConfigFile and PfxFile image columns that the Insert helpers and
    ''' GetCertificadoFileFromDb write and read. It needs to have run before those statements touch
    ''' the columns, because they name them directly.
    ''' </summary>
    Public Sub AlterTableCertificateTable()
        Try
            Dim Bookbuilder As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Bookbuilder.GetHeaderTableName(BookName)
            Dim strSQL As New System.Text.StringBuilder
            ' Each column is added only when INFORMATION_SCHEMA does not list it yet, so the batch
            ' can run again without error. The check and the ALTER both run on this object's
            ' connection string, where the table lives.
            strSQL.AppendLine(String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) ", TableName, "KeyConfigFile"))
            strSQL.AppendLine("begin ")
            strSQL.AppendLine(String.Format("     ALTER TABLE {0} ADD {1} image ", TableName, "KeyConfigFile"))
            strSQL.AppendLine("end")
            strSQL.AppendLine(String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) ", TableName, "PfxFile"))
            strSQL.AppendLine("begin ")
            strSQL.AppendLine(String.Format("     ALTER TABLE {0} ADD {1} image ", TableName, "PfxFile"))
            strSQL.AppendLine("end")
            SqlHelper.ExecuteNonQuery(strSQL.ToString, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Checks for the SATSellos table on the system connection string, the same connection that
    ''' CreateCertfSATDatabaseTables runs its script on.
    ''' </summary>
    Public Function SatCertificateTableExists() As Boolean
        Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.TableExists(m_BookNameCertificadosSAT, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
    End Function

End Class
