' Stores and reads delivery-address records (street, city, postal code, RFC, branch name and
' similar text fields) in the eBook book named by BookName. Insert and Update hand a list of
' CLS_FieldValues to the eBook layer. The three lookup methods resolve the book's header table
' through CLS_MAESTRA, run SQL on the system connection and map each DataRow through the private
' GetEntityObject(Row). GetDeliveryInformationHelp finds or creates a CLS_TAB_EST help entry for
' that same header table, looked up by DeliveryHelpName. The lookups return Nothing rather than an
' empty result when no row matches.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace DataLayer
Public Class CLS_DeliveryDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book name shared by every method here: it goes to InsertinBook and UpdateinBook, to
    ''' GetHeaderTableName to find the table the SELECTs read, and to GetBookId when the help entry
    ''' is built.
    ''' </summary>
    Public Const BookName = "efact_DeliveryInfo"

    ''' <summary>
    ''' Description that GetDeliveryInformationHelp searches by, and also sets on the help entry it
    ''' creates.
    ''' </summary>
    Public Const DeliveryHelpName As String = "AYUDA-EntregarA"

    'Agregar
    Public Function Insert(DeliveryInfo As CLS_DeliveryInfo) As Integer

        ' Eleven address columns are sent, all typed as text, and num_doc is not among them; the
        ' integer InsertinBook returns is passed back unchanged. Any failure is written to the
        ' console and rethrown as a plain Exception whose message starts with the method name.
        Try
            Dim values As New List(Of CLS_FieldValues)
            values.Add(New CLS_FieldValues("Calle", DeliveryInfo.Calle, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Ciudad", DeliveryInfo.Ciudad, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Clave", DeliveryInfo.Clave, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("CodigoPostal", DeliveryInfo.CodigoPostal, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Colonia", DeliveryInfo.Colonia, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Estado", DeliveryInfo.Estado, ModEnums.FieldType.Text))

            values.Add(New CLS_FieldValues("NombreSucursal", DeliveryInfo.NombreSucursal, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("NumeroExterior", DeliveryInfo.NumeroExterior, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("NumeroInterior", DeliveryInfo.NumeroInterior, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Pais", DeliveryInfo.Pais, ModEnums.FieldType.Text))

            values.Add(New CLS_FieldValues("RFC", DeliveryInfo.RFC, ModEnums.FieldType.Text))

            Dim DeliveryInfoId As Integer
            DeliveryInfoId = eBOOK.DataLayer.Functions.InsertinBook(BookName, values, Nothing)

            Return DeliveryInfoId

        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DeliveryDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

    'Actualizar
    Public Function Update(DeliveryInfo As CLS_DeliveryInfo) As Integer
        ' Sends the same eleven columns as Insert plus num_doc (the Id, typed as text), and also
        ' passes the Id to UpdateinBook as its last argument; its integer result is passed back
        ' unchanged. Failures are logged and rethrown in the same way as in Insert.
        Try
            Dim values As New List(Of CLS_FieldValues)
            values.Add(New CLS_FieldValues("num_doc", DeliveryInfo.Id, ModEnums.FieldType.Text))

            values.Add(New CLS_FieldValues("Calle", DeliveryInfo.Calle, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Ciudad", DeliveryInfo.Ciudad, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Clave", DeliveryInfo.Clave, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("CodigoPostal", DeliveryInfo.CodigoPostal, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Colonia", DeliveryInfo.Colonia, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Estado", DeliveryInfo.Estado, ModEnums.FieldType.Text))

            values.Add(New CLS_FieldValues("NombreSucursal", DeliveryInfo.NombreSucursal, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("NumeroExterior", DeliveryInfo.NumeroExterior, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("NumeroInterior", DeliveryInfo.NumeroInterior, ModEnums.FieldType.Text))
            values.Add(New CLS_FieldValues("Pais", DeliveryInfo.Pais, ModEnums.FieldType.Text))

            values.Add(New CLS_FieldValues("RFC", DeliveryInfo.RFC, ModEnums.FieldType.Text))

            Dim Folio As Integer
            Folio = eBOOK.DataLayer.Functions.UpdateinBook(BookName, values, Nothing, DeliveryInfo.Id)

            Return Folio
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_DeliveryDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Every column read below must exist in the row, or the indexer throws. A NULL num_doc becomes
    ''' 0, and a NULL text column becomes an empty string because DBNull.ToString returns "". All
    ''' text is trimmed, so " 06000 " comes back as "06000".
    ''' </summary>
    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_DeliveryInfo
        Dim EntityObject As CLS_DeliveryInfo = Nothing
        Try

            EntityObject = New CLS_DeliveryInfo

            ' IIf evaluates both arguments before choosing; that does not throw here, because
            ' reading a NULL column returns DBNull rather than failing.
            EntityObject.Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
            EntityObject.Calle = Row("Calle").ToString().Trim()
            EntityObject.Ciudad = Row("Ciudad").ToString().Trim()
            EntityObject.Clave = Row("Clave").ToString().Trim()
            EntityObject.CodigoPostal = Row("CodigoPostal").ToString().Trim()
            EntityObject.Colonia = Row("Colonia").ToString().Trim()
            EntityObject.Estado = Row("Estado").ToString().Trim()
            EntityObject.NombreSucursal = Row("NombreSucursal").ToString().Trim()
            EntityObject.NumeroExterior = Row("NumeroExterior").ToString().Trim()
            EntityObject.NumeroInterior = Row("NumeroInterior").ToString().Trim()
            EntityObject.Pais = Row("Pais").ToString().Trim()
            EntityObject.RFC = Row("RFC").ToString().Trim()

            Return EntityObject
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    'Buscar
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_DeliveryInfo
        ' Id is an Integer, so it goes into the SQL unquoted: Id 42 gives "select * from <table>
        ' where num_doc=42;". Only the first returned row is mapped, and Nothing is returned when
        ' there are no rows.
        Dim EntityObject As CLS_DeliveryInfo = Nothing
        Try
            Dim bookDataLayer As New CLS_MAESTRA
            ' The inherited ConnectionString is used only by CLS_MAESTRA to resolve the table
            ' name; the query itself runs on [GLOBAL].CONFIG.SystemConnectionString.
            bookDataLayer.ConnectionString = ConnectionString

            Dim headerTableName As String = bookDataLayer.GetHeaderTableName(BookName)
            Dim sql As String = String.Format("select * from {0} where {1}={2};", headerTableName, "num_doc", Id)
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    EntityObject = GetEntityObject(dr)

                End If
            End If
            Return EntityObject

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds a record matching both RFC and Clave among the rows with num_doc &gt; 0. Single quotes
    ''' are doubled before each value goes into its literal, so an RFC of A'B becomes 'A''B'. Only
    ''' the first match is returned, and Nothing when there is none.
    ''' </summary>
    Public Function GetEntityObject(ByVal RFC As String, ByVal Clave As String) As CLS_DeliveryInfo

        Dim EntityObject As CLS_DeliveryInfo = Nothing
        Try
            Dim bookDataLayer As New CLS_MAESTRA
            bookDataLayer.ConnectionString = ConnectionString

            Dim headerTableName As String = bookDataLayer.GetHeaderTableName(BookName)
            Dim sqlSelect As String = "select * from {0} where num_doc > 0 and {1}='{2}' "
            Dim sqlBuilder As New Text.StringBuilder(String.Format(sqlSelect, headerTableName, "RFC", Replace(RFC, "'", "''")))
            ' The first fragment ends with a space, which keeps the RFC literal apart from this
            ' "and".
            sqlBuilder.Append(String.Format("and {0} = '{1}';", "Clave", Replace(Clave, "'", "''")))

            Dim sql As String = sqlBuilder.ToString()
            Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)
                    EntityObject = GetEntityObject(dr)

                End If
            End If
            Return EntityObject

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' A field adds a filter only when its value differs from the same field of a fresh
    ''' CLS_DeliveryInfo. If RFC is ABC and every other field holds its default, the query ends
    ''' "where (NUM_DOC&gt;0) and (RFC='ABC')". The result is Nothing when DeliveryInfo is Nothing
    ''' or no row matches. A text field that is Nothing makes .Trim throw, and that exception
    ''' reaches the caller.
    ''' </summary>
    Public Function FindBy(DeliveryInfo As CLS_DeliveryInfo) As List(Of CLS_DeliveryInfo)
        Dim List As List(Of CLS_DeliveryInfo) = Nothing

        Try
            If Not DeliveryInfo Is Nothing Then

                Dim emptyDeliveryInfo As New CLS_DeliveryInfo
                Dim sqlBuilder As New Text.StringBuilder("where (NUM_DOC>0)")

                If DeliveryInfo.Id <> emptyDeliveryInfo.Id Then
                    sqlBuilder.Append(String.Format(" and ({0}={1})", "num_doc", DeliveryInfo.Id))
                End If
                ' The comparison ignores case and surrounding spaces, but the value written into
                ' the SQL is the original, unchanged text passed through Funciones.sqlEscape. So a
                ' value that differs from the default only in case or padding adds no filter.
                If DeliveryInfo.Calle.Trim.ToUpper <> emptyDeliveryInfo.Calle.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "Calle", Funciones.sqlEscape(DeliveryInfo.Calle)))
                End If
                If DeliveryInfo.Ciudad.Trim.ToUpper <> emptyDeliveryInfo.Ciudad.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "Ciudad", Funciones.sqlEscape(DeliveryInfo.Ciudad)))
                End If
                If DeliveryInfo.Clave.Trim.ToUpper <> emptyDeliveryInfo.Clave.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "Clave", Funciones.sqlEscape(DeliveryInfo.Clave)))
                End If
                If DeliveryInfo.CodigoPostal.Trim.ToUpper <> emptyDeliveryInfo.CodigoPostal.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "CodigoPostal", Funciones.sqlEscape(DeliveryInfo.CodigoPostal)))
                End If
                If DeliveryInfo.Colonia.Trim.ToUpper <> emptyDeliveryInfo.Colonia.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "Colonia", Funciones.sqlEscape(DeliveryInfo.Colonia)))
                End If
                If DeliveryInfo.Estado.Trim.ToUpper <> emptyDeliveryInfo.Estado.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "Estado", Funciones.sqlEscape(DeliveryInfo.Estado)))
                End If


                If DeliveryInfo.NombreSucursal.Trim.ToUpper <> emptyDeliveryInfo.NombreSucursal.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "NombreSucursal", Funciones.sqlEscape(DeliveryInfo.NombreSucursal)))
                End If
                If DeliveryInfo.NumeroExterior.Trim.ToUpper <> emptyDeliveryInfo.NumeroExterior.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "NumeroExterior", Funciones.sqlEscape(DeliveryInfo.NumeroExterior)))
                End If
                If DeliveryInfo.NumeroInterior.Trim.ToUpper <> emptyDeliveryInfo.NumeroInterior.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "NumeroInterior", Funciones.sqlEscape(DeliveryInfo.NumeroInterior)))
                End If
                If DeliveryInfo.Pais.Trim.ToUpper <> emptyDeliveryInfo.Pais.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "Pais", Funciones.sqlEscape(DeliveryInfo.Pais)))
                End If

                If DeliveryInfo.RFC.Trim.ToUpper <> emptyDeliveryInfo.RFC.Trim.ToUpper Then
                    sqlBuilder.Append(String.Format(" and ({0}='{1}')", "RFC", Funciones.sqlEscape(DeliveryInfo.RFC)))
                End If


                Dim bookDataLayer As New CLS_MAESTRA
                bookDataLayer.ConnectionString = ConnectionString

                Dim headerTableName As String = bookDataLayer.GetHeaderTableName(BookName)
                Dim sql As String = String.Format("select * from {0} {1};", headerTableName, sqlBuilder.ToString)
                Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.SystemConnectionString)
                If Not dt Is Nothing Then
                    ' The list is created only when rows come back, so callers must treat Nothing
                    ' as meaning no matches.
                    If dt.Rows.Count > 0 Then
                        List = New List(Of CLS_DeliveryInfo)
                        For Each dr As DataRow In dt.Rows
                            List.Add(GetEntityObject(dr))
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return List
    End Function

    ''' <summary>
    ''' Returns 0 when GetBookId gives 0 or less. Otherwise it returns the Id of the first help
    ''' entry found by Description, or, when none is found, the result of inserting a new one.
    ''' </summary>
    Public Function GetDeliveryInformationHelp() As Integer
        Try
            Dim BookId As Integer
            BookId = (New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}).GetBookId(CLS_DeliveryDAO.BookName)

            If BookId > 0 Then

                Dim dataAccess As New CLS_TAB_EST
                Dim EntityObject As New CLS_TabEstInfo
                EntityObject.Description = CLS_DeliveryDAO.DeliveryHelpName

                Dim headerList As List(Of CLS_TabEstInfo)
                headerList = dataAccess.FindBy(EntityObject)
                If Not headerList Is Nothing Then
                    If headerList.Count > 0 Then
                        Return headerList(0).Id
                    End If

                End If

                Dim dataLayer As New CLS_MAESTRA
                dataLayer.ConnectionString = ConnectionString

                ' The same EntityObject that served as the search filter is filled in and
                ' inserted, so the new entry keeps DeliveryHelpName as its Description.
                EntityObject.Field1 = "Clave"
                EntityObject.Field2 = "RFC"
                EntityObject.Field3 = "NombreSucursal"

                ' Joins a fixed prefix to the book id; BookId 12 gives "AF4-12".
                EntityObject.Code = "AF4-" & BookId
                ' Header1 to Header3 pair with Field1 to Field3 in order, so NombreSucursal gets
                ' the header Descripción.
                EntityObject.Header1 = "Clave"
                EntityObject.Header2 = "RFC"
                EntityObject.Header3 = "Descripción"

                EntityObject.TableName = dataLayer.GetHeaderTableName(CLS_DeliveryDAO.BookName)
                Return dataAccess.Insert(EntityObject)
            End If
        Catch ex As Exception
            Throw ex
        End Try

        ' Reached only when BookId is 0 or less, since every other path returns or throws earlier.
        Return 0
    End Function

End Class
End Namespace
