' Reads and writes configuration records kept in the book named by BookName, mapping table columns
' to and from CLS_ConfiguracionPacInfo. Every read first resolves the book's header table name
' through CLS_MAESTRA and then queries it with SqlHelper, keeping only rows whose num_doc is
' positive. Reads either fetch the first such row or one matched by its Code column; the DataRow
' overload holds the mapping that the Code lookup reuses. Writes build a list of CLS_FieldValues
' and hand it to the inherited InsertinBook or UpdateinBook. Most failures are rethrown as a plain
' Exception whose message is prefixed with the method name.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess


Namespace DataLayer
    ''' <summary>
    ''' Relies on the base class for ConnectionString and for the InsertinBook and UpdateinBook
    ''' helpers used by the write methods.
    ''' </summary>
    Public Class CLS_ConfiguracionPacDAO
        Inherits CLS_BaseDataObject


        ''' <summary>
        ''' Single source of the book name: every lookup of the header table and every insert or
        ''' update goes through this constant, so changing it redirects all methods together.
        ''' </summary>
        Public Const BookName As String = "eFact_ConfigPAC"

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row has a positive num_doc. Unlike the DataRow overload, this
        ''' mapping never reads FHA_CAMBIO, so FechaCambio stays at its default here.
        ''' </summary>
        Public Function GetConfiguracionPAC() As CLS_ConfiguracionPacInfo
            Dim _ConfiguracionPacInfo As CLS_ConfiguracionPacInfo = Nothing
            Try
                ' A null or empty name means the book is not defined for this connection, so the
                ' method stops before building SQL with an empty table name.
                Dim _tableName = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(_tableName) Then
                    Throw New Exception($"No existe book {BookName}...")
                End If

                ' The num_doc > 0 filter keeps only rows with a positive document number, and Top
                ' 1 limits the result to a single row.
                Dim _dt As DataTable = SqlHelper.ExecuteDatatable($"select Top 1 * from {_tableName} where (num_doc > 0);", ConnectionString)

                If _dt IsNot Nothing And _dt.Rows.Count > 0 Then
                    Dim _Row As DataRow = _dt.Rows(0)
                    _ConfiguracionPacInfo = New CLS_ConfiguracionPacInfo()
                    With _ConfiguracionPacInfo
                        ' Each column is checked with IsDBNull before conversion because a DBNull
                        ' value would make CInt throw; skipped columns leave the property at its
                        ' default.
                        If Not IsDBNull(_Row("NUM_DOC")) Then
                            .ID = CInt(_Row("NUM_DOC"))
                        End If
                        If Not IsDBNull(_Row("UsuarioPAC")) Then
                            .Usuario = _Row("UsuarioPAC").ToString()
                        End If
                        If Not IsDBNull(_Row("PasswordPAC")) Then
                            .Password = _Row("PasswordPAC").ToString()
                        End If
                        If Not IsDBNull(_Row("EmisorRfc")) Then
                            .EmisorRfc = _Row("EmisorRfc").ToString()
                        End If
                        If Not IsDBNull(_Row("EmisorNombre")) Then
                            .EmisorNombre = _Row("EmisorNombre").ToString()
                        End If
                        If Not IsDBNull(_Row("EmisorEmail")) Then
                            .EmisorEmail = _Row("EmisorEmail").ToString()
                        End If
                        If Not IsDBNull(_Row("UltimaConsulta")) Then
                            ' UltimaConsulta is converted with CStr and stored in LastConsultPen,
                            ' the same property that Insert writes back to this column.
                            .LastConsultPen = CStr(_Row("UltimaConsulta"))
                        End If
                    End With
                End If
                Return _ConfiguracionPacInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up the configuration by its Code column; returns Nothing when no positive-num_doc
        ''' row has that code.
        ''' </summary>
        Public Function GetConfiguracionPAC(ByVal pac_code As String) As CLS_ConfiguracionPacInfo
            Try
                Dim _tableName = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)
                If String.IsNullOrEmpty(_tableName) Then
                    Throw New Exception($"No existe book {BookName}...")
                End If

                ' Single quotes are doubled so the value stays inside the SQL literal, for example
                ' O'Neil becomes O''Neil; a Nothing code becomes an empty literal and matches only
                ' rows whose Code is an empty string.
                Dim _dt As DataTable = SqlHelper.ExecuteDatatable($"select Top 1 * from {_tableName} where (num_doc > 0) and {"Code"} = '{If(pac_code, String.Empty).Replace("'", "''")}';", ConnectionString)

                If _dt IsNot Nothing And _dt.Rows.Count > 0 Then
                    ' Delegates to the DataRow overload so both lookups share one column mapping,
                    ' including the optional FHA_CAMBIO.
                    Return GetConfiguracionPAC(_dt.Rows(0))
                End If
                Return Nothing
            Catch ex As Exception
                ' Wraps any failure, including the missing-book exception, into a new Exception
                ' carrying only the original message after the method name.
                Throw New Exception($"GetConfiguracionPAC: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' A Nothing row yields Nothing rather than an exception.
        ''' </summary>
        Public Function GetConfiguracionPAC(ByVal row As DataRow) As CLS_ConfiguracionPacInfo
            Try
                Dim _ConfiguracionPacInfo As CLS_ConfiguracionPacInfo = Nothing
                If row IsNot Nothing Then
                    _ConfiguracionPacInfo = New CLS_ConfiguracionPacInfo()
                    With _ConfiguracionPacInfo
                        If Not IsDBNull(row("NUM_DOC")) Then
                            .ID = CInt(row("NUM_DOC"))
                        End If
                        If Not IsDBNull(row("UsuarioPAC")) Then
                            .Usuario = row("UsuarioPAC").ToString()
                        End If
                        If Not IsDBNull(row("PasswordPAC")) Then
                            .Password = row("PasswordPAC").ToString()
                        End If
                        If Not IsDBNull(row("EmisorRfc")) Then
                            .EmisorRfc = row("EmisorRfc").ToString()
                        End If
                        If Not IsDBNull(row("EmisorNombre")) Then
                            .EmisorNombre = row("EmisorNombre").ToString()
                        End If
                        If Not IsDBNull(row("EmisorEmail")) Then
                            .EmisorEmail = row("EmisorEmail").ToString()
                        End If
                        If Not IsDBNull(row("UltimaConsulta")) Then
                            .LastConsultPen = CStr(row("UltimaConsulta"))
                        End If
                        ' FHA_CAMBIO is read only when the row's table has that column, since
                        ' indexing a DataRow by a column name it lacks throws.
                        If row.Table.Columns.Contains("FHA_CAMBIO") Then
                            If Not IsDBNull(row("FHA_CAMBIO")) Then
                                .FechaCambio = CDate(row("FHA_CAMBIO"))
                            End If
                        End If
                    End With
                End If
                Return _ConfiguracionPacInfo
            Catch ex As Exception
                Throw New Exception($"GetConfiguracionPAC: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Writes registration data, not credentials: UsuarioPAC and PasswordPAC are not included
        ''' here, and IsRegistered is sent as a BIT.
        ''' </summary>
        Public Function Insert(ByVal ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
            Try
                If ConfiguracionPacInfo IsNot Nothing Then
                    Dim _ListOfFieldValues As New List(Of CLS_FieldValues)
                    With ConfiguracionPacInfo
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorEmail", .EmisorEmail, ModEnums.FieldType.TEXT))
                        ' The Boolean is turned into the text "1" for True or "0" for False before
                        ' being passed as a BIT value.
                        _ListOfFieldValues.Add(New CLS_FieldValues("IsRegistered", CStr(If(.IsRegistered, 1, 0)), ModEnums.FieldType.BIT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("UltimaConsulta", .LastConsultPen, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("Code", .Code, ModEnums.FieldType.TEXT))
                    End With

                    Return InsertinBook(BookName, _ListOfFieldValues, Nothing)
                End If
                ' Reached only when the argument is Nothing; the catch below wraps it, so the
                ' caller sees the message prefixed with CLS_ConfiguracionPacDAO.Insert.
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            Catch ex As Exception
                Throw New Exception($"CLS_ConfiguracionPacDAO.Insert: {ex.Message}")
            End Try
        End Function
        Public Function Update(ByVal ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer

        End Function

        ''' <summary>
        ''' Returns the num_doc of a row with a positive num_doc, or 0 when the book table has none;
        ''' a missing header table raises an exception instead.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim _tableName = (New CLS_MAESTRA() With {.ConnectionString = ConnectionString}).GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(_tableName) Then
                    Dim _sMyQuery As StringBuilder = New StringBuilder
                    ' The if exists / else batch makes the query yield a single value in both
                    ' cases, so the caller gets 0 for an empty table rather than having to test
                    ' for a missing result.
                    _sMyQuery.AppendLine($"if exists(select top 1 num_doc from {_tableName} where num_Doc > 0)")
                    _sMyQuery.AppendLine($"select top 1 num_doc from {_tableName} where num_Doc > 0;")
                    _sMyQuery.AppendLine("else")
                    _sMyQuery.AppendLine("select 0;")

                    Return CInt(SqlHelper.ExecuteScalar(_sMyQuery.ToString(), ConnectionString))
                Else
                    Throw New Exception($"No pude encontrar la tabla de encabezado del book {BookName}")
                End If

            Catch ex As Exception
                Dim _Err = $"CLS_ConfiguracionPacDAO.GetDocumentId: {ex.Message}"
                ' The message is written to the console before being rethrown, so it is visible
                ' even if the caller discards the exception.
                Console.WriteLine(_Err)
                Throw New Exception(_Err)
            End Try
        End Function

        ''' <summary>
        ''' Creates a new book record with the code, issuer data and PAC user and password, passing
        ''' ConnectionString explicitly to InsertinBook.
        ''' </summary>
        Public Function InsertCredentials(ByVal ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
            Try
                If ConfiguracionPacInfo IsNot Nothing Then
                    ' Serves as a floor: FechaCambio is sent only when it is on or after this
                    ' date, so an unset Date, whose default lies in year 1, is left out of the
                    ' insert instead of writing that value to FHA_CAMBIO.
                    Dim dummyDate As New Date(1900, 1, 1)

                    Dim _ListOfFieldValues As New List(Of CLS_FieldValues)
                    With ConfiguracionPacInfo
                        If .FechaCambio >= dummyDate Then _
                            _ListOfFieldValues.Add(New CLS_FieldValues("FHA_CAMBIO", .FechaCambio.ToString("yyyy-MM-dd HH:mm:ss"), ModEnums.FieldType.DATE))

                        _ListOfFieldValues.Add(New CLS_FieldValues("Code", .Code, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("UsuarioPAC", .Usuario, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("PasswordPAC", .Password, ModEnums.FieldType.TEXT))
                    End With

                    Return InsertinBook(BookName, _ListOfFieldValues, Nothing, ConnectionString)
                End If
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            Catch ex As Exception
                Throw New Exception($"CLS_ConfiguracionPacDAO.Insert: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Rewrites the same five credential fields as InsertCredentials on the existing record,
        ''' but never touches FHA_CAMBIO.
        ''' </summary>
        Public Function UpdateCredentials(ByVal ConfiguracionPacInfo As CLS_ConfiguracionPacInfo) As Integer
            Try
                If ConfiguracionPacInfo IsNot Nothing Then
                    Dim _ListOfFieldValues As New List(Of CLS_FieldValues)
                    With ConfiguracionPacInfo
                        _ListOfFieldValues.Add(New CLS_FieldValues("Code", .Code, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorRfc", .EmisorRfc, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("EmisorNombre", .EmisorNombre, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("UsuarioPAC", .Usuario, ModEnums.FieldType.TEXT))
                        _ListOfFieldValues.Add(New CLS_FieldValues("PasswordPAC", .Password, ModEnums.FieldType.TEXT))
                    End With

                    ' The target record is chosen by ConfiguracionPacInfo.ID, which the read
                    ' methods fill from NUM_DOC, so the object should come from
                    ' GetConfiguracionPAC or have its ID set before calling.
                    Return UpdateinBook(BookName, _ListOfFieldValues, Nothing, ConfiguracionPacInfo.ID, ConnectionString)
                End If
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            Catch ex As Exception
                Throw New Exception($"CLS_ConfiguracionPacDAO.Insert: {ex.Message}")
            End Try
        End Function

        Public Sub UpdateCredentialsInvoiceOne()
            Try
                ' Runs the SQL text stored in the project resources under
                ' UpdateCredentialsPACInvoiceOne against the same connection; any failure is
                ' rethrown with this method's name as the prefix.
                SqlHelper.ExecuteNonQuery(My.Resources.UpdateCredentialsPACInvoiceOne, ConnectionString)
            Catch ex As Exception
                Throw New Exception($"UpdateCredentialsInvoiceOne: {ex.Message}")
            End Try
        End Sub
    End Class
End Namespace
