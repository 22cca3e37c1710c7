' Reads and writes client records of the eClient book. The physical header table name is resolved
' at run time through CLS_MAESTRA.GetHeaderTableName before any SQL is built. Every select built
' here is restricted to num_doc > 0, and lookups copy the first matching row field by field into a
' CLS_ClienteInfo. Inserts and updates instead hand a list of CLS_FieldValues to
' Functions.InsertinBook or Functions.UpdateinBook. Several members accept an extra connection
' string so the same book can be read or written on another database. Other members seed default
' client rows, the client help-table record and the template field layout of the book.
Imports System.ServiceModel
Imports System.Text
Imports MinetraData.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
''' <summary>
''' The queries here use two execution paths: the unqualified ExecuteDatatable and ExecuteNonQuery
''' calls, and SqlHelper.ExecuteDatatable with an explicit connection string, which FindBy and the
''' two _Concentrador lookups use. When pointing this class at another database, check which path a
''' method takes before assuming where its SQL runs.
''' </summary>
Public Class CLS_ClienteDAO
    Inherits eBOOK.DataLayer.CLS_BaseDataObject


#Region " Miembros "
    ''' <summary>
    ''' Every table-name lookup, book id, template, binding id and insert or update in this class is
    ''' keyed by this prefix, so changing it moves all of them to another book at once.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eClient"

    ''' <summary>
    ''' Description text that GetClientHelp uses both to find the client help-table record and to
    ''' label a newly inserted one.
    ''' </summary>
    Private Const ClientHelp As String = "AYUDA-Clientes"
    Private Const BindingClient As String = "Binding-eFactClient"

#End Region

#Region " Métodos "

    ' 10/diciembre/2021
    Public Function GetCatalogoDeClientes() As DataTable
        ' Returns the whole client catalogue as a raw DataTable with every column of the header
        ' table. The table name is resolved on each call through a new CLS_MAESTRA instance.
        Try
            Dim HeaderTableName As String
            Dim dt As DataTable
            Dim Query As String
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            ' Here CLS_MAESTRA is built without setting ConnectionString, whereas FindBy,
            ' GetClienteByRfc(Rfc, NumeroDocumento), GetClienteByReferencia and the _Concentrador
            ' methods set one explicitly; keep that difference in mind when redirecting this class
            ' to another database.
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' The num_doc > 0 condition appears in every select of this class, so records whose
            ' folio is zero, negative or NULL are never returned by any lookup here.
            Query = String.Format("select * from {0} where (num_doc>0)", HeaderTableName)
            dt = ExecuteDatatable(Query)

            Return dt
        Catch ex As Exception

            ' Every catch block in this class rethrows to the caller, so no method swallows a
            ' failure or returns a partial result after an exception.
            Throw ex
        End Try
    End Function

    ''' <summary>
    '''  actualiza el email de un CLiente
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="Email"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateClientEmail(ByVal Id As Integer, ByVal Email As String)
        ' Overwrites the Email column of the header row whose num_doc equals Id. If no row has
        ' that folio, the update simply affects no rows.
        Try
            Dim HeaderTableName As String
            Dim Query As String
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' Single quotes in the email are doubled so the value stays inside the SQL literal;
            ' for example, ab'c becomes ab''c. Id is an Integer and is written unquoted, so Id 42
            ' gives where num_doc = 42.
            Query = String.Format("update {0} set Email = '{1}' where num_doc = {2}", HeaderTableName, Replace(Email, "'", "''"), Id)
            ExecuteNonQuery(Query)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ' 20/NOV/2017
    ''' <summary>
    ''' Busca las partidas segun los parametros indicados
    '''  </summary>
    ''' <param name="ClientInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindBy(ClientInfo As CLS_ClienteInfo) As List(Of CLS_ClienteInfo)
        ' Builds a query-by-example: each field of ClientInfo that differs from the value a
        ' freshly constructed CLS_ClienteInfo holds adds one AND condition, and untouched fields
        ' add none. lst stays Nothing when ClientInfo is Nothing or no row matches, so callers
        ' must test for Nothing rather than for an empty list.
        Dim lst As List(Of CLS_ClienteInfo) = Nothing
        Try
            If Not ClientInfo Is Nothing Then
                ' NewClientInfo serves only as the reference for default values, so the filter
                ' follows whatever the entity's constructor sets instead of hard-coded literals.
                Dim NewClientInfo As New CLS_ClienteInfo
                ' The filter starts with the folio guard so that each appended clause can begin
                ' with " and ". For example, Id = 25 and Rfc = abc with everything else untouched
                ' yields where (NUM_DOC > 0) and (num_doc=25) and (RFC='abc'), because Id is
                ' tested first and Rfc last.
                Dim filtro As New StringBuilder("where (NUM_DOC > 0)")
                ' Id is compared numerically, so any value different from the new instance's Id,
                ' including a negative one, becomes a num_doc equality test.
                If ClientInfo.Id <> NewClientInfo.Id Then
                    filtro.Append(String.Format(" and ({0}={1})", "num_doc", ClientInfo.Id))
                End If
                ' Text fields are compared after Trim and ToUpper, so a value that differs from
                ' the default only by case or surrounding spaces adds no condition. When a value
                ' does differ, its untrimmed original text goes into the SQL. DomicilioFical and
                ' each string property must be non-Nothing on both objects, because Trim on
                ' Nothing throws and the catch rethrows it.
                If ClientInfo.DomicilioFical.Calle.Trim.ToUpper <> NewClientInfo.DomicilioFical.Calle.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "Calle", Replace(ClientInfo.DomicilioFical.Calle, "'", "''")))
                End If
                ' ClaveCliente is matched here against a column named Clave, whereas
                ' GetClienteByClave and the String overload of GetClienteByRfcClave filter on the
                ' ClaveCliente column.
                If ClientInfo.ClaveCliente.Trim.ToUpper <> NewClientInfo.ClaveCliente.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "Clave", Replace(ClientInfo.ClaveCliente, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.CodigoPostal.Trim.ToUpper <> NewClientInfo.DomicilioFical.CodigoPostal.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "CODIGOPOSTAL", Replace(ClientInfo.DomicilioFical.CodigoPostal, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.Colonia.Trim.ToUpper <> NewClientInfo.DomicilioFical.Colonia.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "COLONIA", Replace(ClientInfo.DomicilioFical.Colonia, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.Estado.Trim.ToUpper <> NewClientInfo.DomicilioFical.Estado.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "ESTADO", Replace(ClientInfo.DomicilioFical.Estado, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.Localidad.Trim.ToUpper <> NewClientInfo.DomicilioFical.Localidad.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "LOCALIDAD", Replace(ClientInfo.DomicilioFical.Localidad, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.Municipio.Trim.ToUpper <> NewClientInfo.DomicilioFical.Municipio.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "MUNICIPIO", Replace(ClientInfo.DomicilioFical.Municipio, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.noExterior.Trim.ToUpper <> NewClientInfo.DomicilioFical.noExterior.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "NOEXTERIOR", Replace(ClientInfo.DomicilioFical.noExterior, "'", "''")))
                End If
                If ClientInfo.DomicilioFical.noInterior.Trim.ToUpper <> NewClientInfo.DomicilioFical.noInterior.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "NOINTERIOR", Replace(ClientInfo.DomicilioFical.noInterior, "'", "''")))
                End If
                ' NombreComercial and RazonSocial pass through Funciones.sqlEscape, while all the
                ' other text fields only get their single quotes doubled with Replace.
                If ClientInfo.NombreComercial.Trim.ToUpper <> NewClientInfo.NombreComercial.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "nombrecomercial", Funciones.sqlEscape(ClientInfo.NombreComercial)))
                End If
                If ClientInfo.DomicilioFical.Pais.Trim.ToUpper <> NewClientInfo.DomicilioFical.Pais.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "PAIS", Replace(ClientInfo.DomicilioFical.Pais, "'", "''")))
                End If
                If ClientInfo.RazonSocial.Trim.ToUpper <> NewClientInfo.RazonSocial.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "RazonSocial", Funciones.sqlEscape(ClientInfo.RazonSocial)))
                End If
                If ClientInfo.DomicilioFical.Referencia.Trim.ToUpper <> NewClientInfo.DomicilioFical.Referencia.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "REFERENCIA", Replace(ClientInfo.DomicilioFical.Referencia, "'", "''")))
                End If
                If ClientInfo.Rfc.Trim.ToUpper <> NewClientInfo.Rfc.Trim.ToUpper Then
                    filtro.Append(String.Format(" and ({0}='{1}')", "RFC", Replace(ClientInfo.Rfc, "'", "''")))
                End If

                'DOCE-PARAMETRIZACIÓN LOCALIDAD DE LA BASE CONCENTRADOR PARA PODER EJECUTAR 
                Dim m_Maestra As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}

                'Consulta contra tabla del libro de clientes 
                Dim HeaderName As String = m_Maestra.GetHeaderTableName(m_BookNamePrefix)
                ' The final text has the shape select * from <header table> where (NUM_DOC > 0)
                ' and ... and ...; so the result may hold zero, one or many rows.
                Dim QueryCliente As String = String.Format("select * from {0} {1};", HeaderName, filtro.ToString)
                ' Only the table name is resolved through this object's ConnectionString. The
                ' select itself runs on CONFIG.SystemConnectionString, so both must reach a
                ' database that holds the eClient header table under that name.
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(QueryCliente, CONFIG.SystemConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    lst = New List(Of CLS_ClienteInfo)
                    ' Each row goes through GetEntityObject, so objects returned by FindBy carry
                    ' that method's mapping: ClaveCliente comes from num_doc and ControlInterno
                    ' from the ClaveCliente column. Several of the Get* lookups below map these
                    ' differently.
                    For Each dr As DataRow In dt.Rows
                        lst.Add(GetEntityObject(dr))
                    Next dr
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return lst
    End Function

    ''' <summary>
    ''' Maps one header row into a new CLS_ClienteInfo and trims every text column. Each column read
    ''' here must exist in the row's table, including NumRegIdTrib, ResidenciaFiscal and UsoCFDI; a
    ''' missing one makes Item throw, and the exception reaches the caller of FindBy.
    ''' </summary>
    Private Function GetEntityObject(Row As DataRow) As CLS_ClienteInfo
        Try
            Dim NewClient As New CLS_ClienteInfo
            ' num_doc is assigned as the raw field value and converted implicitly. A NULL folio
            ' cannot reach this line through FindBy, because NULL > 0 is not true in its filter.
            NewClient.Id = Row.Item("num_doc")
            ' ToString on a DBNull field yields an empty string, so NULL text columns come back
            ' empty instead of throwing.
            NewClient.Rfc = Row.Item("RFC").ToString.Trim
            NewClient.RazonSocial = Row.Item("RazonSocial").ToString.Trim
            NewClient.NombreComercial = Row.Item("NombreComercial").ToString.Trim
            'Datos del Domicilio Fiscal
            NewClient.DomicilioFical.Calle = Row.Item("Calle").ToString.Trim
            NewClient.DomicilioFical.noExterior = Row.Item("NoExterior").ToString.Trim
            NewClient.DomicilioFical.noInterior = Row.Item("NoInterior").ToString.Trim
            NewClient.DomicilioFical.Referencia = Row.Item("Referencia").ToString.Trim
            NewClient.DomicilioFical.Colonia = Row.Item("Colonia").ToString.Trim
            NewClient.DomicilioFical.Localidad = Row.Item("Localidad").ToString.Trim
            NewClient.DomicilioFical.Municipio = Row.Item("Municipio").ToString.Trim
            NewClient.DomicilioFical.Estado = Row.Item("Estado").ToString.Trim
            NewClient.DomicilioFical.Pais = Row.Item("Pais").ToString.Trim
            NewClient.DomicilioFical.CodigoPostal = Row.Item("CodigoPostal").ToString.Trim
            NewClient.Telefono = Row.Item("Telefono").ToString.Trim
            NewClient.Fax = Row.Item("Fax").ToString.Trim
            NewClient.Email = Row.Item("Email").ToString.Trim
            NewClient.Web = Row.Item("Web").ToString.Trim
            NewClient.Observaciones = Row.Item("Observaciones").ToString.Trim
            ' ClaveCliente is filled from num_doc, the folio, not from the ClaveCliente column.
            ' That column is copied into ControlInterno a few lines below.
            NewClient.ClaveCliente = Row.Item("num_doc").ToString.Trim

            ' cambios para CDFI v 3.2
            NewClient.NumRegIdTrib = Row.Item("NumRegIdTrib").ToString.Trim
            ' NumRegIdTrib, ResidenciaFiscal and UsoCFDI are read without a Columns.Contains
            ' check, unlike the optional NumCopias and CveCtaContable handled in the single-client
            ' lookups.
            NewClient.ResidenciaFiscal = Row.Item("ResidenciaFiscal").ToString.Trim
            NewClient.ControlInterno = Row.Item("ClaveCliente").ToString.Trim

            NewClient.UsoCFDI = Row.Item("UsoCFDI").ToString.Trim

            Return NewClient
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Esta funcón invoca a la funcón que inserta un nuevo cliente apartir de la información de una EBOo
    ''' </summary>
    Public Function Insert(ClienteInfo As CLS_ClienteInfo, Optional remoteConnection As String = "") As Integer
        ' Collects the client's values as CLS_FieldValues triples of column name, value and field
        ' type. Functions.InsertinBook then creates the record in the eClient book, and its result
        ' becomes this function's Integer. All 23 fields are sent as ALFANUMERICO, so
        ' numeric-looking values such as the postal code travel as text.
        Try
            Dim lstFields As New List(Of CLS_FieldValues)

            ' Values are read through ClienteInfo directly and there is no Nothing check. A
            ' Nothing argument therefore raises NullReferenceException at the first Add, which the
            ' catch rethrows.
            With ClienteInfo
                lstFields.Add(New CLS_FieldValues("RFC", ClienteInfo.Rfc, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("razonsocial", ClienteInfo.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("nombrecomercial", ClienteInfo.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("CALLE", ClienteInfo.DomicilioFical.Calle, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("NOEXTERIOR", ClienteInfo.DomicilioFical.noExterior, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("NOINTERIOR", ClienteInfo.DomicilioFical.noInterior, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("REFERENCIA", ClienteInfo.DomicilioFical.Referencia, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("COLONIA", ClienteInfo.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("LOCALIDAD", ClienteInfo.DomicilioFical.Localidad, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("MUNICIPIO", ClienteInfo.DomicilioFical.Municipio, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("ESTADO", ClienteInfo.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("PAIS", ClienteInfo.DomicilioFical.Pais, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("CODIGOPOSTAL", ClienteInfo.DomicilioFical.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("TELEFONO", ClienteInfo.Telefono, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("fax", ClienteInfo.Fax, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("email", ClienteInfo.Email, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("web", ClienteInfo.Web, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("Observaciones", ClienteInfo.Observaciones, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("ClaveProveedor", ClienteInfo.ClaveProveedor, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                ' ControlInterno is stored in the RefCliente column and ClaveCliente in the
                ' ClaveCliente column. GetClienteByClave, GetClienteByReferencia and both
                ' _Concentrador methods are the lookups that read RefCliente back into
                ' ControlInterno.
                lstFields.Add(New CLS_FieldValues("RefCliente", ClienteInfo.ControlInterno, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("ClaveCliente", ClienteInfo.ClaveCliente, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("CveCtaContable", ClienteInfo.CveCtaContable, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("RegimenFiscalReceptor", ClienteInfo.RegimenFiscalReceptor, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
            End With

            ' An empty remoteConnection selects the InsertinBook overload without a connection
            ' argument; any other string is passed through as the target connection. For example,
            ' Insert(c) and Insert(c, "") take the same path.
            If remoteConnection = "" Then
                Return Functions.InsertinBook(m_BookNamePrefix, lstFields, Nothing)
            Else
                Return Functions.InsertinBook(m_BookNamePrefix, lstFields, Nothing, remoteConnection)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Esta función genera un nuevo folio de Contacto para poder dar de alta los usuarios
    ''' </summary>
    ''' <param name="Contact"></param>
    ''' <param name="remoteConnection"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertEndUser(Contact As CLS_ContactUserInfo, Optional remoteConnection As String = "") As Integer
        ' Writes a contact to the separate eEndUser book rather than to eClient, using the same
        ' CLS_FieldValues mechanism as Insert. A Nothing contact raises an exception whose Spanish
        ' message says the parameters were incomplete. That exception is caught and rethrown like
        ' any other failure.
        Dim BookName As String = "eEndUser"
        Try
            If Not Contact Is Nothing Then
                Dim lstFields As New List(Of CLS_FieldValues)
                With Contact
                    lstFields.Add(New CLS_FieldValues("City", .City, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    ' ClientId, IsActive, IsWhoDecides and StateId are the four fields sent as
                    ' NUMERICO; every other contact field goes as ALFANUMERICO.
                    lstFields.Add(New CLS_FieldValues("ClientId", .ClientId, eBOOK.DataLayer.ModEnums.FieldType.NUMERICO))
                    lstFields.Add(New CLS_FieldValues("District", .District, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Email", .Email, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Extension", .Extension, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Fax", .Fax, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("FaxExtension", .FaxExtension, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    ' IIf turns each Boolean flag into 1 or 0, so IsActive = True stores 1 and
                    ' False stores 0. IIf evaluates both branches and returns Object, which causes
                    ' no side effect here because both branches are constants.
                    lstFields.Add(New CLS_FieldValues("IsActive", IIf(.IsActive = True, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NUMERICO))
                    lstFields.Add(New CLS_FieldValues("IsWhoDecides", IIf(.IsWhoDecides = True, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NUMERICO))
                    lstFields.Add(New CLS_FieldValues("Name", .Name, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Password", .Password, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Position", .Position, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("PostCode", .PostCode, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("StateId", .StateId, eBOOK.DataLayer.ModEnums.FieldType.NUMERICO))
                    lstFields.Add(New CLS_FieldValues("Street", .Street, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Telephone", .Telephone, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("Telephone2", .Telephone2, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                    lstFields.Add(New CLS_FieldValues("UserName", .UserName, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                End With

                ' Unlike Insert, remoteConnection is always passed here, so an empty value reaches
                ' the four-argument InsertinBook overload directly instead of selecting the
                ' three-argument one.
                Return Functions.InsertinBook(BookName, lstFields, Nothing, remoteConnection)
            Else
                Throw New Exception("No recibí los parámetros completos para ejecutar esta función.")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Esta función actualiza los datos que coinciden con el número de documento de la RFC cuyos datos vienen adjuntos en el 
    ''' EBOO
    ''' </summary>
    ''' <param name="ClienteInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Update(ClienteInfo As CLS_ClienteInfo, Optional remoteConnection As String = "") As Integer
        ' Sends the same 23 columns as Insert and lets Functions.UpdateinBook change the record
        ' identified by ClienteInfo.Id. Each value is passed whether or not the caller changed it,
        ' so the object should hold the full record before calling.
        Try
            Dim lstFields As New List(Of CLS_FieldValues)

            With ClienteInfo
                lstFields.Add(New CLS_FieldValues("RFC", ClienteInfo.Rfc, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("razonsocial", ClienteInfo.RazonSocial, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("nombrecomercial", ClienteInfo.NombreComercial, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("CALLE", ClienteInfo.DomicilioFical.Calle, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("NOEXTERIOR", ClienteInfo.DomicilioFical.noExterior, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("NOINTERIOR", ClienteInfo.DomicilioFical.noInterior, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("REFERENCIA", ClienteInfo.DomicilioFical.Referencia, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("COLONIA", ClienteInfo.DomicilioFical.Colonia, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("LOCALIDAD", ClienteInfo.DomicilioFical.Localidad, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("MUNICIPIO", ClienteInfo.DomicilioFical.Municipio, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("ESTADO", ClienteInfo.DomicilioFical.Estado, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("PAIS", ClienteInfo.DomicilioFical.Pais, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("CODIGOPOSTAL", ClienteInfo.DomicilioFical.CodigoPostal, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("TELEFONO", ClienteInfo.Telefono, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("fax", ClienteInfo.Fax, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("email", ClienteInfo.Email, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("web", ClienteInfo.Web, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("Observaciones", ClienteInfo.Observaciones, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("ClaveProveedor", ClienteInfo.ClaveProveedor, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("RefCliente", ClienteInfo.ControlInterno, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("ClaveCliente", ClienteInfo.ClaveCliente, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("CveCtaContable", ClienteInfo.CveCtaContable, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
                lstFields.Add(New CLS_FieldValues("RegimenFiscalReceptor", ClienteInfo.RegimenFiscalReceptor, eBOOK.DataLayer.ModEnums.FieldType.ALFANUMERICO))
            End With
            ' ClienteInfo.Id selects the row. The same empty-versus-nonempty remoteConnection rule
            ' as in Insert chooses between the two UpdateinBook overloads.
            If remoteConnection = "" Then
                Return Functions.UpdateinBook(m_BookNamePrefix, lstFields, Nothing, ClienteInfo.Id)
            Else
                Return Functions.UpdateinBook(m_BookNamePrefix, lstFields, Nothing, ClienteInfo.Id, remoteConnection)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#Region " Implementación de las Búsquedas por Diferente Criterio "

    ''' <summary>
    ''' Looks up a client by the ClaveCliente column and returns the first matching row, or Nothing
    ''' when none matches. The query has no ORDER BY, so if several rows share the key, which one
    ''' comes first is left to the database.
    ''' </summary>
    Public Function GetClienteByClave(ClaveCliente As String) As CLS_ClienteInfo
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' The key is quote-doubled and compared as text; for example, ClaveCliente C'01
            ' produces where (ClaveCliente='C''01')and(num_doc>0).
            query = String.Format("select * from {0} where (ClaveCliente='{1}')and(num_doc>0)", HeaderTableName, Replace(ClaveCliente, "'", "''"))
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ' This lookup keeps ClaveCliente from the ClaveCliente column and ControlInterno
                ' from RefCliente, and it also fills ClaveProveedor. It does not read
                ' NumRegIdTrib, ResidenciaFiscal or UsoCFDI.
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                ClienteInfo.ClaveProveedor = dt.Rows(0).Item("ClaveProveedor").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim
                ' CveCtaContable and NumCopias are read only when the column exists, so this works
                ' on header tables that lack them. The other columns have no such check, and a
                ' missing one throws.
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If


                If dt.Columns.Contains("NumCopias") Then
                    ' Val reads the leading number of the text, and Convert.ToInt32 rounds it to
                    ' the nearest integer, sending ties to the even one. So "3" gives 3, "" gives
                    ' 0, "2.5" gives 2, "3.5" gives 4 and "4 copias" gives 4.
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Funcion de un Cliente a partir de un RFC especifico
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteByRfc(Rfc As String) As CLS_ClienteInfo
        ' Returns the first client row whose Rfc matches, or Nothing. Its mapping follows
        ' GetEntityObject rather than GetClienteByClave: ClaveCliente comes from num_doc,
        ' ControlInterno from the ClaveCliente column, and ClaveProveedor is not read.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' The match is a plain SQL equality, so case sensitivity follows the column's
            ' collation. Rfc is not trimmed or upper-cased before the search.
            query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0)", HeaderTableName, Replace(Rfc, "'", "''"))
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("num_doc").ToString.Trim

                ClienteInfo.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                ClienteInfo.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim

                ' Besides the optional NumCopias and CveCtaContable, this overload also reads
                ' UsoCFDI and RegimenFiscalReceptor without a Contains check, so both columns must
                ' exist.
                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
                ClienteInfo.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
                ClienteInfo.RegimenFiscalReceptor = dt.Rows(0).Item("RegimenFiscalReceptor").ToString.Trim
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ' 21/NOV/2017
    ''' <summary>
    ''' Funcíón que regresa la información de un cliente a partir de su RFC y de su control interno en la default-base de concentrador
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteByRfc_Concentrador(ByVal Rfc As String, remoteConnection As String, Optional ByVal IDCliente As Integer = 0) As CLS_ClienteInfo
        ' Performs the same search as GetClienteByRfc but entirely on remoteConnection. Both the
        ' table-name lookup and the select use that connection, so the remote database must
        ' resolve its own eClient header table. A nonzero IDCliente narrows the match to one
        ' ClaveCliente.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Dim remoteConn As String = remoteConnection
        Try

            'DOCE-PARAMETRIZACIÓN LOCALIDAD DE LA BASE CONCENTRADOR PARA PODER EJECUTAR 
            Dim m_Maestra As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = remoteConn}

            'Consulta contra tabla del libro de clientes 
            HeaderTableName = m_Maestra.GetHeaderTableName(m_BookNamePrefix)
            ' IDCliente = 0 means no key filter. Any other value is compared as text against
            ' ClaveCliente; for example, Rfc ABC with IDCliente 7 gives where
            ' (Rfc='ABC')and(num_doc>0) and ClaveCliente='7'.
            If IDCliente = 0 Then
                query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0)", HeaderTableName, Replace(Rfc, "'", "''"))
            Else
                ' The number is formatted inside quotes, so a stored key written 007 does not
                ' match IDCliente 7.
                query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and ClaveCliente='{2}'", HeaderTableName, Replace(Rfc, "'", "''"), IDCliente)
            End If

            ' SqlHelper runs on remoteConn directly, so this object's own connection plays no part
            ' in this method.
            dt = SqlHelper.ExecuteDatatable(query, remoteConn)
            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
                ' The mapping here mirrors GetClienteByClave, with ControlInterno from RefCliente
                ' and ClaveCliente from the ClaveCliente column. ClaveProveedor, NumRegIdTrib,
                ' ResidenciaFiscal and UsoCFDI are left unset.
                ClienteInfo.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim 'ControlInterno
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If

            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Funcíón que regresa la información de un cliente a partir de su RFC y de su control interno en la default-base de concentrador
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteBy_RfcControlInterno_Concentrador(ByVal Rfc As String, ByVal CveCliente As String, remoteConnection As String) As CLS_ClienteInfo
        ' Works like GetClienteByRfc_Concentrador, but the second key is always required and is
        ' compared with RefCliente, the column that Insert fills from ControlInterno.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Dim remoteConn As String = remoteConnection
        Try

            'DOCE-PARAMETRIZACIÓN LOCALIDAD DE LA BASE CONCENTRADOR PARA PODER EJECUTAR 
            Dim m_Maestra As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = remoteConn}

            'Consulta contra tabla del libro de clientes 
            HeaderTableName = m_Maestra.GetHeaderTableName(m_BookNamePrefix)
            ' Both values are quote-doubled, and all three conditions sit in one parenthesised AND
            ' group. For example, Rfc ABC with CveCliente R-1 gives WHERE (Rfc='ABC' AND
            ' RefCliente='R-1' AND num_doc>0).
            query = String.Format("SELECT * FROM {0} WHERE (Rfc='{1}' AND RefCliente='{2}' AND num_doc>0)", HeaderTableName, Replace(Rfc, "'", "''"), Replace(CveCliente, "'", "''"))

            dt = SqlHelper.ExecuteDatatable(query, remoteConn)
            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
                ClienteInfo.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim 'ControlInterno
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Funcíón que regresa la información de un cliente a partir de su RFC y de su Número de documento.
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteByRfc(Rfc As String, NumeroDocumento As String) As CLS_ClienteInfo
        ' This overload takes the folio as a string and compares num_doc with a quoted literal,
        ' such as num_doc='15', leaving the text-to-number conversion to the database.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            ' This method sets the CLS_MAESTRA connection to this object's ConnectionString, while
            ' the select still runs through the unqualified ExecuteDatatable.
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc='{2}')and(num_doc>0)", HeaderTableName, Replace(Rfc, "'", "''"), Replace(NumeroDocumento, "'", "''"))
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ' In this overload ClaveCliente and ControlInterno both receive the ClaveCliente
                ' column, and RefCliente is not read.
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim


                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' 20190307
    ''' Funcion de un Cliente a partir de su Clave o de su Referencia
    ''' </summary>
    ''' <param name="Referencia"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteByReferencia(Referencia As String) As CLS_ClienteInfo
        ' Matches one value against either ClaveCliente or RefCliente, so the argument may be a
        ' client key or a reference. When one row matches on ClaveCliente and another on
        ' RefCliente, whichever the database returns first wins.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' The placeholder {1} appears twice, so the escaped value fills both comparisons; for
            ' example, Referencia A1 gives (ClaveCliente='A1' or RefCliente='A1') and (num_doc>0).
            query = String.Format("select * from {0} where (ClaveCliente='{1}' or RefCliente='{1}') and (num_doc>0)", HeaderTableName, Replace(Referencia, "'", "''"))
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ' Column names are spelled in lower or upper case here, unlike the other lookups.
                ' DataTable column lookup by name falls back to a case-insensitive match, so both
                ' spellings find the same column.
                ClienteInfo.RazonSocial = dt.Rows(0).Item("razonsocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("nombrecomercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("CALLE").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NOEXTERIOR").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NOINTERIOR").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("REFERENCIA").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("COLONIA").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("LOCALIDAD").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("MUNICIPIO").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("ESTADO").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("PAIS").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CODIGOPOSTAL").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("TELEFONO").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("web").ToString.Trim

                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                ClienteInfo.ClaveProveedor = dt.Rows(0).Item("ClaveProveedor").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("RefCliente").ToString.Trim
                ' Unlike the other lookups, NumCopias is read here without a Contains check, so
                ' this method needs that column; Observaciones is the optional one in this method.
                ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))

                If (dt.Columns.Contains("Observaciones")) Then
                    ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                End If

            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Carga los Ayudas HELP DEL BOOK DE Clientes
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClientHelp() As Integer
        ' Makes sure the help-table record described as AYUDA-Clientes exists for the client book
        ' and lists four columns. It first gets the book's id from CLS_Conf_Bloq. It then either
        ' completes an existing record that lacks a fourth column, returns the Id of an existing
        ' complete record, or inserts a new record.
        Try

            Dim oConf As New eBOOK.DataLayer.CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}

            Dim bookId As Integer = oConf.GetBookId(m_BookNamePrefix)
            ' None of the help-table work below runs unless the book is registered with a positive
            ' id.
            If bookId > 0 Then
                Dim oTableRecord As New eBook.DataLayer.CLS_TAB_EST
                Dim m_newTable As New eBook.EntityObjects.CLS_TabEstInfo

                m_newTable.Description = ClientHelp

                ' The probe entity is given only the ClientHelp description, so the search relies
                ' on that text, and only the first record found is considered.
                Dim lst As List(Of eBOOK.EntityObjects.CLS_TabEstInfo) = oTableRecord.FindBy(m_newTable)
                If lst IsNot Nothing AndAlso lst.Count > 0 Then
                    ' A record whose fourth field and fourth header are both empty is upgraded:
                    ' its first three columns, code, table name and id are copied, and num_doc is
                    ' added as the fourth column titled Folio. If either fourth slot already has
                    ' text, the record is left unchanged and its Id is returned.
                    If String.IsNullOrEmpty(lst(0).Field4) AndAlso String.IsNullOrEmpty(lst(0).Header4) Then
                        With m_newTable
                            .Field1 = lst(0).Field1
                            .Field2 = lst(0).Field2
                            .Field3 = lst(0).Field3
                            .Field4 = "num_doc"

                            .Code = lst(0).Code
                            .Header1 = lst(0).Header1
                            .Header2 = lst(0).Header2
                            .Header3 = lst(0).Header3
                            .Header4 = "Folio"

                            .TableName = lst(0).TableName
                            .Id = lst(0).Id
                        End With
                        ' m_newTable carries the Description plus the values copied above; any
                        ' other property of lst(0) is not carried into the update. The result of
                        ' Update becomes this function's return value.
                        Return oTableRecord.Update(m_newTable)

                    Else
                        Return lst(0).Id
                    End If
                Else

                    Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA

                    With m_newTable
                        .Field1 = "RFC"
                        .Field2 = "NombreComercial"
                        .Field3 = "RazonSocial"
                        .Field4 = "num_doc"
                        ' The code is AF4- followed by the book id, so bookId 12 gives AF4-12. The
                        ' new record lists RFC, NombreComercial, RazonSocial and num_doc under the
                        ' headers set here, on the eClient header table resolved by CLS_MAESTRA.
                        .Code = "AF4-" & bookId
                        .Header1 = "RFC"
                        .Header2 = "Nombre Comercial"
                        .Header3 = "Razón Social"
                        .Header4 = "Folio"
                        .TableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
                    End With

                    ' The value returned by Insert becomes the function's result, as Update's does
                    ' on the branch above.
                    Return oTableRecord.Insert(m_newTable)
                End If


            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ' 10/12/2020 actualizar todos los clientes donde ya tienen relación contable ("cvecuentacontable") para que ya tengan el estatus 1
    Public Sub VerifyValidaCtaContable()
        ' Sets validactacontable = 1 on every client that has a non-empty cvectacontable and whose
        ' flag is NULL or already 1; rows whose flag holds any other value keep it. For example, a
        ' row with cvectacontable 4100 and a NULL flag becomes 1, while the same row with flag 0
        ' stays 0.
        Try

            Dim HeaderTableName As String
            Dim Query As String
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' isnull turns a NULL account into an empty string so it fails the <> '' test, and
            ' turns a NULL flag into 1 so it passes the flag test.
            Query = String.Format("update {0} set validactacontable = 1 where isnull(cvectacontable,'')  <> '' AND isnull(validactacontable,1) = 1", HeaderTableName)
            ExecuteNonQuery(Query)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Recupera los datos del Cliente a partir del RFC  y la Clave (Pudiendo ser o un folio del EBOO o una Clave de Cliente)
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <param name="IDCliente"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteByRfc(Rfc As String, IDCliente As Integer) As CLS_ClienteInfo
        ' In this Integer overload, IDCliente is matched against num_doc without quotes; Rfc ABC
        ' with IDCliente 15 gives where (Rfc='ABC')and(num_doc>0) and (num_doc=15). An IDCliente
        ' of zero or below can never match because of num_doc>0. Passing the folio as a String
        ' selects the NumeroDocumento overload instead, which quotes it.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and (num_doc={2})", HeaderTableName, Replace(Rfc, "'", "''"), IDCliente)
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ' ClaveCliente and ControlInterno both come from the ClaveCliente column here, and
                ' UsoCFDI, NumRegIdTrib and ResidenciaFiscal are read without a Contains check.
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim

                ClienteInfo.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                ClienteInfo.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim

                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
                ClienteInfo.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Recupera la información de un cliente, cuyo RFC y su Clave Coinciden
    ''' </summary>
    ''' <param name="Rfc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClienteByRfcClave(Rfc As String, ClaveCliente As String) As CLS_ClienteInfo
        ' Returns the first row matching both Rfc and the ClaveCliente column. The Integer
        ' overload below with the same name matches num_doc instead, so the static type of the
        ' second argument decides which runs: passing 7 selects num_doc = 7, while passing "7"
        ' selects ClaveCliente = '7'.
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and (ClaveCliente='{2}')", HeaderTableName, Replace(Rfc, "'", "''"), Replace(ClaveCliente, "'", "''"))
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                ClienteInfo.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                ClienteInfo.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim

                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If
                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If
                ClienteInfo.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Builds the same query text as GetClienteByRfc(Rfc, IDCliente As Integer) and uses the same
    ''' field mapping, so the two return identical results for identical arguments.
    ''' </summary>
    Public Function GetClienteByRfcClave(Rfc As String, ClaveCliente As Integer) As CLS_ClienteInfo
        Dim query As String
        Dim dt As New DataTable
        Dim HeaderTableName As String
        Dim ClienteInfo As CLS_ClienteInfo = Nothing
        Try
            Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA
            HeaderTableName = oMaestra.GetHeaderTableName(m_BookNamePrefix)
            query = String.Format("select * from {0} where (Rfc='{1}')and(num_doc>0) and (num_doc={2})", HeaderTableName, Replace(Rfc, "'", "''"), ClaveCliente)
            dt = ExecuteDatatable(query)

            ' recuperamos los datos del cliente
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ClienteInfo = New CLS_ClienteInfo
                ClienteInfo.Id = dt.Rows(0).Item("num_doc")
                ClienteInfo.Rfc = dt.Rows(0).Item("RFC").ToString.Trim
                ClienteInfo.RazonSocial = dt.Rows(0).Item("RazonSocial").ToString.Trim
                ClienteInfo.NombreComercial = dt.Rows(0).Item("NombreComercial").ToString.Trim

                ClienteInfo.DomicilioFical.Calle = dt.Rows(0).Item("Calle").ToString.Trim
                ClienteInfo.DomicilioFical.noExterior = dt.Rows(0).Item("NoExterior").ToString.Trim
                ClienteInfo.DomicilioFical.noInterior = dt.Rows(0).Item("NoInterior").ToString.Trim
                ClienteInfo.DomicilioFical.Referencia = dt.Rows(0).Item("Referencia").ToString.Trim
                ClienteInfo.DomicilioFical.Colonia = dt.Rows(0).Item("Colonia").ToString.Trim
                ClienteInfo.DomicilioFical.Localidad = dt.Rows(0).Item("Localidad").ToString.Trim
                ClienteInfo.DomicilioFical.Municipio = dt.Rows(0).Item("Municipio").ToString.Trim
                ClienteInfo.DomicilioFical.Estado = dt.Rows(0).Item("Estado").ToString.Trim
                ClienteInfo.DomicilioFical.Pais = dt.Rows(0).Item("Pais").ToString.Trim
                ClienteInfo.DomicilioFical.CodigoPostal = dt.Rows(0).Item("CodigoPostal").ToString.Trim

                ClienteInfo.Telefono = dt.Rows(0).Item("Telefono").ToString.Trim
                ClienteInfo.Fax = dt.Rows(0).Item("Fax").ToString.Trim
                ClienteInfo.Email = dt.Rows(0).Item("Email").ToString.Trim
                ClienteInfo.Web = dt.Rows(0).Item("Web").ToString.Trim

                ClienteInfo.Observaciones = dt.Rows(0).Item("Observaciones").ToString.Trim
                ClienteInfo.ClaveCliente = dt.Rows(0).Item("ClaveCliente").ToString.Trim
                ClienteInfo.NumRegIdTrib = dt.Rows(0).Item("NumRegIdTrib").ToString.Trim
                ClienteInfo.ResidenciaFiscal = dt.Rows(0).Item("ResidenciaFiscal").ToString.Trim
                ClienteInfo.ControlInterno = dt.Rows(0).Item("ClaveCliente").ToString.Trim

                If dt.Columns.Contains("NumCopias") Then
                    ClienteInfo.CopiasFactura = Convert.ToInt32(Val(dt.Rows(0).Item("NumCopias").ToString.Trim))
                End If

                If dt.Columns.Contains("CveCtaContable") Then
                    ClienteInfo.CveCtaContable = dt.Rows(0).Item("CveCtaContable").ToString.Trim
                End If

                ClienteInfo.UsoCFDI = dt.Rows(0).Item("UsoCFDI").ToString.Trim
            End If

            Return ClienteInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Repositions fields of the client book's template. Each call passes a field name, an X
    ''' coordinate, a Y coordinate and a width to FieldFormat, which updates the matching field if
    ''' one exists. Fields are processed in order, so a failure stops the list with the earlier
    ''' fields already saved. The exception is then rethrown as a new Exception carrying only its
    ''' message.
    ''' </summary>
    Public Sub UpdateFieldsClient()
        Try

            ' The arguments after each name are X, Y and width, in that order; names absent from
            ' the template are skipped by FieldFormat without error.
            FieldFormat("ResidenciaFiscal", 600, 20, 150)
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
            FieldFormat("ClaveCliente", 325, 0, 112)
            FieldFormat("ClaveProveedor", 600, 0, 112)
            FieldFormat("NumCtaPago", 900, 230, 150)
            FieldFormat("cxpFormaPago", 901, 250, 150)
            FieldFormat("CveDeptoContableExtra", 892, 270, 150)
            FieldFormat("CveCtaContableExtra", 885, 290, 150)
            ' Several calls pass X 0; FieldFormat stores each coordinate and width exactly as
            ' given, without any range check.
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

            ' 12/DIC/2017 Cambios de layout tal y como viene el ClasicOne
            FieldFormat("Web", 0, 340, 437)
            FieldFormat("Observaciones", 0, 360, 437)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the field named NameFIeld in section E of the eClient book's template and, when found,
    ''' writes the new X, Y and width and saves it. If no field matches, nothing changes and no
    ''' error is raised. The book is fetched again on every call, so UpdateFieldsClient performs one
    ''' GetBook and one template search per field.
    ''' </summary>
    Private Sub FieldFormat(NameFIeld As String, Coord_x As Integer, Coord_y As Integer, Width As Integer)
        Try
            Dim oBok As New eBOOK.BusinessLayer.CLS_Book
            ' ObjBok is used without a Nothing check; if the book cannot be loaded, reading
            ' TemplateId throws, and the error surfaces as FieldFormat: followed by the message.
            Dim ObjBok As CLS_BookInfo = oBok.GetBook(m_BookNamePrefix)
            Dim obj As New CLS_Template_Fields
            obj.FieldName = NameFIeld
            obj.SectionType = "E"c
            obj.TemplateId = ObjBok.TemplateId

            ' The probe object carries FieldName, SectionType and TemplateId as search criteria;
            ' when several fields match, only the first is updated.
            Dim lstfields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(obj)
            If Not lstfields Is Nothing AndAlso lstfields.Count > 0 Then
                ' obj is replaced by the found instance so that Save writes to the stored field
                ' rather than to the probe built above.
                obj = lstfields.Item(0)
                obj.Coord_X = Coord_x
                obj.Coord_Y = Coord_y
                obj.Width = Width
                obj.Save()
            End If

        Catch ex As Exception
            ' The message gets a FieldFormat: prefix and the original exception is kept as
            ' InnerException, although UpdateFieldsClient rewraps it with the message only.
            Throw New Exception(String.Format("FieldFormat: {0}", ex.Message), ex)
        End Try
    End Sub
    ''' <summary>
    '''  Regresa el id del catálogo BINDING para poder relacionar conceptos con clientes.
    ''' </summary>
    ''' <param name="FieldName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBindingClient(FieldName As String, FieldDescription As String) As Integer
        ' Asks CLS_TAB_EST for the binding id tied to the eClient book and the given field name
        ' and description. The method is Shared and uses no instance state, so it needs no
        ' CLS_ClienteDAO object.
        Dim oTable As New eBOOK.DataLayer.CLS_TAB_EST
        Return oTable.GetBindingId(m_BookNamePrefix, FieldName, FieldDescription)
    End Function

    ' 30/MAY/2018 buscar el RFC default para el "PUBLICO EN GENERAL" y si no existe crearlo, incluyendo tambien al cliente extranjero
    Public Shared Sub VerifyDefaultClients()
        ' Seeds two placeholder clients through the default-books DAL: first RFC XAXX010101000
        ' named PUBLICO EN GENERAL, then RFC XEXX010101000 named Clientes Extranjeros. Each is
        ' searched by RFC alone and inserted only when nothing comes back, so repeated calls add
        ' no second copy as long as FindBy matches on RFC.
        Try
            ' This path uses the DefaultBooks CLS_ClientInfo and CLS_ClientDAL types rather than
            ' CLS_ClienteInfo and the queries of this class, so the insert follows that DAL's own
            ' column mapping.
            Dim DefaultClientInfo = New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo() With {.RFC = "XAXX010101000"}
            Dim ClientDAL As New eBOOK.DataLayer.DefaultBooks.CLS_ClientDAL()

            Dim lst As List(Of eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) = ClientDAL.FindBy(DefaultClientInfo)

            ' Nothing and an empty list are both treated as not found.
            If lst Is Nothing OrElse lst.Count <= 0 Then
                Dim clientinfo As New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                With clientinfo
                    ' Address fields get a single dot and CodigoPostal gets 0 as filler; only the
                    ' names, RFC and fiscal codes carry specific values.
                    .Calle = "."
                    .CodigoPostal = 0
                    .Colonia = "."
                    .Estado = "."
                    .Localidad = "."
                    .Municipio = "."
                    .NoExterior = "."
                    .NoInterior = "."
                    .NombreComercial = "PUBLICO EN GENERAL"
                    .Pais = "."
                    .RazonSocial = "PUBLICO EN GENERAL"
                    .Referencia = "."
                    .RFC = "XAXX010101000"
                    .RegimenFiscalReceptor = "616"   ' se especifica a quien corresponda la factura
                    .UsoCFDI = "S01"
                End With
                ClientDAL.Insert(clientinfo)
            End If

            ' The second check reuses ClientDAL and lst with a new search entity that again
            ' carries only the RFC.
            DefaultClientInfo = New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo() With {.RFC = "XEXX010101000"}
            lst = ClientDAL.FindBy(DefaultClientInfo)
            If lst Is Nothing OrElse lst.Count <= 0 Then
                Dim clientinfo As New eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo()
                ' Unlike the first record, this one sets no UsoCFDI, so that property keeps
                ' whatever default the DefaultBooks entity has.
                With clientinfo
                    .Calle = "."
                    .CodigoPostal = 0
                    .Colonia = "."
                    .Estado = "."
                    .Localidad = "."
                    .Municipio = "."
                    .NoExterior = "."
                    .NoInterior = "."
                    .NombreComercial = "Clientes Extranjeros"
                    .Pais = "."
                    .RazonSocial = "Clientes Extranjeros"
                    .Referencia = "."
                    .RFC = "XEXX010101000"
                    .RegimenFiscalReceptor = "616"   ' se especifica a quien corresponda la factura
                End With
                ClientDAL.Insert(clientinfo)
            End If
        Catch ex As Exception
            ' The method name is put in front of the message, which is written to the console and
            ' then rethrown as a new Exception carrying that text only.
            Dim msg As String = String.Format("CLS_ClienteDAO.VerifyDefaultClients: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

#End Region

#End Region


End Class
