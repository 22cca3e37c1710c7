' Reads invoice-like records from an external SQL table and checks a stored configuration against
' that table before it is read. A select list is built from binding fields, which map a logical
' field name to a physical column. It may get a Top prefix, and it goes with a table name and
' filter to the CLS_InterfazSql_DAL held in m_InterfazSqlDal. The shared helpers load the
' configuration file, supply the required field sets for the keys "ZalrevikLayoutImport" and
' "ZalrevikDefaultImport", and build date-range filters whose text fits the Filter parameter of
' the query methods. Each Try block rethrows failures as a new Exception whose message starts with
' the method name, so nested calls read like "LayoutCheckConfig(3): GetTableColumns: ...".
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace Business
    ''' <summary>
    ''' Class for Interfaz functionality. 
    ''' Implements all the business logic and validations to Interface forms. 
    ''' </summary>
    Public Class CLS_InterfazSql_BAL

        ''' <summary>
        ''' One DAL instance per BAL object; the ConnectionString property below reads and writes
        ''' this object's property directly, so no separate copy is kept here.
        ''' </summary>
        Dim m_InterfazSqlDal As CLS_InterfazSql_DAL = New CLS_InterfazSql_DAL
        ''' <summary>
        ''' Groups a CLS_gMaestraInfo record with its CLS_gMaestraObservaciones_Info record in one
        ''' object.
        ''' </summary>
        Public Class gMaestraExInfo
            Public Property gMaestraInfo As CLS_gMaestraInfo
            Public Property gMaestraObservacionesInfo As CLS_gMaestraObservaciones_Info
        End Class

        ''' <summary>
        ''' Pass-through to the DAL; the queries made through m_InterfazSqlDal in this class pass no
        ''' connection string of their own, except GetTableColumns when given one.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_InterfazSqlDal.ConnectionString
            End Get
            Set(ByVal value As String)
                m_InterfazSqlDal.ConnectionString = value
            End Set
        End Property

#Region "Procesar Conexiones Base Externas"

        ''' <summary>
        ''' Passing -1 keeps SqlTop below zero, so no Top clause is added and every row matching
        ''' Filter is returned.
        ''' </summary>
        Public Function GetComprobantes(ByVal TableName As String, ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal Filter As String) As DataTable
            Return GetComprobantes(TableName, BindingFieldsInfo, Filter, -1)
        End Function

        ''' <summary>
        ''' Builds the select list in the configured field order and aliases each entry to its
        ''' logical FieldName, so the returned DataTable has one column per configured field
        ''' whatever the physical names are. Example: Version bound to "Ver", Xml bound to "Doc" and
        ''' Nota unbound, with SqlTop 10, gives "Top 10 Ver As [Version], cast(Doc as varchar(max))
        ''' As [Xml], NULL As [Nota]". SqlTop 0 still adds "Top 0", which yields the columns but no
        ''' rows.
        ''' </summary>
        Public Function GetComprobantes(ByVal TableName As String, ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal Filter As String, ByVal SqlTop As Integer) As DataTable
            Try
                ' These checks throw inside the Try, so the caller sees them with the
                ' "GetComprobantes: " prefix as well.
                If BindingFieldsInfo Is Nothing Then
                    Throw New Exception("No se recibieron los parámetros correctos <BindingFieldsInfo>.")
                End If
                If BindingFieldsInfo.Field Is Nothing OrElse BindingFieldsInfo.Field.Count <= 0 Then
                    Throw New Exception("No hay campos configurados para cargar de la base de datos")
                End If

                Dim FieldList As String = String.Empty
                For Each BindingField As CLS_ExternalTable_InfoBindingFieldsField In BindingFieldsInfo.Field
                    ' The comma goes in before every entry but the first, judged by whether the
                    ' list built so far is still blank.
                    If Not String.IsNullOrWhiteSpace(FieldList) Then FieldList &= ", "
                    ' An unbound field is not dropped; it becomes a NULL column under its logical
                    ' name, so the result keeps its full shape.
                    If String.IsNullOrWhiteSpace(BindingField.BindingFieldName) Then
                        FieldList &= String.Format("NULL As [{0}]", BindingField.FieldName)
                    Else
                        Select Case BindingField.FieldName
                            ' Only a FieldName of exactly "Xml" gets the cast, which hands that
                            ' column back as varchar(max) text.
                            Case "Xml"
                                FieldList &= String.Format("cast({0} as varchar(max)) As [{1}]", BindingField.BindingFieldName, BindingField.FieldName)
                            Case Else
                                ' BindingFieldName is inserted unbracketed, so it can be a plain
                                ' column or any SQL expression; only the alias is bracketed.
                                FieldList &= String.Format("{0} As [{1}]", BindingField.BindingFieldName, BindingField.FieldName)
                        End Select
                    End If

                Next

                ' Top must come before the first field in the select list, so it is prefixed to
                ' the finished string rather than appended.
                If SqlTop >= 0 Then
                    FieldList = String.Format("Top {0} {1}", SqlTop, FieldList)
                End If
                Return m_InterfazSqlDal.GetComprobantes(TableName, FieldList, Filter)
            Catch ex As Exception
                Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' This is the required field set for "ZalrevikLayoutImport": 31 fields, each bound to a
        ''' column of the same name. Their order is the column order of GetComprobantes.
        ''' UpdateExternalImportationStatus depends on UUID and Observaciones3 being present.
        ''' </summary>
        Public Shared Function GetLayoutBindingFields() As CLS_ExternalTable_InfoBindingFields
            Dim BindingFieldsInfo As New CLS_ExternalTable_InfoBindingFields
            BindingFieldsInfo.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)
            Dim Field As CLS_ExternalTable_InfoBindingFieldsField

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Version", .BindingFieldName = "Version"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Origen", .BindingFieldName = "Origen"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoComprobante", .BindingFieldName = "TipoComprobante"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Folio", .BindingFieldName = "Folio"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Serie", .BindingFieldName = "Serie"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "UUID", .BindingFieldName = "UUID"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaTimbrado", .BindingFieldName = "FechaTimbrado"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaFacturacion", .BindingFieldName = "FechaFacturacion"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaPago", .BindingFieldName = "FechaPago"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RazonSocialEmisor", .BindingFieldName = "RazonSocialEmisor"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RazonSocialReceptor", .BindingFieldName = "RazonSocialReceptor"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RFCEmisor", .BindingFieldName = "RFCEmisor"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RFCReceptor", .BindingFieldName = "RFCReceptor"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FormaDePago", .BindingFieldName = "FormaDePago"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "MetodoDePago", .BindingFieldName = "MetodoDePago"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Moneda", .BindingFieldName = "Moneda"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoCambio", .BindingFieldName = "TipoCambio"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Subtotal", .BindingFieldName = "Subtotal"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Iva", .BindingFieldName = "Iva"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Total", .BindingFieldName = "Total"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Cancelado", .BindingFieldName = "Cancelado"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "ClaveNomina", .BindingFieldName = "ClaveNomina"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoNomina", .BindingFieldName = "TipoNomina"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "PeriodicidadPago", .BindingFieldName = "PeriodicidadPago"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "PolizaGenerada", .BindingFieldName = "PolizaGenerada"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaGeneracionPoliza", .BindingFieldName = "FechaGeneracionPoliza"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones1", .BindingFieldName = "Observaciones1"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones2", .BindingFieldName = "Observaciones2"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones3", .BindingFieldName = "Observaciones3"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones4", .BindingFieldName = "Observaciones4"}
            BindingFieldsInfo.Field.Add(Field)

            Field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones5", .BindingFieldName = "Observaciones5"}
            BindingFieldsInfo.Field.Add(Field)

            Return BindingFieldsInfo
        End Function

        ''' <summary>
        ''' Resolves a logical field name to its physical column. It takes the first entry whose
        ''' FieldName equals the argument and throws when there is no such entry or its binding is
        ''' blank, so a returned value is always a non-blank String despite the Object return type.
        ''' </summary>
        Public Shared Function FindBindingField(ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal FieldName As String) As Object
            Dim BindingField As CLS_ExternalTable_InfoBindingFieldsField
            BindingField = BindingFieldsInfo.Field.Find(Function(x) x.FieldName = FieldName)
            If BindingField Is Nothing Then
                Throw New Exception(String.Format("No se encontró el campo <{0}>", FieldName))
            ElseIf String.IsNullOrWhiteSpace(BindingField.BindingFieldName) Then
                Throw New Exception(String.Format("No se encontró el vínculo del campo <{0}>", FieldName))
            Else
                Return BindingField.BindingFieldName
            End If
        End Function

        ''' <summary>
        ''' Loads the configuration file and reports whether any server config matches both ConfigId
        ''' and ConfigKey; an absent or empty server list gives False.
        ''' </summary>
        Public Shared Function ConfigExists(ByVal FileConfigName As String, ByVal ConfigId As Integer, ByVal ConfigKey As String) As Boolean
            Dim ExternalTableInfo As New CLS_ExternalTable_Info
            If ExternalTableInfo Is Nothing Then
                ExternalTableInfo = New CLS_ExternalTable_Info
            End If
            ' The object returned by LoadOrSaveFromFile replaces the one just created, and only it
            ' is searched below.
            ExternalTableInfo = ExternalTableInfo.LoadOrSaveFromFile(FileConfigName)
            Dim ServerConfig As CLS_ExternalTable_InfoServerConfig = Nothing
            If ExternalTableInfo.ServerConfig IsNot Nothing AndAlso ExternalTableInfo.ServerConfig.Count > 0 Then
                ServerConfig = ExternalTableInfo.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
            End If
            Return (ServerConfig IsNot Nothing)
        End Function

        ''' <summary>
        ''' When vConnectionString is left empty, the empty string goes to the DAL as it is.
        ''' </summary>
        Public Function GetTableColumns(ByVal TableName As String, Optional ByVal vConnectionString As String = "") As List(Of String)
            Try
                Return m_InterfazSqlDal.GetTableColumns(TableName, vConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Checks that every binding's trimmed column name exists in the table, using
        ''' List.Contains, which matches exact strings. Example: columns {UUID, Folio} with bindings
        ''' "UUID " and "Serie" accept the first after trimming and report "Serie". It returns True
        ''' or throws, and it queries through the instance connection string, not a per-config
        ''' server.
        ''' </summary>
        Public Function CheckColumns(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields) As Boolean
            Try
                Dim ExistingColumns As List(Of String) = GetTableColumns(TableName)
                ' An empty column list is treated as "could not verify", not as "every column
                ' missing".
                If ExistingColumns Is Nothing OrElse ExistingColumns.Count <= 0 Then
                    Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>", TableName))
                End If
                Dim MissingColumns As String = String.Empty
                For Each BindingField In BindingFields.Field
                    If Not ExistingColumns.Contains(BindingField.BindingFieldName.Trim) Then
                        If Not String.IsNullOrWhiteSpace(MissingColumns) Then MissingColumns &= ", "
                        MissingColumns &= BindingField.BindingFieldName.Trim
                    End If
                Next

                If Not String.IsNullOrWhiteSpace(MissingColumns) Then
                    Throw New Exception(String.Format("La tabla {0} no contiene las siguientes columnas: {1}.", TableName, MissingColumns))
                End If
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("CheckColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Validates one configuration in order: the server config and the binding set are both
        ''' found by the same Id and Key pair; the required logical fields for that key must be
        ''' present in the binding set; then every bound column must exist in the configured table.
        ''' The column list is read from the server named in the config, through a connection string
        ''' built from its credentials, not from the instance ConnectionString.
        ''' </summary>
        Public Function LayoutCheckConfig(ByVal ExternalTableInfo As CLS_ExternalTable_Info, ByVal ConfigId As Integer, ByVal ConfigKey As String) As Boolean
            Try
                If ExternalTableInfo Is Nothing Then
                    Throw New Exception("No se recibió el parámetro <ExternalTableInfo>.")
                ElseIf ExternalTableInfo.ServerConfig Is Nothing OrElse ExternalTableInfo.ServerConfig.Count <= 0 Then
                    Throw New Exception("No existe ninguna configuración de servidor.")
                ElseIf ExternalTableInfo.BindingFields Is Nothing OrElse ExternalTableInfo.BindingFields.Count <= 0 Then
                    Throw New Exception("No existe ninguna configuración de campos.")
                Else
                    Dim ServerConfig As CLS_ExternalTable_InfoServerConfig
                    ServerConfig = ExternalTableInfo.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
                    If ServerConfig Is Nothing Then Throw New Exception("No existe la configuración del server.")
                    Dim BindingFields As CLS_ExternalTable_InfoBindingFields
                    BindingFields = ExternalTableInfo.BindingFields.Find(Function(x) x.ConfigId = ConfigId AndAlso x.ConfigKey = ConfigKey)
                    If BindingFields Is Nothing Then Throw New Exception("No existe la configuración de campos del layout.")
                    Dim SqlConnStr As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerConfig.Server, ServerConfig.UserName, ServerConfig.Password, ServerConfig.DataBaseName)
                    Dim ExistingColumns As List(Of String) = GetTableColumns(ServerConfig.TableName, SqlConnStr)
                    If ExistingColumns Is Nothing OrElse ExistingColumns.Count <= 0 Then
                        Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>.", ServerConfig.TableName))
                    End If
                    Dim DefaultBindingFields As CLS_ExternalTable_InfoBindingFields
                    ' Any key other than the two listed gets an empty required set, so the
                    ' logical-field step passes trivially and only the column check remains.
                    Select Case ConfigKey
                        Case "ZalrevikLayoutImport"
                            DefaultBindingFields = CLS_InterfazSql_BAL.GetLayoutBindingFields
                        Case "ZalrevikDefaultImport"
                            DefaultBindingFields = CLS_InterfazSql_BAL.GetXmlBindingFields
                        Case Else
                            DefaultBindingFields = New CLS_ExternalTable_InfoBindingFields
                            DefaultBindingFields.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)
                    End Select

                    Dim MissingLayoutFields As String = String.Empty
                    For Each DefaultBindingField As CLS_ExternalTable_InfoBindingFieldsField In DefaultBindingFields.Field
                        Dim FoundBindingField As CLS_ExternalTable_InfoBindingFieldsField
                        ' Presence is judged by FieldName alone, so a required field whose binding
                        ' is blank still counts as configured.
                        FoundBindingField = BindingFields.Field.Find(Function(x) x.FieldName = DefaultBindingField.FieldName)
                        If FoundBindingField Is Nothing Then
                            If Not String.IsNullOrWhiteSpace(MissingLayoutFields) Then MissingLayoutFields &= ", "
                            MissingLayoutFields &= DefaultBindingField.FieldName
                        End If
                    Next
                    If Not String.IsNullOrWhiteSpace(MissingLayoutFields) Then Throw New Exception(String.Format("La configuración no contiene todos los campos de layout: {1}.", ServerConfig.Id, MissingLayoutFields))

                    Dim MissingColumns As String = String.Empty
                    ' Origen is checked against the table only when CustomField1, trimmed and
                    ' upper-cased, equals "VARIADO"; " variado " qualifies, while a blank value or
                    ' any other text skips it.
                    For Each BindingField In BindingFields.Field
                        If BindingField.FieldName = "Origen" AndAlso (String.IsNullOrWhiteSpace(ServerConfig.CustomField1) OrElse ServerConfig.CustomField1.Trim.ToUpper <> "VARIADO") Then Continue For 'Skip Origen field is not "VARIADO"
                        ' A field with no binding is read as a NULL column by GetComprobantes.
                        If String.IsNullOrWhiteSpace(BindingField.BindingFieldName) Then Continue For
                        If Not ExistingColumns.Contains(BindingField.BindingFieldName.Trim) Then
                            If Not String.IsNullOrWhiteSpace(MissingColumns) Then MissingColumns &= ", "
                            MissingColumns &= BindingField.BindingFieldName.Trim
                        End If
                    Next

                    If Not String.IsNullOrWhiteSpace(MissingColumns) Then
                        Throw New Exception(String.Format("La tabla <{0}> no contiene las siguientes columnas: {1}.", ServerConfig.TableName, MissingColumns))
                    End If
                End If
                ' Every failed check above throws, so this is the only return and the function
                ' never yields False.
                Return True
            Catch ex As Exception
                ' The ConfigId goes into the message, e.g. "LayoutCheckConfig(3): No existe la
                ' configuración del server.", so a caller checking several configs can tell which
                ' one failed.
                Throw New Exception(String.Format("LayoutCheckConfig({0}): {1}", ConfigId, ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Marks a record in the external table by UUID. The physical columns for UUID and
        ''' Observaciones3 are resolved from BindingFields, and Observaciones3's column goes to the
        ''' DAL as its date-time column along with Status. The Integer comes straight from the DAL.
        ''' </summary>
        Public Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields, ByVal UUID As String, ByVal Status As String) As Integer
            Try
                If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el parámetro <TableName>")

                ' FindBindingField throws when either field is missing or unbound, so the DAL is
                ' reached only after both columns resolve.
                Dim FieldUUID As String = FindBindingField(BindingFields, "UUID")
                Dim FieldDateTime As String = FindBindingField(BindingFields, "Observaciones3")
                Return m_InterfazSqlDal.UpdateExternalImportationStatus(TableName, FieldUUID, UUID, FieldDateTime, Status)

            Catch ex As Exception
                Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Thin wrapper that only adds the method-name prefix to any DAL failure.
        ''' </summary>
        Public Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
            Try
                Return m_InterfazSqlDal.DeleteProcessed(TableName, FieldStatus)
            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' This is the required field set for "ZalrevikDefaultImport": eight fields named like
        ''' their columns. Xml is the one GetComprobantes casts to varchar(max).
        ''' </summary>
        Public Shared Function GetXmlBindingFields() As CLS_ExternalTable_InfoBindingFields
            Dim BindingFieldsInfo As New CLS_ExternalTable_InfoBindingFields
            BindingFieldsInfo.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)
            Dim BindingField As CLS_ExternalTable_InfoBindingFieldsField

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Fecha", .BindingFieldName = "Fecha"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RFC", .BindingFieldName = "RFC"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Origen", .BindingFieldName = "Origen"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoComprobante", .BindingFieldName = "TipoComprobante"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Serie", .BindingFieldName = "Serie"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Folio", .BindingFieldName = "Folio"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "UUID", .BindingFieldName = "UUID"}
            BindingFieldsInfo.Field.Add(BindingField)

            BindingField = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Xml", .BindingFieldName = "Xml"}
            BindingFieldsInfo.Field.Add(BindingField)

            Return BindingFieldsInfo
        End Function

        ''' <summary>
        ''' Loads the configuration file and returns the Id of the first server config, in list
        ''' order, whose Key matches; Id is not considered, so later entries with the same key are
        ''' never returned.
        ''' </summary>
        Public Shared Function FindFirstConfigIdByKey(ByVal FileConfigName As String, ByVal ConfigKey As String) As Integer
            Dim ExternalTableInfo As New CLS_ExternalTable_Info
            If ExternalTableInfo Is Nothing Then
                ExternalTableInfo = New CLS_ExternalTable_Info
            End If
            ExternalTableInfo = ExternalTableInfo.LoadOrSaveFromFile(FileConfigName)
            Dim ServerConfig As CLS_ExternalTable_InfoServerConfig = Nothing
            If ExternalTableInfo.ServerConfig IsNot Nothing AndAlso ExternalTableInfo.ServerConfig.Count > 0 Then
                ServerConfig = ExternalTableInfo.ServerConfig.Find(Function(x) x.Key = ConfigKey)
            End If
            ' Returns 0 when the file has no server config at all or none with that key.
            If ServerConfig Is Nothing Then
                Return 0
            Else
                Return ServerConfig.Id
            End If
        End Function

        ''' <summary>
        ''' Builds an inclusive day-level range filter on FieldDate for use as the Filter argument
        ''' of GetComprobantes or GetTotalRegisters. A bound is emitted only when its date is on or
        ''' after 1753-01-01, so passing Date.MinValue (what Nothing becomes for a Date) leaves that
        ''' side open. With both sides open the result is an empty string.
        ''' </summary>
        Public Shared Function GetFilterByDateRange(ByVal FieldDate As String, ByVal MinDate As Date, ByVal Maxdate As Date) As String
            Dim MinAllowedDate As New Date(1753, 1, 1)
            Dim MinFilter As String = String.Empty
            If MinDate >= MinAllowedDate Then
                ' The column is cut to the day and the bound is written as yyyy-MM-dd, so any time
                ' of day in MinDate or Maxdate is ignored and the comparison covers whole days on
                ' both ends.
                MinFilter = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) >= '{1}'", FieldDate, MinDate.ToString("yyyy-MM-dd"))
            End If
            Dim MaxFilter As String = String.Empty
            If Maxdate >= MinAllowedDate Then
                MaxFilter = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) <= '{1}'", FieldDate, Maxdate.ToString("yyyy-MM-dd"))
            End If

            Dim Filter As String = MinFilter
            ' " and " is inserted only when both bounds exist; with one bound the filter is that
            ' single comparison.
            If Not String.IsNullOrEmpty(Filter) AndAlso Not String.IsNullOrEmpty(MaxFilter) Then Filter &= " and "
            Filter &= MaxFilter

            Return Filter
        End Function

        ''' <summary>
        ''' Finds the earliest day in the table by sending a min() expression as the select list
        ''' through the same DAL query as GetComprobantes, with no filter, so the whole table is
        ''' scanned. An empty table or an all-NULL column gives Nothing, which for a Date is
        ''' Date.MinValue. That value is below the 1753 threshold, so passing it to
        ''' GetFilterByDateRange leaves the lower bound open.
        ''' </summary>
        Public Function GetCfdFirstDate(ByVal TableName As String, ByVal BindingFieldDate As String) As Date
            Try
                Dim FieldList As String = String.Format("min(dateadd(DD,datediff(DD,0,cast({0} as date)),0)) as [FechaInicial]", BindingFieldDate)
                Dim DataTable As DataTable = m_InterfazSqlDal.GetComprobantes(TableName, FieldList, Nothing)
                ' min() over no rows returns one row holding NULL rather than no row, so the
                ' DBNull test is the case that catches an empty table.
                If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 AndAlso Not IsDBNull(DataTable.Rows(0)(0)) Then
                    Return CDate(DataTable.Rows(0)(0))
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetCfdFirstDate: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Counts matching rows by using "count(*)" as the select list in the shared DAL query, so
        ''' any Filter accepted by GetComprobantes, including a GetFilterByDateRange result, gives a
        ''' matching total here.
        ''' </summary>
        Public Function GetTotalRegisters(ByVal TableName As String, ByVal Filter As String) As Integer
            Try
                Dim FieldList As String = "count(*) as [Total]"
                Dim DataTable As DataTable = m_InterfazSqlDal.GetComprobantes(TableName, FieldList, Filter)
                ' count(*) always returns one row, so the zero branch is reached only if the DAL
                ' returns no table or no rows.
                If DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0 Then
                    Return CInt(DataTable.Rows(0)(0))
                Else
                    Return 0
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetTotalRegisters: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class

End Namespace
