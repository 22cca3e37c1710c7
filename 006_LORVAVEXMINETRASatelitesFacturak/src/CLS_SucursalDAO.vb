' Reads, extends and wires up lookups for branch records kept in the book identified by
' m_BookNamePrefix. The read methods resolve that book's header table, select only rows with
' num_doc greater than zero, and map each row to a CLS_SurcursalInfo, turning DBNull columns into
' empty strings. CheckFields makes sure the table and the template describe the same set of branch
' fields. The help methods register lookup helps over that table. GetSucursalByUserHelp relies on
' GetFilterByUser to save a filter restricting the lookup to a given list of branch names. Every
' query uses the ConnectionString inherited from the base data object.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.Procnasa.DataAccess

''' <summary>
''' ConnectionString, GetHeaderTableSchema and CheckFieldinTemplate are not declared here, so they
''' come from CLS_BaseDataObject. Every method builds its own helper objects, so no state is kept
''' between calls.
''' </summary>
Public Class CLS_SucursalDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' This value is the single key for the book. Table names, the configuration row in
    ''' dbconf_bloq, the book id and the template id are all looked up from it, so changing it
    ''' points every method at a different book.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Sucursales"

    ''' <summary>
    ''' This is the help description used for the shared lookup. The per-user variant appends "-"
    ''' and the user name, so both kinds can be told apart by description.
    ''' </summary>
    Private Const SucursalHelp As String = "AYUDA-eFactSucursal"
    Private Const BindingSucursal As String = "Binding-eFactSucursal"

    ''' <summary>
    ''' This property returns the same value as m_BookNamePrefix. Callers may use either one; both
    ''' reach the same book.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property


    ''' <summary>
    ''' Returns the branch whose num_doc equals SucursalId, or Nothing when no row matches. Because
    ''' the query also requires num_doc&gt;0, an id of 0 or less always yields Nothing. If several
    ''' rows share the id, only the first returned row is mapped.
    ''' </summary>
    Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
        Try
            Dim _sucursalInfo As CLS_SurcursalInfo = Nothing
            Dim dt As DataTable
            Dim sqlsucursal As String
            Dim dr As DataRow
            ' The physical table name is resolved at run time from the book prefix, so queries
            ' never hard-code it.
            Dim TableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(CLS_SucursalDAO.m_BookNamePrefix)

            ' The num_doc>0 condition also excludes rows whose num_doc is NULL. That is why the
            ' mapping below can assign num_doc directly without a DBNull check.
            sqlsucursal = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", TableName, SucursalId.ToString)
            dt = SqlHelper.ExecuteDatatable(sqlsucursal, Me.ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                dr = dt.Rows.Item(0)

                _sucursalInfo = New CLS_SurcursalInfo
                _sucursalInfo.Id = dr.Item("num_doc")
                ' IIf evaluates both branches and returns Object, so the value is converted on
                ' assignment. A NULL Nombre becomes "" rather than throwing. The same pattern is
                ' repeated for every text column below.
                _sucursalInfo.Nombre = IIf(Not IsDBNull(dr.Item("Nombre")), dr.Item("Nombre"), "")
                _sucursalInfo.Rfc = IIf(Not IsDBNull(dr.Item("Rfc")), dr.Item("Rfc"), "")
                _sucursalInfo.Calle = IIf(Not IsDBNull(dr.Item("Calle")), dr.Item("Calle"), "")
                _sucursalInfo.NoExterior = IIf(Not IsDBNull(dr.Item("NoExterior")), dr.Item("NoExterior"), "")
                _sucursalInfo.NoInterior = IIf(Not IsDBNull(dr.Item("NoInterior")), dr.Item("NoInterior"), "")
                _sucursalInfo.Colonia = IIf(Not IsDBNull(dr.Item("Colonia")), dr.Item("Colonia"), "")
                _sucursalInfo.Referencia = IIf(Not IsDBNull(dr.Item("Referencia")), dr.Item("Referencia"), "")
                _sucursalInfo.Localidad = IIf(Not IsDBNull(dr.Item("Localidad")), dr.Item("Localidad"), "")
                _sucursalInfo.Municipio = IIf(Not IsDBNull(dr.Item("Municipio")), dr.Item("Municipio"), "")
                _sucursalInfo.Estado = IIf(Not IsDBNull(dr.Item("Estado")), dr.Item("Estado"), "")

                _sucursalInfo.Pais = IIf(Not IsDBNull(dr.Item("Pais")), dr.Item("Pais"), "")
                _sucursalInfo.CodigoPostal = IIf(Not IsDBNull(dr.Item("CodigoPostal")), dr.Item("CodigoPostal"), "")
                _sucursalInfo.Telefono = IIf(Not IsDBNull(dr.Item("Telefono")), dr.Item("Telefono"), "")
                _sucursalInfo.LugarExpedicion = IIf(Not IsDBNull(dr.Item("LugarExpedicion")), dr.Item("LugarExpedicion"), "")
                _sucursalInfo.ZonaHoraria = IIf(Not IsDBNull(dr.Item("ZonaHoraria")), dr.Item("ZonaHoraria"), "")
            End If
            ' This stays Nothing when the query returned no table or no rows.
            Return _sucursalInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Maps every row returned by GetSucursalesTable into a list, in the order the table returns
    ''' them. With no rows, or a Nothing table, it returns an empty list rather than Nothing, so
    ''' callers can iterate without a null check.
    ''' </summary>
    Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
        Try
            Dim sucursalfound As CLS_SurcursalInfo
            Dim sucursalesfound As New List(Of CLS_SurcursalInfo)
            Dim dtsucursales As DataTable
            dtsucursales = Me.GetSucursalesTable
            If Not dtsucursales Is Nothing AndAlso dtsucursales.Rows.Count > 0 Then
                For Each dr As DataRow In dtsucursales.Rows
                    sucursalfound = New CLS_SurcursalInfo
                    ' This assignment is safe from DBNull because GetSucursalesTable filters on
                    ' num_doc>0.
                    sucursalfound.Id = dr.Item("num_doc")
                    sucursalfound.Nombre = IIf(Not IsDBNull(dr.Item("Nombre")), dr.Item("Nombre"), "")
                    sucursalfound.Rfc = IIf(Not IsDBNull(dr.Item("Rfc")), dr.Item("Rfc"), "")
                    sucursalfound.Calle = IIf(Not IsDBNull(dr.Item("Calle")), dr.Item("Calle"), "")
                    sucursalfound.NoExterior = IIf(Not IsDBNull(dr.Item("NoExterior")), dr.Item("NoExterior"), "")
                    sucursalfound.NoInterior = IIf(Not IsDBNull(dr.Item("NoInterior")), dr.Item("NoInterior"), "")
                    sucursalfound.Colonia = IIf(Not IsDBNull(dr.Item("Colonia")), dr.Item("Colonia"), "")
                    sucursalfound.Referencia = IIf(Not IsDBNull(dr.Item("Referencia")), dr.Item("Referencia"), "")
                    sucursalfound.Localidad = IIf(Not IsDBNull(dr.Item("Localidad")), dr.Item("Localidad"), "")
                    sucursalfound.Municipio = IIf(Not IsDBNull(dr.Item("Municipio")), dr.Item("Municipio"), "")
                    sucursalfound.Estado = IIf(Not IsDBNull(dr.Item("Estado")), dr.Item("Estado"), "")

                    sucursalfound.Pais = IIf(Not IsDBNull(dr.Item("Pais")), dr.Item("Pais"), "")
                    sucursalfound.CodigoPostal = IIf(Not IsDBNull(dr.Item("CodigoPostal")), dr.Item("CodigoPostal"), "")
                    sucursalfound.Telefono = IIf(Not IsDBNull(dr.Item("Telefono")), dr.Item("Telefono"), "")
                    sucursalfound.LugarExpedicion = IIf(Not IsDBNull(dr.Item("LugarExpedicion")), dr.Item("LugarExpedicion"), "")
                    sucursalfound.ZonaHoraria = IIf(Not IsDBNull(dr.Item("ZonaHoraria")), dr.Item("ZonaHoraria"), "")

                    sucursalesfound.Add(sucursalfound)
                Next
            End If
            Return sucursalesfound
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw rows of all branches with num_doc greater than zero. GetSucursales depends
    ''' on this for its mapping, so the column names selected here must keep matching the ones read
    ''' there.
    ''' </summary>
    Public Function GetSucursalesTable() As DataTable
        Try
            Dim sqlsucursal As String
            Dim dt As DataTable
            Dim TableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(CLS_SucursalDAO.m_BookNamePrefix)

            sqlsucursal = String.Format("select * from {0} where (num_doc>0)", TableName)
            dt = SqlHelper.ExecuteDatatable(sqlsucursal, Me.ConnectionString)
            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Brings the branch book's schema and template up to date. For each expected field, it appends
    ''' a column definition to CampoNuevo when the header table lacks that column, and it ensures a
    ''' template field entry exists. At the end, one ALTER TABLE adds all the missing columns
    ''' together. The template entries are checked even when the column already exists, so a table
    ''' with all columns can still gain missing template entries.
    ''' </summary>
    Public Function CheckFields() As Integer
        Dim _dataObject As Object = New CLS_BaseDataObject
        Dim dSchema As DataTable
        Dim CampoNuevo As String
        Dim Sql As String
        Dim Cve_Doc As Integer
        Dim CampoNombre As String
        Dim CampoTipo As String
        Dim CampoDesc As String
        Dim Idx_Tab As Integer
        Dim o_Dato As Integer = 0
        Try
            _dataObject = New CLS_BaseDataObject
            ' The schema is read before any change, so the Contains checks below compare against
            ' the table as it was when the call started.
            dSchema = GetHeaderTableSchema(CLS_SucursalDAO.m_BookNamePrefix)

            Sql = String.Format("select cve_doc from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", CLS_SucursalDAO.m_BookNamePrefix)
            ' Cve_Doc is taken from the active dbconf_bloq row whose des_bloq equals the book
            ' prefix. It is used as both the document key and the template key for the field
            ' entries below.
            Cve_Doc = _dataObject.ExecuteScalar(Sql, Nothing, Nothing)

            CampoNuevo = ""
            ' Nothing is changed unless the schema has columns and an active configuration row was
            ' found, that is, Cve_Doc greater than 0.
            If Not dSchema Is Nothing AndAlso dSchema.Columns.Count > 0 AndAlso Cve_Doc > 0 Then
                ' Idx_Tab counts the fields in order: Nombre is 0, RFC is 1, and so on, up to
                ' ZonaHoraria at 13. It is passed to the template so each field gets its own
                ' position.
                Idx_Tab = 0

                'Agrega los campos al documento

                CampoNombre = "Nombre"
                CampoTipo = String.Format("[{0}] varchar (40)", CampoNombre)
                CampoDesc = "Nombre o descripción de la sucursal."
                ' The IIf prefixes ", " only after the first missing column. If Nombre and RFC are
                ' both missing, CampoNuevo becomes "[Nombre] varchar (40), [RFC] varchar(20)".
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)

                Dim CampoBuscado As New CLS_DOC_GRL01
                With CampoBuscado

                    .Nombre = CampoNombre
                    .Cve_Doc = Cve_Doc
                    ' The field is looked up by name and document key first. The insert below then
                    ' runs only when no matching entry exists, so calling CheckFields again does
                    ' not duplicate the Nombre field.
                    Dim Campos() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(CampoBuscado)
                    If Campos Is Nothing OrElse Campos.Length = 0 Then
                        ' Nombre is the first field, with Idx_Tab 0, so Coord_Y is 0*20 = 0 and
                        ' the Idx_Tab set below is 0*4 = 0. Its Longitud of 40 mirrors the
                        ' varchar(40) column.
                        With New CLS_DOC_GRL01 With {.CmpBase = "1", .Coord_Y = Idx_Tab * 20}
                            .Cve_Doc = Cve_Doc
                            .Dato_Gen = CampoNombre
                            .Documentacion = CampoDesc
                            .Idx_Tab = Idx_Tab * 4
                            .Longitud = 40
                            .Nombre = CampoNombre
                            .O_Dato = "1"
                            .Plantilla = Cve_Doc
                            .Tipo_Sec = "E"
                            .Width = 112
                            .O_Dato = "1"
                            .C_Dato = enumCDato.Normal
                            .Insert()
                        End With
                    End If
                End With

                ' Only the RFC call passes this o_Dato value; every later field passes 0.
                o_Dato = CDato.Normal
                Idx_Tab += 1
                CampoNombre = "RFC"
                CampoTipo = String.Format("[{0}] varchar(20)", CampoNombre)
                CampoDesc = "RFC."
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                ' In this and the following calls, the first number after the description matches
                ' the varchar length in CampoTipo; for RFC that is 20 for varchar(20).
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 20, 112, True, o_Dato, "0")

                Idx_Tab += 1
                CampoNombre = "Calle"
                CampoTipo = String.Format("[{0}] varchar(80)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 80, 400, True, 0, "0")

                Idx_Tab += 1
                CampoNombre = "NoExterior"
                CampoTipo = String.Format("[{0}] varchar(30)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                ' NoExterior uses the shorter CheckFieldinTemplate overload, passing only the
                ' index, type, name, document key, description and the length 30.
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, Cve_Doc, CampoDesc, 30)

                Idx_Tab += 1
                CampoNombre = "NoInterior"
                CampoTipo = String.Format("[{0}] varchar(30)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 30, 112, False, 0, "0")

                Idx_Tab += 1
                CampoNombre = "Referencia"
                CampoTipo = String.Format("[{0}] varchar(60)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 60, 400, False, 0, "0")

                Idx_Tab += 1
                CampoNombre = "Colonia"
                CampoTipo = String.Format("[{0}] varchar(80)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 80, 400, True, 0, "0")

                Idx_Tab += 1
                CampoNombre = "Localidad"
                CampoTipo = String.Format("[{0}] varchar(60)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 60, 200, False, 0, "0")


                Idx_Tab += 1
                CampoNombre = "Municipio"
                CampoTipo = String.Format("[{0}] varchar(60)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 60, 200, True, 0, "0")

                Idx_Tab += 1
                CampoNombre = "Estado"
                CampoTipo = String.Format("[{0}] varchar(60)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 60, 200, True, 0, "0")

                Idx_Tab += 1
                CampoNombre = "Pais"
                CampoTipo = String.Format("[{0}] varchar(60)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 60, 200, True, 0, "0")

                Idx_Tab += 1
                CampoNombre = "CodigoPostal"
                CampoTipo = String.Format("[{0}] varchar(10)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 10, 112, True, 0, "0")

                Idx_Tab += 1
                CampoNombre = "Telefono"
                CampoTipo = String.Format("[{0}] varchar(20)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 20, 112, False, 0, "0")

                Idx_Tab += 1
                CampoNombre = "LugarExpedicion"
                CampoTipo = String.Format("[{0}] nvarchar(1000)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                ' LugarExpedicion is the only field besides ZonaHoraria declared as nvarchar. Its
                ' length argument of 1000 again mirrors nvarchar(1000).
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 1000, 350, False, 0, "0")

                Idx_Tab += 1
                CampoNombre = "ZonaHoraria"
                CampoTipo = String.Format("[{0}] nvarchar(300)", CampoNombre)
                CampoDesc = ""
                If Not dSchema.Columns.Contains(CampoNombre) Then CampoNuevo &= IIf(CampoNuevo.Trim = "", CampoTipo, ", " & CampoTipo)
                CheckFieldinTemplate(Idx_Tab, FieldType.Texto, CampoNombre, CampoNombre, Cve_Doc, CampoDesc, 300, 300, False, 0, "0")
                'Agrega los campos Nuevos a la base de datos
                If CampoNuevo.Trim <> "" Then
                    ' This block runs only when at least one column was missing. A fully
                    ' up-to-date table therefore issues no ALTER statement.
                    With New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                        ' Agrega el Campo Nuevo a la Tabla
                        Sql = String.Format("alter table {0} add {1}", .GetHeaderTableName(CLS_SucursalDAO.m_BookNamePrefix), CampoNuevo)
                        ' All missing columns go into a single statement, for example "alter table
                        ' T add [Nombre] varchar (40), [RFC] varchar(20)".
                        _dataObject.ExecuteNonQuery(Sql, Nothing, Nothing)
                    End With

                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the shared branch lookup help, creating it on first use. It returns 0 when
    ''' the book id resolved from the prefix is not positive. An existing help is matched only by
    ''' its Description, so the code, columns and table set below apply only when the help is first
    ''' inserted.
    ''' </summary>
    Public Function GetSucursalHelp() As Integer
        Try
            Dim book_id As Integer
            Dim help As CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim helpInfo As eBook.EntityObjects.CLS_TabEstInfo
            Dim existingSucursalHelps As List(Of eBook.EntityObjects.CLS_TabEstInfo)
            Dim TableName As String
            Dim help_id As Integer = 0

            book_id = New eBOOK.DataLayer.CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(CLS_SucursalDAO.m_BookNamePrefix)
            If book_id > 0 Then
                help = New eBook.DataLayer.CLS_HELP
                helpInfo = New eBook.EntityObjects.CLS_TabEstInfo
                helpInfo.Description = SucursalHelp
                existingSucursalHelps = help.FindBy(helpInfo)

                If Not existingSucursalHelps Is Nothing AndAlso existingSucursalHelps.Count > 0 Then
                    ' When several helps share the description, the first one returned is reused.
                    help_id = existingSucursalHelps(0).Id
                Else

                    TableName = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(CLS_SucursalDAO.BookName)

                    helpInfo.Field1 = "nombre"
                    helpInfo.Field2 = "municipio"
                    helpInfo.Field3 = "estado"
                    ' The help code combines a fixed prefix with the book id; a book id of 12
                    ' gives "AF4-12".
                    helpInfo.Code = "AF4-" & book_id
                    helpInfo.Header1 = "Sucursal"
                    helpInfo.Header2 = "Municipio"
                    helpInfo.Header3 = "Estado"
                    helpInfo.TableName = TableName
                    help_id = help.Insert(helpInfo)
                End If
            End If
            Return help_id
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Delegates to CLS_TAB_EST.GetBindingId with this book's name, passing the field name and
    ''' description through unchanged.
    ''' </summary>
    Public Function GetBindingSucursal(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        Return New CoreFoundation.eBook.DataLayer.CLS_TAB_EST().GetBindingId(CLS_SucursalDAO.BookName, FieldName, FieldDescription)
    End Function
    ''' <summary>
    ''' Builds a user-specific branch lookup limited to SucursalesList. Each call first deletes
    ''' every help already stored under the user's description, then inserts a new one. The returned
    ''' id therefore changes on every call, and callers must use the new value. It returns 0 when no
    ''' book id is found.
    ''' </summary>
    Public Function GetSucursalByUserHelp(ByVal User As String, ByVal SucursalesList As List(Of String)) As Integer
        Try
            Dim book_id As Integer
            Dim help As CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim helpInfo As eBook.EntityObjects.CLS_TabEstInfo
            Dim existingPaymethodHelps As List(Of eBook.EntityObjects.CLS_TabEstInfo)
            Dim TableName As String
            Dim help_id As Integer = 0

            book_id = New eBOOK.DataLayer.CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(CLS_SucursalDAO.m_BookNamePrefix)
            If book_id > 0 Then
                help = New eBook.DataLayer.CLS_HELP
                helpInfo = New eBook.EntityObjects.CLS_TabEstInfo
                ' For user "u1" the description becomes "AYUDA-eFactSucursal-u1". helpInfo keeps
                ' this description when it is inserted below, so the next call finds and deletes
                ' this help.
                helpInfo.Description = CLS_SucursalDAO.SucursalHelp & "-" & User
                existingPaymethodHelps = help.FindBy(helpInfo)

                If Not existingPaymethodHelps Is Nothing AndAlso existingPaymethodHelps.Count > 0 Then
                    For Each hlp As eBook.EntityObjects.CLS_TabEstInfo In existingPaymethodHelps
                        help.Delete(hlp.Id)
                    Next
                End If
                TableName = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(CLS_SucursalDAO.m_BookNamePrefix)

                helpInfo.Field1 = "nombre"
                helpInfo.Field2 = "municipio"
                helpInfo.Field3 = "estado"
                ' With book id 12 and user "u1", the code is "AF4-12-u1", keeping per-user helps
                ' distinct from the shared one.
                helpInfo.Code = "AF4-" & book_id & "-" & User
                helpInfo.Header1 = "Sucursal"
                helpInfo.Header2 = "Municipio"
                helpInfo.Header3 = "Estado"
                helpInfo.TableName = TableName
                ' The filter is saved, or updated, before the help is inserted, so the help always
                ' references a filter id returned by GetFilterByUser.
                helpInfo.FilterId = Me.GetFilterByUser(User, SucursalesList)
                help_id = help.Insert(helpInfo)
            End If
            Return help_id
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Saves a template filter restricting the branch book to the names in SucursalesList and
    ''' returns the result of Save. The filter is identified by a description built from the user
    ''' name and template id. An existing filter with that description keeps its id, so repeated
    ''' calls for the same user and book update one filter instead of adding new ones.
    ''' </summary>
    Public Function GetFilterByUser(ByVal User As String, ByVal SucursalesList As List(Of String)) As Integer
        Try
            Dim filter As eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            Dim filters As List(Of eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters)
            Dim TemplateId As Integer

            Dim SelectionFilter As String
            Dim filterDet As CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail

            ' The template id is read from the book registered under the prefix. It appears in
            ' both the filter description and the TemplateId saved below.
            TemplateId = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook(CLS_SucursalDAO.m_BookNamePrefix).TemplateId

            filter = New eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters
            filter.FilterDescription = "Solo Sucursales Para Usuario: " & User & " Book: " & TemplateId.ToString
            filters = CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_TemplateFilters.FindBy(filter)
            If Not filters Is Nothing AndAlso filters.Count > 0 Then
                ' The user's saved filter keeps its id, so Save below replaces it.
                filter.FilterId = filters(0).FilterId
            End If

            SelectionFilter = ""
            'CREAR EL FILTRO
            For iv = 0 To SucursalesList.Count - 1
                ' Single quotes in each name are doubled before being placed in the literal, so
                ' O'Hara becomes 'O''Hara'. For ["A","B"] the loop produces "( [Nombre]='A' ) OR (
                ' [Nombre]='B' )". An empty list leaves SelectionFilter as "".
                SelectionFilter &= "( [Nombre]='" + SucursalesList(iv).ToString.Replace("'", "''") + "' )"
                If iv < SucursalesList.Count - 1 Then SelectionFilter &= " OR "
            Next

            If Not filters Is Nothing AndAlso filters.Count > 0 Then
                If Not filter.FilterCollection Is Nothing Then filter.FilterCollection.Clear()
            End If


            ' The detail list is always replaced with a fresh one. The saved filter then holds
            ' exactly one detail per name in SucursalesList and none from an earlier save.
            filter.FilterCollection = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)
            For iv = 0 To SucursalesList.Count - 1 Step 1

                filterDet = New CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail
                ' Variables are numbered from 1, so the details for a two-name list are @ftro1 and
                ' @ftro2. Each is joined with OR and compares Nombre with "=", matching the text
                ' built in SelectionFilter.
                filterDet.VariableName = "@ftro" & (iv + 1).ToString
                filterDet.Concatena = "OR"
                filterDet.FieldName = "Nombre"
                filterDet.FieldDescription = "Nombre"
                filterDet.FieldBookType = "TEXTO"
                filterDet.SectionType = "E"
                filterDet.Operator = "="
                filterDet.DefValue = SucursalesList(iv)
                filter.FilterCollection.Add(filterDet)

            Next
            ' TemplateId and FilterSelection are set last, just before Save, so both reflect this
            ' call's list.
            filter.TemplateId = TemplateId
            filter.FilterSelection = SelectionFilter

            Return filter.Save
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the num_doc of some existing branch with a positive number, whichever row the server
    ''' returns first. When the table has no such row, or the value is not numeric, execution
    ''' reaches End Function without a Return, so the Integer default 0 is returned.
    ''' </summary>
    Public Function GetDocumentNumber() As Integer
        Dim dt As DataTable
        Dim sql As String
        Dim scalar As Object

        Dim TableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(CLS_SucursalDAO.m_BookNamePrefix)
        'Obtiene una Sucursal con Numero de Documento Valido
        sql = String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName)
        scalar = SqlHelper.ExecuteScalar(sql, ConnectionString)

        ' The value must be non-Nothing, numeric and greater than 0 before it is converted and
        ' returned.
        If Not scalar Is Nothing AndAlso IsNumeric(scalar) AndAlso CType(scalar, Integer) > 0 Then
            Return CType(scalar, Integer)
        End If
    End Function
End Class
