' Saves and reads payment total records in an eBOOK book identified by BookName. These records
' hold tax retentions, transferred tax bases and amounts, and the total paid. The constructor
' takes the system connection string and uses CLS_MAESTRA to find which header and detail tables
' back that book. Insert and Update turn an entity into a list of field/value pairs and pass it to
' the eBOOK insert and update functions. The Get methods query the header table directly through
' SqlHelper and map each row back through the private GetEntityObject(DataRow). Every read
' therefore depends on HeaderTableName, which is set only when a system connection string is
' configured at the moment the object is built.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Namespace DataLayer
    Public Class CLS_TotalesDAL
#Region "Globales"
        ''' <summary>
        ''' Filled by the constructor from the global configuration. A caller may replace it later,
        ''' but the table names stay the ones resolved at construction.
        ''' </summary>
        Public Property ConnectionString As String
        Dim MaestraDal As eBOOK.DataLayer.CLS_MAESTRA
        ''' <summary>
        ''' The one key that ties this class to its book: it is used to look up the table names and
        ''' is passed to every insert and update.
        ''' </summary>
        Public Const BookName As String = "eFact_TotalesPago"
        ''' <summary>
        ''' ReadOnly, so it can only be assigned in the constructor. It stays Nothing when no system
        ''' connection string is configured, and the queries below then have no table to read from.
        ''' </summary>
        Private ReadOnly HeaderTableName As String
        Private ReadOnly DetailTableName As String
#End Region

#Region "Constructor"
        Sub New()
            If String.IsNullOrEmpty(ConnectionString) Then
                ' Only when the global system connection string is present does the instance get a
                ' connection and table names; otherwise all of them are left unset.
                If Not String.IsNullOrEmpty(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then

                    ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                    ' CLS_MAESTRA uses the same connection to translate the logical book name into
                    ' the physical tables that store it.
                    MaestraDal = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}

                    ' Header and detail names are resolved together for the same book, once per
                    ' instance, rather than on every query.
                    HeaderTableName = MaestraDal.GetHeaderTableName(BookName)
                    DetailTableName = MaestraDal.GetDetailTableName(BookName)
                End If
            End If
        End Sub

#End Region

