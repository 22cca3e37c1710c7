' Loads and saves one general configuration record kept in the book named by m_BookName, whose
' physical table is looked up through CLS_MAESTRA.GetHeaderTableName before each read or write.
' Reads select the rows with NUM_DOC > 0 and map the first one onto a CLS_GeneralConfigInfo
' through the DataRow overload of GetEntityObjects. Writes build a CLS_FieldValues list and pass
' it to InsertinBook or UpdateinBook. Delete negates NUM_DOC rather than removing the row, so the
' row drops out of every read here. All methods use ConnectionString except the transaction
' overload, which runs its lookup and query on the caller's transaction.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DAL.Common
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace Data
Public Class CLS_GeneralConfigDAL
    ''' <summary>
    ''' Book key handed to CLS_MAESTRA to resolve the table name, and to InsertinBook and
    ''' UpdateinBook.
    ''' </summary>
    Public Const m_BookName As String = "gGeneralConfig"
    ''' <summary>
    ''' Holds the table name from the most recent lookup by the transaction read, Insert, Update,
    ''' Delete or IsGeneralConfigEmpty, so its value depends on which of these ran last; the
    ''' parameterless read uses a local variable instead.
    ''' </summary>
    Dim HeaderTableName As String = String.Empty

    Private m_ConnectionString As String

    ''' <summary>
    ''' ConnectionString is set only when the global system connection string is non-blank;
    ''' otherwise it stays Nothing until a caller assigns it, and every method that uses it depends
    ''' on that.
    ''' </summary>
    Public Sub New()

        If Not String.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Copies one row onto a new entity; a DBNull column is skipped, so the matching property keeps
    ''' whatever default the entity gives it. A column missing from the row makes the indexer throw,
    ''' which ends in the catch below.
    ''' </summary>
    Public Function GetEntityObjects(Row As DataRow) As CLS_GeneralConfigInfo
        Try
            Dim GeneralConfig As New CLS_GeneralConfigInfo
            With GeneralConfig
                If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")
                If Not IsDBNull(Row("ImportErrorPath")) Then .ImportErrorPath = Row("ImportErrorPath")
                If Not IsDBNull(Row("ProcesedPath")) Then .ImportProcesedPath = Row("ProcesedPath")
                If Not IsDBNull(Row("ImportXmlPath")) Then .ImportXmlPath = Row("ImportXmlPath")
                ' These two columns are not null-checked: DBNull.ToString returns an empty string,
                ' so a null account becomes "" rather than Nothing, and surrounding spaces are
                ' trimmed.
                .CtaIvaXCobrar = Row("CtaIvaXCobrar").ToString().Trim()
                .CtaIvaXPagar = Row("CtaIvaXPagar").ToString().Trim()
                If Not IsDBNull(Row("TipoFecha")) Then .TipoFecha = Row("TipoFecha")
                If Not IsDBNull(Row("MostrarImpuestos")) Then .MostrarImpuestos = Row("MostrarImpuestos")
                If Not IsDBNull(Row("MostrarImpuestosSum")) Then .MostrarImpuestosSum = Row("MostrarImpuestosSum")
                If Not IsDBNull(Row("MostrarImpuestosDet")) Then .MostrarImpuestosDet = Row("MostrarImpuestosDet")
                If Not IsDBNull(Row("ImportSource")) Then .ImportSource = Row("ImportSource")
                If Not IsDBNull(Row("importClient")) Then .AutoImportClient = Row("importClient")
                If Not IsDBNull(Row("importSupplier")) Then .AutoImportSupplier = Row("importSupplier")
                If Not IsDBNull(Row("importTrabajador")) Then .AutoImportTrabajador = Row("importTrabajador")
                If Not IsDBNull(Row("importProduct")) Then .AutoImportProducts = Row("importProduct")
                If Not IsDBNull(Row("importSupplierProduct")) Then .AutoImportSupplierProducts = Row("importSupplierProduct")
                If Not IsDBNull(Row("importTrabajadorProduct")) Then .AutoImportTrabajadorProducts = Row("importTrabajadorProduct")
                If Not IsDBNull(Row("ImportarEspirit")) Then .ImportarEspirit = Row("ImportarEspirit")
                If Not IsDBNull(Row("IDProyEspirit")) Then .IDProyEspirit = Row("IDProyEspirit")
                If Not IsDBNull(Row("ExportNameFormat")) Then .ExportNameFormat = Row("ExportNameFormat")
                If Not IsDBNull(Row("ValidarEstatusSAT")) Then .ValidarEstatusSAT = Row("ValidarEstatusSAT")
            End With
            Return GeneralConfig
        Catch ex As Exception
            ' Callers receive a plain Exception carrying only the original message; the original
            ' exception type and stack trace are not kept.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Uses its own CLS_MAESTRA bound to this instance's ConnectionString and keeps the table name
    ''' in a local, so the HeaderTableName field is left unchanged.
    ''' </summary>
    Public Function GetEntityObjects() As CLS_GeneralConfigInfo
        Try
            Dim MaestraDal As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = MaestraDal.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                ' The table name is inserted into the SQL text by String.Format; NUM_DOC > 0
                ' excludes rows that Delete has negated.
                Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", TableName)
                Dim GeneralConfig = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                If Not GeneralConfig Is Nothing AndAlso GeneralConfig.Rows.Count > 0 Then
                    ' Only the first returned row is mapped; the query has no ORDER BY, so when
                    ' several active rows exist it does not fix which one comes first.
                    Return GetEntityObjects(GeneralConfig.Rows(0))
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        ' Reached when the table name is empty or no active row exists, so callers must handle
        ' Nothing.
        Return Nothing
    End Function
    ''' <summary>
    ''' Same read as the parameterless overload, but both the table-name lookup and the SELECT run
    ''' through the given transaction, so the read sees that transaction's uncommitted work.
    ''' </summary>
    Public Function GetEntityObjects(Transaction As CLS_SqlCommandWithTransaction) As CLS_GeneralConfigInfo
        Try
            Dim MaestraDal As New CLS_MAESTRA
            ' The CLS_MAESTRA here gets no ConnectionString; the table name comes from the
            ' overload that takes the transaction.
            HeaderTableName = MaestraDal.GetHeaderTableName(m_BookName, Transaction)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
                Dim GeneralConfig = Transaction.ExecuteDatable(Query)
                If Not GeneralConfig Is Nothing AndAlso GeneralConfig.Rows.Count > 0 Then
                    Return GetEntityObjects(GeneralConfig.Rows(0))
                End If
            End If
           Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Builds the column list from the entity and inserts it into the book; returns InsertinBook's
    ''' result, or 0 when the entity is Nothing or no table name is found.
    ''' </summary>
    Public Function Insert(GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
        Try
            If Not GeneralConfigInfo Is Nothing Then
                With GeneralConfigInfo
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    ' Column names here must match those read in the DataRow overload;
                    ' ProcesedPath maps to ImportProcesedPath.
                    FieldValues.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ProcesedPath", .ImportProcesedPath, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath, ModEnums.FieldType.ftDefault))

                    FieldValues.Add(New CLS_FieldValues("CtaIvaXPagar", .CtaIvaXPagar, ModEnums.FieldType.ftCharacter))
                    FieldValues.Add(New CLS_FieldValues("CtaIvaXCobrar", .CtaIvaXCobrar, ModEnums.FieldType.ftCharacter))
                    FieldValues.Add(New CLS_FieldValues("TipoFecha", .TipoFecha, ModEnums.FieldType.ftDefault))
                    ' Booleans are stored as the text "1" or "0" marked ftNumber, e.g.
                    ' MostrarImpuestos = True is sent as "1".
                    FieldValues.Add(New CLS_FieldValues("MostrarImpuestos", IIf(.MostrarImpuestos, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("MostrarImpuestosSum", IIf(.MostrarImpuestosSum, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("MostrarImpuestosDet", IIf(.MostrarImpuestosDet, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("ImportSource", .ImportSource, ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importClient", IIf(.AutoImportClient, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importSupplier", IIf(.AutoImportSupplier, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importTrabajador", IIf(.AutoImportTrabajador, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importProduct", IIf(.AutoImportProducts, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importSupplierProduct", IIf(.AutoImportSupplierProducts, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importTrabajadorProduct", IIf(.AutoImportTrabajadorProducts, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("ImportarEspirit", IIf(.ImportarEspirit, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("IDProyEspirit", .IDProyEspirit, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ExportNameFormat", .ExportNameFormat, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ValidarEstatusSAT", IIf(.ValidarEstatusSAT, "1", "0"), ModEnums.FieldType.ftNumber))
                    Dim MaestraDal As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                    ' The lookup only checks that the book resolves to a table; InsertinBook
                    ' receives the book name, not the table name.
                    HeaderTableName = MaestraDal.GetHeaderTableName(m_BookName)
                    If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                        ' The third argument is passed as Nothing and the connection string goes
                        ' last.
                        Return InsertinBook(m_BookName, FieldValues, Nothing, ConnectionString)
                    End If
                End With
            End If
         Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Sends the same columns in the same order as Insert and updates the record keyed by the
    ''' entity's Id, which the read path fills from Num_Doc.
    ''' </summary>
    Public Function Update(GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
        Try
            If Not GeneralConfigInfo Is Nothing Then
                With GeneralConfigInfo
                    Dim FieldValues As New List(Of CLS_FieldValues)
                    FieldValues.Add(New CLS_FieldValues("ImportErrorPath", .ImportErrorPath, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ProcesedPath", .ImportProcesedPath, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ImportXmlPath", .ImportXmlPath, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("CtaIvaXPagar", .CtaIvaXPagar, ModEnums.FieldType.ftCharacter))
                    FieldValues.Add(New CLS_FieldValues("CtaIvaXCobrar", .CtaIvaXCobrar, ModEnums.FieldType.ftCharacter))
                    FieldValues.Add(New CLS_FieldValues("TipoFecha", .TipoFecha, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("MostrarImpuestos", IIf(.m_MostrarImpuestos, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("MostrarImpuestosSum", IIf(.m_MostrarImpuestosSum, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("MostrarImpuestosDet", IIf(.m_MostrarImpuestosDet, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("ImportSource", .ImportSource, ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importClient", IIf(.AutoImportClient, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importSupplier", IIf(.AutoImportSupplier, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importTrabajador", IIf(.AutoImportTrabajador, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importProduct", IIf(.AutoImportProducts, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importSupplierProduct", IIf(.AutoImportSupplierProducts, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("importTrabajadorProduct", IIf(.AutoImportTrabajadorProducts, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("ImportarEspirit", IIf(.ImportarEspirit, "1", "0"), ModEnums.FieldType.ftNumber))
                    FieldValues.Add(New CLS_FieldValues("IDProyEspirit", .IDProyEspirit, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ExportNameFormat", .ExportNameFormat, ModEnums.FieldType.ftDefault))
                    FieldValues.Add(New CLS_FieldValues("ValidarEstatusSAT", IIf(.ValidarEstatusSAT, "1", "0"), ModEnums.FieldType.ftNumber))
                    Dim MaestraDal As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                    HeaderTableName = MaestraDal.GetHeaderTableName(m_BookName)
                    If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                        ' Returns UpdateinBook's result; an entity whose Id was never read from
                        ' the table would not match an existing NUM_DOC.
                        Return UpdateinBook(m_BookName, FieldValues, Nothing, .Id, m_ConnectionString)
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Soft delete that flips the sign of NUM_DOC and returns the number of rows changed.
    ''' </summary>
    Public Function Delete(Id As Integer) As Integer
        Try
            Dim MaestraDal As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
            HeaderTableName = MaestraDal.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' With Id = 3 the row's NUM_DOC becomes -3, so the NUM_DOC > 0 filter in every
                ' read skips it; @@RowCount reports how many rows the UPDATE touched, 0 if no row
                ' had NUM_DOC = 3.
                Dim Query As String = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
                ' The scalar is converted with CInt, so the result is the affected-row count,
                ' normally 0 or 1 for a unique NUM_DOC.
                Return CInt(SqlHelper.ExecuteScalar(Query, ConnectionString, 0))
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        ' Reached only when the table name cannot be resolved.
        Return 0
    End Function

    ''' <summary>
    ''' Returns True when the table exists but has no row with NUM_DOC &gt; 0, and False when at
    ''' least one active row exists.
    ''' </summary>
    Public Function IsGeneralConfigEmpty() As Boolean
        Try
            Dim MaestraDal As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
            HeaderTableName = MaestraDal.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim Query As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0", HeaderTableName)
                Dim GeneralConfig = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                If (Not (GeneralConfig Is Nothing)) AndAlso GeneralConfig.Rows.Count > 0 Then
                    Return False
                Else
                    ' Also taken when the query returns Nothing, so a failed or empty query counts
                    ' as empty.
                    Return True
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        ' Reached when the table name is empty, so an unresolvable book reports not empty.
        Return False
    End Function

End Class
End Namespace
