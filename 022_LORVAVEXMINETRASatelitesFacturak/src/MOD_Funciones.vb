' Shared helpers for the Facturak satellite that resolve book header and detail table names and
' empty schemas from the configuration tables, add fields to book templates, and create books
' together with their tables. Book creation runs in a fixed order: save the template, save the
' book, then create the tables, and each failing step raises an exception with a Spanish message.
' VerifyDataBase uses the satellite's business classes to make sure each of its books exists and
' has its fields. The module also derives and checks formatted keys from an application key and a
' user name, validates time and RFC text, and fills nulls in XML-loaded datasets. Connection
' strings for other projects are resolved here too, with the SINF and Zalrevik ones cached in
' shared globals.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Module MOD_Funciones

    Private Const VALID_CHARACTERS As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ"
    ''' <summary>
    ''' Default key layout of four groups of four '&amp;' placeholders, so CountAmpersands returns
    ''' 16 and CreateKey generates 16 characters before formatting.
    ''' </summary>
    Private Const DEFAULT_FORMAT As String = "&&&&-&&&&-&&&&-&&&&"

    ''' <summary>
    ''' Looks up the header table (tab_enc) of an active block, meaning estatus 'A', by its
    ''' description on the given connection. Single quotes are doubled before the name goes into the
    ''' SQL, so O'Brien is sent as O''Brien. Returns the first matching row's value trimmed, or an
    ''' empty string when the name is blank or no row matches; database errors propagate to the
    ''' caller.
    ''' </summary>
    Function GetHeaderTableNameConcentrador(ByVal BookName As String, ByVal conString As String) As String
        Dim sqlString As String
        Dim dt As New DataTable
        Try
            If BookName IsNot Nothing AndAlso BookName.Trim <> String.Empty Then
                sqlString = String.Format("select tab_enc from dbMAESTRA m inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ where (b.estatus='A')and(b.des_bloq='{0}')", _
                                          BookName.Replace("'", "''"))
                Dim oFS As New CLS_BaseDataObject
                dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlString, conString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt.Rows(0).Item("tab_enc").ToString.Trim
                End If
            End If
            Return ""
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same lookup keyed by cve_bloq instead of the description. Ids of zero or below skip the
    ''' query and return an empty string.
    ''' </summary>
    Function GetHeaderTableNameConcentrador(ByVal BookId As Integer, ByVal conString As String) As String
        Dim sqlString As String
        Try
            If BookId > 0 Then
                sqlString = String.Format("select tab_enc from dbMAESTRA m inner join dbCONF_BLOQ b on m.CVE_BLOQ=b.CVE_BLOQ where (b.estatus='A')and(b.cve_bloq={0})",
                                          BookId.ToString)
                Dim dt As DataTable
                dt = SqlHelper.ExecuteDatatable(sqlString, conString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt.Rows(0).Item("tab_enc").ToString.Trim
                End If
            End If
            Return ""
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns an empty DataTable that carries the columns of the book's header table. The table
    ''' name comes from CLS_MAESTRA.GetHeaderTableName, and the always-false (1&gt;2) filter makes
    ''' the server return the structure without any rows. Returns Nothing when the book name is
    ''' blank or no table name is resolved. The query runs on the global system connection string.
    ''' </summary>
    Public Function GetHeaderTableSchema(ByVal BookName As String) As DataTable
        Dim sqlString As String
        Dim schema As DataTable
        Try
            schema = Nothing
            If BookName IsNot Nothing AndAlso BookName.Trim <> "" Then
                Dim DocSys As New CLS_MAESTRA

                Dim tableName = DocSys.GetHeaderTableName(BookName)
                If tableName IsNot Nothing AndAlso tableName.Trim <> "" Then
                    sqlString = String.Format("select * from {0} where (1>2)", tableName)
                    schema = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End If
            End If
            Return schema
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Detail-table counterpart of GetHeaderTableSchema, with the same (1&gt;2) filter and the same
    ''' Nothing result for blank input or an unresolved name. The query goes through
    ''' CLS_BaseDataObject.ExecuteDatatable rather than SqlHelper with the system connection.
    ''' </summary>
    Public Function GetDetailsTableSchema(ByVal BookName As String) As System.Data.DataTable
        Dim sqlString As String
        Dim schema As System.Data.DataTable
        Try
            schema = Nothing
            If BookName IsNot Nothing AndAlso BookName.Trim <> "" Then
                Dim DocSys As New CLS_MAESTRA
                Dim tableName = DocSys.GetDetailTableName(BookName)
                If tableName IsNot Nothing AndAlso tableName.Trim <> "" Then
                    sqlString = String.Format("select * from {0} where (1>2)", tableName)
                    Dim dataObject As New CLS_BaseDataObject
                    schema = dataObject.ExecuteDatatable(sqlString, Nothing, Nothing)
                End If
            End If
            Return schema
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the cve_bloq of the active block whose description matches BookName, with quotes
    ''' doubled as in GetHeaderTableNameConcentrador. Returns 0 when the name is blank or not found.
    ''' The column's text is converted implicitly to Integer on return.
    ''' </summary>
    Function GetBookIdConcentrador(ByVal BookName As String, ByVal conString As String) As Integer
        Dim sqlString As String
        Dim dt As New DataTable
        Try
            If BookName IsNot Nothing AndAlso BookName.Trim <> String.Empty Then
                sqlString = String.Format("select b.cve_bloq from dbCONF_BLOQ b where (b.estatus='A')and(b.des_bloq='{0}')", BookName.Replace("'", "''"))
                dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlString, conString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt.Rows(0).Item("cve_bloq").ToString.Trim
                End If
            End If
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Adds a field to a template only when no field with the same Nombre and Cve_Doc exists, so
    ''' calling it again for the same name inserts nothing. Texto, Fecha and SINO rows go to
    ''' CLS_DOC_GRL01 and differ only in F_Obs: unset, '1' or '3'. Numero rows go to CLS_Doc_Num03,
    ''' which gets no Longitud. The result is the Insert result, 0 when the field already exists or
    ''' the type is none of the four, and -1 after any exception, which is only written to the
    ''' console.
    ''' </summary>
    Function CheckFieldinTemplate(ByVal nField As Integer, ByVal FieldType As FieldType, ByVal FieldName As String, ByVal TemplateId As Integer, ByVal Documentation As String, Optional ByVal Length As Integer = 0) As Integer
        Dim Result As Integer = 0
        Try
            Select Case FieldType
                Case FieldType.Texto
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                            ' Position derives from the field's ordinal. For example, nField 3
                            ' gives Coord_Y 60 and Idx_Tab 12, so fields stack 20 units apart in
                            ' the order their numbers are given.
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            Result = .Insert
                        End With
                    End If
                Case FieldType.Fecha
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .F_Obs = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            Result = .Insert
                        End With
                    End If
                Case FieldType.SINO
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldName
                            .Documentacion = Documentation
                            .F_Obs = "3"
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            Result = .Insert
                        End With
                    End If
                Case FieldType.Numero
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Num = FieldName
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Nombre = FieldName
                            .O_Num = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            Result = .Insert
                        End With
                    End If
            End Select
            Return Result
        Catch ex As Exception
            Console.WriteLine("Error en la función Functions.FieldCreation: " + ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Fuller variant of the same insert-if-missing logic. Dato_Gen and Dato_Num take
    ''' FieldDescription instead of the name, CmpBase takes SearchField, and the O_Dato or O_Num
    ''' flag follows Mandatory. Unlike the short overload, exceptions are rethrown to the caller
    ''' instead of becoming -1.
    ''' </summary>
    Function CheckFieldinTemplate(ByVal nField As Integer, ByVal FieldType As FieldType, _
                                  ByVal FieldName As String, ByVal FieldDescription As String, _
                                  ByVal TemplateId As Integer, ByVal Documentation As String, _
                                  ByVal Length As Integer, ByVal Width As Integer, ByVal Mandatory As Boolean, _
                                  ByVal HelpId As Integer, ByVal SearchField As String) As Integer
        Dim Result As Integer = 0
        Try
            Select Case FieldType
                Case FieldType.Texto
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                            .CmpBase = SearchField
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            .Width = Width
                            ' This assignment replaces the '1' set a few lines above: Mandatory
                            ' True stores '1' and False stores '0'.
                            .O_Dato = IIf(Mandatory, "1", "0")
                            .C_Dato = HelpId
                            Result = .Insert
                        End With
                    End If
                Case FieldType.Fecha
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                            .CmpBase = SearchField
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .O_Dato = "1"
                            .F_Obs = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            .O_Dato = IIf(Mandatory, "1", "0")
                            Result = .Insert
                        End With
                    End If
                Case FieldType.SINO
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                            .CmpBase = SearchField
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Gen = FieldDescription
                            .Documentacion = Documentation
                            .F_Obs = "3"
                            .Idx_Tab = nField * 4
                            .Longitud = Length
                            .Nombre = FieldName
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            .Width = Width
                            .O_Dato = IIf(Mandatory, "1", "0")
                            .C_Dato = HelpId
                            Result = .Insert
                        End With
                    End If
                Case FieldType.Numero
                    Dim oField As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                    oField.Nombre = FieldName
                    oField.Cve_Doc = TemplateId
                    Dim Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(oField)
                    If Fields Is Nothing OrElse Fields.Length = 0 Then
                        With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                            .CmpBase = SearchField
                            .Coord_Y = nField * 20
                            .Cve_Doc = TemplateId
                            .Dato_Num = FieldDescription
                            .Documentacion = Documentation
                            .Idx_Tab = nField * 4
                            .Nombre = FieldName
                            .O_Num = "1"
                            .Plantilla = TemplateId
                            .Tipo_Sec = "E"
                            .O_Num = IIf(Mandatory, "1", "0")
                            .C_Num = HelpId
                            Result = .Insert
                        End With
                    End If
            End Select
            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fails at once if a book with this name already exists. Otherwise it saves a FUNCTIONAL
    ''' template whose description is the book name and whose panel height is HeaderHeight, then
    ''' passes that template to the other overload to create the book. A negative template id throws
    ''' here. An id of 0 passes this check, but the other overload then rejects it as missing
    ''' template data. Returns the new book id.
    ''' </summary>
    Function CreateBook(ByVal BookName As String, ByVal Description As String, ByVal IsForModule As Boolean, _
                        ByVal Interno As Boolean, ByVal HeaderHeight As Int16, ByVal ConnectionString As String) As Integer
        Try
            Dim oBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}

            If Not oBook.ChkifBookExists(BookName) Then

                Dim oTemplate As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
                oTemplate.Description = BookName
                oTemplate.PnlHeight = HeaderHeight
                oTemplate.TemplateType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo.eType.FUNCTIONAL
                Dim TemplateId = oTemplate.Save()
                oTemplate.Id = TemplateId
                If TemplateId < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la plantilla.")
                Return CreateBook(BookName, Description, IsForModule, _
                                  oTemplate, Interno, ConnectionString)

            Else
                Throw New Exception("Ya existe un book con ese nombre.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Saves a book on an already saved template, whose Id must be above 0, with both folio
    ''' counters starting at 1. It then creates the book's header and detail tables from the same
    ''' BookInfo. Tables are created only after Save returns a non-negative id. An existing name, a
    ''' missing template or a negative result from either step raises an exception; on success the
    ''' book id is returned.
    ''' </summary>
    Function CreateBook(ByVal BookName As String, ByVal Description As String, ByVal IsForModule As Boolean, _
                        ByVal Template As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template, ByVal Interno As Boolean, _
                        ByVal ConnectionString As String) As Integer
        Try
            Dim oBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            If Not oBook.ChkifBookExists(BookName) Then

                If Template IsNot Nothing AndAlso Template.Id > 0 Then

                    Dim BookId As Integer
                    Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    With oBookInfo
                        .InitialFolio = 1
                        .ActualFolio = 1
                        .Description = Description
                        .IsInternalBook = Interno
                        .IsForModule = IsForModule
                        .Name = BookName
                        .TemplateId = Template.Id
                        BookId = oBook.Save(oBookInfo)
                    End With

                    If BookId < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")

                    Dim TablesCreated As Integer
                    TablesCreated = oBook.CreateNormalBookTables(oBookInfo)
                    If TablesCreated < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")

                    Return BookId

                Else
                    Throw New Exception("No ha especificado los datos de la plantilla.")
                End If
            Else
                Throw New Exception("Ya existe un book con ese nombre.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works like CreateBook but takes a raw template id, always sets IsForModule, and records
    ''' IsMonthlyBook. It builds only the fixed-field tables, keyed by the new book id. A False
    ''' result from CreateBookTablesOnlyFixedFields throws.
    ''' </summary>
    Function CreateBookOnlyWithFixedFields(ByVal BookName As String, ByVal Description As String, _
                                               ByVal IsMonthlyBook As Boolean, ByVal TemplateId As Integer, ByVal ConnectionString As String) As Integer
        Try
            Dim oBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = ConnectionString}
            If Not oBook.ChkifBookExists(BookName) Then
                If TemplateId > 0 Then
                    Dim BookId As Integer
                    Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    With oBookInfo
                        .InitialFolio = 1
                        .ActualFolio = 1
                        .Description = Description
                        .isMonthlyBook = IsMonthlyBook
                        .Name = BookName
                        .TemplateId = TemplateId
                        .IsForModule = True
                        BookId = oBook.Save(oBookInfo)
                    End With
                    If BookId < 0 Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear el book.")
                    If oBook.CreateBookTablesOnlyFixedFields(BookId) = False Then Throw New Exception("Ocurrió un problema por lo cual no se pudo crear la tabla de encabezado y detalle.")
                    Return BookId
                Else
                    Throw New Exception("No ha especificado los datos de la plantilla.")
                End If
            Else
                Throw New Exception("Ya existe un book con ese nombre.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Normalizes RFC text by trimming it and removing every hyphen and space, so 'ABC-010203 XY9'
    ''' becomes 'ABC010203XY9'. Nothing or an empty string is returned unchanged.
    ''' </summary>
    Public Function ParseRfcString(ByVal Rfc As String) As String
        Dim Result As String = Rfc
        If Not String.IsNullOrEmpty(Rfc) Then
            Result = Rfc.Trim
            Result = Replace(Result, "-", "")
            Result = Replace(Result, " ", "")
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Accepts HH:MM or HH:MM:SS after all spaces are removed. A blank value is valid only when
    ''' strTimeOptional is True. Hours and minutes are compared as two-character strings, so the
    ''' order of digits decides: '23' passes and '24' fails because '24' &gt; '23'.
    ''' </summary>
    Public Function gfncIsTimeValid(ByVal strTime As String, Optional ByVal strTimeOptional As Boolean = True) As Boolean
        'Se valida el formato de una hora capturada asignando valores a cada una de las variables de tiempo que se ocupan 
        strTime = Trim(strTime)
        strTime = Replace(strTime, " ", "")
        'variable que guarda el valor de la posición en la que se espera estar el elemento separador
        Dim auxPos As String
        Dim auxHH As String
        Dim auxMM As String
        Dim sp As String
        sp = ":"

        If strTime = "" Then 'la hora solo puede estar en blanco si el usuario lo decide
            If strTimeOptional = True Then
                Return True
            Else
                Return False
            End If
        Else

            ' Lengths 6 and 7 pass this test but are rejected by the seconds check below, so only
            ' 5 or 8 characters can succeed. For example, '9:30' fails for length 4 and '09:30:4'
            ' fails for length 7.
            If Len(strTime) < 5 Or Len(strTime) > 8 Then
                Return False
            Else
                auxPos = strTime.Substring(2, 1)
                If auxPos <> sp Then
                    Return False
                Else
                    auxHH = strTime.Substring(0, 2)
                    auxMM = strTime.Substring(3, 2)
                    ' Seconds are checked only when the length is 8. The value needs a ':' at
                    ' index 5 and two digits no greater than '59', so '12:30:60' fails.
                    If Len(strTime) > 5 AndAlso (Len(strTime) <> 8 OrElse strTime.Substring(5, 1) <> sp OrElse Not Char.IsDigit(strTime(6)) OrElse Not Char.IsDigit(strTime(7)) OrElse strTime.Substring(6, 2) > "59") Then
                        Return False
                    End If
                    'Verifica que la hora sea numérica
                    If Not (IsNumeric(auxHH) And IsNumeric(auxMM)) Then
                        Return False
                    Else
                        ' IsNumeric accepts text such as '-1', and '-1' sorts before '0', so
                        ' '-1:30' is rejected here.
                        If auxHH < "0" Or auxMM < "0" Then
                            Return False
                        Else
                            'verifica que las horas no contengan valores mayores a 23
                            If auxHH < "0" Or auxHH > "23" Then
                                Return False
                            Else
                                'Verifica que los minutos no contengan valores mayores a 59
                                If auxMM < "0" Or auxMM > "59" Then
                                    Return False
                                Else
                                    'Tiempo Valido
                                    Return True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Derives a key from the application key and the user name. The user name is trimmed and
    ''' lower-cased and must not end up empty. For each placeholder i, it takes one user character
    ''' and one key character at cyclic positions (i Mod length + 1). The user character is XORed
    ''' with two values in 1..34 computed from the key character, i, and the two lengths. The result
    ''' is XORed again with the key character and reduced to an index into ValidCharacters. The
    ''' second value uses the length of UserName as passed in, before trimming.
    ''' </summary>
    Public Function CreateKey(ByVal ApplicationKey As String, ByVal UserName As String, Optional ByVal sFormat As String = DEFAULT_FORMAT, Optional ByVal ValidCharacters As String = VALID_CHARACTERS) As String
        Dim sKeyString As String = String.Empty
        Dim vtAsistentString As String = String.Empty
        Dim sAux As String = String.Empty
        Dim sAux2 As String = String.Empty
        Dim lLetra As Integer
        Dim i As Integer
        Dim sUser As String = String.Empty
        sUser = LCase(Trim$(UserName))
        If Len(sUser) = 0 Then Throw New Exception("Nombre de usuario no valido")
        'Repetimos este procedimiento tantas veces como aperluas (ampersands) hay
        'en el String de formato. De este modo, el resultado final tiene la misma
        'estructura que el formato.
        For i = 1 To CountAmpersands(sFormat)
            ' Worked example for i = 1, with user 'ana', a key of length 10 whose second character
            ' is 'K' (75), and a raw UserName length of 3. The user character is 'n' (110). Then
            ' 751 Mod 34 + 1 = 4, and 110 Xor 4 = 106. Next, 226 Mod 34 + 1 = 23, and 106 Xor 23 =
            ' 125. Finally, (125 Xor 75) Mod 34 + 1 = 21, which selects 'L' from the default
            ' alphabet.
            sKeyString = Mid(sUser, i Mod Len(sUser) + 1, 1)
            sAux = Mid(ApplicationKey, i Mod Len(ApplicationKey) + 1, 1)
            lLetra = (Asc(sAux) * i * Len(ApplicationKey) + 1) Mod Len(ValidCharacters) + 1
            sKeyString = Chr(Asc(sKeyString) Xor lLetra)
            lLetra = (Asc(sAux) * i * Len(UserName) + 1) Mod Len(ValidCharacters) + 1
            sKeyString = Chr(Asc(sKeyString) Xor lLetra)
            ' sAux2 is a String that holds a value from 1 to Len(ValidCharacters). Mid$ converts
            ' it back to a start position, so the chosen character always lies inside
            ' ValidCharacters.
            sAux2 = (Asc(sKeyString) Xor Asc(sAux)) Mod Len(ValidCharacters) + 1
            vtAsistentString = vtAsistentString & Mid$(ValidCharacters, sAux2, 1)
        Next i
        Return Format$(vtAsistentString, sFormat)
    End Function
    ''' <summary>
    ''' Counts the '&amp;' characters in a format string. CreateKey uses this count as the number of
    ''' key characters to generate, which is 16 for DEFAULT_FORMAT.
    ''' </summary>
    Private Function CountAmpersands(ByVal Format As String) As Integer
        Dim i As Integer
        Dim lResult As Integer
        lResult = 0
        For i = 1 To Len(Format)
            If Mid(Format, i, 1) = "&" Then lResult = lResult + 1
        Next i
        Return lResult
    End Function
    ''' <summary>
    ''' Regenerates the key from the same inputs and compares it with Key, ignoring case and
    ''' surrounding spaces. A blank user name makes CreateKey throw instead of this function
    ''' returning False.
    ''' </summary>
    Public Function IsGoodKey(ByVal ApplicationKey As String, ByVal UserName As String, ByVal Key As String, Optional ByVal sFormat As String = DEFAULT_FORMAT, Optional ByVal ValidCharacters As String = VALID_CHARACTERS) As Boolean
        If LCase(Trim(Key)) = LCase(CreateKey(ApplicationKey, UserName, sFormat, ValidCharacters)) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads a whole text file with StreamReader, whose default is UTF-8 with byte-order-mark
    ''' detection. On any exception the message goes into ErrInfo and the function ends without a
    ''' Return, so the String result is Nothing.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        Dim strContents As String
        Dim objReader As System.IO.StreamReader
        Try
            objReader = New System.IO.StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Replaces every DBNull or blank cell in all tables of the dataset with a default chosen by
    ''' the column's type. Strings get '.', Int32, Decimal and Double get 0, DateTime gets 1 January
    ''' 2000, and Boolean gets False. Reference-type columns other than String keep their nulls.
    ''' Returns 1 when the pass completes, including for Nothing or an empty dataset. Returns 0 if
    ''' an assignment throws, with rows before the failure already changed.
    ''' </summary>
    Public Function SetNullToDefaultValues(ByVal dsXML As DataSet) As Integer
        Dim logError As Integer
        Try
            'Objetivo: Reemplazar los valores posiblemente Nulos en la estructura de datos proveniente del dataset del XML
            'Argumentos de entrada:
            '   dsXML: Dataset con los valores a revisar

            If dsXML IsNot Nothing AndAlso dsXML.Tables.Count > 0 Then
                Dim FechaPred As Date
                FechaPred = New Date(2000, 1, 1)

                For Each dt As DataTable In dsXML.Tables
                    If dt.Rows.Count > 0 Then
                        For Each dw As DataRow In dt.Rows
                            For Each dc As DataColumn In dt.Columns
                                ' Whitespace-only text counts as empty too, so '   ' in a String
                                ' column becomes '.'.
                                If dw.Item(dc.ColumnName) Is DBNull.Value OrElse dw.Item(dc.ColumnName).ToString.Trim = String.Empty Then
                                    ' Type.GetType with a full type name returns the same Type
                                    ' object that the column's DataType holds, so Is compares them
                                    ' by identity.
                                    If dc.DataType Is Type.GetType("System.String") Then
                                        dw.Item(dc.ColumnName) = "."
                                    ElseIf dc.DataType Is Type.GetType("System.Int32") Then
                                        dw.Item(dc.ColumnName) = 0
                                    ElseIf dc.DataType Is Type.GetType("System.DateTime") Then
                                        dw.Item(dc.ColumnName) = FechaPred
                                    ElseIf dc.DataType Is Type.GetType("System.Decimal") Then
                                        dw.Item(dc.ColumnName) = 0.0
                                    ElseIf dc.DataType Is Type.GetType("System.Double") Then
                                        dw.Item(dc.ColumnName) = 0.0
                                    ElseIf dc.DataType Is Type.GetType("System.Boolean") Then
                                        dw.Item(dc.ColumnName) = False
                                    Else
                                        ' Any other value type, such as Int64 or Single, receives
                                        ' the instance Activator.CreateInstance builds, which is
                                        ' that type's zero value.
                                        If dc.DataType.IsValueType Then
                                            dw.Item(dc.ColumnName) = Activator.CreateInstance(dc.DataType)
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If
                Next
            End If
            logError = 1
        Catch ex As Exception
            logError = 0
        End Try
        Return logError
    End Function

    ''' <summary>
    ''' Checks the satellite's books in a fixed order: mail template, Comprobante, Certificado, then
    ''' Operacion. An existing book has its fields checked and a missing one is created; the
    ''' Comprobante book handles both cases inside VerifyComprobanteBook. The first failure stops
    ''' the sequence. It is rethrown as a new exception whose message starts with
    ''' 'ValidateDataBase:' and which does not keep the original as inner exception.
    ''' </summary>
    Public Sub VerifyDataBase()
        Try
            'Verifies the mail template book
            With New BusinessLayer.CLS_MailTemplateBAL
                If .CheckIfBookExists Then
                    .CheckFields()
                Else
                    .CreateBook()
                End If
            End With

            'Verify the Comprobante book
            With New BusinessLayer.CLS_ComprobanteBAL
                .VerifyComprobanteBook()
            End With

            'Verifies the Certificado book
            With New CLS_CertificadoBAL
                If .CheckIfBookExists Then
                    .CheckFields()
                Else
                    .CreateBook()
                End If
            End With

            'Verifies the Operacion book
            With New CLS_OperacionBAL
                If .CheckIfBookExists Then
                    .CheckFields()
                Else
                    .CreateOperacionBook()
                End If
            End With
        Catch ex As Exception
            Throw New Exception(String.Format("ValidateDataBase: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Takes the major version from the text before the first '.'. For example, '8.00.2039' gives 8
    ''' and returns True, while '9.00.1399' gives 9 and returns False, as does any higher major
    ''' version.
    ''' </summary>
    Public Function SQLIsLowerThan2005(ByVal ClientSQLVersion As String) As Boolean

        'Obtenemos la versión mayor del SQL
        Dim versionElements As String() = Split(ClientSQLVersion, ".")
        If versionElements IsNot Nothing AndAlso versionElements.Length > 0 Then
            Dim majorVersion As Integer = versionElements(0)
            'SQL 2005 o menor?
            If majorVersion < 9 Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns the SINF connection string and, as a side effect, also resolves the Zalrevik one.
    ''' Both are cached in the globals gSinfConnectionString and gZalrevikConnectionString. The
    ''' general configuration in gGeneralConfig is loaded on first use. Once a cached string is
    ''' non-empty it is reused without being resolved again, so later changes to the configured
    ''' project ids are not picked up while it stays set. Throws when the general configuration
    ''' cannot be loaded.
    ''' </summary>
    Public Function GetSinfConnectionString() As String

        Dim SinfConnectionString As String = Nothing

        'Obtenemos la configuración general de la aplicación
        If gGeneralConfig Is Nothing Then
            Dim generalConfigBAL As New BusinessLayer.CLS_GeneralConfigBAL
            gGeneralConfig = generalConfigBAL.LoadGeneralConfiguracion()
        End If

        'Obtenemos el proyecto de SINFSIB
        If gGeneralConfig IsNot Nothing Then

            'Variables auxiliares
            Dim projectBAL As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = Nothing
            Dim proxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = Nothing

            'SINF
            If String.IsNullOrEmpty(gSinfConnectionString) Then
                ' A project id of 0, or one equal to this installation's ProjectCode compared as
                ' text ignoring case, means the system connection string is used. Otherwise the
                ' project is looked up in the local system first, and through the license service
                ' proxy only when that finds nothing.
                If gGeneralConfig.IdSINFProject <> 0 AndAlso String.Compare(gGeneralConfig.IdSINFProject.ToString(), PROCNASA.GLOBAL.CONFIG.ProjectCode, True) <> 0 Then
                    If projectBAL Is Nothing Then projectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    Dim cflProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = projectBAL.GetProjectFromSys(gGeneralConfig.IdSINFProject)
                    If cflProject Is Nothing Then
                        ' The proxy is created and activated at most once per call. The Zalrevik
                        ' lookup below reuses it if the SINF lookup already created it.
                        If proxy Is Nothing Then
                            proxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                            proxy.LicenseServiceActive()
                        End If
                        cflProject = proxy.GetProject(gGeneralConfig.IdSINFProject)
                    End If
                    If cflProject IsNot Nothing Then
                        ' projectBAL has always been created in this branch before this line. Only
                        ' SystemConnectionString is kept from the returned configuration.
                        Dim sinfConfig As PROCNASA.BusinessLayer.CLS_Config99 = projectBAL.GetConnectionStringsObject(cflProject)
                        gSinfConnectionString = sinfConfig.SystemConnectionString
                        SinfConnectionString = sinfConfig.SystemConnectionString
                    Else
                        Throw New Exception(String.Format("No fue posible obtener la información del proyecto con id [{0}].", gGeneralConfig.IdSINFProject))
                    End If
                Else
                    gSinfConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    SinfConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
                SinfConnectionString = gSinfConnectionString
            End If

            'Zalrevik
            If String.IsNullOrEmpty(gZalrevikConnectionString) Then
                ' Resolves the Zalrevik project the same way as SINF, but only the global is set;
                ' this function never returns the value.
                If gGeneralConfig.IdZalrevikProject <> 0 AndAlso String.Compare(gGeneralConfig.IdZalrevikProject.ToString(), PROCNASA.GLOBAL.CONFIG.ProjectCode, True) <> 0 Then
                    If projectBAL Is Nothing Then projectBAL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                    Dim cflProject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = projectBAL.GetProjectFromSys(gGeneralConfig.IdZalrevikProject)
                    If cflProject Is Nothing Then
                        If proxy Is Nothing Then
                            proxy = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                            proxy.LicenseServiceActive()
                        End If
                        cflProject = proxy.GetProject(gGeneralConfig.IdZalrevikProject)
                    End If
                    If cflProject IsNot Nothing Then
                        Dim zalrevikConfig As PROCNASA.BusinessLayer.CLS_Config99 = projectBAL.GetConnectionStringsObject(cflProject)
                        gZalrevikConnectionString = zalrevikConfig.SystemConnectionString
                    Else
                        Throw New Exception(String.Format("No fue posible obtener la información del proyecto con id [{0}].", gGeneralConfig.IdZalrevikProject))
                    End If
                Else
                    gZalrevikConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If

        Else
            Throw New Exception("No fue posible obtener la configuración general de Facturak.")
        End If

        ' If gSinfConnectionString was already cached, its block above was skipped and this
        ' returns the cached string.
        Return gSinfConnectionString

    End Function


    ''' <summary>
    ''' Builds a SQL connection string from a project's ebook server, user, password and database.
    ''' Ids of zero or below return the system connection string. The license service proxy is
    ''' activated before the local lookup but is only queried when the local lookup finds nothing.
    ''' Returns Nothing when neither source yields a project with a positive Id, or when any step
    ''' throws.
    ''' </summary>
    Public Function GetProjectConnectionString(ByVal ProjectId As Integer) As String
        Try
            If ProjectId <= 0 Then Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            Dim oProxy As New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
            oProxy.LicenseServiceActive()
            Dim oProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            With New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                oProjectInfo = .GetProjectFromSys(ProjectId)
                If oProjectInfo Is Nothing Then oProjectInfo = oProxy.GetProject(ProjectId)
                If oProjectInfo IsNot Nothing AndAlso oProjectInfo.Id > 0 Then
                    Return SqlHelper.BuildSQLConnectionString(oProjectInfo.EbookServer, oProjectInfo.EbookUser, oProjectInfo.EbookPassword, oProjectInfo.EbookDatabase)
                Else
                    Return Nothing
                End If
            End With
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Chooses the connection for ProjectID, using the system connection when the id is 0 or below,
    ''' and delegates to the other overload. A failed project lookup passes Nothing on as the
    ''' connection string.
    ''' </summary>
    Public Function GetSatelliteAlert(ByVal ProjectID As Integer, ByVal ProgramCode As String) As String
        Dim ConnectionString As String = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        If ProjectID > 0 Then ConnectionString = GetProjectConnectionString(ProjectID)
        Return GetSatelliteAlert(ConnectionString, ProgramCode)
    End Function
    ''' <summary>
    ''' Returns Nothing when the satellite named by ProgramCode is installed and active in the
    ''' target project. Otherwise it returns a Spanish message saying the satellite is missing or
    ''' inactive. A failure to query is also returned as a message and never thrown, so callers test
    ''' the result for Nothing.
    ''' </summary>
    Public Function GetSatelliteAlert(ByVal ConnectionString As String, ByVal ProgramCode As String) As String
        Try
            Dim SatelliteBAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL With {.ConnectionString = ConnectionString}
            Dim Satellite = SatelliteBAL.GetSatellite(ProgramCode)
            If Satellite Is Nothing Then
                Return String.Format("El proyecto configurado no tiene instalado {0}.", ProgramCode)
            ElseIf Satellite.IsActive = False Then
                Return String.Format("El proyecto configurado no tiene activado {0}.", ProgramCode)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return String.Format("No se pudo establecer la conexión con el proyecto configurado: {0}", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Widens a column to nvarchar in one T-SQL batch on the system connection. The batch reads the
    ''' current character_maximum_length and alters the column only when it would grow, so the
    ''' column is never shrunk. Up to 4000, the target is nvarchar(NewLength): a current length of
    ''' 100 with NewLength 250 alters, and a current length of 300 leaves it. Above 4000 the target
    ''' is nvarchar(max), skipped when the length is already -1, which information_schema reports
    ''' for max columns. Blank names or a non-positive length do nothing.
    ''' </summary>
    Public Sub AlterColumnVarchar(ByVal TableName As String, ByVal ColumnName As String, ByVal NewLength As Integer)
        Try
            If Not String.IsNullOrWhiteSpace(TableName) AndAlso _
               Not String.IsNullOrWhiteSpace(ColumnName) AndAlso _
               NewLength > 0 Then
                ' If the table or column is not found, @length stays NULL, both comparisons
                ' evaluate to unknown, and no ALTER runs.
                Dim sqlString As String = "declare @length int "
                sqlString &= String.Format("select @length = character_maximum_length from information_schema.columns where table_name = '{0}' and column_name = '{1}' ", TableName, ColumnName)

                'Validamos si es menor a 4000 o en su defecto NVARCHAR(MAX)

                If NewLength <= 4000 Then
                    sqlString &= String.Format("if @length < {0} ", NewLength)
                    sqlString &= String.Format("alter table {0} alter column {1} nvarchar({2}) ", TableName, ColumnName, NewLength)
                Else
                    sqlString &= "if @length <> -1 "
                    sqlString &= String.Format("alter table {0} alter column {1} nvarchar(max) ", TableName, ColumnName)
                End If
                PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("AlterColumnVarchar: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Places exclusive locks on a document's header and detail rows by issuing updates that set
    ''' NUM_DOC to itself inside the caller's transaction. The locks are held until that transaction
    ''' commits or rolls back. Returns the affected-row count reported by the transaction's
    ''' ExecuteNonQuery. Returns 0 when either table name cannot be resolved, because the function
    ''' then ends without a Return.
    ''' </summary>
    Public Function LockBookByUpdate(ByVal BookName As String, ByVal Id As Integer, _
                              ByVal transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim docSys As New CLS_MAESTRA
            Dim HeaderTableName As String = docSys.GetHeaderTableName(BookName)
            Dim DetailTableName As String = docSys.GetDetailTableName(BookName)
            If Not String.IsNullOrWhiteSpace(HeaderTableName) AndAlso Not String.IsNullOrWhiteSpace(DetailTableName) Then

                ' Both statements run as one batch with the header first. A document with no
                ' detail rows still has its header row updated.
                Dim sqlString As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1} {2}", HeaderTableName, Id, vbNewLine)
                sqlString &= String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1}", DetailTableName, Id)

                Return transaction.ExecuteNonQuery(sqlString)

            End If
        Catch ex As Exception
            Throw New Exception(String.Format("LockBookByUpdate :{0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Runs the same self-assigning update batch without a caller transaction, through SqlHelper on
    ''' the system connection string. CLS_MAESTRA is also pointed at that connection to resolve the
    ''' table names. Returns 0 when either name is blank.
    ''' </summary>
    Public Function LockBookByUpdate(ByVal BookName As String, ByVal Id As Integer) As Integer
        Try
            Dim docSys As New CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim HeaderTableName As String = docSys.GetHeaderTableName(BookName)
            Dim DetailTableName As String = docSys.GetDetailTableName(BookName)
            If Not String.IsNullOrWhiteSpace(HeaderTableName) AndAlso Not String.IsNullOrWhiteSpace(DetailTableName) Then

                Dim sqlString As String = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1} {2}", HeaderTableName, Id, vbNewLine)
                sqlString &= String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC WHERE NUM_DOC = {1}", DetailTableName, Id)

                Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)

            End If
        Catch ex As Exception
            Throw New Exception(String.Format("LockBookByUpdate :{0}", ex.Message))
        End Try
    End Function

End Module