#Region "Inserts"
        ''' <summary>
        ''' Returns whatever InsertinBook returns. Id is not part of the field list, so the caller
        ''' cannot choose the new record's number through this method.
        ''' </summary>
        Public Function Insert(TotalesInfo As CLS_TotalesPagoInfo) As Integer
            Try
                Dim i As Integer = 0
                If Not TotalesInfo Is Nothing Then

                    ' Every value, including integer ids and decimal amounts, is sent as Varchar
                    ' text produced by ToString. Decimals are therefore formatted with the current
                    ' culture, so 1234.5 can become "1234.5" or "1234,5".
                    Dim Fields As New List(Of Common.DataLayer.CLS_FieldValues) From
                    {
                        New Common.DataLayer.CLS_FieldValues("OperacionId", TotalesInfo.OperacionId.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("BookId", TotalesInfo.BookId.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalRetencionesIVA", TotalesInfo.TotalRetencionesIVA.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalRetencionesISR", TotalesInfo.TotalRetencionesISR.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalRetencionesIEPS", TotalesInfo.TotalRetencionesIEPS.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVA16", TotalesInfo.TotalTrasladosBaseIVA16.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVA8", TotalesInfo.TotalTrasladosBaseIVA8.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVA0", TotalesInfo.TotalTrasladosBaseIVA0.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVAExento", TotalesInfo.TotalTrasladosBaseIVAExento.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosImpuestoIVA16", TotalesInfo.TotalTrasladosImpuestoIVA16.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosImpuestoIVA8", TotalesInfo.TotalTrasladosImpuestoIVA8.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosImpuestoIVA0", TotalesInfo.TotalTrasladosImpuestoIVA0.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("MontoTotalPagos", TotalesInfo.MontoTotalPagos.ToString(), ModEnums.FieldType.Varchar)
                    }
                    i = eBOOK.DataLayer.Functions.InsertinBook(BookName, Fields, Nothing, ConnectionString)
                    Return i
                Else
                    ' A Nothing argument lands in the Catch below and is rethrown there with the
                    ' method-name prefix.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Only the message of the original exception is carried over into the new one,
                ' prefixed so the caller can tell which operation failed.
                Throw New Exception(String.Format("Insert: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region "Updates"
        ''' <summary>
        ''' Sends the same field list as Insert. The record to change is chosen by TotalesInfo.Id,
        ''' passed as its own argument to UpdateinBook rather than as one of the fields.
        ''' </summary>
        Public Function Update(TotalesInfo As CLS_TotalesPagoInfo) As Integer
            Try
                Dim i As Integer = 0
                If Not TotalesInfo Is Nothing Then

                    Dim Fields As New List(Of Common.DataLayer.CLS_FieldValues) From
                    {
                        New Common.DataLayer.CLS_FieldValues("OperacionId", TotalesInfo.OperacionId.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("BookId", TotalesInfo.BookId.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalRetencionesIVA", TotalesInfo.TotalRetencionesIVA.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalRetencionesISR", TotalesInfo.TotalRetencionesISR.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalRetencionesIEPS", TotalesInfo.TotalRetencionesIEPS.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVA16", TotalesInfo.TotalTrasladosBaseIVA16.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVA8", TotalesInfo.TotalTrasladosBaseIVA8.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVA0", TotalesInfo.TotalTrasladosBaseIVA0.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosBaseIVAExento", TotalesInfo.TotalTrasladosBaseIVAExento.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosImpuestoIVA16", TotalesInfo.TotalTrasladosImpuestoIVA16.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosImpuestoIVA8", TotalesInfo.TotalTrasladosImpuestoIVA8.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("TotalTrasladosImpuestoIVA0", TotalesInfo.TotalTrasladosImpuestoIVA0.ToString(), ModEnums.FieldType.Varchar),
                        New Common.DataLayer.CLS_FieldValues("MontoTotalPagos", TotalesInfo.MontoTotalPagos.ToString(), ModEnums.FieldType.Varchar)
                    }
                    ' The integer that UpdateinBook returns is handed straight back to the caller.
                    i = eBOOK.DataLayer.Functions.UpdateinBook(BookName, Fields, Nothing, TotalesInfo.Id, ConnectionString)
                    Return i
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("Insert: {0}", ex.Message))
            End Try
        End Function

#End Region

#Region "GetEntities"
        ''' <summary>
        ''' Maps one header-table row to an entity, with NUM_DOC becoming Id. A column is copied
        ''' only when it is not DBNull, so null columns leave the property at its default value. A
        ''' missing column or a failed conversion is rethrown with the method-name prefix.
        ''' </summary>
        Private Function GetEntityObject(Row As DataRow) As CLS_TotalesPagoInfo
            Try
                Dim oInfo As New CLS_TotalesPagoInfo
                ' Id is read as Int32 here, while the lookup methods take a Long.
                If Not IsDBNull(Row("NUM_DOC")) Then oInfo.Id = Convert.ToInt32(Row("NUM_DOC"))
                If Not IsDBNull(Row("OperacionId")) Then oInfo.OperacionId = Convert.ToInt32(Row("OperacionId"))

                If Not IsDBNull(Row("BookId")) Then oInfo.BookId = Convert.ToInt32(Row("BookId"))

                If Not IsDBNull(Row("TotalRetencionesIVA")) Then oInfo.TotalRetencionesIVA = Convert.ToDecimal(Row("TotalRetencionesIVA"))
                If Not IsDBNull(Row("TotalRetencionesISR")) Then oInfo.TotalRetencionesISR = Convert.ToDecimal(Row("TotalRetencionesISR"))

                If Not IsDBNull(Row("TotalRetencionesIEPS")) Then oInfo.TotalRetencionesIEPS = Convert.ToDecimal(Row("TotalRetencionesIEPS"))

                If Not IsDBNull(Row("TotalTrasladosBaseIVA16")) Then oInfo.TotalTrasladosBaseIVA16 = Convert.ToDecimal(Row("TotalTrasladosBaseIVA16"))
                If Not IsDBNull(Row("TotalTrasladosBaseIVA8")) Then oInfo.TotalTrasladosBaseIVA8 = Convert.ToDecimal(Row("TotalTrasladosBaseIVA8"))
                If Not IsDBNull(Row("TotalTrasladosBaseIVA0")) Then oInfo.TotalTrasladosBaseIVA0 = Convert.ToDecimal(Row("TotalTrasladosBaseIVA0"))
                If Not IsDBNull(Row("TotalTrasladosBaseIVAExento")) Then oInfo.TotalTrasladosBaseIVAExento = Convert.ToDecimal(Row("TotalTrasladosBaseIVAExento"))

                If Not IsDBNull(Row("TotalTrasladosImpuestoIVA16")) Then oInfo.TotalTrasladosImpuestoIVA16 = Convert.ToDecimal(Row("TotalTrasladosImpuestoIVA16"))
                If Not IsDBNull(Row("TotalTrasladosImpuestoIVA8")) Then oInfo.TotalTrasladosImpuestoIVA8 = Convert.ToDecimal(Row("TotalTrasladosImpuestoIVA8"))
                If Not IsDBNull(Row("TotalTrasladosImpuestoIVA0")) Then oInfo.TotalTrasladosImpuestoIVA0 = Convert.ToDecimal(Row("TotalTrasladosImpuestoIVA0"))

                If Not IsDBNull(Row("MontoTotalPagos")) Then oInfo.MontoTotalPagos = Convert.ToDecimal(Row("MontoTotalPagos"))

                Return oInfo
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Id is a Long, so formatting it into the SQL yields only a number. The NUM_DOC &gt; 0
        ''' filter means an Id of 0 or less always returns Nothing, for example GetEntityObject(0).
        ''' An Id with no matching row also returns Nothing.
        ''' </summary>
        Public Function GetEntityObject(Id As Long) As CLS_TotalesPagoInfo
            Try
                Dim SQL As String = String.Format("SELECT TOP 1 * FROM {0} WHERE NUM_DOC = {1} AND NUM_DOC > 0;", HeaderTableName, Id)
                Dim ds As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)


                If ds Is Nothing OrElse ds.Rows.Count <= 0 Then
                    Return Nothing
                End If

                Return GetEntityObject(ds.Rows(0))
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Uses the same filter as the lookup by Id, applied to OperacionId. If several rows share
        ''' an operation, TOP 1 with no ORDER BY returns one of them without a defined order.
        ''' </summary>
        Public Function GetEntityObjectByOperationId(OperationId As Long) As CLS_TotalesPagoInfo
            Try
                Dim SQL As String = String.Format("SELECT TOP 1 * FROM {0} WHERE {1} = {2} AND NUM_DOC > 0;", HeaderTableName, "OperacionId", OperationId)
                Dim ds As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)


                ' Nothing, not an exception, signals that no record exists for the operation.
                If ds Is Nothing OrElse ds.Rows.Count <= 0 Then
                    Return Nothing
                End If

                Return GetEntityObject(ds.Rows(0))
            Catch ex As Exception
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Loads every header row whose NUM_DOC is positive, with no paging, into memory.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_TotalesPagoInfo)
            Try
                Dim SQL As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0;", HeaderTableName)
                Dim ds As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)

                ' When no rows are found the result is Nothing rather than an empty list, so
                ' callers must check for Nothing before iterating.
                If ds Is Nothing OrElse ds.Rows.Count <= 0 Then
                    Return Nothing
                End If

                Dim oLista As New List(Of CLS_TotalesPagoInfo)

                ' Each row goes through the private mapper, so a single bad row makes the whole
                ' call fail instead of being skipped.
                For Each Row As DataRow In ds.Rows
                    oLista.Add(GetEntityObject(Row))
                Next

                Return oLista
            Catch ex As Exception
                ' Errors from all three readers carry the same GetEntityObject prefix, so the
                ' message does not tell which reader failed.
                Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
            End Try
        End Function


#End Region
    End Class

End Namespace
