' Builds SQL fragments from field-binding configurations and runs them through
' CLS_InterfazSql_DAL, which holds the connection string and executes every query. A binding set
' maps logical field names (Folio, UUID, Xml, and so on) to the column names of an external table.
' GetComprobantes, GetCfdFirstDate and GetTotalRegisters all turn their input into a select-list
' string that they hand to the same DAL read. LayoutCheckConfig checks a stored configuration in
' two passes: first against a built-in field set chosen by key, then against the real columns of
' the configured table. The shared helpers read the configuration file, resolve bindings and build
' date filters. The instance methods rethrow every failure as a new exception whose message starts
' with the method name.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.PROCNASA

Namespace Business
    Public Class CLS_InterfazSql_BAL

        ''' <summary>
        ''' Created once in the constructor and shared by every instance method. The
        ''' ConnectionString property reads and writes straight through to it. GetTableColumns and
        ''' LayoutCheckConfig can also hand it a connection string of their own.
        ''' </summary>
        Private m_InterfazSqlDal As CLS_InterfazSql_DAL

#Region "Class Definition"

        ''' <summary>
        ''' Pairs a CLS_gMaestraInfo with its CLS_gMaestraObservaciones_Info; no method in this
        ''' class builds or reads it.
        ''' </summary>
        Public Class gMaestraExInfo
            Public Property gMaestraInfo As CLS_gMaestraInfo
            Public Property gMaestraObservacionesInfo As CLS_gMaestraObservaciones_Info
        End Class

#End Region

        Public Sub New()
            m_InterfazSqlDal = New CLS_InterfazSql_DAL
        End Sub

#Region "Propiedades"

        ''' <summary>
        ''' Holds no value of its own; both the getter and the setter go to the DAL instance, so
        ''' setting it changes the connection for every later DAL call made through this object.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.m_InterfazSqlDal.ConnectionString
            End Get
            Set(ByVal Value As String)
                Me.m_InterfazSqlDal.ConnectionString = Value
            End Set
        End Property

#End Region

