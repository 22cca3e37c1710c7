' Configures the templates behind named books by attaching lookup helps and filters to template
' fields and by binding fields to fields of other books for document import. Most methods turn a
' book name into its TemplateId through CLS_Book.GetBook, find a field with
' CLS_Template_Fields.FindBy, change it and call Save. They then repeat the change for every
' template that dbCONF_DOC lists with PLANTILLAPADRE equal to that id. Helps are looked up by the
' description AYUDA- plus a name and filters by their description, so repeated calls reuse the
' first match. Failures are rethrown as plain exceptions prefixed with a method name.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Namespace General
''' <summary>
''' Declares no fields, so every piece of state lives in the database records that its methods load
''' and save.
''' </summary>
Public Class CLS_Funciones
    ''' <summary>
    ''' Finds or creates the help AYUDA-NameHelp and writes its id, ParentField and FilterField to
    ''' FieldName in the template of BookNameField and in each child template. The help's table and
    ''' code come from BookNameHelp. If BookNameField does not resolve to a book with a positive Id,
    ''' nothing is changed and no error is raised.
    ''' </summary>
    Public Sub GetOrCreateHelpFields(ByVal BookNameField As String, ByVal BookNameHelp As String, ByVal NameHelp As String, ByVal FieldName As String, ByVal FieldsList As ArrayList, ByVal FilterParentField As String, ByVal FilterField As String, ByVal FilterId As Integer)

        ' Stays 0 unless an existing help is found or a new one is saved.
        Dim HelpId As Integer
        Try

            Dim O_Booking As New CLS_Book()
            Dim O_BookInfo As CLS_BookInfo = O_Booking.GetBook(BookNameField)
            Dim O_HelpBooking As CLS_BookInfo = O_Booking.GetBook(BookNameHelp)

            If O_BookInfo IsNot Nothing AndAlso O_BookInfo.Id > 0 Then

                Dim O_Help As New CLS_HELP()
                Dim O_TabEstInfo As New CLS_TabEstInfo()
                ' Uses the same description format as GetOrCreateHelp, so both methods find and
                ' reuse the same helps by name.
                O_TabEstInfo.Description = String.Format("AYUDA-{0}", NameHelp)
                Dim L_Helps As List(Of CLS_TabEstInfo) = O_Help.FindBy(O_TabEstInfo)

                If L_Helps IsNot Nothing AndAlso L_Helps.Count > 0 Then

                    ' An existing help is reused unchanged, so FieldsList, BookNameHelp and
                    ' FilterId are ignored on this path and only the first match counts.
                    HelpId = L_Helps(0).Id

                Else

                    ' If no help exists and FieldsList or the help book is Nothing, nothing is saved. HelpId then
                    ' stays 0, and that 0 is written to the template fields below.
                    If FieldsList IsNot Nothing AndAlso O_HelpBooking IsNot Nothing Then

                        ' Only indexes 0 to 5 fill slots, and each header repeats its field name;
                        ' items after the sixth are skipped.
                        For i As Integer = 0 To FieldsList.Count - 1

                            If i = 0 Then
                                O_TabEstInfo.Field1 = CStr(FieldsList(i))
                                O_TabEstInfo.Header1 = CStr(FieldsList(i))
                            ElseIf i = 1 Then
                                O_TabEstInfo.Field2 = CStr(FieldsList(i))
                                O_TabEstInfo.Header2 = CStr(FieldsList(i))
                            ElseIf i = 2 Then
                                O_TabEstInfo.Field3 = CStr(FieldsList(i))
                                O_TabEstInfo.Header3 = CStr(FieldsList(i))
                            ElseIf i = 3 Then
                                O_TabEstInfo.Field4 = CStr(FieldsList(i))
                                O_TabEstInfo.Header4 = CStr(FieldsList(i))
                            ElseIf i = 4 Then
                                O_TabEstInfo.Field5 = CStr(FieldsList(i))
                                O_TabEstInfo.Header5 = CStr(FieldsList(i))
                            ElseIf i = 5 Then
                                O_TabEstInfo.Field6 = CStr(FieldsList(i))
                                O_TabEstInfo.Header6 = CStr(FieldsList(i))
                            End If
                        Next

                        ' Example: a help book with Id 37 gives the code AF4-37.
                        O_TabEstInfo.Code = "AF4-" & O_HelpBooking.Id.ToString()
                        O_TabEstInfo.TableName = O_HelpBooking.HeaderTableName
                        ' A FilterId of 0 or less leaves the property at its default.
                        If FilterId > 0 Then O_TabEstInfo.FilterId = FilterId
                        HelpId = O_Help.Save(O_TabEstInfo)

                    End If

                End If

                Dim O_Template_Fields As New CLS_Template_Fields()
                O_Template_Fields.FieldName = FieldName
                O_Template_Fields.TemplateId = O_BookInfo.TemplateId

                Dim L_Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(O_Template_Fields)

                If L_Fields IsNot Nothing AndAlso L_Fields.Count > 0 Then

                    O_Template_Fields = L_Fields(0)
                    O_Template_Fields.ParentField = FilterParentField
                    O_Template_Fields.FilterField = FilterField
                    ' Overwrites any HelpId the field already had, even with 0. SetHelpField, by
                    ' contrast, keeps an existing non-zero help.
                    O_Template_Fields.HelpId = HelpId
                    O_Template_Fields.Save()

                End If

                ' Each returned CVE_DOC is a template whose PLANTILLAPADRE is this template, and
                ' the same field settings are copied to it.
                Dim _template As String = String.Format("select CVE_DOC from dbCONF_DOC where PLANTILLAPADRE = {0}", O_BookInfo.TemplateId)
                Dim _dt As DataTable = SqlHelper.ExecuteDatatable(_template, [GLOBAL].CONFIG.SystemConnectionString)

                If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then
                    For Each dr As DataRow In _dt.Rows
                        O_Template_Fields = New CLS_Template_Fields()
                        O_Template_Fields.FieldName = FieldName
                        ' CInt fails on a DBNull CVE_DOC, and the error leaves through the Catch
                        ' below.
                        O_Template_Fields.TemplateId = CInt(dr("CVE_DOC"))

                        L_Fields = CLS_Template_Fields.FindBy(O_Template_Fields)

                        If L_Fields IsNot Nothing AndAlso L_Fields.Count > 0 Then

                            O_Template_Fields = L_Fields(0)
                            O_Template_Fields.ParentField = FilterParentField
                            O_Template_Fields.FilterField = FilterField
                            O_Template_Fields.HelpId = HelpId
                            O_Template_Fields.Save()

                        End If
                    Next
                End If


            End If

        Catch ex As Exception
            ' The original exception is not attached as InnerException, so only its message
            ' reaches the caller, behind this prefix.
            Throw New Exception(String.Format("GetOrCreateHelpFields: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Overload for callers that supply detail rows. If Filters_Detail is Nothing or empty, the
    ''' full overload builds one detail whose field name, description, book type, operator and
    ''' default value are all empty strings.
    ''' </summary>
    Public Function GetOrCreateFilterHelp(ByVal FilterDescription As String, ByVal FilterSelection As String, ByVal BookName As String, ByVal Filters_Detail As List(Of CLS_TemplateFilters_Detail)) As Integer

        Try

            Return GetOrCreateFilterHelp(FilterDescription, FilterSelection, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, BookName, Filters_Detail)

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateFilterHelp: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Overload without a detail list. When no filter has this description, a single detail is
    ''' always built from these arguments.
    ''' </summary>
    Public Function GetOrCreateFilterHelp(ByVal FilterDescription As String, ByVal FilterSelection As String, ByVal FilterVariableName As String, ByVal FilterFieldName As String, ByVal FilterFieldDescription As String, ByVal FieldBookType As String, ByVal Operador As String, DefaultValue As String, ByVal BookName As String) As Integer

        Try

            Return GetOrCreateFilterHelp(FilterDescription, FilterSelection, FilterVariableName, FilterFieldName, FilterFieldDescription, FieldBookType, Operador, DefaultValue, BookName, Nothing)

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateFilterHelp: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Returns the FilterId of the first filter with this description, or saves a new filter for
    ''' the book's template and returns the id from Save. If GetBook returns Nothing, reading
    ''' TemplateId fails and the error comes back wrapped.
    ''' </summary>
    Public Function GetOrCreateFilterHelp(ByVal FilterDescription As String, ByVal FilterSelection As String, ByVal FilterVariableName As String, ByVal FilterFieldName As String, ByVal FilterFieldDescription As String, ByVal FieldBookType As String, ByVal Operador As String, DefaultValue As String, ByVal BookName As String, ByVal Filters_Detail As List(Of CLS_TemplateFilters_Detail)) As Integer

        Try

            Dim _helpBookingBAL As New CLS_Book()
            Dim _bookInfo As CLS_BookInfo = _helpBookingBAL.GetBook(BookName)
            Dim _templateId As Integer = _bookInfo.TemplateId
            Dim _filterBAL As New CLS_TemplateFilters()
            _filterBAL.FilterDescription = FilterDescription
            ' At this point the search object carries only the description, so an existing match
            ' is returned without checking its TemplateId or FilterSelection.
            Dim _filterCol As List(Of CLS_TemplateFilters) = CLS_TemplateFilters.FindBy(_filterBAL)

            If _filterCol IsNot Nothing AndAlso _filterCol.Count > 0 Then

                Return _filterCol(0).FilterId

            Else

                _filterBAL.FilterDescription = FilterDescription
                _filterBAL.TemplateId = _templateId
                _filterBAL.FilterSelection = FilterSelection

                If Filters_Detail IsNot Nothing AndAlso Filters_Detail.Count > 0 Then

                    ' The caller's list object becomes the filter's collection without being
                    ' copied.
                    _filterBAL.FilterCollection = Filters_Detail

                Else

                    _filterBAL.FilterCollection = New List(Of CLS_TemplateFilters_Detail)()

                    Dim _filterDetail As New CLS_TemplateFilters_Detail()
                    ' The fixed values @ftro1, Y and E are stored as they are; only the field data
                    ' and operator come from the arguments.
                    _filterDetail.VariableName = "@ftro1"
                    _filterDetail.Concatena = "Y"
                    _filterDetail.FieldName = FilterFieldName
                    _filterDetail.FieldDescription = FilterFieldDescription
                    _filterDetail.FieldBookType = FieldBookType
                    _filterDetail.SectionType = "E"
                    _filterDetail.Operator = Operador
                    _filterDetail.DefValue = DefaultValue
                    _filterBAL.FilterCollection.Add(_filterDetail)

                End If

                Return _filterBAL.Save()

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateFilterHelp: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Thin wrapper that fixes the section to E. BindingTable is passed on as the binding book
    ''' name.
    ''' </summary>
    Public Sub GetOrCreateDocumentImport(ByVal FieldName As String, ByVal BindingField As String, ByVal BookName As String, ByVal BindingTable As String, ByVal CampoClave As Boolean)
        Try

            SetImportDocuments(BookName, FieldName, "E", BindingTable, BindingField, CampoClave)

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateDocumentImport: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Binds FieldName in BookName's template, and in each of its child templates, to
    ''' BindingFieldName of BindingBookName's template. It stores the binding table id from
    ''' GetBindingTableId, the binding field name and the key flag. If any of the five string inputs
    ''' is Nothing or empty, it returns without saving anything and without an error.
    ''' </summary>
    Public Shared Sub SetImportDocuments(ByVal BookName As String, ByVal FieldName As String, ByVal SectionType As String, _
                                         ByVal BindingBookName As String, ByVal BindingFieldName As String, IsKeyField As Boolean)

        Try

            If BookName Is Nothing OrElse String.IsNullOrEmpty(BookName) Then
                Return
            End If

            If FieldName Is Nothing OrElse String.IsNullOrEmpty(FieldName) Then
                Return
            End If

            If SectionType Is Nothing OrElse String.IsNullOrEmpty(SectionType) Then
                Return
            End If

            If BindingBookName Is Nothing OrElse String.IsNullOrEmpty(BindingBookName) Then
                Return
            End If

            If BindingFieldName Is Nothing OrElse String.IsNullOrEmpty(BindingFieldName) Then
                Return
            End If

            Dim _booking As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _booking.GetBook(BookName)

            ' Captured before _bookInfo is reassigned below, so the child-template query uses the
            ' source book's template, not the binding book's.
            Dim _templateId As Integer = _bookInfo.TemplateId
            ' GetTemplateField can return one of the fixed control fields from
            ' GetBookControlFields when the template has no stored field with this name.
            Dim _field As CLS_Template_Fields = GetTemplateField(CStr(_bookInfo.TemplateId), FieldName, SectionType)

            If _field IsNot Nothing Then

                _bookInfo = _booking.GetBook(BindingBookName)
                ' The binding side is always looked up in section E, whatever SectionType is.
                Dim _bindingField As CLS_Template_Fields = GetTemplateField(CStr(_bookInfo.TemplateId), BindingFieldName, "E")
                Dim _processDocumentsBAL As New CLS_BindingBAL()

                If _bindingField IsNot Nothing Then
                    _field.BindingTable = _processDocumentsBAL.GetBindingTableId(BindingBookName, _bindingField.FieldName, _bindingField.Description)
                    _field.BindingField = _bindingField.FieldName
                    _field.isKeyField = IsKeyField
                    _field.Save()
                End If

            End If

            ' Child templates are processed even when the parent field was not found, since each
            ' child is looked up on its own.
            Dim _template As String = String.Format("select CVE_DOC from dbCONF_DOC where PLANTILLAPADRE = {0}", _templateId)
            Dim _dt As DataTable = SqlHelper.ExecuteDatatable(_template, [GLOBAL].CONFIG.SystemConnectionString)

            If _dt IsNot Nothing AndAlso _dt.Rows.Count > 0 Then

                Dim _processDocumentsBAL As New CLS_BindingBAL()

                Dim _sourceBindingField As CLS_Template_Fields = GetTemplateField(CStr(_booking.GetBook(BindingBookName).TemplateId), BindingFieldName, "E")

                For Each dr As DataRow In _dt.Rows

                    Dim _bindingField As CLS_Template_Fields = _sourceBindingField
                    ' CVE_DOC is passed as text and turned back into an integer inside
                    ' GetTemplateField.
                    Dim _childField As CLS_Template_Fields = GetTemplateField(CStr(dr("CVE_DOC")), FieldName, SectionType)

                    If _bindingField IsNot Nothing AndAlso _childField IsNot Nothing Then

                        _childField.BindingTable = _processDocumentsBAL.GetBindingTableId(BindingBookName, _bindingField.FieldName, _bindingField.Description)
                        _childField.BindingField = _bindingField.FieldName
                        _childField.isKeyField = IsKeyField
                        _childField.Save()

                    End If

                Next

            End If

        Catch ex As Exception
            ' Nested failures chain their prefixes. Example: a bad id inside GetTemplateField
            ' reaches the caller as SetImportDocuments: GetTemplateFields: followed by the
            ' original message.
            Throw New Exception(String.Format("SetImportDocuments: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Builds a new collection on each call, holding eleven fixed section E control fields typed
    ''' NUMERO, FECHA, TEXTO or SINO. GetTemplateField falls back to these when a template has no
    ''' stored field of that name.
    ''' </summary>
    Public Shared Function GetBookControlFields() As CLS_Template_Field_Collection

        Try

            Dim _fieldCol As New CLS_Template_Field_Collection()
            Dim _sysField As New CLS_Template_Fields()

            With _sysField
                .FieldName = "CVE_ENC"
                .Description = "Clave de encabezado"
                .FieldType = "NUMERO"
                ' Converting a string to Char keeps only its first character.
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            ' A new instance is created before each With. Reusing one object would add the same
            ' reference eleven times, and every entry would end with the last values set.
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "CVE_BLOQ"
                .Description = "Clave de bloque"
                .FieldType = "NUMERO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "NUM_DOC"
                .Description = "Folio"
                .FieldType = "NUMERO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "FHA_ALTA"
                .Description = "Fecha de alta"
                .FieldType = "FECHA"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "FHA_CAMBIO"
                .Description = "Fecha de cambio"
                .FieldType = "FECHA"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "USUARIO"
                .Description = "Usuario"
                .FieldType = "TEXTO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "ULTIMOUSR"
                .Description = "Último usuario"
                .FieldType = "TEXTO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "ACTUALIZADO"
                .Description = "Actualizado"
                .FieldType = "SINO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "NUMDOCPADRE"
                .Description = "Folio padre"
                .FieldType = "NUMERO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "BLQPADRE"
                .Description = "Bloque padre"
                .FieldType = "NUMERO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)
            _sysField = New CLS_Template_Fields()

            With _sysField
                .FieldName = "CONT_ENC"
                .Description = "Contenido de encabezado"
                .FieldType = "NUMERO"
                .SectionType = CType("E", Char)
            End With

            _fieldCol.Add(_sysField)

            Return _fieldCol

        Catch ex As Exception
            Throw New Exception(String.Format("GetBookControlFields: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Returns the first stored field of this template that matches the name and section. Otherwise
    ''' it returns the matching control field from GetBookControlFields, or Nothing. Example:
    ''' FHA_ALTA with section E and no stored row gives the fixed FECHA definition.
    ''' </summary>
    Public Shared Function GetTemplateField(ByVal TemplateId As String, ByVal FieldName As String, ByVal SectionType As String) As CLS_Template_Fields

        Try

            Dim _field As New CLS_Template_Fields()
            _field.FieldName = FieldName
            ' Only the first character of SectionType is used, so Encabezado acts the same as E.
            _field.SectionType = CType(SectionType, Char)
            ' Non-numeric TemplateId text makes CInt throw, and the error is rethrown below under
            ' the prefix GetTemplateFields.
            _field.TemplateId = CInt(TemplateId)
            Dim _templateFieldsCol As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_field)

            If _templateFieldsCol IsNot Nothing AndAlso _templateFieldsCol.Count > 0 Then

                Return _templateFieldsCol(0)

            End If

            _templateFieldsCol = GetBookControlFields()
            _field = _templateFieldsCol.GetField(FieldName, CType(SectionType, Char))

            If _field IsNot Nothing Then

                Return _field

            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("GetTemplateFields: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Sets the help only in the book's own template, not in child templates. It writes when the
    ''' field has no help yet or when HelpId is 0. Example: a field with HelpId 12 stays unchanged
    ''' when called with 30, but called with 0 it is cleared.
    ''' </summary>
    Public Shared Sub SetHelpField(ByVal BookName As String, ByVal FieldName As String, ByVal SectionType As String, ByVal HelpId As Integer, Optional ByVal MultiHelp As Boolean = False)


        Try

            Dim _booking As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _booking.GetBook(BookName)
            Dim _field As New CLS_Template_Fields
            _field.FieldName = FieldName
            _field.SectionType = CType(SectionType, Char)
            _field.TemplateId = _bookInfo.TemplateId
            Dim _templateFieldsCol As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_field)

            If _templateFieldsCol IsNot Nothing AndAlso _templateFieldsCol.Count > 0 Then

                _field = _templateFieldsCol(0)

                If _field.HelpId = 0 OrElse HelpId = 0 Then
                    ' Multiple is updated only under the same condition as HelpId.
                    _field.Multiple = MultiHelp
                    _field.HelpId = HelpId
                    _field.Save()
                End If

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("SetHelpField: {0}", ex.Message))
        End Try

    End Sub
    ''' <summary>
    ''' Returns 0 for empty inputs or a book that is not found. Otherwise it returns the id of the
    ''' first help named AYUDA-HelpDescription, or saves a new help and returns the result of Save.
    ''' Unlike GetOrCreateHelpFields, the table and code come from the same book, Status is set to
    ''' Okey, and FilterId is stored even when it is 0.
    ''' </summary>
    Public Shared Function GetOrCreateHelp(BookName As String, HelpDescription As String, ByVal Fields As Dictionary(Of String, String), FilterId As Integer) As Integer

        Try

            If BookName Is Nothing OrElse String.IsNullOrEmpty(BookName) Then Return 0
            If HelpDescription Is Nothing OrElse String.IsNullOrEmpty(HelpDescription) Then Return 0
            If Fields Is Nothing OrElse Fields.Count <= 0 Then Return 0

            Dim _helpBookingBAL As New CLS_Book()
            Dim _bookInfo As CLS_BookInfo = _helpBookingBAL.GetBook(BookName)

            If _bookInfo IsNot Nothing AndAlso _bookInfo.Id > 0 Then

                Dim O_Help As New CLS_HELP()
                Dim O_TabEstInfo As New CLS_TabEstInfo()
                O_TabEstInfo.Description = String.Format("AYUDA-{0}", HelpDescription)
                Dim L_Helps As List(Of CLS_TabEstInfo) = O_Help.FindBy(O_TabEstInfo)

                If L_Helps IsNot Nothing AndAlso L_Helps.Count > 0 Then
                    Return L_Helps(0).Id
                End If

                Dim _cont As Integer = 0
                ' Slots follow the dictionary's enumeration order. Entries after the sixth still
                ' raise _cont but match no Case, so they are dropped.
                For Each dr In Fields

                    With O_TabEstInfo

                        Dim Field = dr.Key
                        ' A blank value falls back to the key. Example: {RFC: empty, NOMBRE:
                        ' Nombre} gives Header1 RFC and Header2 Nombre.
                        Dim Header = If(String.IsNullOrWhiteSpace(dr.Value), Field, dr.Value)

                        Select Case _cont
                            Case 0
                                .Field1 = Field
                                .Header1 = Header
                            Case 1
                                .Field2 = Field
                                .Header2 = Header
                            Case 2
                                .Field3 = Field
                                .Header3 = Header
                            Case 3
                                .Field4 = Field
                                .Header4 = Header
                            Case 4
                                .Field5 = Field
                                .Header5 = Header
                            Case 5
                                .Field6 = Field
                                .Header6 = Header
                        End Select

                    End With

                    _cont += 1

                Next

                O_TabEstInfo.TableName = _bookInfo.HeaderTableName
                O_TabEstInfo.Code = String.Format("AF4-{0}", _bookInfo.Id.ToString)
                O_TabEstInfo.Status = CLS_TabEstInfo.eStatus.Okey
                O_TabEstInfo.FilterId = FilterId

                Return O_Help.Save(O_TabEstInfo)

            End If

            Return 0

        Catch ex As Exception
            Throw New Exception(String.Format("GetHelp: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Replaces all six field and header slots of an existing help. It returns False when Fields is
    ''' empty or Nothing, or when Headers is Nothing. An empty Headers list is accepted and leaves
    ''' every header blank.
    ''' </summary>
    Public Shared Function UpdateHelpFields(ByVal HelpId As Integer, ByVal Fields As List(Of String), ByVal Headers As List(Of String)) As Boolean

        Try

            If Fields Is Nothing OrElse Fields.Count <= 0 Then Return False
            If Headers Is Nothing OrElse Fields.Count <= 0 Then Return False

            Dim O_Help As New CLS_HELP()
            Dim O_TabEstInfo As CLS_TabEstInfo = O_Help.GetHelp(HelpId)

            If O_TabEstInfo IsNot Nothing Then

                ' Clearing first keeps old values from surviving. Example: a help with five fields
                ' updated with three ends with slots 4 to 6 empty.
                O_TabEstInfo.Field1 = String.Empty
                O_TabEstInfo.Field2 = String.Empty
                O_TabEstInfo.Field3 = String.Empty
                O_TabEstInfo.Field4 = String.Empty
                O_TabEstInfo.Field5 = String.Empty
                O_TabEstInfo.Field6 = String.Empty

                O_TabEstInfo.Header1 = String.Empty
                O_TabEstInfo.Header2 = String.Empty
                O_TabEstInfo.Header3 = String.Empty
                O_TabEstInfo.Header4 = String.Empty
                O_TabEstInfo.Header5 = String.Empty
                O_TabEstInfo.Header6 = String.Empty

                For i As Integer = 0 To Fields.Count - 1

                    If i > 5 Then
                        Exit For
                    End If

                    Dim field As String = Fields(i)
                    ' An empty entry leaves its slot blank instead of moving later fields up, so
                    ' positions stay aligned with Headers.
                    If field IsNot Nothing AndAlso Not String.IsNullOrEmpty(field) Then

                        Select Case i
                            Case 0
                                O_TabEstInfo.Field1 = field
                            Case 1
                                O_TabEstInfo.Field2 = field
                            Case 2
                                O_TabEstInfo.Field3 = field
                            Case 3
                                O_TabEstInfo.Field4 = field
                            Case 4
                                O_TabEstInfo.Field5 = field
                            Case 5
                                O_TabEstInfo.Field6 = field
                        End Select


                    End If

                Next

                For i As Integer = 0 To Headers.Count - 1

                    ' Headers are limited to six and to the number of fields. Example: two fields
                    ' and four headers set only Header1 and Header2.
                    If i > 5 OrElse i > Fields.Count - 1 Then
                        Exit For
                    End If

                    Dim header As String = Headers(i)
                    If header IsNot Nothing AndAlso Not String.IsNullOrEmpty(header) Then

                        Select Case i
                            Case 0
                                O_TabEstInfo.Header1 = header
                            Case 1
                                O_TabEstInfo.Header2 = header
                            Case 2
                                O_TabEstInfo.Header3 = header
                            Case 3
                                O_TabEstInfo.Header4 = header
                            Case 4
                                O_TabEstInfo.Header5 = header
                            Case 5
                                O_TabEstInfo.Header6 = header
                        End Select


                    End If

                Next

                O_Help.Save(O_TabEstInfo)

            End If

            ' Returns True even when GetHelp finds nothing and no save happens.
            Return True

        Catch ex As Exception
            Throw New Exception(String.Format("UpdateHelpFields: {0}", ex.Message))
        End Try

    End Function
    ''' <summary>
    ''' Encodes the bitmap as PNG bytes and disposes the bitmap that was passed in, so the caller
    ''' must not use it afterwards.
    ''' </summary>
    Public Shared Function BmpToBytes(ByVal bmp As Bitmap) As Byte()
        Dim _memoryStream As New IO.MemoryStream
        bmp.Save(_memoryStream, System.Drawing.Imaging.ImageFormat.Png)
        Dim bmpBytes As Byte() = _memoryStream.ToArray()
        bmp.Dispose()
        _memoryStream.Close()
        Return bmpBytes
    End Function

End Class
End Namespace
