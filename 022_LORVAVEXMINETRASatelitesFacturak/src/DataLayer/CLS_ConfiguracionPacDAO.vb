' Reads and writes the PAC configuration record kept in a "book" whose physical header table is
' looked up at run time through CLS_MAESTRA from BookName. The read methods run ad-hoc SQL through
' SqlHelper, take the first row with num_doc greater than zero (optionally filtered by Code), and
' map its columns onto CLS_ConfiguracionPacInfo. The DataRow overload is the shared mapper for the
' code-filtered read. The write methods build CLS_FieldValues lists and pass them to
' Functions.InsertinBook or UpdateinBook. UpdateCredentials targets the record by the ID, which
' the readers fill from NUM_DOC.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer
Public Class CLS_ConfiguracionPacDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Every method uses this book name, both to resolve the header table through CLS_MAESTRA and
    ''' to pass to Functions for inserts and updates.
    ''' </summary>
    Public Const BookName = "eFact_ConfigPAC"
    ''' <summary>
    ''' Returns Nothing when no row qualifies. A DBNull column leaves that property at its default.
    ''' Unlike the DataRow overload, this method never reads FHA_CAMBIO.
    ''' </summary>
    Public Function GetConfiguracionPAC() As CLS_ConfiguracionPacInfo
        Dim QueryH As String = ""
        Dim DtH As DataTable
        Dim DrH As DataRow
        Dim HTableName As String

        Dim ConfiguracionPACInfo As CLS_ConfiguracionPacInfo = Nothing

        Try

            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

            HTableName = objMaestra.GetHeaderTableName(BookName)
            ' A null or empty table name means the book could not be resolved, so the method stops
            ' before building SQL with an empty table identifier.
            If String.IsNullOrEmpty(HTableName) Then
                Throw New Exception(String.Format("No existe book {0}...", BookName))
            End If


            ' Rows with num_doc of zero or less are excluded. Top 1 has no ORDER BY, so when
            ' several rows qualify, the query does not decide which one is returned.
            QueryH = String.Format("select Top 1 * from {0} where (num_doc > 0);", HTableName)

            DtH = SqlHelper.ExecuteDatatable(QueryH, ConnectionString)

            If DtH IsNot Nothing And DtH.Rows.Count > 0 Then
                DrH = DtH.Rows(0)
                ConfiguracionPACInfo = New CLS_ConfiguracionPacInfo
                With ConfiguracionPACInfo
                    If Not IsDBNull(DrH("NUM_DOC")) Then .ID = CInt(DrH("NUM_DOC"))
                    If Not IsDBNull(DrH("UsuarioPAC")) Then .Usuario = DrH("UsuarioPAC").ToString
                    If Not IsDBNull(DrH("PasswordPAC")) Then .Password = DrH("PasswordPAC").ToString
                    If Not IsDBNull(DrH("EmisorRfc")) Then .EmisorRfc = DrH("EmisorRfc").ToString
                    If Not IsDBNull(DrH("EmisorNombre")) Then .EmisorNombre = DrH("EmisorNombre").ToString
                    If Not IsDBNull(DrH("EmisorEmail")) Then .EmisorEmail = DrH("EmisorEmail").ToString
                    ' CStr turns whatever type UltimaConsulta holds into text for LastConsultPen.
                    If Not IsDBNull(DrH("UltimaConsulta")) Then .LastConsultPen = CStr(DrH("UltimaConsulta"))

                End With

            End If

            Return ConfiguracionPACInfo
        Catch ex As Exception
            ' The exception is rethrown with its message unchanged, with no method-name prefix as
            ' the other methods add.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as the parameterless overload, but also restricted to rows whose Code column
    ''' equals pac_code.
    ''' </summary>
    Public Function GetConfiguracionPAC(ByVal pac_code As String) As CLS_ConfiguracionPacInfo
        Dim CnfPac As CLS_ConfiguracionPacInfo
        Try
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim strBookPrncNm As String
            strBookPrncNm = objMaestra.GetHeaderTableName(BookName)

            If String.IsNullOrEmpty(strBookPrncNm) Then
                Throw New Exception(String.Format("No existe book {0}...", BookName))
            End If

            ' Single quotes are doubled, so a code of O'X becomes 'O''X' in the literal. A Nothing
            ' code becomes '' and matches only rows whose Code is an empty string.
            Dim strQuery = String.Format("select Top 1 * from {0} where (num_doc > 0) and {1} = '{2}';", strBookPrncNm, "Code", If(pac_code, "").Replace("'", "''"))
            Dim dt As DataTable

            dt = SqlHelper.ExecuteDatatable(strQuery, Me.ConnectionString)

            If dt IsNot Nothing And dt.Rows.Count > 0 Then
                ' Mapping goes through the DataRow overload, so this path also picks up FHA_CAMBIO
                ' when the column exists.
                CnfPac = GetConfiguracionPAC(dt.Rows(0))
            Else
                CnfPac = Nothing
            End If

            Return CnfPac
        Catch ex As Exception
            ' Only the message text is carried over, prefixed with the method name.
            Throw New Exception(String.Format("GetConfiguracionPAC: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' A Nothing row yields Nothing. Any indexing or conversion error is rewrapped with the
    ''' method-name prefix.
    ''' </summary>
    Public Function GetConfiguracionPAC(ByVal row As DataRow) As CLS_ConfiguracionPacInfo
        Dim ConfiguracionPACInfo As CLS_ConfiguracionPacInfo
        Try

            ConfiguracionPACInfo = Nothing
            If row IsNot Nothing Then
                ConfiguracionPACInfo = New CLS_ConfiguracionPacInfo
                With ConfiguracionPACInfo
                    If Not IsDBNull(row("NUM_DOC")) Then .ID = CInt(row("NUM_DOC"))
                    If Not IsDBNull(row("UsuarioPAC")) Then .Usuario = row("UsuarioPAC").ToString
                    If Not IsDBNull(row("PasswordPAC")) Then .Password = row("PasswordPAC").ToString
                    If Not IsDBNull(row("EmisorRfc")) Then .EmisorRfc = row("EmisorRfc").ToString
                    If Not IsDBNull(row("EmisorNombre")) Then .EmisorNombre = row("EmisorNombre").ToString
                    If Not IsDBNull(row("EmisorEmail")) Then .EmisorEmail = row("EmisorEmail").ToString
                    If Not IsDBNull(row("UltimaConsulta")) Then .LastConsultPen = CStr(row("UltimaConsulta"))

                    ' FHA_CAMBIO is checked with Columns.Contains, so a row without that column
                    ' still maps. The other columns are indexed directly, and a missing one
                    ' throws.
                    If row.Table.Columns.Contains("FHA_CAMBIO") Then
                        If Not IsDBNull(row("FHA_CAMBIO")) Then .FechaCambio = CDate(row("FHA_CAMBIO"))

                    End If

                End With
            End If
            Return ConfiguracionPACInfo
        Catch ex As Exception
            Throw New Exception(String.Format("GetConfiguracionPAC: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes the issuer data, the IsRegistered flag, UltimaConsulta and Code, but no user or
    ''' password. The return value is whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
        Try
            If ConfiguracionPacInfo IsNot Nothing Then
                Dim Fields As New List(Of CLS_FieldValues)
                With ConfiguracionPacInfo
                    Fields.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc))
                    Fields.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre))
                    Fields.Add(New CLS_FieldValues("EmisorEmail", .EmisorEmail))
                    ' The Boolean is stored as numeric text: True becomes "1" and False becomes
                    ' "0".
                    Fields.Add(New CLS_FieldValues("IsRegistered", CStr(If(.IsRegistered, 1, 0)), ModEnums.FieldType.Numeric))
                    Fields.Add(New CLS_FieldValues("UltimaConsulta", .LastConsultPen))

                    Fields.Add(New CLS_FieldValues("Code", .Code))
                End With
                ' This call omits the connection string, unlike InsertCredentials and
                ' UpdateCredentials, which pass ConnectionString explicitly.
                Return Functions.InsertinBook(BookName, Fields, Nothing)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If

        Catch ex As Exception
            Dim errMsg As String = String.Format("CLS_ConfiguracionPacDAO.Insert: {0}", ex.Message)
            Throw New Exception(errMsg)

        End Try
    End Function

    Public Function Update(ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the num_doc of a qualifying row, or 0 when none exists, so a caller can tell whether
    ''' a configuration record is present.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim objMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim HTableName = objMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HTableName) Then
                Dim QueryH As New StringBuilder
                ' The T-SQL IF EXISTS/ELSE form always produces one result row. ExecuteScalar
                ' therefore gets either a num_doc or 0, and CInt converts it.
                QueryH.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", HTableName))
                QueryH.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HTableName))
                QueryH.AppendLine("else")
                QueryH.AppendLine("select 0;")
                Return CInt(SqlHelper.ExecuteScalar(QueryH.ToString, Me.ConnectionString))
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If

        Catch ex As Exception
            Dim errMsg = String.Format("CLS_ConfiguracionPacDAO.GetDocumentId: {0}", ex.Message)
            ' The message is echoed to the console before being rethrown.
            Console.WriteLine(errMsg)
            Throw New Exception(errMsg)
        End Try

    End Function

    ''' <summary>
    ''' Inserts a new record carrying the credentials, issuer identity and Code. FHA_CAMBIO is
    ''' included only when it holds a usable date.
    ''' </summary>
    Public Function InsertCredentials(ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
        Try
            If ConfiguracionPacInfo IsNot Nothing Then
                Dim MinDate = New DateTime(1900, 1, 1)
                Dim Fields As New List(Of CLS_FieldValues)
                With ConfiguracionPacInfo
                    ' A Date left at its default (year 1) is earlier than 1900-01-01, so the
                    ' FHA_CAMBIO field is left out of the insert rather than written.
                    If .FechaCambio >= MinDate Then
                        ' Uses the 24-hour invariant-style pattern, so 2:05:09 PM is written as
                        ' 14:05:09.
                        Fields.Add(New CLS_FieldValues("FHA_CAMBIO", .FechaCambio.ToString("yyyy-MM-dd HH:mm:ss"), ModEnums.FieldType.Fecha))
                    End If
                    Fields.Add(New CLS_FieldValues("Code", .Code))
                    Fields.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc))
                    Fields.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre))
                    Fields.Add(New CLS_FieldValues("UsuarioPAC", .Usuario))
                    Fields.Add(New CLS_FieldValues("PasswordPAC", .Password))
                End With
                Return Functions.InsertinBook(BookName, Fields, Nothing, ConnectionString)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If

        Catch ex As Exception
            Dim errMsg As String = String.Format("CLS_ConfiguracionPacDAO.Insert: {0}", ex.Message)
            Throw New Exception(errMsg)

        End Try
    End Function

    ''' <summary>
    ''' Rewrites Code, issuer RFC and name, user and password on an existing record. FHA_CAMBIO and
    ''' the email are not touched.
    ''' </summary>
    Public Function UpdateCredentials(ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
        Try
            If ConfiguracionPacInfo IsNot Nothing Then
                Dim Fields As New List(Of CLS_FieldValues)
                With ConfiguracionPacInfo
                    Fields.Add(New CLS_FieldValues("Code", .Code))
                    Fields.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc))
                    Fields.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre))
                    Fields.Add(New CLS_FieldValues("UsuarioPAC", .Usuario))
                    Fields.Add(New CLS_FieldValues("PasswordPAC", .Password))
                End With
                ' ConfiguracionPacInfo.ID selects the record to update. The readers set ID from
                ' NUM_DOC, and GetDocumentId returns the same kind of number.
                Return Functions.UpdateinBook(BookName, Fields, Nothing, ConfiguracionPacInfo.ID, ConnectionString)
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If

        Catch ex As Exception
            Dim errMsg As String = String.Format("CLS_ConfiguracionPacDAO.Insert: {0}", ex.Message)
            Throw New Exception(errMsg)

        End Try
    End Function
End Class
End Namespace