#Region "Metodos de Instancia"

        ''' <summary>
        ''' Obtiene los comprobantes de la base de datos aplicando un bindings a los campos
        ''' </summary>
        Public Function GetComprobantes(ByVal TableName As String, ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal Filter As String) As DataTable
            ' A SqlTop of -1 fails the ">= 0" test in the overload below, so no Top clause is
            ' added and all matching rows come back.
            Return GetComprobantes(TableName, BindingFieldsInfo, Filter, -1)
        End Function

        ''' <summary>
        ''' Obtiene los comprobantes de la base de datos aplicando un bindings a los campos
        ''' </summary>
        Public Function GetComprobantes(ByVal TableName As String, ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal Filter As String, ByVal SqlTop As Integer) As DataTable
            Try
                If BindingFieldsInfo Is Nothing Then Throw New Exception("No se recibieron los parámetros correctos <BindingFieldsInfo>.")
                ' A binding set with no fields would produce an empty select list, so it is
                ' rejected before any SQL is built.
                If BindingFieldsInfo.Field Is Nothing OrElse BindingFieldsInfo.Field.Count <= 0 Then Throw New Exception("No hay campos configurados para cargar de la base de datos")

                ' The comma separator is added before every item except the first, detected by the
                ' list still being blank.
                Dim SqlFields As String = String.Empty
                For Each sField As CLS_ExternalTable_InfoBindingFieldsField In BindingFieldsInfo.Field
                    If Not String.IsNullOrWhiteSpace(SqlFields) Then SqlFields += ", "

                    ' An unbound field still yields a column under its logical name, so the result
                    ' table always has one column per configured field. For example, "Serie" with
                    ' an empty binding gives "NULL As [Serie]", and with binding "SER" it gives
                    ' "SER As [Serie]".
                    If String.IsNullOrWhiteSpace(sField.BindingFieldName) Then
                        SqlFields += String.Format("NULL As [{0}]", sField.FieldName)
                    Else
                        ' Se forza el cast de la columna XML a varchar porque los proveedores de datos que se conectan al servidor no soportan 
                        ' el tipo xml correctamente, principalmente los proveedores de ADO a través de ODBC
                        Select Case sField.FieldName
                            ' The switch is on the logical FieldName, not the bound column; for
                            ' example, a binding of "XmlCol" gives "cast(XmlCol as varchar(max))
                            ' As [Xml]".
                            Case "Xml"
                                SqlFields += String.Format("cast({0} as varchar(max)) As [{1}]", sField.BindingFieldName, sField.FieldName)
                            Case Else
                                SqlFields += String.Format("{0} As [{1}]", sField.BindingFieldName, sField.FieldName)
                        End Select
                    End If
                Next

                ' The Top clause is prepended to the field string itself, so it reaches the DAL as
                ' part of the select list. For example, SqlTop 50 turns "a As [A], b As [B]" into
                ' "Top 50 a As [A], b As [B]". A value of 0 gives "Top 0", and any negative value
                ' skips the clause.
                If SqlTop >= 0 Then SqlFields = String.Format("Top {0} {1}", SqlTop, SqlFields)

                Return Me.m_InterfazSqlDal.GetComprobantes(TableName, SqlFields, Filter)
            Catch ex As Exception
                ' Only the message is carried into the new exception, prefixed with the method
                ' name, so the caller sees "GetComprobantes: <original message>".
                Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function GetLayoutBindingFields() As CLS_ExternalTable_InfoBindingFields
            ' Each layout field is bound to a column of the same name. For the
            ' "ZalrevikLayoutImport" key, this list is the set of fields that LayoutCheckConfig
            ' requires the stored configuration to contain.
            Dim BindingFields As New CLS_ExternalTable_InfoBindingFields With {.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)}

            Dim field As CLS_ExternalTable_InfoBindingFieldsField

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Version", .BindingFieldName = "Version"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Origen", .BindingFieldName = "Origen"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoComprobante", .BindingFieldName = "TipoComprobante"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Folio", .BindingFieldName = "Folio"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Serie", .BindingFieldName = "Serie"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "UUID", .BindingFieldName = "UUID"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaTimbrado", .BindingFieldName = "FechaTimbrado"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaFacturacion", .BindingFieldName = "FechaFacturacion"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaPago", .BindingFieldName = "FechaPago"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RazonSocialEmisor", .BindingFieldName = "RazonSocialEmisor"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RazonSocialReceptor", .BindingFieldName = "RazonSocialReceptor"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RFCEmisor", .BindingFieldName = "RFCEmisor"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RFCReceptor", .BindingFieldName = "RFCReceptor"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FormaDePago", .BindingFieldName = "FormaDePago"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "MetodoDePago", .BindingFieldName = "MetodoDePago"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Moneda", .BindingFieldName = "Moneda"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoCambio", .BindingFieldName = "TipoCambio"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Subtotal", .BindingFieldName = "Subtotal"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Iva", .BindingFieldName = "Iva"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Total", .BindingFieldName = "Total"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Cancelado", .BindingFieldName = "Cancelado"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "ClaveNomina", .BindingFieldName = "ClaveNomina"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoNomina", .BindingFieldName = "TipoNomina"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "PeriodicidadPago", .BindingFieldName = "PeriodicidadPago"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "PolizaGenerada", .BindingFieldName = "PolizaGenerada"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "FechaGeneracionPoliza", .BindingFieldName = "FechaGeneracionPoliza"}
            BindingFields.Field.Add(field)

            ' These five observation fields are optional text slots;
            ' UpdateExternalImportationStatus resolves "Observaciones3" by name and writes the
            ' status into the column bound to it.
            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones1", .BindingFieldName = "Observaciones1"}
            BindingFields.Field.Add(field)
            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones2", .BindingFieldName = "Observaciones2"}
            BindingFields.Field.Add(field)
            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones3", .BindingFieldName = "Observaciones3"}
            BindingFields.Field.Add(field)
            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones4", .BindingFieldName = "Observaciones4"}
            BindingFields.Field.Add(field)
            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Observaciones5", .BindingFieldName = "Observaciones5"}
            BindingFields.Field.Add(field)

            Return BindingFields
        End Function

        Public Shared Function FindBindingField(ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal FieldName As String) As Object
            ' Find returns the first entry whose FieldName matches, so any later duplicate of the
            ' same name is ignored. Both the binding set and its Field list are dereferenced
            ' without checks and must be non-null.
            Dim fieldInfo As CLS_ExternalTable_InfoBindingFieldsField = BindingFieldsInfo.Field.Find(Function(x As CLS_ExternalTable_InfoBindingFieldsField) As Boolean
                                                                                                         Return x.FieldName = FieldName
                                                                                                     End Function)
            ' A missing field and a field that exists with a blank binding throw different
            ' messages, so the caller can tell configuration gaps apart.
            If fieldInfo Is Nothing Then Throw New Exception(String.Format("No se encontró el campo <{0}>", FieldName))
            If String.IsNullOrWhiteSpace(fieldInfo.BindingFieldName) Then Throw New Exception(String.Format("No se encontró el vínculo del campo <{0}>", FieldName))
            ' Although the declared return type is Object, the value is always the binding's
            ' column name as a String; callers convert it with CType.
            Return fieldInfo.BindingFieldName
        End Function

        ''' <summary>
        ''' Reads the configuration through LoadOrSaveFromFile and reports whether any server config
        ''' matches both ConfigId and ConfigKey. A file with a null or empty server list returns
        ''' False rather than throwing.
        ''' </summary>
        Public Shared Function ConfigExists(ByVal FileConfigName As String, ByVal ConfigId As Integer, ByVal ConfigKey As String) As Boolean
            Dim ExtTableInfo As New CLS_ExternalTable_Info
            If ExtTableInfo Is Nothing Then ExtTableInfo = New CLS_ExternalTable_Info
            ExtTableInfo = ExtTableInfo.LoadOrSaveFromFile(FileConfigName)

            Dim serverConfig As CLS_ExternalTable_InfoServerConfig = Nothing
            If ExtTableInfo.ServerConfig IsNot Nothing AndAlso ExtTableInfo.ServerConfig.Count > 0 Then
                serverConfig = ExtTableInfo.ServerConfig.Find(Function(x As CLS_ExternalTable_InfoServerConfig) As Boolean
                                                                  Return x.Id = ConfigId AndAlso x.Key = ConfigKey
                                                              End Function)
            End If
            Return serverConfig IsNot Nothing
        End Function

        ''' <summary>
        ''' A thin wrapper: the optional connection string defaults to an empty string and is passed
        ''' to the DAL unchanged.
        ''' </summary>
        Public Function GetTableColumns(ByVal TableName As String, Optional ByVal vConnectionString As String = "") As List(Of String)
            Try
                Return Me.m_InterfazSqlDal.GetTableColumns(TableName, vConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Checks every bound column of the set against the table reached through the instance
        ''' ConnectionString, because no connection string is passed to GetTableColumns. It returns
        ''' True only when every column is found; any problem throws instead of returning False.
        ''' </summary>
        Public Function CheckColumns(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields) As Boolean
            Try
                Dim Columns As List(Of String) = Me.GetTableColumns(TableName)
                ' An empty column list is treated as a failure, because it gives nothing to check
                ' the bindings against.
                If Columns Is Nothing OrElse Columns.Count <= 0 Then Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>", TableName))

                Dim ColNotFound As String = String.Empty
                For Each field As CLS_ExternalTable_InfoBindingFieldsField In BindingFields.Field
                    ' Binding names are trimmed before the lookup, so " Folio " matches a column
                    ' "Folio". List.Contains compares strings exactly, so letter case must match
                    ' the column names returned by the DAL.
                    If Not Columns.Contains(field.BindingFieldName.Trim) Then
                        If Not String.IsNullOrWhiteSpace(ColNotFound) Then ColNotFound += ", "
                        ColNotFound += field.BindingFieldName.Trim
                    End If
                Next

                ' All missing columns are collected first and then reported together in one
                ' message, rather than stopping at the first one.
                If Not String.IsNullOrWhiteSpace(ColNotFound) Then
                    Throw New Exception(String.Format("La tabla {0} no contiene las siguientes columnas: {1}.", TableName, ColNotFound))
                End If

                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("CheckColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Revisa que las columnas a obtener de la tabla estén configuradaas en el vínculo de campos (BindingFields) 
        ''' </summary>
        Public Function LayoutCheckConfig(ByVal ExternalTableInfo As CLS_ExternalTable_Info, ByVal ConfigId As Integer, ByVal ConfigKey As String) As Boolean
            Try
                If ExternalTableInfo Is Nothing Then Throw New Exception("No se recibió el parámetro <ExternalTableInfo>.")
                ' Both the server list and the binding list must be non-empty before either lookup
                ' runs, so the two Find calls below never act on a null list.
                If ExternalTableInfo.ServerConfig Is Nothing OrElse ExternalTableInfo.ServerConfig.Count <= 0 Then Throw New Exception("No existe ninguna configuración de servidor.")
                If ExternalTableInfo.BindingFields Is Nothing OrElse ExternalTableInfo.BindingFields.Count <= 0 Then Throw New Exception("No existe ninguna configuración de campos.")

                ' Buscar el vínculo del servidor orinal
                Dim srvConfig As CLS_ExternalTable_InfoServerConfig = ExternalTableInfo.ServerConfig.Find(Function(x As CLS_ExternalTable_InfoServerConfig) As Boolean
                                                                                                              Return x.Id = ConfigId AndAlso x.Key = ConfigKey
                                                                                                          End Function)
                If srvConfig Is Nothing Then Throw New Exception("No existe la configuración del server.")

                ' Buscar el vínculo de los campos originales
                Dim bindingFieldsInfo As CLS_ExternalTable_InfoBindingFields = ExternalTableInfo.BindingFields.Find(Function(x As CLS_ExternalTable_InfoBindingFields) As Boolean
                                                                                                                        Return x.ConfigId = ConfigId AndAlso x.ConfigKey = ConfigKey
                                                                                                                    End Function)
                If bindingFieldsInfo Is Nothing Then Throw New Exception("No existe la configuración de campos del layout.")

                ' The connection string is built from the matched server config, not from the
                ' ConnectionString property. The column check therefore runs against the server
                ' and database named in that configuration.
                Dim columns As List(Of String) = Me.GetTableColumns(vConnectionString:=LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(srvConfig.Server, srvConfig.UserName, srvConfig.Password, srvConfig.DataBaseName), TableName:=srvConfig.TableName)
                If columns Is Nothing OrElse columns.Count <= 0 Then Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>.", srvConfig.TableName))

                Dim bindingFields As CLS_ExternalTable_InfoBindingFields
                ' The key selects the required field set. Any other key gets an empty list, so the
                ' first pass below finds nothing missing and only the column-existence pass does
                ' any checking.
                Select Case ConfigKey
                    Case "ZalrevikLayoutImport"
                        bindingFields = GetLayoutBindingFields()
                    Case "ZalrevikDefaultImport"
                        bindingFields = GetXmlBindingFields()
                    Case Else
                        bindingFields = New CLS_ExternalTable_InfoBindingFields With {.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)}
                End Select

                ' Revisar que el BindingFields contega todos los campos que se sobreescriben
                Dim ColNotFound As String = String.Empty
                ' The first pass only needs each required logical name to appear in the stored
                ' set; a blank binding still passes here. For example, a stored
                ' "ZalrevikLayoutImport" set without a "Moneda" entry fails with "Moneda" listed.
                For Each field As CLS_ExternalTable_InfoBindingFieldsField In bindingFields.Field
                    If bindingFieldsInfo.Field.Find(Function(x As CLS_ExternalTable_InfoBindingFieldsField) As Boolean
                                                        Return x.FieldName = field.FieldName
                                                    End Function) Is Nothing Then
                        If Not String.IsNullOrWhiteSpace(ColNotFound) Then ColNotFound += ", "
                        ColNotFound += field.FieldName
                    End If
                Next

                If Not String.IsNullOrWhiteSpace(ColNotFound) Then
                    Throw New Exception(String.Format("La configuración no contiene todos los campos de layout: {1}.", srvConfig.Id, ColNotFound))
                End If

                ' Revisar que las columnas existan en  la tabla
                Dim ColNotFound2 As String = String.Empty
                ' The second pass goes over every field in the stored set, including any that are
                ' not in the required list, and checks its bound column against the real table
                ' columns.
                For Each field As CLS_ExternalTable_InfoBindingFieldsField In bindingFieldsInfo.Field
                    ' Si el vínculo de campo tiene un campo Origen de tip aux la columna no es obligatoria
                    If field.FieldName = "Origen" AndAlso (String.IsNullOrWhiteSpace(srvConfig.CustomField1) OrElse srvConfig.CustomField1.Trim.ToUpper <> "VARIADO") Then Continue For
                    ' Unbound fields are skipped here; GetComprobantes selects NULL for them, so
                    ' the table needs no matching column.
                    If String.IsNullOrWhiteSpace(field.BindingFieldName) Then Continue For

                    If Not columns.Contains(field.BindingFieldName.Trim) Then
                        If Not String.IsNullOrWhiteSpace(ColNotFound2) Then ColNotFound2 += ", "
                        ColNotFound2 += field.BindingFieldName.Trim
                    End If
                Next
                If Not String.IsNullOrWhiteSpace(ColNotFound2) Then
                    Throw New Exception(String.Format("La tabla <{0}> no contiene las siguientes columnas: {1}.", srvConfig.TableName, ColNotFound2))
                End If


                Return True
            Catch ex As Exception
                ' ConfigId is included in the wrapped message so that a failure can be traced to
                ' the configuration being checked.
                Throw New Exception(String.Format("LayoutCheckConfig({0}): {1}", ConfigId, ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Actualiza el estatus de la representacion interna de la tablas externo, también utilizado para el estatus de la importaciòn
        ''' </summary>
        Public Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields, ByVal UUID As String, ByVal Status As String) As Integer
            Try
                ' The table name is checked first. A binding set lacking a usable UUID or
                ' Observaciones3 binding then fails inside FindBindingField, before the DAL is
                ' called.
                If String.IsNullOrWhiteSpace(TableName) Then Throw New Exception("No se recibió el parámetro <TableName>")
                Dim UuidFieldName As String = CType(CLS_InterfazSql_BAL.FindBindingField(BindingFields, "UUID"), String)
                Dim ObservacionesFieldName As String = CType(CLS_InterfazSql_BAL.FindBindingField(BindingFields, "Observaciones3"), String)

                Return Me.m_InterfazSqlDal.UpdateExternalImportationStatus(TableName, UuidFieldName, UUID, ObservacionesFieldName, Status)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' A direct pass-through to the DAL; any failure comes back prefixed with
        ''' "DeleteProcessed".
        ''' </summary>
        Public Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
            Try
                Return Me.m_InterfazSqlDal.DeleteProcessed(TableName, FieldStatus)
            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function GetXmlBindingFields() As CLS_ExternalTable_InfoBindingFields
            ' This is the required field set for the "ZalrevikDefaultImport" key. Its "Xml" entry
            ' is the field that GetComprobantes casts to varchar(max).
            Dim BindingFields As New CLS_ExternalTable_InfoBindingFields With {.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)}

            Dim field As CLS_ExternalTable_InfoBindingFieldsField

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Fecha", .BindingFieldName = "Fecha"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "RFC", .BindingFieldName = "RFC"}
            BindingFields.Field.Add(field)

            ' Origen is in both required sets, so the CustomField1 "VARIADO" rule in
            ' LayoutCheckConfig applies under either key.
            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Origen", .BindingFieldName = "Origen"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "TipoComprobante", .BindingFieldName = "TipoComprobante"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Serie", .BindingFieldName = "Serie"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Folio", .BindingFieldName = "Folio"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "UUID", .BindingFieldName = "UUID"}
            BindingFields.Field.Add(field)

            field = New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "Xml", .BindingFieldName = "Xml"}
            BindingFields.Field.Add(field)

            Return BindingFields
        End Function

        ''' <summary>
        ''' Busca el primer config Id dela llave de configuración
        ''' </summary>
        Public Shared Function FindFirstConfigIdByKey(ByVal FileConfigName As String, ByVal ConfigKey As String) As Integer
            Dim ExtTableInfo As New CLS_ExternalTable_Info
            If ExtTableInfo Is Nothing Then ExtTableInfo = New CLS_ExternalTable_Info
            ExtTableInfo = ExtTableInfo.LoadOrSaveFromFile(FileConfigName)

            Dim serverConfig As CLS_ExternalTable_InfoServerConfig = Nothing
            If ExtTableInfo.ServerConfig IsNot Nothing AndAlso ExtTableInfo.ServerConfig.Count > 0 Then
                serverConfig = ExtTableInfo.ServerConfig.Find(Function(x As CLS_ExternalTable_InfoServerConfig) As Boolean
                                                                  Return x.Key = ConfigKey
                                                              End Function)
            End If
            If Not serverConfig Is Nothing Then Return serverConfig.Id

            Return 0
        End Function

        Public Shared Function GetFilterByDateRange(ByVal FieldDate As String, ByVal MinDate As Date, ByVal Maxdate As Date) As String
            ' This date is the lowest value a SQL Server datetime accepts. Any bound below it,
            ' such as an unset Date (Date.MinValue), leaves that side of the range open.
            Dim DefaultSqlDate As New Date(1753, 1, 1)
            Dim Filter As String
            Dim FilterLe As String

            Filter = String.Empty
            If MinDate >= DefaultSqlDate Then
                ' The dateadd/datediff pair truncates the column to midnight of its day. The
                ' comparison then ignores the time, so the upper bound still includes rows from
                ' any hour of the Maxdate day.
                Filter = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) >= '{1}'", FieldDate, MinDate.ToString("yyyy-MM-dd"))
            End If

            FilterLe = String.Empty
            If Maxdate >= DefaultSqlDate Then
                FilterLe = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) <= '{1}'", FieldDate, Maxdate.ToString("yyyy-MM-dd"))
            End If

            ' Combines the two bounds: "and" appears only when both are present. When only one
            ' bound is valid, that bound alone is returned. When neither is valid, the result is
            ' an empty string.
            Dim FinalFilter As String = Filter
            If Not String.IsNullOrEmpty(FinalFilter) AndAlso Not String.IsNullOrEmpty(FilterLe) Then FinalFilter += " and "
            FinalFilter += FilterLe

            Return FinalFilter
        End Function

        Public Function GetCfdFirstDate(ByVal TableName As String, ByVal BindingFieldDate As String) As Date
            Try
                ' Takes the earliest day-truncated value of the bound date column, aliased as
                ' FechaInicial.
                Dim SqlFields As String = String.Format("min(dateadd(DD,datediff(DD,0,cast({0} as date)),0)) as [FechaInicial]", BindingFieldDate)

                ' Reuses the DAL's GetComprobantes read, with the aggregate as the select list and
                ' no filter, so the result is a single row with a single column.
                Dim RowResult As DataTable = Me.m_InterfazSqlDal.GetComprobantes(TableName, SqlFields, Nothing)
                If Not RowResult Is Nothing AndAlso RowResult.Rows.Count > 0 AndAlso Not IsDBNull(RowResult.Rows(0)(0)) Then
                    Return CDate(RowResult.Rows(0)(0))
                End If
                ' An empty table makes min() return NULL. That case reaches this line, and Nothing
                ' as a Date is Date.MinValue, which callers receive instead of a real date.
                Return Nothing
            Catch ex As Exception
                Throw New Exception(String.Format("GetCfdFirstDate: {0}", ex.Message))
            End Try
        End Function

        Public Function GetTotalRegisters(ByVal TableName As String, ByVal Filter As String) As Integer
            Try
                ' The aggregate goes through the same DAL read, so the caller's Filter restricts
                ' the count exactly as it would restrict GetComprobantes.
                Dim SqlFields As String = String.Format("count(*) as [Total]")

                Dim RowResult As DataTable = Me.m_InterfazSqlDal.GetComprobantes(TableName, SqlFields, Filter)
                If Not RowResult Is Nothing AndAlso RowResult.Rows.Count > 0 Then
                    Return CInt(RowResult.Rows(0)(0))
                End If
                ' Zero is returned only when the DAL gives back no table or no rows; an empty
                ' match still yields a row holding a count of 0.
                Return 0
            Catch ex As Exception
                Throw New Exception(String.Format("GetTotalRegisters: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class
End Namespace
