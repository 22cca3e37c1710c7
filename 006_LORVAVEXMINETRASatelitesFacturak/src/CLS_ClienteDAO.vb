' Reads, writes and maintains the client records of the eClient book. Most methods first resolve
' the book's physical header table through CLS_MAESTRA.GetHeaderTableName. They then either build
' SQL text, with quotes doubled or values passed through sqlEscape, and run it through the
' inherited ExecuteDatatable/ExecuteNonQuery or DataAccess.SqlHelper, or hand a list of
' CLS_FieldValues to the eBOOK InsertinBook/UpdateinBook functions. Lookups copy the first
' matching row, or every row for FindBy and GetClient, into CLS_ClienteInfo or CLS_ClientInfo, and
' every query here that reads client rows keeps only num_doc > 0. The readers do not all fill
' ClaveCliente and ControlInterno from the same columns, so check that mapping before swapping one
' lookup for another.
Imports LORVAVEX.PROCNASA

''' <summary>
''' Data access class for the client book. ExecuteDatatable, ExecuteNonQuery and ConnectionString
''' are used below but not declared here, so they come from CLS_BaseDataObject; calls through Me run
''' on this object's database, while calls through SqlHelper name their connection explicitly.
''' </summary>
Public Class CLS_ClienteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Public Const used by every method here and read as CLS_ClienteDAO.m_BookNamePrefix by
    ''' FieldFormat. It is the book key handed to GetHeaderTableName, InsertinBook, UpdateinBook,
    ''' GetBookId, GetBook and GetBindingId, so changing it points all of them at another book at
    ''' once.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eClient"
    ''' <summary>
    ''' GetClientHelp looks up the help entry by this Description and, when none comes back, inserts
    ''' a new entry that carries the same text.
    ''' </summary>
    Private Const ClientHelp As String = "AYUDA-Clientes"
    Private Const BindingClient As String = "Binding-eFactClient"

    ''' <summary>
    ''' Returns every client row of the header table with all its columns as stored, with no mapping
    ''' to objects, so callers read columns by name. The num_doc &gt; 0 condition leaves out rows
    ''' whose num_doc is zero or negative.
    ''' </summary>
    Public Function GetCatalogoDeClientes() As DataTable

        Try
            Dim str_sql As String
            ' CLS_MAESTRA is created here without a ConnectionString, as in several methods below,
            ' while GetClienteByRfc(Rfc, NumeroDocumento), GetClienteByReferencia and GetClient
            ' copy this object's ConnectionString into it before resolving the table name.
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)

            str_sql = String.Format("select * from {0} where (num_doc>0)", _TableName)

            Return Me.ExecuteDatatable(str_sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Overwrites the Email column of the row whose num_doc equals Id. In SQL an update that
    ''' matches no row simply changes nothing, so an unknown Id leaves the table as it was.
    ''' </summary>
    Public Function UpdateClientEmail(ByVal Id As Integer, ByVal Email As String)

        Try
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim str_sql As String

            str_sql = String.Format("update {0} set Email = '{1}' where num_doc = {2}", _TableName, Replace(Email, "'", "''"), Id)

            Me.ExecuteNonQuery(str_sql, Nothing, Nothing)

        Catch ex As Exception
            Throw ex
        End Try

    End Function



    ''' <summary>
    ''' Query by example. A field of ClientInfo becomes an equality filter only when it differs from
    ''' the same field of a new CLS_ClienteInfo, and all filters are joined with AND after (NUM_DOC
    ''' &gt; 0). It returns one CLS_ClienteInfo per matching row, built by GetEntityObject. It
    ''' returns Nothing when ClientInfo is Nothing, when no row matches, or when the query yields no
    ''' table.
    ''' </summary>
    Public Function FindBy(ClientInfo As CLS_ClienteInfo) As List(Of CLS_ClienteInfo)
        Dim oClientes As List(Of CLS_ClienteInfo)

        Try
            If ClientInfo IsNot Nothing Then
                ' cvc is the baseline of default values. A field the caller left at its default
                ' adds no condition, so criteria equal to a new object list every client.
                Dim cvc As New CLS_ClienteInfo
                'creamos un buildersql para ir agregando las condiciones
                Dim sbSql As New Text.StringBuilder("where (NUM_DOC > 0)")
                '  a) agrega los campos que se capturaron para realizar la busqueda. 
                'en el AND, (mínimo debe exister un campo con valor haya sido capturado por el usuario cuando entra a esta opcion)
                'agregamos las condiciones dinamicamente
                'NOTA: solo los campos que el usuario haya capturado; el resto no se considera en el filtro

                If ClientInfo.Id <> cvc.Id Then
                    ' Id is an Integer and goes in unquoted; for example, Id 15 appends " and
                    ' (num_doc=15)".
                    sbSql.Append(String.Format(" and ({0}={1})", "num_doc", ClientInfo.Id))
                End If

                ' Both sides are trimmed and upper-cased before comparing, so a value that differs
                ' from the default only in case or surrounding spaces adds no filter. A value that
                ' does differ is sent as typed, spaces included, after sqlEscape. Every string
                ' compared here and below must be non-Nothing on both objects, because calling
                ' Trim on Nothing throws a NullReferenceException.
                If ClientInfo.DomicilioFical.Calle.Trim.ToUpper <> cvc.DomicilioFical.Calle.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "Calle", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Calle)))
                End If

                ' The ClaveCliente property is matched against the column named Clave, unlike
                ' GetClienteByClave, which searches the ClaveCliente column.
                If ClientInfo.ClaveCliente.Trim.ToUpper <> cvc.ClaveCliente.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "Clave", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.ClaveCliente)))
                End If

                If ClientInfo.DomicilioFical.CodigoPostal.Trim.ToUpper <> cvc.DomicilioFical.CodigoPostal.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "CODIGOPOSTAL", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.CodigoPostal)))
                End If

                If ClientInfo.DomicilioFical.Colonia.Trim.ToUpper <> cvc.DomicilioFical.Colonia.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "COLONIA", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Colonia)))
                End If

                If ClientInfo.DomicilioFical.Estado.Trim.ToUpper <> cvc.DomicilioFical.Estado.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "ESTADO", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Estado)))
                End If

                If ClientInfo.DomicilioFical.Localidad.Trim.ToUpper <> cvc.DomicilioFical.Localidad.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "LOCALIDAD", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Localidad)))
                End If

                If ClientInfo.DomicilioFical.Municipio.Trim.ToUpper <> cvc.DomicilioFical.Municipio.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "MUNICIPIO", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Municipio)))
                End If

                If ClientInfo.DomicilioFical.noExterior.Trim.ToUpper <> cvc.DomicilioFical.noExterior.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "NOEXTERIOR", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.noExterior)))
                End If

                If ClientInfo.DomicilioFical.noInterior.Trim.ToUpper <> cvc.DomicilioFical.noInterior.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "NOINTERIOR", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.noInterior)))
                End If

                If ClientInfo.NombreComercial.Trim.ToUpper <> cvc.NombreComercial.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "nombrecomercial", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.NombreComercial)))
                End If

                If ClientInfo.DomicilioFical.Pais.Trim.ToUpper <> cvc.DomicilioFical.Pais.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "PAIS", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Pais)))
                End If

                If ClientInfo.RazonSocial.Trim.ToUpper <> cvc.RazonSocial.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "RazonSocial", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.RazonSocial)))
                End If

                If ClientInfo.DomicilioFical.Referencia.Trim.ToUpper <> cvc.DomicilioFical.Referencia.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "REFERENCIA", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.DomicilioFical.Referencia)))
                End If

                ' Example: criteria with only Rfc set to ABC123 and every other field at its
                ' default produce select * from <table> where (NUM_DOC > 0) and (RFC='ABC123');
                If ClientInfo.Rfc.Trim.ToUpper <> cvc.Rfc.Trim.ToUpper Then
                    sbSql.Append(String.Format(" and ({0}='{1}')", "RFC", LORVAVEX.PROCNASA.Funciones.sqlEscape(ClientInfo.Rfc)))
                End If

                Dim oHeaderBook = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                ' This CLS_MAESTRA resolves the table name with this object's ConnectionString,
                ' but the query below runs on [GLOBAL].CONFIG.SystemConnectionString, so both must
                ' reach the same database for the name to be valid.
                oHeaderBook.ConnectionString = ConnectionString

                Dim _TableName As String = oHeaderBook.GetHeaderTableName(m_BookNamePrefix)
                'obtenemos el datatable con las filas que cumplen las condiciones
                Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} {1};", _TableName, sbSql.ToString()), [GLOBAL].CONFIG.SystemConnectionString)

                ' A Nothing table skips both branches and the function ends without a Return,
                ' which yields Nothing. An empty table returns Nothing explicitly, so callers
                ' never receive an empty list and must test for Nothing.
                If (dt IsNot Nothing) Then
                    If ((dt.Rows.Count > 0)) Then
                        oClientes = New List(Of CLS_ClienteInfo)
                        For Each row As DataRow In dt.Rows
                            ' Creamos el entity object para hidratar el datatable
                            'Cargamos los datos del cliente
                            oClientes.Add(GetEntityObject(row))
                        Next
                        Return oClientes
                    Else
                        Return Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Maps one header row onto a CLS_ClienteInfo. Text columns go through ToString.Trim, so DBNull
    ''' becomes an empty string, while CType on num_doc throws for DBNull. ClaveCliente is taken
    ''' from num_doc and ControlInterno from the ClaveCliente column: a row with num_doc 42 and
    ''' ClaveCliente C-7 gives ClaveCliente 42 and ControlInterno C-7. Every named column must exist
    ''' in the row, or the indexer throws.
    ''' </summary>
    Private Function GetEntityObject(ByVal Row As DataRow) As CLS_ClienteInfo
        Dim oClientInfo As CLS_ClienteInfo
        Try
            oClientInfo = New CLS_ClienteInfo
            oClientInfo.Id = CType(Row("num_doc"), Integer)
            oClientInfo.Rfc = Row("RFC").ToString.Trim
            oClientInfo.RazonSocial = Row("RazonSocial").ToString.Trim
            ' RegimenFiscalReceptor, NumRegIdTrib, ResidenciaFiscal and UsoCFDI are read without a
            ' Columns.Contains guard, so the table must already have them. ClaveProveedor and
            ' CveCtaContable are not read by this mapper.
            oClientInfo.RegimenFiscalReceptor = Row("RegimenFiscalReceptor").ToString.Trim
            oClientInfo.NombreComercial = Row("NombreComercial").ToString.Trim
            oClientInfo.DomicilioFical.Calle = Row("Calle").ToString.Trim
            oClientInfo.DomicilioFical.noExterior = Row("NoExterior").ToString.Trim
            oClientInfo.DomicilioFical.noInterior = Row("NoInterior").ToString.Trim
            oClientInfo.DomicilioFical.Referencia = Row("Referencia").ToString.Trim
            oClientInfo.DomicilioFical.Colonia = Row("Colonia").ToString.Trim
            oClientInfo.DomicilioFical.Localidad = Row("Localidad").ToString.Trim
            oClientInfo.DomicilioFical.Municipio = Row("Municipio").ToString.Trim
            oClientInfo.DomicilioFical.Estado = Row("Estado").ToString.Trim
            oClientInfo.DomicilioFical.Pais = Row("Pais").ToString.Trim
            oClientInfo.DomicilioFical.CodigoPostal = Row("CodigoPostal").ToString.Trim
            oClientInfo.Telefono = Row("Telefono").ToString.Trim
            oClientInfo.Fax = Row("Fax").ToString.Trim
            oClientInfo.Email = Row("Email").ToString.Trim
            oClientInfo.Web = Row("Web").ToString.Trim
            oClientInfo.Observaciones = Row("Observaciones").ToString.Trim
            oClientInfo.ClaveCliente = Row("num_doc").ToString.Trim
            oClientInfo.NumRegIdTrib = Row("NumRegIdTrib").ToString.Trim
            oClientInfo.ResidenciaFiscal = Row("ResidenciaFiscal").ToString.Trim
            oClientInfo.ControlInterno = Row("ClaveCliente").ToString.Trim
            oClientInfo.UsoCFDI = Row("UsoCFDI").ToString.Trim
            Return oClientInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserta un nuevo registro en el documento tipo libro de eFact Client
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    Public Function Insert(ByVal ClienteInfo As CLS_ClienteInfo, Optional remoteConnection As String = "") As Integer
        Try
            ' Each CLS_FieldValues pairs a column name with a property value and a FieldType, and
            ' every entry here is Text. NumRegIdTrib and ResidenciaFiscal are not in the list,
            ' although several readers below load them, so Insert does not set those columns.
            Dim filas As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", ClienteInfo.Rfc, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("razonsocial", ClienteInfo.RazonSocial, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("nombrecomercial", ClienteInfo.NombreComercial, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CALLE", ClienteInfo.DomicilioFical.Calle, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NOEXTERIOR", ClienteInfo.DomicilioFical.noExterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NOINTERIOR", ClienteInfo.DomicilioFical.noInterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("REFERENCIA", ClienteInfo.DomicilioFical.Referencia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("COLONIA", ClienteInfo.DomicilioFical.Colonia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LOCALIDAD", ClienteInfo.DomicilioFical.Localidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MUNICIPIO", ClienteInfo.DomicilioFical.Municipio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ESTADO", ClienteInfo.DomicilioFical.Estado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PAIS", ClienteInfo.DomicilioFical.Pais, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CODIGOPOSTAL", ClienteInfo.DomicilioFical.CodigoPostal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TELEFONO", ClienteInfo.Telefono, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("fax", ClienteInfo.Fax, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("email", ClienteInfo.Email, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("web", ClienteInfo.Web, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", ClienteInfo.Observaciones, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' Among the CLS_ClienteInfo readers, only GetClienteByClave and GetClienteByReferencia
            ' load ClaveProveedor back.
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", ClienteInfo.ClaveProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' ControlInterno is stored in RefCliente. GetClienteByClave, both _Concentrador
            ' methods and GetClienteByReferencia read it back from RefCliente. GetEntityObject and
            ' the GetClienteByRfc and GetClienteByRfcClave overloads fill ControlInterno from the
            ' ClaveCliente column instead.
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RefCliente", ClienteInfo.ControlInterno, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", ClienteInfo.ClaveCliente, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", ClienteInfo.CveCtaContable, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RegimenFiscalReceptor", ClienteInfo.RegimenFiscalReceptor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", ClienteInfo.UsoCFDI, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            ' An empty remoteConnection selects the three-argument InsertinBook; any other value
            ' is passed on as the target connection. The Integer that InsertinBook returns is
            ' handed back unchanged.
            If remoteConnection = "" Then
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, filas, Nothing)
            Else
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, filas, Nothing, remoteConnection)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Adds a contact to the eEndUser book, either locally or at remoteConnection. Any exception,
    ''' including the one raised for a Nothing Contact, is passed on to the caller.
    ''' </summary>
    Public Function InsertEndUser(ByVal Contact As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo, Optional ByVal remoteConnection As String = "") As Integer
        ' The book name is local to this method, so contacts go into eEndUser rather than into the
        ' book named by m_BookNamePrefix.
        Dim BookName As String = "eEndUser"
        Try
            If Contact IsNot Nothing Then
                Dim filas As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

                With Contact
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("City", .City, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' ClientId and StateId, and the two flags below, are tagged Numeric; every
                    ' other contact field is tagged Text.
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClientId", .ClientId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("District", .District, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", .Email, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Extension", .Extension, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Fax", .Fax, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("FaxExtension", .FaxExtension, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' IIf turns each Boolean into 1 or 0 for the Numeric field, so IsActive True
                    ' is stored as 1 and False as 0.
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsActive", IIf(.IsActive, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("IsWhoDecides", IIf(.IsWhoDecides, 1, 0), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Name", .Name, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Password", .Password, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Position", .Position, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PostCode", .PostCode, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("StateId", .StateId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numeric))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Street", .Street, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Telephone", .Telephone, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Telephone2", .Telephone2, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                    filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UserName", .UserName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
                End With
                ' Unlike Insert, remoteConnection is always passed, even when it is the default
                ' empty string, so this four-argument InsertinBook overload decides what an empty
                ' connection means.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, filas, Nothing, remoteConnection)
            Else
                Throw New Exception("No recibí los parámetros completos para ejecutar esta función.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Actauliza un nuevo registro en el documento tipo libro de eFact Client
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    Public Function Update(ByVal ClienteInfo As CLS_ClienteInfo, Optional remoteConnection As String = "") As Integer
        ' Rewrites the client identified by ClienteInfo.Id with every field in the list, so load
        ' the object in full first; a property left empty is sent as empty. Observaciones is
        ' written as in Insert. The column mapping matches Insert: ControlInterno goes to
        ' RefCliente and ClaveCliente to ClaveCliente.
        Try
            Dim filas As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", ClienteInfo.Rfc, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("razonsocial", ClienteInfo.RazonSocial, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("nombrecomercial", ClienteInfo.NombreComercial, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CALLE", ClienteInfo.DomicilioFical.Calle, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NOEXTERIOR", ClienteInfo.DomicilioFical.noExterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("NOINTERIOR", ClienteInfo.DomicilioFical.noInterior, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("REFERENCIA", ClienteInfo.DomicilioFical.Referencia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("COLONIA", ClienteInfo.DomicilioFical.Colonia, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("LOCALIDAD", ClienteInfo.DomicilioFical.Localidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("MUNICIPIO", ClienteInfo.DomicilioFical.Municipio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ESTADO", ClienteInfo.DomicilioFical.Estado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("PAIS", ClienteInfo.DomicilioFical.Pais, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CODIGOPOSTAL", ClienteInfo.DomicilioFical.CodigoPostal, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("TELEFONO", ClienteInfo.Telefono, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("fax", ClienteInfo.Fax, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("email", ClienteInfo.Email, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("web", ClienteInfo.Web, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", ClienteInfo.Observaciones, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProveedor", ClienteInfo.ClaveProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RefCliente", ClienteInfo.ControlInterno, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", ClienteInfo.ClaveCliente, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("CveCtaContable", ClienteInfo.CveCtaContable, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("RegimenFiscalReceptor", ClienteInfo.RegimenFiscalReceptor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            filas.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("UsoCFDI", ClienteInfo.UsoCFDI, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text))
            If remoteConnection = "" Then
                ' The Id that selects the row is the num_doc that the lookups below copy into
                ' CLS_ClienteInfo.Id, so an object loaded by one of them can be edited and passed
                ' back. An empty remoteConnection picks the local overload, as in Insert.
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, filas, Nothing, ClienteInfo.Id)
            Else
                Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, filas, Nothing, ClienteInfo.Id, remoteConnection)
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Función para obtener un cliente por su clave;  Nota: la clave del cliente es única por empresa, por lo que solo debe haber datos de un cliente.
    ''' </summary>
    ''' <param name="ClaveCliente">Clave del cliente única</param>
    ''' <returns>Objeto con los datos del cliente</returns>
    ''' <remarks></remarks>
    Public Function GetClienteByClave(ByVal ClaveCliente As String) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            ' oCliente stays Nothing when no row matches, and that Nothing is what the caller
            ' receives.
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)

            ' The key is compared as text after its quotes are doubled. If several rows share the
            ' key, only dt.Rows(0) is loaded, so the result then depends on the order in which the
            ' database returns them.
            SQL = String.Format("select * from {0} where (ClaveCliente='{1}')and(num_doc>0)", _TableName, Replace(ClaveCliente, "'", "''"))

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                ' This reader keeps ClaveCliente and ControlInterno in their own columns,
                ' ClaveCliente and RefCliente, and also loads ClaveProveedor. It does not read
                ' UsoCFDI, RegimenFiscalReceptor, NumRegIdTrib or ResidenciaFiscal.
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                oCliente.ClaveProveedor = dt.Rows(0).Item("ClaveProveedor").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim
                ' CveCtaContable and NumCopias are read only when the table has them, so a missing
                ' column leaves the property at its default instead of throwing.
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
                If dt.Columns.Contains("NumCopias") Then
                    ' Val reads the leading number of the text: 3 gives 3, and an empty or
                    ' non-numeric value gives 0.
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If

            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the first client with the given RFC. As in GetEntityObject, ClaveCliente comes from
    ''' num_doc and ControlInterno from the ClaveCliente column. UsoCFDI and RegimenFiscalReceptor
    ''' are read without a guard, so the table must have both columns.
    ''' </summary>
    Public Function GetClienteByRfc(ByVal Rfc As String) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            ' An RFC shared by several clients returns only the first row. To pick one of them,
            ' use the overload with IDCliente or GetClienteByRfcClave.
            SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0)", _TableName, Replace(Rfc, "'", "''"))

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("num_doc").ToString.Trim
                oCliente.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                oCliente.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
                oCliente.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
                oCliente.RegimenFiscalReceptor = dt.Rows(0).Item("RegimenFiscalReceptor").ToString.Trim
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Same lookup by RFC, but against the database named by remoteConnection. Both the table-name
    ''' lookup and the query use that connection, and this object's own ConnectionString plays no
    ''' part.
    ''' </summary>
    Public Function GetClienteByRfc_Concentrador(ByVal Rfc As String, ByVal remoteConnection As String, Optional IDCliente As Integer = 0) As CLS_ClienteInfo
        Dim ConexionString As String = remoteConnection
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConexionString}.GetHeaderTableName(m_BookNamePrefix)

            ' IDCliente 0, the default, searches by RFC alone. Any other value, negative included,
            ' adds the ClaveCliente filter; for example, IDCliente 15 adds and ClaveCliente='15'.
            If IDCliente = 0 Then
                SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0)", _TableName, Replace(Rfc, "'", "''"))
            Else
                ' Here IDCliente narrows the match by the ClaveCliente column and is inserted
                ' as a quoted text literal. GetClienteByRfc(Rfc, IDCliente) instead narrows by num_doc.
                SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and ClaveCliente='{2}'", _TableName, Replace(Rfc, "'", "''"), IDCliente)
            End If


            ' SqlHelper.ExecuteDatatable is called directly with the remote connection instead of
            ' the inherited helper, and that is what lets this lookup run against another
            ' database.
            dt = DataAccess.SqlHelper.ExecuteDatatable(SQL, ConexionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                ' ControlInterno comes from RefCliente and ClaveCliente from ClaveCliente,
                ' matching what Insert writes. NumRegIdTrib, ResidenciaFiscal, UsoCFDI and
                ' RegimenFiscalReceptor are not read here.
                oCliente.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds a client in the remote database by RFC together with RefCliente, the column Insert
    ''' fills from ControlInterno, so CveCliente should be the value the caller stored as
    ''' ControlInterno.
    ''' </summary>
    Public Function GetClienteBy_RfcControlInterno_Concentrador(ByVal Rfc As String, ByVal CveCliente As String, ByVal remoteConnection As String) As CLS_ClienteInfo
        Dim ConexionString As String = remoteConnection
        Try
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            ' The table name is resolved on the remote connection too. The query below then
            ' filters on Rfc and RefCliente together, each with quotes doubled, so a CveCliente of
            ' R'1 is sent as RefCliente='R''1'.
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConexionString}.GetHeaderTableName(m_BookNamePrefix)

            ' -----------------------------------------------------------------
            ' Buscamos el Cliente en el concentrador del timbrador a distancia
            ' -----------------------------------------------------------------
            dt = DataAccess.SqlHelper.ExecuteDatatable($"SELECT * FROM {_TableName} WHERE (Rfc='{Replace(Rfc, "'", "''")}' AND RefCliente='{Replace(CveCliente, "'", "''")}' AND num_doc>0)", ConexionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                oCliente.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This overload is chosen when the second argument is a String. An Integer argument binds to
    ''' GetClienteByRfc(Rfc, IDCliente) instead, which drops the num_doc filter for 0.
    ''' </summary>
    Public Function GetClienteByRfc(ByVal Rfc As String, ByVal NumeroDocumento As String) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            ' Unlike the one-argument overload, the CLS_MAESTRA lookup here receives this object's
            ' ConnectionString.
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' NumeroDocumento is quote-doubled and sent as a quoted literal compared with num_doc,
            ' so it must be text the database can compare with that column; for example, 27 gives
            ' (num_doc='27').
            SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc='{2}')and(num_doc>0)", _TableName, Replace(Rfc, "'", "''"), Replace(NumeroDocumento, "'", "''"))

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ' Both ClaveCliente and ControlInterno are filled from the ClaveCliente column
                ' here. NumRegIdTrib, ResidenciaFiscal, UsoCFDI and RegimenFiscalReceptor are not
                ' read.
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If

            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches Referencia against either ClaveCliente or RefCliente. A row that matches through
    ''' either column qualifies, and only the first returned row is loaded.
    ''' </summary>
    Public Function GetClienteByReferencia(ByVal Referencia As String) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            ' The placeholder {1} appears twice, so the same escaped value fills both comparisons.
            SQL = String.Format("select * from {0} where (ClaveCliente='{1}' or RefCliente='{1}') and (num_doc>0)", _TableName, Replace(Referencia, "'", "''"))

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ' Column names are spelled in other cases here. DataRow lookup by name ignores
                ' case when only one column matches, so these resolve to the same columns the
                ' other readers use.
                oCliente.RazonSocial = dt.Rows(0).Item("razonsocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("nombrecomercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("CALLE").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NOEXTERIOR").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NOINTERIOR").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("REFERENCIA").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("COLONIA").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("LOCALIDAD").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("MUNICIPIO").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("ESTADO").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("PAIS").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CODIGOPOSTAL").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("TELEFONO").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("web").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                oCliente.ClaveProveedor = dt.Rows(0).Item("ClaveProveedor").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim
                ' NumCopias is read here without a guard, so the table must have it, while
                ' Observaciones is the optional column. This is the reverse of the other readers.
                oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                If dt.Columns.Contains("Observaciones") Then
                    oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                End If
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Makes sure the ClientHelp entry exists for the book and that it shows num_doc as a fourth
    ''' column captioned Folio. It returns the entry's Id when the entry is already complete, the
    ''' result of Update or Insert when it completes or creates one, and 0 when the book id is not
    ''' positive, because nothing in that path sets a return value.
    ''' </summary>
    Public Function GetClientHelp() As Integer
        Try
            ' Only this CLS_Conf_Bloq receives ConnectionString; the CLS_TAB_EST and CLS_MAESTRA
            ' created below do not.
            Dim Binding As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Conf_Bloq = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
            Dim ItemId As Integer = Binding.GetBookId(m_BookNamePrefix)

            If ItemId > 0 Then
                Dim oTabEst As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST
                Dim oTabEstInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                ' Description is the search key for FindBy. Because the same object is then reused
                ' for Update or Insert, it is also the Description saved with the entry.
                oTabEstInfo.Description = ClientHelp
                Dim oResultTabEstInfo As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = oTabEst.FindBy(oTabEstInfo)
                ' Only the first match is inspected. It is completed only when both Field4 and
                ' Header4 are empty; if either one is set, the entry is left as is and its Id is
                ' returned.
                If oResultTabEstInfo IsNot Nothing AndAlso oResultTabEstInfo.Count > 0 Then
                    ' Verificamos que la ayuda tenga un campo oculto para guardar el ID
                    If String.IsNullOrEmpty(oResultTabEstInfo.Item(0).Field4) AndAlso String.IsNullOrEmpty(oResultTabEstInfo.Item(0).Header4) Then
                        ' Guardar las propiedades necearias pora el control de edición
                        oTabEstInfo.Field1 = oResultTabEstInfo.Item(0).Field1
                        oTabEstInfo.Field2 = oResultTabEstInfo.Item(0).Field2
                        oTabEstInfo.Field3 = oResultTabEstInfo.Item(0).Field3
                        ' The first three fields and headers, Code, TableName and Id are copied
                        ' from the stored entry, so the Update rewrites it with the same values
                        ' and adds only Field4 num_doc and Header4 Folio.
                        oTabEstInfo.Field4 = "num_doc"
                        oTabEstInfo.Code = oResultTabEstInfo.Item(0).Code
                        oTabEstInfo.Header1 = oResultTabEstInfo.Item(0).Header1
                        oTabEstInfo.Header2 = oResultTabEstInfo.Item(0).Header2
                        oTabEstInfo.Header3 = oResultTabEstInfo.Item(0).Header3
                        oTabEstInfo.Header4 = "Folio"
                        oTabEstInfo.TableName = oResultTabEstInfo.Item(0).TableName
                        oTabEstInfo.Id = oResultTabEstInfo.Item(0).Id
                        Return oTabEst.Update(oTabEstInfo)
                    Else
                        Return oResultTabEstInfo.Item(0).Id
                    End If
                Else
                    ' Obtenemos el objeto headers de los libros
                    Dim oHeader As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                    oTabEstInfo.Field1 = "RFC"
                    oTabEstInfo.Field2 = "NombreComercial"
                    oTabEstInfo.Field3 = "RazonSocial"
                    oTabEstInfo.Field4 = "num_doc"
                    ' Code joins a fixed prefix to the book id, so ItemId 12 gives AF4-12.
                    oTabEstInfo.Code = "AF4-" & ItemId
                    oTabEstInfo.Header1 = "RFC"
                    oTabEstInfo.Header2 = "Nombre Comercial"
                    oTabEstInfo.Header3 = "Razón Social"
                    oTabEstInfo.Header4 = "Folio"
                    ' Field1 to Field4 hold column names of the table stored in TableName, paired
                    ' with Header1 to Header4 as their display texts.
                    oTabEstInfo.TableName = oHeader.GetHeaderTableName(m_BookNamePrefix)
                    Return oTabEst.Insert(oTabEstInfo)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets validactacontable to 1 on every row that has a non-empty cvectacontable and whose flag
    ''' is NULL or already 1, so a flag of 0 is never changed. For example, account 1101 with a NULL
    ''' flag becomes 1, the same account with 0 stays 0, and a row with an empty or NULL account is
    ''' untouched. Unlike the lookups, this update has no num_doc filter.
    ''' </summary>
    Public Sub VerifyValidaCtaContable()
        Try
            Dim SQL As String
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)

            SQL = String.Format("update {0} set validactacontable = 1 where isnull(cvectacontable,'')  <> '' AND " & _
                                "isnull(validactacontable,1) = 1", _TableName)

            Me.ExecuteNonQuery(SQL, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Integer overload. When IDCliente &gt; 0, the query also requires num_doc to equal it; for
    ''' example, 7 appends " and (num_doc=7)". A value of 0 or below searches by RFC alone and
    ''' returns the first match.
    ''' </summary>
    Public Function GetClienteByRfc(ByVal Rfc As String, ByVal IDCliente As Integer) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)

            SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) {2}", _TableName, Replace(Rfc, "'", "''"), If(IDCliente > 0, $" and (num_doc={IDCliente})", ""))

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ' ClaveCliente and ControlInterno both come from the ClaveCliente column.
                ' RegimenFiscalReceptor is guarded below, but UsoCFDI is not, so the table must
                ' have UsoCFDI.
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                oCliente.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                oCliente.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If

                oCliente.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
                If dt.Columns.Contains("RegimenFiscalReceptor") Then
                    oCliente.RegimenFiscalReceptor = dt.Rows(0).Item("RegimenFiscalReceptor").ToString.Trim
                End If
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Requires both the RFC and the ClaveCliente column to match, with the key sent as
    ''' quote-doubled text.
    ''' </summary>
    Public Function GetClienteByRfcClave(ByVal Rfc As String, ByVal ClaveCliente As String) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)

            SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and (ClaveCliente='{2}')", _TableName, Replace(Rfc, "'", "''"), Replace(ClaveCliente, "'", "''"))

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                oCliente.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                oCliente.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If

                oCliente.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
                If dt.Columns.Contains("RegimenFiscalReceptor") Then
                    oCliente.RegimenFiscalReceptor = dt.Rows(0).Item("RegimenFiscalReceptor").ToString.Trim
                End If
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' With an Integer argument, this same-named method compares the value with num_doc, not with
    ''' the ClaveCliente column, so GetClienteByRfcClave(rfc, 42) and GetClienteByRfcClave(rfc,
    ''' "42") can return different clients.
    ''' </summary>
    Public Function GetClienteByRfcClave(ByVal Rfc As String, ByVal ClaveCliente As Integer) As CLS_ClienteInfo
        Try
            Dim SQL As String
            Dim dt As New DataTable
            Dim oCliente As CLS_ClienteInfo = Nothing
            Dim _TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)

            SQL = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and (num_doc={2})", _TableName, Replace(Rfc, "'", "''"), ClaveCliente)

            dt = Me.ExecuteDatatable(SQL, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Cargamos los datos del cliente
                oCliente = New CLS_ClienteInfo
                oCliente.Id = CType(dt.Rows(0).Item("num_doc"), Integer)
                oCliente.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                oCliente.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                oCliente.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim
                oCliente.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                oCliente.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                oCliente.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                oCliente.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                oCliente.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                oCliente.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                oCliente.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                oCliente.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                oCliente.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                oCliente.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim
                oCliente.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                oCliente.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                oCliente.Email = dt.Rows(0).Item("Email").ToString.Trim
                oCliente.Web = dt.Rows(0).Item("Web").ToString.Trim
                oCliente.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                oCliente.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                oCliente.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                oCliente.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                oCliente.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    oCliente.CopiasFactura = Val(dt.Rows(0).Item("NumCopias").ToString.Trim)
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    oCliente.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If

                ' UsoCFDI and RegimenFiscalReceptor are both read without a guard in this
                ' overload, so the table must have both columns.
                oCliente.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
                oCliente.RegimenFiscalReceptor = dt.Rows(0).Item("RegimenFiscalReceptor").ToString.Trim
            End If

            Return oCliente

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Places header fields of the client book's template at fixed X and Y positions and widths,
    ''' one FieldFormat call per field. Each call saves on its own, so a failing field stops the
    ''' fields after it while the earlier ones stay saved.
    ''' </summary>
    Public Sub UpdateFieldsClient()
        Try
            'APLICAR COORDENADAS Y ANCHOS
            FieldFormat("ResidenciaFiscal", 600, 20, 150)
            ' Fields that share an X value line up in one column stacked by Y; for example,
            ' ResidenciaFiscal, UsoCFDI and AgrupadorSAT sit at X 600 with Y 20, 60 and 80.
            FieldFormat("UsoCFDI", 600, 60, 150)
            FieldFormat("AgrupadorSAT", 600, 80, 150)
            FieldFormat("CtaMonedaExtran", 575, 100, 150)
            FieldFormat("NumRegIdTrib", 585, 40, 150)
            FieldFormat("ValidaCtaContable", 600, 121, 150)
            FieldFormat("CtaDestSAT", 580, 140, 150)
            FieldFormat("BancoDestNalSAT", 600, 160, 150)
            FieldFormat("BancoDestExtranjeroSAT", 576, 180, 150)
            FieldFormat("CveCtaContable", 600, 230, 150)
            FieldFormat("Grupo", 600, 250, 150)
            FieldFormat("ValInterna", 600, 270, 150)
            FieldFormat("RegimenFiscalReceptor", 600, 290, 150)
            FieldFormat("DescCtaContable", 600, 310, 150)
            FieldFormat("CveFlujoPagosClientes", 575, 340, 150)
            FieldFormat("CveFlujoPagosProv", 549, 360, 150)
            FieldFormat("Clave", 900, 60, 150)
            FieldFormat("Departamento", 900, 80, 150)
            FieldFormat("DescDepartamento", 900, 100, 150)
            ' ClaveCliente and ClaveProveedor sit at Y 0 with width 112, narrower than the 150
            ' used by most fields.
            FieldFormat("ClaveCliente", 325, 0, 112)
            FieldFormat("ClaveProveedor", 600, 0, 112)
            FieldFormat("NumCtaPago", 900, 230, 150)
            FieldFormat("cxpFormaPago", 901, 250, 150)
            FieldFormat("CveDeptoContableExtra", 892, 270, 150)
            FieldFormat("CveCtaContableExtra", 885, 290, 150)
            FieldFormat("StatusId", 0, 230, 150)
            FieldFormat("ParentId", 0, 250, 150)
            FieldFormat("MarketSegmentId", 0, 270, 150)
            FieldFormat("CoreBusinessId", 0, 290, 150)
            FieldFormat("DiasCredito", 0, 310, 150)
            FieldFormat("IdPais", 290, 230, 150)
            FieldFormat("IdEstado", 290, 250, 150)
            FieldFormat("Telefono2", 290, 270, 150)
            FieldFormat("IsActive", 290, 290, 150)
            FieldFormat("RFCType", 290, 310, 150)
            FieldFormat("RefCliente", 900, 130, 150)

            FieldFormat("CveEjecutivo", 900, 0, 150)
            FieldFormat("ExecutiveId", 895, 20, 150)

            ' Web and Observaciones start at X 0 with width 437, so each spans a wider area than
            ' the 150-wide fields.
            FieldFormat("Web", 0, 340, 437)
            FieldFormat("Observaciones", 0, 360, 437)
        Catch ex As Exception
            ' The message already carries the FieldFormat prefix added below, which tells which
            ' step failed.
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the template field named NameFIeld in section E of the client book's template and
    ''' saves the new Coord_X, Coord_Y and Width on the first match. A name with no match is skipped
    ''' without error. The book and its template fields are looked up again on every call.
    ''' </summary>
    Private Sub FieldFormat(NameFIeld As String, Coord_x As Integer, Coord_y As Integer, Width As Integer)
        Try
            Dim cbook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' If GetBook returns Nothing, reading TemplateId throws, and the catch below wraps
            ' that exception.
            Dim mybook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = cbook.GetBook(CLS_ClienteDAO.m_BookNamePrefix)
            ' "E"c is a Char literal, so only fields of that section type are matched and moved.
            Dim cfb As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.FieldName = NameFIeld, .SectionType = "E"c, .TemplateId = mybook.TemplateId})

            If cfb IsNot Nothing AndAlso cfb.Count > 0 Then
                With cfb.Item(0)
                    .Coord_X = Coord_x
                    .Coord_Y = Coord_y
                    .Width = Width
                    .Save()
                End With
            End If
        Catch ex As Exception
            ' The message gains a FieldFormat prefix, and the original exception is kept as
            ' InnerException.
            Throw New Exception(String.Format("FieldFormat: {0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds NameColumn as NVARCHAR(50) to the client header table in one T-SQL batch. The batch
    ''' does nothing when the table is missing or already has the column, so repeated calls change
    ''' nothing after the first. For example, AddColumnDefault("Grupo") alters the table only on its
    ''' first call.
    ''' </summary>
    Public Sub AddColumnDefault(NameColumn As String)
        Try
            Dim TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim SQL As New System.Text.StringBuilder

            ' OBJECT_ID returns NULL for an unknown name, which skips the whole block instead of
            ' failing on ALTER TABLE.
            SQL.Append(String.Format("IF OBJECT_ID('{0}') IS NOT NULL ", TableName))
            SQL.Append("BEGIN ")
            ' The existence check compares TABLE_NAME with the exact name GetHeaderTableName
            ' returned. NameColumn is placed as-is both inside the string literal and as the
            ' column identifier.
            SQL.Append(String.Format("IF not exists(
			SELECT * FROM INFORMATION_SCHEMA.COLUMNS
            WHERE COLUMN_NAME = '{1}' AND TABLE_NAME = '{0}')
            BEGIN
            ALTER TABLE {0} ADD {1} NVARCHAR(50)
			END ", TableName, NameColumn))
            SQL.Append("END")

            Me.ExecuteNonQuery(SQL.ToString(), Nothing, Nothing)
        Catch ex As Exception
            Throw New Exception(String.Format("AddColumnDefault:{0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creado para cùando por alguna razòn un cliente se insertò sin ClaveCliente (aun sin saber cuàl fue el causante del error)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateKeyClient()
        ' Sets ClaveCliente to the row's num_doc for every client with NUM_DOC>0 whose key is
        ' NULL or empty. For example, num_doc 42 ends with ClaveCliente '42', and any key typed by
        ' hand is kept.
        Try
            Dim TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim SQL As New System.Text.StringBuilder

            SQL.Append("DECLARE @COUNTCLIENT INT ")
            SQL.Append("DECLARE @CLAVECLIENT NVARCHAR(50) ")
            ' The candidates are copied into the temporary table #TMPCLIENT first, so the loop
            ' works through a fixed set even while the real table is being updated.
            SQL.Append(String.Format("SELECT *  INTO #TMPCLIENT FROM {0} WHERE NUM_DOC>0 AND ISNULL(ClaveCliente,'')='' ", TableName))
            SQL.Append("SELECT @COUNTCLIENT=COUNT(*) FROM #TMPCLIENT ")
            SQL.Append("WHILE @COUNTCLIENT>0 ")
            SQL.Append("BEGIN ")
            ' Each pass takes any one remaining row, since TOP 1 has no ORDER BY. It converts that
            ' row's NUM_DOC to NVARCHAR(50) into @CLAVECLIENT, writes the value to ClaveCliente,
            ' deletes the row from #TMPCLIENT and recounts. The loop ends when the temporary table
            ' is empty.
            SQL.Append("SELECT TOP 1 @CLAVECLIENT=NUM_DOC FROM  #TMPCLIENT ")
            SQL.Append(String.Format("UPDATE {0} SET ClaveCliente=@CLAVECLIENT WHERE NUM_DOC=@CLAVECLIENT ", TableName))
            SQL.Append("DELETE #TMPCLIENT WHERE NUM_DOC=@CLAVECLIENT ")
            SQL.Append("SELECT @COUNTCLIENT=COUNT(*) FROM #TMPCLIENT ")
            SQL.Append("END ")
            SQL.Append("DROP TABLE #TMPCLIENT ")

            ' All the statements form one batch sent by a single ExecuteNonQuery, with the DROP
            ' TABLE at its end.
            Me.ExecuteNonQuery(SQL.ToString(), Nothing, Nothing)

        Catch ex As Exception
            Throw New Exception(String.Format("UpdateKeyClient:{0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns every client with the given RFC as CLS_ClientInfo, the eBOOK default-book type, not
    ''' CLS_ClienteInfo. Errors are written to the console instead of thrown, and the list gathered
    ''' so far is returned, so an empty list can mean no match, no table or a failure.
    ''' </summary>
    Public Function GetClient(ByVal RFC As String) As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo)
        Dim oItems As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo)
        Try
            ' Here both the table-name lookup and the query use this object's ConnectionString.
            Dim TableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}.GetHeaderTableName(m_BookNamePrefix)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} where num_doc > 0 and {1} = '{2}'", TableName, "RFC", Replace(RFC, "'", "''")), ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        oItems.Add(GetClient(row))
                    Next
                End If
            Else
                ' A missing header table is reported in a message box, and the empty list is still
                ' returned.
                MessageBox.Show(String.Format("No encontré la tabla de encabezado del book {0}", m_BookNamePrefix))
            End If
        Catch ex As Exception
            ' If GetClient(row) fails partway through, the rows added before it stay in oItems and
            ' are returned.
            Console.WriteLine(String.Format("Client.GetClients: {0}", ex.Message))
        End Try

        Return oItems
    End Function

    ''' <summary>
    ''' Copies a header row into CLS_ClientInfo. Columns read with ToString.Trim turn DBNull into an
    ''' empty string. The other columns are assigned only when they are not DBNull, leaving the
    ''' property's default otherwise, and are converted at run time to the property's type without
    ''' trimming. Every named column must exist, or the lookup throws.
    ''' </summary>
    Public Function GetClient(ByVal Row As DataRow) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
        Dim oItem As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo = Nothing
        Try
            If Row IsNot Nothing Then
                oItem = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                With oItem
                    .Calle = Row("Calle").ToString.Trim
                    .Clave = Row("Clave").ToString.Trim
                    If Not IsDBNull(Row("CodigoPostal")) Then
                        .CodigoPostal = Row("CodigoPostal")
                    End If
                    .Colonia = Row("Colonia").ToString.Trim
                    If Not IsDBNull(Row("CoreBusinessId")) Then
                        .CoreBusinessId = Row("CoreBusinessId")
                    End If
                    .Email = Row("Email").ToString.Trim
                    .Estado = Row("Estado").ToString.Trim
                    If Not IsDBNull(Row("ExecutiveId")) Then
                        .ExecutiveId = Row("ExecutiveId")
                    End If
                    If Not IsDBNull(Row("ParentId")) Then
                        ' The ParentId column fills EmpresaPadre, and further down RefCliente
                        ' fills ControlInterno.
                        .EmpresaPadre = Row("ParentId")
                    End If
                    If Not IsDBNull(Row("num_doc")) Then
                        .Id = Row("num_doc")
                    End If
                    If Not IsDBNull(Row("IdEstado")) Then
                        .IdEstado = Row("IdEstado")
                    End If
                    If Not IsDBNull(Row("IsActive")) Then
                        ' IsActive becomes True only for a stored 1; 0, any other number or NULL
                        ' leaves the property's default.
                        If Row("IsActive") = 1 Then
                            .IsActive = True
                        End If
                    End If
                    .Localidad = Row("Localidad").ToString.Trim

                    If Not IsDBNull(Row("MarketSegmentId")) Then
                        .MarketSegmentId = Row("MarketSegmentId")
                    End If
                    .Municipio = Row("Municipio").ToString.Trim
                    .NoExterior = Row("NoExterior").ToString.Trim
                    .NoInterior = Row("NoInterior").ToString.Trim
                    .NombreComercial = Row("NombreComercial").ToString.Trim
                    .Pais = Row("Pais").ToString.Trim
                    .RazonSocial = Row("RazonSocial").ToString.Trim
                    .Referencia = Row("Referencia").ToString.Trim
                    .RFC = Row("RFC").ToString.Trim

                    If Not IsDBNull(Row("RFCType")) Then
                        .RFCType = Row("RFCType")
                    End If

                    If Not IsDBNull(Row("StatusId")) Then
                        .StatusId = Row("StatusId")
                    End If
                    .Web = Row("Web").ToString.Trim
                    If Not IsDBNull(Row("Observaciones")) Then
                        .Observaciones = Row("Observaciones").ToString.Trim
                    End If

                    ' DiasCredito is assigned only when its text is not blank, so a value of
                    ' spaces leaves the default instead of failing conversion.
                    If Not IsDBNull(Row("DiasCredito")) AndAlso Not String.IsNullOrEmpty(Row("DiasCredito").ToString.Trim) Then
                        .DiasCredito = Row("DiasCredito")
                    End If
                    If Not IsDBNull(Row("Telefono")) Then
                        .Telefono = Row("Telefono")
                    End If
                    If Not IsDBNull(Row("Fax")) Then
                        .Fax = Row("Fax")
                    End If
                    If Not IsDBNull(Row("IdPais")) Then
                        .IdPais = Row("IdPais")
                    End If
                    If Not IsDBNull(Row("Telefono2")) Then
                        .Telefono2 = Row("Telefono2")
                    End If
                    If Not IsDBNull(Row("RefCliente")) Then
                        .ControlInterno = Row("RefCliente")
                    End If
                    If Not IsDBNull(Row("DescDepartamento")) Then
                        .DescDepartamento = Row("DescDepartamento")
                    End If
                    If Not IsDBNull(Row("Departamento")) Then
                        .Departamento = Row("Departamento")
                    End If
                    If Not IsDBNull(Row("DescCtaContable")) Then
                        .DescCtaContable = Row("DescCtaContable")
                    End If

                    If Not IsDBNull(Row("ClaveCliente")) Then
                        .ClaveCliente = Row("ClaveCliente")
                    End If
                    If Not IsDBNull(Row("ClaveProveedor")) Then
                        .ClaveProveedor = Row("ClaveProveedor")
                    End If
                    If Not IsDBNull(Row("CveCtaContable")) Then
                        .CveCtaContable = Row("CveCtaContable")
                    End If
                    If Not IsDBNull(Row("cxpFormaPago")) Then
                        .cxpFormaPago = Row("cxpFormaPago")
                    End If
                    If Not IsDBNull(Row("CtaDestSAT")) Then
                        .CtaDestSAT = Row("CtaDestSAT")
                    End If
                    If Not IsDBNull(Row("BancoDestNalSAT")) Then
                        .BancoDestNalSAT = Row("BancoDestNalSAT")
                    End If
                    If Not IsDBNull(Row("BancoDestExtranjeroSAT")) Then
                        .BancoDestExtranjeroSAT = Row("BancoDestExtranjeroSAT")
                    End If
                    .NumCtaPago = Row("NumCtaPago").ToString.Trim
                    If Not IsDBNull(Row("ValidaCtaContable")) Then
                        .ValidaCtaContable = Row("ValidaCtaContable")
                    End If
                    If Not IsDBNull(Row("Grupo")) Then
                        .Grupo = Row("Grupo")
                    End If
                    If Not IsDBNull(Row("CveFlujoPagosClientes")) Then
                        .CveFlujoPagosClientes = Row("CveFlujoPagosClientes")
                    End If
                    If Not IsDBNull(Row("CveFlujoPagosProv")) Then
                        .CveFlujoPagosProv = Row("CveFlujoPagosProv")
                    End If
                    If Not IsDBNull(Row("ValInterna")) Then
                        .ValInterna = Row("ValInterna")
                    End If
                    If Not IsDBNull(Row("CveEjecutivo")) Then
                        .CveEjecutivo = Row("CveEjecutivo")
                    End If
                    If Not IsDBNull(Row("RegimenFiscalReceptor")) Then
                        .RegimenFiscalReceptor = Row("RegimenFiscalReceptor")
                    End If
                End With
            Else
                ' A Nothing row throws here, and the catch below rewraps this message as well.
                Throw New Exception("No recibí el parámetro para inicializar el objeto Client")
            End If
        Catch ex As Exception
            ' Every failure is logged to the console and rethrown as a plain Exception whose
            ' message starts with the CLS_ClientDAO.GetClient prefix. The original exception is
            ' not attached.
            Dim message As String = String.Format("CLS_ClientDAO.GetClient: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try

        Return oItem
    End Function
    ''' <summary>
    ''' Obtiene un BindingClient
    ''' </summary>
    ''' <param name="FieldName">Nombre del control</param>
    ''' <param name="FieldDescription">Descripción</param>
    ''' <returns>ID del BindingClient</returns>
    ''' <remarks></remarks>
    Public Shared Function GetBindingClient(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        ' Delegates to CLS_TAB_EST.GetBindingId with the client book prefix and returns its
        ' Integer unchanged. Being Shared, it needs no DAO instance and uses no instance
        ' ConnectionString.
        Return New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST().GetBindingId(m_BookNamePrefix, FieldName, FieldDescription)
    End Function

    ''' <summary>
    ''' Creates the two catch-all clients if they are missing: PUBLICO EN GENERAL with RFC
    ''' XAXX010101000, and Clientes Extranjeros with RFC XEXX010101000. Each is checked on its own
    ''' by RFC through CLS_ClientDAL.FindBy, so one run inserts zero, one or two rows, and once
    ''' FindBy finds both, later runs insert nothing.
    ''' </summary>
    Public Shared Sub VerifyDefaultClients()
        Try
            Dim _clientInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
            _clientInfo.RFC = "XAXX010101000"
            Dim _objDAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL
            Dim ls As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = _objDAL.FindBy(_clientInfo)
            If ls Is Nothing OrElse ls.Count <= 0 Then
                Dim _newClientInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                ' The address fields get a dot and CodigoPostal gets 0 as filler values.
                _newClientInfo.Calle = "."
                _newClientInfo.CodigoPostal = 0
                _newClientInfo.Colonia = "."
                _newClientInfo.Estado = "."
                _newClientInfo.Localidad = "."
                _newClientInfo.Municipio = "."
                _newClientInfo.NoExterior = "."
                _newClientInfo.NoInterior = "."
                _newClientInfo.NombreComercial = "PUBLICO EN GENERAL"
                _newClientInfo.Pais = "."
                _newClientInfo.RazonSocial = "PUBLICO EN GENERAL"
                _newClientInfo.Referencia = "."
                _newClientInfo.RFC = "XAXX010101000"
                ' RegimenFiscalReceptor is set on both defaults, but UsoCFDI is set only on this
                ' one; the foreign client below gets none.
                _newClientInfo.RegimenFiscalReceptor = "616"
                _newClientInfo.UsoCFDI = "S01"
                _objDAL.Insert(_newClientInfo)
            End If
            ' _clientInfo is replaced with a new object so that the second FindBy filters by the
            ' foreign RFC alone.
            _clientInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
            _clientInfo.RFC = "XEXX010101000"
            ls = _objDAL.FindBy(_clientInfo)
            If ls Is Nothing OrElse ls.Count <= 0 Then
                Dim _newClientInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo
                _newClientInfo.Calle = "."
                _newClientInfo.CodigoPostal = 0
                _newClientInfo.Colonia = "."
                _newClientInfo.Estado = "."
                _newClientInfo.Localidad = "."
                _newClientInfo.Municipio = "."
                _newClientInfo.NoExterior = "."
                _newClientInfo.NoInterior = "."
                _newClientInfo.NombreComercial = "Clientes Extranjeros"
                _newClientInfo.Pais = "."
                _newClientInfo.RazonSocial = "Clientes Extranjeros"
                _newClientInfo.Referencia = "."
                _newClientInfo.RFC = "XEXX010101000"
                _newClientInfo.RegimenFiscalReceptor = "616"
                _objDAL.Insert(_newClientInfo)
            End If
        Catch ex As Exception
            ' Failures are logged and rethrown as a new Exception that carries only the prefixed
            ' message.
            Dim message As String = String.Format("CLS_ClienteDAO.VerifyDefaultClients: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Sub

End Class
