' Loads, saves and soft-deletes the general configuration record, which lives in a table found by
' looking up the book name through CLS_MAESTRA each time a method runs. Reads select rows with
' NUM_DOC > 0 and map the first one onto a CLS_GeneralConfigInfo. Writes build a list of column,
' value and field-type entries and hand it to Functions.InsertinBook or UpdateinBook. Delete
' negates NUM_DOC, so the row drops out of every later read. The connection string comes from the
' global system configuration when one is set; otherwise it must be assigned before any method
' that uses it.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Data

    Public Class CLS_GeneralConfigDAL

#Region "Declaraciones"

        ''' <summary>
        ''' Book name passed to CLS_MAESTRA.GetHeaderTableName and to the Functions insert and
        ''' update calls; every method finds its table through this value.
        ''' </summary>
        Public Const m_BookName As String = "gGeneralConfig"
        ''' <summary>
        ''' Holds the table name from the latest lookup in the transaction read, Insert, Update,
        ''' Delete or IsGeneralConfigEmpty; the parameterless read uses a local variable instead, so
        ''' this field is not read after it returns.
        ''' </summary>
        Dim HeaderTableName As String = String.Empty
        Dim m_ConnectionString As String

#End Region

#Region "Propiedades"

        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal Value As String)
                m_ConnectionString = Value
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' A null, empty or whitespace system connection string is ignored, which leaves
        ''' ConnectionString as Nothing until a caller sets it.
        ''' </summary>
        Sub New()
            If Not String.IsNullOrWhiteSpace(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

#End Region

#Region "Métodos"

        ''' <summary>
        ''' Copies one table row onto a new entity; a DBNull column leaves that property at its
        ''' default, and a column missing from the row throws. The catch rethrows a plain Exception
        ''' that carries only the message, so the original exception type and stack trace are lost.
        ''' </summary>
        Public Function GetEntityObjects(Row As DataRow) As Entity.CLS_GeneralConfigInfo

            Try
                Dim GeneralConfigInfo As New Entity.CLS_GeneralConfigInfo()
                With GeneralConfigInfo
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = CInt(Row("Num_Doc"))
                    If Not IsDBNull(Row("ImportErrorPath")) Then .ImportErrorPath = CStr(Row("ImportErrorPath"))
                    If Not IsDBNull(Row("ProcesedPath")) Then .ImportProcesedPath = CStr(Row("ProcesedPath"))
                    If Not IsDBNull(Row("ImportXmlPath")) Then .ImportXmlPath = CStr(Row("ImportXmlPath"))
                    ' These two account columns skip the DBNull check because DBNull.ToString
                    ' returns an empty string, so a null stores "" instead of the default; Trim
                    ' drops padding that a fixed-width column can add.
                    .CtaIvaXCobrar = Row("CtaIvaXCobrar").ToString.Trim
                    .CtaIvaXPagar = Row("CtaIvaXPagar").ToString.Trim
                    If Not IsDBNull(Row("TipoFecha")) Then .TipoFecha = CStr(Row("TipoFecha"))
                    If Not IsDBNull(Row("MostrarImpuestos")) Then .MostrarImpuestos = CBool(Row("MostrarImpuestos"))
                    If Not IsDBNull(Row("MostrarImpuestosSum")) Then .MostrarImpuestosSum = CBool(Row("MostrarImpuestosSum"))
                    If Not IsDBNull(Row("MostrarImpuestosDet")) Then .MostrarImpuestosDet = CBool(Row("MostrarImpuestosDet"))
                    If Not IsDBNull(Row("ImportSource")) Then .ImportSource = CInt(Row("ImportSource"))
                    If Not IsDBNull(Row("importClient")) Then .AutoImportClient = CBool(Row("importClient"))
                    If Not IsDBNull(Row("importSupplier")) Then .AutoImportSupplier = CBool(Row("importSupplier"))
                    If Not IsDBNull(Row("importTrabajador")) Then .AutoImportTrabajador = CBool(Row("importTrabajador"))
                    If Not IsDBNull(Row("importProduct")) Then .AutoImportProducts = CBool(Row("importProduct"))
                    If Not IsDBNull(Row("importSupplierProduct")) Then .AutoImportSupplierProducts = CBool(Row("importSupplierProduct"))
                    If Not IsDBNull(Row("importTrabajadorProduct")) Then .AutoImportTrabajadorProducts = CBool(Row("importTrabajadorProduct"))
                    If Not IsDBNull(Row("ImportarEspirit")) Then .ImportarEspirit = CBool(Row("ImportarEspirit"))
                    If Not IsDBNull(Row("IDProyEspirit")) Then .IDProyEspirit = CStr(Row("IDProyEspirit"))
                    If Not IsDBNull(Row("ExportNameFormat")) Then .ExportNameFormat = CStr(Row("ExportNameFormat"))
                    If Not IsDBNull(Row("ValidarEstatusSAT")) Then .ValidarEstatusSAT = CBool(Row("ValidarEstatusSAT"))
                End With
                Return GeneralConfigInfo
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Reads on its own connection. It returns Nothing when the book has no table or no row has
        ''' a positive NUM_DOC.
        ''' </summary>
        Public Function GetEntityObjects() As Entity.CLS_GeneralConfigInfo
            Dim oMaestra As CLS_MAESTRA
            Dim dt As System.Data.DataTable, Sql As String
            Dim TableName As String

            Try
                oMaestra = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                TableName = oMaestra.GetHeaderTableName(Me.m_BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' NUM_DOC > 0 skips rows negated by Delete. With no ORDER BY, the query does
                    ' not fix which row comes first when more than one is active.
                    Sql = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", TableName)
                    dt = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Only the first returned row is mapped, so a single active configuration
                        ' row is expected.
                        Return Me.GetEntityObjects(dt.Rows(0))
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Same read as the parameterless overload, but the table lookup and the SELECT both go
        ''' through the caller's transaction, so rows written earlier in that transaction are seen;
        ''' the CLS_MAESTRA here is given no connection string of its own.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Transaction As CLS_SqlCommandWithTransaction) As Entity.CLS_GeneralConfigInfo

            Try
                Dim oMaestra As New CLS_MAESTRA
                Dim dt As System.Data.DataTable, Sql As String

                Me.HeaderTableName = oMaestra.GetHeaderTableName(Me.m_BookName, Transaction)

                If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
                    Sql = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", Me.HeaderTableName)
                    dt = Transaction.ExecuteDatable(Sql)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        Return Me.GetEntityObjects(dt.Rows(0))
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the value of Functions.InsertinBook, or 0 through the Return Nothing at the end
        ''' when the entity is Nothing or the book has no table.
        ''' </summary>
        Public Function Insert(ByVal GeneralConfigInfo As Entity.CLS_GeneralConfigInfo) As Integer

            Try
                If Not GeneralConfigInfo Is Nothing Then
                    With GeneralConfigInfo
                        Dim TablesValues As New List(Of CLS_FieldValues)

                        TablesValues.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ProcesedPath", .ImportProcesedPath, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("CtaIvaXPagar", .CtaIvaXPagar, ModEnums.FieldType.AlphaNumeric))
                        TablesValues.Add(New CLS_FieldValues("CtaIvaXCobrar", .CtaIvaXCobrar, ModEnums.FieldType.AlphaNumeric))
                        TablesValues.Add(New CLS_FieldValues("TipoFecha", .TipoFecha, ModEnums.FieldType.String))
                        ' Boolean flags are stored as 1 or 0 with FieldType.Number;
                        ' GetEntityObjects reads them back with CBool, which maps 0 to False and
                        ' any other number to True.
                        TablesValues.Add(New CLS_FieldValues("MostrarImpuestos", IIf(.MostrarImpuestos, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("MostrarImpuestosSum", IIf(.MostrarImpuestosSum, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("MostrarImpuestosDet", IIf(.MostrarImpuestosDet, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("ImportSource", .ImportSource, ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importClient", IIf(.AutoImportClient, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importSupplier", IIf(.AutoImportSupplier, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importTrabajador", IIf(.AutoImportTrabajador, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importProduct", IIf(.AutoImportProducts, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importSupplierProduct", IIf(.AutoImportSupplierProducts, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importTrabajadorProduct", IIf(.AutoImportTrabajadorProducts, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("ImportarEspirit", IIf(.ImportarEspirit, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("IDProyEspirit", .IDProyEspirit, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ExportNameFormat", .ExportNameFormat, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ValidarEstatusSAT", IIf(.ValidarEstatusSAT, 1, 0), ModEnums.FieldType.Number))

                        ' The book's table is looked up only to confirm it exists; the insert
                        ' itself is done by Functions.InsertinBook using the book name.
                        Dim ValidacionLibro As New CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}

                        HeaderTableName = ValidacionLibro.GetHeaderTableName(Me.m_BookName)

                        If String.IsNullOrWhiteSpace(HeaderTableName) = False Then
                            Return Functions.InsertinBook(Me.m_BookName, TablesValues, Nothing, Me.ConnectionString)
                        End If

                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            ' In a function returning Integer, Nothing becomes 0.
            Return Nothing
        End Function

        ''' <summary>
        ''' Sends the same column list as Insert to Functions.UpdateinBook, aimed at the row whose
        ''' key is the entity's Id, which GetEntityObjects fills from Num_Doc. Returns that call's
        ''' result, or 0 when the entity is Nothing or the book has no table.
        ''' </summary>
        Public Function Update(ByVal GeneralConfigInfo As Entity.CLS_GeneralConfigInfo) As Integer

            Try
                If Not GeneralConfigInfo Is Nothing Then
                    With GeneralConfigInfo
                        Dim TablesValues As New List(Of CLS_FieldValues)

                        TablesValues.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ProcesedPath", .ImportProcesedPath, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("CtaIvaXPagar", .CtaIvaXPagar, ModEnums.FieldType.AlphaNumeric))
                        TablesValues.Add(New CLS_FieldValues("CtaIvaXCobrar", .CtaIvaXCobrar, ModEnums.FieldType.AlphaNumeric))
                        TablesValues.Add(New CLS_FieldValues("TipoFecha", .TipoFecha, ModEnums.FieldType.String))
                        ' These three flags read the entity's m_ fields directly, whereas Insert
                        ' reads the matching properties; any change to how the entity stores them
                        ' must be reflected in both methods.
                        TablesValues.Add(New CLS_FieldValues("MostrarImpuestos", IIf(.m_MostrarImpuestos, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("MostrarImpuestosSum", IIf(.m_MostrarImpuestosSum, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("MostrarImpuestosDet", IIf(.m_MostrarImpuestosDet, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("ImportSource", .ImportSource, ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importClient", IIf(.AutoImportClient, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importSupplier", IIf(.AutoImportSupplier, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importTrabajador", IIf(.AutoImportTrabajador, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importProduct", IIf(.AutoImportProducts, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importSupplierProduct", IIf(.AutoImportSupplierProducts, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("importTrabajadorProduct", IIf(.AutoImportTrabajadorProducts, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("ImportarEspirit", IIf(.ImportarEspirit, 1, 0), ModEnums.FieldType.Number))
                        TablesValues.Add(New CLS_FieldValues("IDProyEspirit", .IDProyEspirit, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ExportNameFormat", .ExportNameFormat, ModEnums.FieldType.String))
                        TablesValues.Add(New CLS_FieldValues("ValidarEstatusSAT", IIf(.ValidarEstatusSAT, 1, 0), ModEnums.FieldType.Number))

                        Dim ValidacionLibro As New CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}

                        HeaderTableName = ValidacionLibro.GetHeaderTableName(Me.m_BookName)

                        If String.IsNullOrWhiteSpace(HeaderTableName) = False Then
                            Return Functions.UpdateinBook(Me.m_BookName, TablesValues, Nothing, .Id, Me.m_ConnectionString)
                        End If

                    End With
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Soft delete: the row stays in the table with a negated key. It returns the number of
        ''' rows changed, or 0 when the book has no table.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Dim oMaestra As CLS_MAESTRA
            Dim Sql As String

            Try
                oMaestra = New CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}
                Me.HeaderTableName = oMaestra.GetHeaderTableName(Me.m_BookName)
                If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
                    ' For Id 3, NUM_DOC becomes -3 and SELECT @@RowCount gives 1; a second call
                    ' with 3 matches nothing and gives 0. An Id of -3 would match that deleted row
                    ' and flip it back to 3, making it active again. Id is an Integer, so only a
                    ' number is formatted into the text.
                    Sql = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", Me.HeaderTableName, Id)
                    Return CInt(SqlHelper.ExecuteScalar(Sql, Me.ConnectionString, 0))
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' True when the table exists but has no row with a positive NUM_DOC, so deleted rows count
        ''' as absent.
        ''' </summary>
        Public Function IsGeneralConfigEmpty() As Boolean
            Dim oMaestra As CLS_MAESTRA
            Dim dt As System.Data.DataTable, Sql As String

            Try
                oMaestra = New CLS_MAESTRA With {.ConnectionString = Me.m_ConnectionString}
                Me.HeaderTableName = oMaestra.GetHeaderTableName(Me.m_BookName)
                If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
                    Sql = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", Me.HeaderTableName)
                    dt = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        Return False
                    Else
                        Return True
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            ' Reached only when the book has no table; Nothing in a Boolean function is False, so
            ' a missing table reports the configuration as not empty.
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
