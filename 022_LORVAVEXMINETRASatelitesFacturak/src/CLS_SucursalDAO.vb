' Reads and maintains branch records kept in a header table whose name is resolved at run time
' from the book prefix through CLS_MAESTRA.GetHeaderTableName. The read methods select rows with
' num_doc above zero and copy each row's columns into CLS_SurcursalInfo, turning database nulls
' into empty strings. CheckFields compares the table schema with the expected branch columns,
' makes sure each one has a template entry, and adds all missing columns with one ALTER TABLE
' statement. The lookup methods register help entries against the book id. The per-user lookup
' first saves a template filter through GetFilterByUser and then links the new lookup to that
' filter.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Public Class CLS_SucursalDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Book prefix that keys everything here: the header table name, the dbconf_bloq row, the book
    ''' id, the book's template and the binding lookup.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Sucursales"
    ''' <summary>
    ''' Description used by GetSucursalHelp to find or create the shared lookup;
    ''' GetSucursalByUserHelp writes the same text inline and appends "-" and the user.
    ''' </summary>
    Private Const SucursalHelp As String = "AYUDA-eFactSucursal"
    Private Const BindingSucursal As String = "Binding-eFactSucursal"

    ''' <summary>
    ''' Returns the prefix unchanged, so BookName and m_BookNamePrefix give the same value in the
    ''' calls below.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns the branch whose num_doc equals SucursalId, or Nothing when no row matches. An id of
    ''' zero or below never matches because the query also requires num_doc &gt; 0. When several
    ''' rows match, only the first row the DataTable returns is mapped.
    ''' </summary>
    Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
        Try
            Dim tmpEntity As CLS_SurcursalInfo = Nothing
            Dim tmpMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = tmpMaestra.GetHeaderTableName(m_BookNamePrefix)
            ' The id is an Integer formatted into the SQL text, so SucursalId 5 gives "where
            ' (num_doc>0)and(num_doc=5)".
            Dim Qry As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1})", _
                                              TableName, SucursalId.ToString)
            Dim Data As DataTable = SqlHelper.ExecuteDatatable(Qry, ConnectionString)
            If Not Data Is Nothing AndAlso Data.Rows.Count > 0 Then
                Dim Row As DataRow = Data.Rows(0)
                tmpEntity = New CLS_SurcursalInfo
                ' num_doc is converted with CInt, while every other column goes through the same
                ' null-to-empty-string pattern.
                tmpEntity.Id = CInt(Row("num_doc"))
                ' IIf evaluates both arguments, so Row("Nombre") is read even when it holds
                ' DBNull; only the chosen value is assigned, and "" replaces the null.
                tmpEntity.Nombre = IIf(Not IsDBNull(Row("Nombre")), Row("Nombre"), "")
                tmpEntity.Rfc = IIf(Not IsDBNull(Row("Rfc")), Row("Rfc"), "")
                tmpEntity.Calle = IIf(Not IsDBNull(Row("Calle")), Row("Calle"), "")
                tmpEntity.NoExterior = IIf(Not IsDBNull(Row("NoExterior")), Row("NoExterior"), "")
                tmpEntity.NoInterior = IIf(Not IsDBNull(Row("NoInterior")), Row("NoInterior"), "")
                tmpEntity.Colonia = IIf(Not IsDBNull(Row("Colonia")), Row("Colonia"), "")
                tmpEntity.Referencia = IIf(Not IsDBNull(Row("Referencia")), Row("Referencia"), "")
                tmpEntity.Localidad = IIf(Not IsDBNull(Row("Localidad")), Row("Localidad"), "")
                tmpEntity.Municipio = IIf(Not IsDBNull(Row("Municipio")), Row("Municipio"), "")
                tmpEntity.Estado = IIf(Not IsDBNull(Row("Estado")), Row("Estado"), "")
                tmpEntity.Pais = IIf(Not IsDBNull(Row("Pais")), Row("Pais"), "")
                tmpEntity.CodigoPostal = IIf(Not IsDBNull(Row("CodigoPostal")), Row("CodigoPostal"), "")
                tmpEntity.Telefono = IIf(Not IsDBNull(Row("Telefono")), Row("Telefono"), "")
                tmpEntity.LugarExpedicion = IIf(Not IsDBNull(Row("LugarExpedicion")), Row("LugarExpedicion"), "")
                tmpEntity.ZonaHoraria = IIf(Not IsDBNull(Row("ZonaHoraria")), Row("ZonaHoraria"), "")
            End If
            Return tmpEntity
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps every row of GetSucursalesTable into a new CLS_SurcursalInfo in table order. The result
    ''' is an empty list, never Nothing, when the table is Nothing or has no rows.
    ''' </summary>
    Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
        Try
            Dim Lista As New List(Of CLS_SurcursalInfo)
            Dim tmpEntity As CLS_SurcursalInfo
            Dim Tabla As DataTable = Me.GetSucursalesTable
            If Not Tabla Is Nothing AndAlso Tabla.Rows.Count > 0 Then
                For Each Row As DataRow In Tabla.Rows
                    tmpEntity = New CLS_SurcursalInfo
                    ' Assigned without CInt, so this relies on the same implicit conversion from
                    ' Object that the IIf assignments need.
                    tmpEntity.Id = Row("num_doc")
                    tmpEntity.Nombre = IIf(Not IsDBNull(Row("Nombre")), Row("Nombre"), "")
                    tmpEntity.Rfc = IIf(Not IsDBNull(Row("Rfc")), Row("Rfc"), "")
                    tmpEntity.Calle = IIf(Not IsDBNull(Row("Calle")), Row("Calle"), "")
                    tmpEntity.NoExterior = IIf(Not IsDBNull(Row("NoExterior")), Row("NoExterior"), "")
                    tmpEntity.NoInterior = IIf(Not IsDBNull(Row("NoInterior")), Row("NoInterior"), "")
                    tmpEntity.Colonia = IIf(Not IsDBNull(Row("Colonia")), Row("Colonia"), "")
                    tmpEntity.Referencia = IIf(Not IsDBNull(Row("Referencia")), Row("Referencia"), "")
                    tmpEntity.Localidad = IIf(Not IsDBNull(Row("Localidad")), Row("Localidad"), "")
                    tmpEntity.Municipio = IIf(Not IsDBNull(Row("Municipio")), Row("Municipio"), "")
                    tmpEntity.Estado = IIf(Not IsDBNull(Row("Estado")), Row("Estado"), "")
                    tmpEntity.Pais = IIf(Not IsDBNull(Row("Pais")), Row("Pais"), "")
                    tmpEntity.CodigoPostal = IIf(Not IsDBNull(Row("CodigoPostal")), Row("CodigoPostal"), "")
                    tmpEntity.Telefono = IIf(Not IsDBNull(Row("Telefono")), Row("Telefono"), "")
                    tmpEntity.LugarExpedicion = IIf(Not IsDBNull(Row("LugarExpedicion")), Row("LugarExpedicion"), "")
                    tmpEntity.ZonaHoraria = IIf(Not IsDBNull(Row("ZonaHoraria")), Row("ZonaHoraria"), "")
                    ' A new entity is created on each pass, so every list item is a separate
                    ' object.
                    Lista.Add(tmpEntity)
                Next
            End If
            Return Lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw rows of the branch header table with num_doc above zero, in no stated order.
    ''' GetSucursales builds its list from this table, and callers can bind to it directly.
    ''' </summary>
    Public Function GetSucursalesTable() As DataTable
        Try
            Dim tmpMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = tmpMaestra.GetHeaderTableName(m_BookNamePrefix)
            Dim Qry As String = String.Format("select * from {0} where (num_doc>0)", _
                                              TableName)
            Return SqlHelper.ExecuteDatatable(Qry, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs only when the header schema has columns and an active dbconf_bloq entry for the prefix
    ''' gives a positive NumDoc. Otherwise it does nothing. It checks 15 fields in a fixed order,
    ''' each with a row index Renglon from 0 to 14. Every missing column goes into Cmd, and each
    ''' field is checked against the template. Template work happens field by field, but the columns
    ''' are added only at the end.
    ''' </summary>
    Public Function CheckFields() As Integer
        ' Declared As Object, so the ExecuteScalar and ExecuteNonQuery calls on it are resolved at
        ' run time.
        Dim tmpEntidad As Object = New CLS_BaseDataObject
        Try
            tmpEntidad = New CLS_BaseDataObject
            ' The schema is used only to test which column names already exist.
            Dim tmpSchema As DataTable = MOD_Funciones.GetHeaderTableSchema(m_BookNamePrefix)
            ' NumDoc is the cve_doc of the dbconf_bloq row whose des_bloq is the prefix and whose
            ' estatus is 'A'. It becomes the document key for every template field below.
            Dim Qry As String = String.Format("select cve_doc from dbconf_bloq where des_bloq = '{0}' and estatus = 'A';", m_BookNamePrefix)
            Dim NumDoc As Integer = tmpEntidad.ExecuteScalar(Qry, Nothing, Nothing)
            Dim Cmd As String = ""
            If Not tmpSchema Is Nothing AndAlso tmpSchema.Columns.Count > 0 AndAlso NumDoc > 0 Then
                Dim Renglon As Integer
                Dim Campo As String
                Dim CampoCmd As String
                Dim Help As String
                '-------------------------------------------------------------------------------------
                Renglon = 0 'Setup Inicial De los renglones a insertar
                ' Unlike the later fields, Nombre is written out in full here instead of going
                ' through CheckFieldinTemplate.
                Campo = "Nombre"
                CampoCmd = String.Format("[{0}] varchar (40)", Campo)
                Help = "Nombre o descripción de la sucursal."
                If Not tmpSchema.Columns.Contains(Campo) Then
                    ' Only the first missing column is appended without a leading comma. If only
                    ' Calle and Telefono are missing, Cmd ends as "[Calle] varchar(80), [Telefono]
                    ' varchar(20)".
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If

                ' The search uses the field name plus the document key, so an entry with this name
                ' under another document does not count.
                Dim tmpField As New CLS_DOC_GRL01
                tmpField.Nombre = Campo
                tmpField.Cve_Doc = NumDoc
                Dim tmpColl As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(tmpField)
                ' Inserting only when the search finds nothing keeps repeated runs of CheckFields
                ' from duplicating the entry.
                If tmpColl Is Nothing OrElse tmpColl.Length = 0 Then
                    ' The position comes from the row index: Coord_Y = Renglon * 20 and Idx_Tab =
                    ' Renglon * 4. Nombre at Renglon 0 gets 0 and 0; ZonaHoraria at Renglon 14
                    ' would get 280 and 56.
                    Dim tmpDoc = New CLS_DOC_GRL01 _
                    With {.CmpBase = "1"c, .Coord_Y = CShort(Renglon * 20), .Cve_Doc = NumDoc, .Dato_Gen = Campo, _
                     .Documentacion = Help, .Idx_Tab = CShort(Renglon * 4), .Longitud = 40S, .Nombre = Campo, _
                     .O_Dato = "1"c, .Plantilla = NumDoc, .Tipo_Sec = "E"c, .Width = 112S, .C_Dato = 0}
                    Dim InsertResult As Integer = tmpDoc.Insert
                End If
                '-------------------------------------------------------------------------------------


                Dim lugarRen = 0
                ' Renglon is incremented before each later field, so the order of these blocks
                ' sets each field's row index.
                Renglon += 1
                Campo = "RFC"
                CampoCmd = String.Format("[{0}] varchar(20)", Campo)
                Help = "RFC."
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                ' The length argument 20 matches the varchar(20) column, just as Longitud 40
                ' matches varchar(40) for Nombre; 112 is the same value Nombre uses for Width.
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 20, 112, True, lugarRen, "0")

                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Calle"
                CampoCmd = String.Format("[{0}] varchar(80)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 80, 400, True, 0, "0")

                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "NoExterior"
                CampoCmd = String.Format("[{0}] varchar(30)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                ' NoExterior uses the shorter CheckFieldinTemplate overload, which passes the name
                ' once and only the length 30.
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, _
                                     NumDoc, Help, 30)
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "NoInterior"
                CampoCmd = String.Format("[{0}] varchar(30)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 30, 112, False, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Referencia"
                CampoCmd = String.Format("[{0}] varchar(60)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 60, 400, False, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Colonia"
                CampoCmd = String.Format("[{0}] varchar(80)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 80, 400, True, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Localidad"
                CampoCmd = String.Format("[{0}] varchar(60)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 60, 200, False, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Municipio"
                CampoCmd = String.Format("[{0}] varchar(60)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 60, 200, True, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Estado"
                CampoCmd = String.Format("[{0}] varchar(60)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 60, 200, True, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Pais"
                CampoCmd = String.Format("[{0}] varchar(60)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 60, 200, True, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "CodigoPostal"
                CampoCmd = String.Format("[{0}] varchar(10)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 10, 112, True, 0, "0")

                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "Telefono"
                CampoCmd = String.Format("[{0}] varchar(20)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If
                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo, _
                                     NumDoc, Help, 20, 112, False, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "LugarExpedicion"
                ' LugarExpedicion and ZonaHoraria are nvarchar, while every earlier column is
                ' varchar.
                CampoCmd = String.Format("[{0}] nvarchar(1000)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If

                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo,
                                     NumDoc, Help, 1000, 350, False, 0, "0")
                '-------------------------------------------------------------------------------------
                Renglon += 1
                Campo = "ZonaHoraria"
                CampoCmd = String.Format("[{0}] nvarchar(300)", Campo)
                Help = ""
                If Not tmpSchema.Columns.Contains(Campo) Then
                    Cmd &= IIf(Cmd.Trim = "", CampoCmd, ", " & CampoCmd)
                End If

                CheckFieldinTemplate(Renglon, FieldType.Texto, Campo, Campo,
                                     NumDoc, Help, 300, 300, False, 0, "0")
                '-------------------------------------------------------------------------------------


                If Cmd.Trim <> "" Then
                    ' All missing columns are added in a single ALTER TABLE statement, for example
                    ' "alter table <header table> add [Calle] varchar(80), [Telefono]
                    ' varchar(20)". When Cmd is empty, the table is left unchanged.
                    Dim tmpMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Qry = String.Format("alter table {0} add {1}", tmpMaestra.GetHeaderTableName(m_BookNamePrefix), Cmd)
                    tmpEntidad.ExecuteNonQuery(Qry, Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the id of the existing shared branch lookup, or creates one and returns the result
    ''' of Insert. When the book id is not positive, the function ends without a Return and gives
    ''' the Integer default 0.
    ''' </summary>
    Public Function GetSucursalHelp() As Integer
        Try
            Dim tmpBook As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
            ' The lookup is created only for a book that GetBookId resolves to a positive id.
            Dim cve As Integer = tmpBook.GetBookId(m_BookNamePrefix)
            If cve > 0 Then
                Dim tmpHelp As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP
                Dim fHelp As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                fHelp.Description = SucursalHelp
                Dim Lista As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = tmpHelp.FindBy(fHelp)
                If Not Lista Is Nothing AndAlso Lista.Count > 0 Then
                    ' If several lookups share the description, the first one in the list is
                    ' returned.
                    Return Lista(0).Id
                Else 'no se ha creado
                    Dim tmpMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    With fHelp
                        ' The lookup shows the nombre, municipio and estado columns of the header
                        ' table under the three headers set below.
                        .Field1 = "nombre"
                        .Field2 = "municipio"
                        .Field3 = "estado"
                        ' Code joins the literal with the book id, so book id 12 gives "AF4-12".
                        .Code = "AF4-" & cve
                        .Header1 = "Sucursal"
                        .Header2 = "Municipio"
                        .Header3 = "Estado"
                        ' BookName is used here and m_BookNamePrefix in the sibling methods; both
                        ' resolve to the same table.
                        .TableName = tmpMaestra.GetHeaderTableName(BookName)
                    End With
                    Return tmpHelp.Insert(fHelp)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Delegates to CLS_TAB_EST.GetBindingId with this book's name and the given field, and returns
    ''' whatever id it gives.
    ''' </summary>
    Public Function GetBindingSucursal(ByVal FieldName As String, ByVal FieldDescription As String) As Integer
        Dim dao As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_TAB_EST
        Return dao.GetBindingId(BookName, FieldName, FieldDescription)
    End Function

    ''' <summary>
    ''' Builds a lookup restricted to one user. Every earlier lookup with this user's description is
    ''' deleted first, so each call leaves exactly one, with a new id and the user's filter saved again.
    ''' </summary>
    Public Function GetSucursalByUserHelp(ByVal User As String, ByVal SucursalesList As List(Of String)) As Integer
        Try
            Dim tmpBook As New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}
            Dim cve As Integer = tmpBook.GetBookId(m_BookNamePrefix)
            If cve > 0 Then
                Dim tmpHelp As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP
                Dim fHelp As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                ' The user is appended to the shared description, so user U1 gives
                ' "AYUDA-eFactSucursal-U1". This keeps each user's lookup apart from the shared
                ' one and from other users' lookups.
                fHelp.Description = "AYUDA-eFactSucursal" & "-" & User
                Dim Lista As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = tmpHelp.FindBy(fHelp)
                If Not Lista Is Nothing AndAlso Lista.Count > 0 Then
                    ' Every match is deleted, not just the first, before the single new lookup is
                    ' inserted.
                    For Each Item In Lista
                        tmpHelp.Delete(Item.Id)
                    Next
                End If

                Dim tmpMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                With fHelp
                    .Field1 = "nombre"
                    .Field2 = "municipio"
                    .Field3 = "estado"
                    ' Code also carries the user, so book id 12 and user U1 give "AF4-12-U1".
                    .Code = "AF4-" & cve & "-" & User
                    .Header1 = "Sucursal"
                    .Header2 = "Municipio"
                    .Header3 = "Estado"
                    .TableName = tmpMaestra.GetHeaderTableName(m_BookNamePrefix)
                    ' GetFilterByUser saves the user's filter again on every call, so each rebuilt
                    ' lookup points at that filter with the current branch names.
                    .FilterId = GetFilterByUser(User, SucursalesList)
                End With
                ' Returns the new lookup's id. If the book id is not positive, execution falls
                ' through and returns 0.
                Return tmpHelp.Insert(fHelp)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds the filter that limits the branch book to the names in SucursalesList for one user
    ''' and returns the id from Save. The filter is found by a description that combines the user
    ''' with the book's TemplateId, so each user has one filter per template.
    ''' </summary>
    Public Function GetFilterByUser(ByVal User As String, ByVal SucursalesList As List(Of String)) As Integer
        Try
            Dim tmpBook As New CLS_Book
            Dim rowBook As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = tmpBook.GetBook(m_BookNamePrefix)
            Dim TemplateId As Integer = rowBook.TemplateId

            Dim tmpFilter As New CLS_TemplateFilters
            ' With user U1 and TemplateId 7, the description is "Solo Sucursales Para Usuario: U1
            ' Book: 7".
            tmpFilter.FilterDescription = "Solo Sucursales Para Usuario: " & User & " Book: " & TemplateId.ToString
            Dim tmpList As List(Of CLS_TemplateFilters) = CLS_TemplateFilters.FindBy(tmpFilter)

            If Not tmpList Is Nothing AndAlso tmpList.Count > 0 Then
                ' The user's saved filter keeps its id, so Save below replaces it.
                tmpFilter.FilterId = tmpList(0).FilterId
            End If

            Dim tmpSelection As String = ""

            ' Builds one equality test per name joined by OR, doubling single quotes. A list of
            ' "Centro" and "O'Hara" gives "( [Nombre]='Centro' ) OR ( [Nombre]='O''Hara' )". An
            ' empty list leaves the selection empty and adds no details.
            For i As Integer = 0 To SucursalesList.Count - 1
                tmpSelection &= "( [Nombre]='" & SucursalesList.Item(i).ToString.Replace("'", "''") & "' )"
                If i < SucursalesList.Count - 1 Then
                    tmpSelection &= " OR "
                End If
            Next

            If Not tmpList Is Nothing AndAlso tmpList.Count > 0 Then
                If Not tmpFilter.FilterCollection Is Nothing Then tmpFilter.FilterCollection.Clear()
            End If
            ' A new detail list is assigned on every call, so the filter passed to Save carries
            ' exactly one detail per entry in SucursalesList.
            tmpFilter.FilterCollection = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail)

            For i As Integer = 0 To SucursalesList.Count - 1
                Dim tmpFiltroEnt As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_TemplateFilters_Detail

                ' Variable names are numbered from 1 in list order, giving @ftro1, @ftro2 and so
                ' on, one for each term of the selection text.
                tmpFiltroEnt.VariableName = "@ftro" & (i + 1).ToString
                ' Each detail joins with OR, which matches the OR-joined selection text built
                ' above.
                tmpFiltroEnt.Concatena = "OR"
                tmpFiltroEnt.FieldName = "Nombre"
                tmpFiltroEnt.FieldDescription = "Nombre"
                tmpFiltroEnt.FieldBookType = "TEXTO"
                tmpFiltroEnt.SectionType = "E"
                tmpFiltroEnt.Operator = "="
                ' DefValue receives the name as given, while the selection text uses the
                ' quote-doubled form.
                tmpFiltroEnt.DefValue = SucursalesList.Item(i)
                tmpFilter.FilterCollection.Add(tmpFiltroEnt)

            Next

            ' TemplateId is also part of the description used in the search above, so the search
            ' and the saved filter refer to the same template.
            tmpFilter.TemplateId = TemplateId
            tmpFilter.FilterSelection = tmpSelection

            ' The id returned by Save becomes FilterId of the per-user lookup in
            ' GetSucursalByUserHelp.
            Return tmpFilter.Save
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the num_doc of one row with num_doc above zero, or 0 when there is no such row or
    ''' the value is not a positive number. The query has no ORDER BY, so the row it returns is not
    ''' fixed to the lowest or highest num_doc.
    ''' </summary>
    Public Function GetDocumentNumber() As Integer
        Dim tmpMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableName As String = tmpMaestra.GetHeaderTableName(m_BookNamePrefix)
        Dim Qry As String = String.Format("select top 1 num_doc from {0} where num_Doc > 0;", _
                                              TableName)
        Dim NumDoc As Object = SqlHelper.ExecuteScalar(Qry, ConnectionString)
        ' The checks run in order: Nothing, then numeric, then positive. CInt is only reached for
        ' a numeric value.
        If Not NumDoc Is Nothing AndAlso IsNumeric(NumDoc) AndAlso CInt(NumDoc) > 0 Then
            GetDocumentNumber = CInt(NumDoc)
        End If
    End Function


End Class
