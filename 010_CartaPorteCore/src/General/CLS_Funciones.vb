' Helpers that set up the metadata of books and their templates. They find or create help lookups,
' which are records whose description is "AYUDA-" plus a name. They also find or create filters,
' link a field to a field of another book for import, and assign a help id to a field. The filter
' id from GetOrCreateFilterHelp can be passed as FilterId to GetOrCreateHelpFields or
' GetOrCreateHelp, and the help id those return can be passed to SetHelpField.
' GetOrCreateHelpFields and SetImportDocuments also repeat their update on every template whose
' PLANTILLAPADRE row in dbCONF_DOC points to the book's template. Every method with a Try rethrows
' failures as a plain Exception whose message starts with a method name, so only the original
' message is kept.
Imports System.Drawing.Imaging
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.GlobalSettings
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace General
Public Class CLS_Funciones

    ''' <summary>
    ''' Puts a help on FieldName. BookNameField is the book whose template owns the field, and
    ''' BookNameHelp is the book whose header table the help lists. FilterParentField and
    ''' FilterField are written to the field as given, so calling with the defaults writes empty
    ''' strings over any earlier values.
    ''' </summary>
    Public Sub GetOrCreateHelpFields(BookNameField As String, BookNameHelp As String, NameHelp As String, FieldName As String, FieldsList As ArrayList, Optional FilterParentField As String = "", Optional FilterField As String = "", Optional FilterId As Integer = 0)

        Try
            Dim HelpId As Integer
            Dim BookControl As New CLS_Book
            Dim bkBindingColumns As CLS_BookInfo = BookControl.GetBook(BookNameField)
            Dim bkBindingHeaders As CLS_BookInfo = BookControl.GetBook(BookNameHelp)
            Dim tabInfo As CLS_TabEstInfo
            Dim listTabInfo As List(Of CLS_TabEstInfo)
            Dim helpControl As CLS_HELP
            ' If the field's book is Nothing or has Id 0, the method does nothing at all: no help
            ' is created and no field is bound.
            If bkBindingColumns IsNot Nothing AndAlso bkBindingColumns.Id > 0 Then
                helpControl = New CLS_HELP
                tabInfo = New CLS_TabEstInfo
                tabInfo.Description = $"AYUDA-{NameHelp}"
                ' The query object carries only the description. When a help with that description
                ' already exists, its id is reused as it is, and FieldsList and FilterId are not
                ' applied to it.
                listTabInfo = helpControl.FindBy(tabInfo)
                If listTabInfo IsNot Nothing AndAlso listTabInfo.Count > 0 Then
                    HelpId = listTabInfo(0).Id
                Else
                    ' With FieldsList or the help book Nothing no help is created and HelpId stays 0,
                    ' so the bindings below set the field's help to 0.
                    If FieldsList IsNot Nothing AndAlso bkBindingHeaders IsNot Nothing Then
                        ' Only positions 0 to 5 fill a slot. A seventh or later entry is read but
                        ' stored nowhere. Each entry is used as both column and header, so headers
                        ' always repeat the field names.
                        For iField As Integer = 0 To FieldsList.Count - 1
                            If iField = 0 Then
                                tabInfo.Field1 = CType(FieldsList(iField), String)
                                tabInfo.Header1 = CType(FieldsList(iField), String)
                            ElseIf iField = 1 Then
                                tabInfo.Field2 = CType(FieldsList(iField), String)
                                tabInfo.Header2 = CType(FieldsList(iField), String)
                            ElseIf iField = 2 Then
                                tabInfo.Field3 = CType(FieldsList(iField), String)
                                tabInfo.Header3 = CType(FieldsList(iField), String)
                            ElseIf iField = 3 Then
                                tabInfo.Field4 = CType(FieldsList(iField), String)
                                tabInfo.Header4 = CType(FieldsList(iField), String)
                            ElseIf iField = 4 Then
                                tabInfo.Field5 = CType(FieldsList(iField), String)
                                tabInfo.Header5 = CType(FieldsList(iField), String)
                            ElseIf iField = 5 Then
                                tabInfo.Field6 = CType(FieldsList(iField), String)
                                tabInfo.Header6 = CType(FieldsList(iField), String)
                            End If
                        Next
                        ' The code is "AF4-" plus the help book's Id, so a book with Id 37 gives
                        ' "AF4-37". The help reads from that book's header table.
                        tabInfo.Code = "AF4-" & bkBindingHeaders.Id.ToString
                        tabInfo.TableName = bkBindingHeaders.HeaderTableName
                        ' The default FilterId of 0 leaves tabInfo's filter untouched, so no
                        ' filter is attached to a new help.
                        If FilterId > 0 Then
                            tabInfo.FilterId = FilterId
                        End If
                        ' The id returned by Save is the HelpId that is written to the field in
                        ' the parent template and in every child template below.
                        HelpId = helpControl.Save(tabInfo)
                    End If
                End If
                ' The field is searched for in the template of BookNameField, and only the first
                ' match is changed.
                Dim bindingFieldsLst As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {
                    .FieldName = FieldName,
                    .TemplateId = bkBindingColumns.TemplateId})
                If bindingFieldsLst IsNot Nothing AndAlso bindingFieldsLst.Count > 0 Then
                    With bindingFieldsLst(0)
                        .ParentField = FilterParentField
                        .FilterField = FilterField
                        .HelpId = HelpId
                        .Save()
                    End With
                End If
                ' Child templates get the same help, parent field and filter field, so documents
                ' derived from the book show the same help.
                Dim dtDocs As DataTable = SqlHelper.ExecuteDatatable(String.Format("select CVE_DOC from dbCONF_DOC where PLANTILLAPADRE = {0}", bkBindingColumns.TemplateId), CONFIG.SystemConnectionString)
                If dtDocs IsNot Nothing AndAlso dtDocs.Rows.Count > 0 Then
                    For Each drDoc As DataRow In dtDocs.Rows
                        bindingFieldsLst = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {
                                .FieldName = FieldName,
                                .TemplateId = CType(drDoc("CVE_DOC"), Integer)})
                        If bindingFieldsLst IsNot Nothing AndAlso bindingFieldsLst.Count > 0 Then
                            With bindingFieldsLst(0)
                                .ParentField = FilterParentField
                                .FilterField = FilterField
                                .HelpId = HelpId
                                .Save()
                            End With
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Throw New Exception($"GetOrCreateHelpFields: {ex.Message}")
        End Try

    End Sub
    ''' <summary>
    ''' Obtiene o crea un filtro de ayuda para los campos de un libro
    ''' </summary>
    ''' <param name="FilterDescription">Descripción del filtro a buscar</param>
    ''' <param name="FilterSelection">Campo para la primer selección</param>
    ''' <returns>Clave del filtro encontrado o recién creado</returns>
    Public Function GetOrCreateFilterHelp(FilterDescription As String, FilterSelection As String, BookName As String, Filters_Detail As List(Of CLS_TemplateFilters_Detail)) As Integer

        Try
            ' Blank detail values are passed down. So if Filters_Detail is Nothing or empty, the
            ' new filter gets one detail whose field, description, type, operator and default are
            ' all empty.
            Return GetOrCreateFilterHelp(FilterDescription, FilterSelection, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, BookName, Filters_Detail)
        Catch ex As Exception
            Throw New Exception($"GetOrCreateFilterHelp: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Obtiene o crea un filtro de ayuda para los campos de un libro
    ''' </summary>
    ''' <param name="FilterDescription">Descripción del filtro a buscar</param>
    ''' <param name="FilterSelection">Campo para la primer selección</param>
    ''' <returns>Clave del filtro encontrado o recién creado</returns>
    Public Function GetOrCreateFilterHelp(FilterDescription As String, FilterSelection As String, FilterVariableName As String, FilterFieldName As String, FilterFieldDescription As String, FieldBookType As String,
                                          Operador As String, DefaultValue As String, BookName As String) As Integer

        Try
            ' Passing Nothing for Filters_Detail forces the core overload to build its single
            ' detail from these arguments.
            Return GetOrCreateFilterHelp(FilterDescription, FilterSelection, FilterVariableName, FilterFieldName, FilterFieldDescription, FieldBookType, Operador, DefaultValue, BookName, Nothing)
        Catch ex As Exception
            Throw New Exception($"GetOrCreateFilterHelp: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Obtiene o crea un filtro de ayuda para los campos de un libro
    ''' </summary>
    ''' <param name="FilterDescription">Descripción del filtro a buscar</param>
    ''' <param name="FilterSelection">Campo para la primer selección</param>
    ''' <returns>Clave del filtro encontrado o recién creado</returns>
    Public Function GetOrCreateFilterHelp(FilterDescription As String, FilterSelection As String, FilterVariableName As String, FilterFieldName As String, FilterFieldDescription As String, FieldBookType As String,
                                          Operador As String, DefaultValue As String, BookName As String, Filters_Detail As List(Of CLS_TemplateFilters_Detail)) As Integer
        Dim FilterId As Integer
        Try
            Dim BkControl As New CLS_Book
            Dim bkAddSearch As CLS_BookInfo = BkControl.GetBook(BookName)
            Dim templateId As Integer = bkAddSearch.TemplateId
            Dim filterControl As New CLS_TemplateFilters
            filterControl.FilterDescription = FilterDescription
            ' The lookup sets only FilterDescription, not the template. A filter with that
            ' description made for any book is returned, and none of the other arguments are
            ' applied to it.
            Dim filtersLst As List(Of CLS_TemplateFilters) = CLS_TemplateFilters.FindBy(filterControl)
            If filtersLst IsNot Nothing AndAlso filtersLst.Count > 0 Then
                FilterId = filtersLst(0).FilterId
            Else
                ' The same query object is filled in and saved, so its description is the key that
                ' finds this filter on the next call.
                filterControl.FilterDescription = FilterDescription
                filterControl.TemplateId = templateId
                filterControl.FilterSelection = FilterSelection
                'Se agregan los detalles del filtro
                If Filters_Detail IsNot Nothing AndAlso Filters_Detail.Count > 0 Then
                    filterControl.FilterCollection = Filters_Detail
                Else
                    filterControl.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                    Dim FilterDetailCtrl As New CLS_TemplateFilters_Detail With {
                            .VariableName = "@ftro1",
                            .Concatena = "Y",
                            .FieldName = FilterFieldName,
                            .FieldDescription = FilterFieldDescription,
                            .FieldBookType = FieldBookType,
                            .SectionType = "E",
                            .Operator = Operador,
                            .DefValue = DefaultValue}
                    filterControl.FilterCollection.Add(FilterDetailCtrl)
                End If
                ' Save returns the new filter's id. Callers pass this id on as FilterId to
                ' GetOrCreateHelpFields or GetOrCreateHelp.
                FilterId = filterControl.Save
            End If

        Catch ex As Exception
            Throw New Exception($"GetOrCreateFilterHelp: {ex.Message}")
        End Try

        Return FilterId

    End Function

    ''' <summary>
    ''' Links the header-section field FieldName of BookName to BindingField of another book.
    ''' BindingTable is passed to SetImportDocuments as the name of that source book.
    ''' </summary>
    Public Sub GetOrCreateDocumentImport(
        FieldName As String,
        BindingField As String,
        BookName As String,
        BindingTable As String,
        Optional CampoClave As Boolean = False)

        Try
            SetImportDocuments(BookName, FieldName, "E", BindingTable, BindingField, CampoClave)

        Catch ex As Exception
            Throw New Exception($"GetOrCreateDocumentImport: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Actualiza los campos que establecen una importación de datos
    ''' </summary>
    ''' <param name="BookName">Nombre del Libro</param>
    ''' <param name="FieldName">Descripción del campo</param>
    ''' <param name="SectionType">Tipo de sección</param>
    ''' <param name="BindingBookName">Nombre del libro origen</param>
    ''' <param name="BindingFieldName">Nombre del campo en el libro origen</param>
    Public Shared Sub SetImportDocuments(BookName As String, FieldName As String, SectionType As String, BindingBookName As String, BindingFieldName As String, IsKeyField As Boolean)

        Try
            ' A Nothing or empty argument makes the call return quietly with no change and no
            ' exception. The five checks are all needed before the lookups run.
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
            Dim bookControl As New CLS_Book
            Dim bkData = bookControl.GetBook(BookName)
            Dim templateId As Integer = bkData.TemplateId
            ' For a name in the standard control set, GetTemplateField can return one of the new
            ' objects from GetBookControlFields rather than a stored field. Save is then called on
            ' that object.
            Dim bindingfield As CLS_Template_Fields = GetTemplateField(CStr(bkData.TemplateId), FieldName, SectionType)
            If bindingfield IsNot Nothing Then
                ' The source field is always looked up in the header section "E" of the binding
                ' book, whatever SectionType says for the target.
                Dim bindingfield_origin As CLS_Template_Fields = GetTemplateField(CStr(bookControl.GetBook(BindingBookName).TemplateId), BindingFieldName, "E")
                Dim bindingTable As New CLS_BindingBAL
                If bindingfield_origin IsNot Nothing Then
                    ' The binding table id is found from the source book name together with the
                    ' source field's stored name and description.
                    bindingfield.BindingTable = bindingTable.GetBindingTableId(BindingBookName, bindingfield_origin.FieldName, bindingfield_origin.Description)
                    bindingfield.BindingField = bindingfield_origin.FieldName
                    bindingfield.isKeyField = IsKeyField
                    bindingfield.Save()
                End If
            End If

            ' Child templates are still processed when the parent template has no such field,
            ' because templateId was read before that check.
            Dim dtDocs As DataTable = SqlHelper.ExecuteDatatable(String.Format("select CVE_DOC from dbCONF_DOC where PLANTILLAPADRE = {0}", templateId), CONFIG.SystemConnectionString)
            If dtDocs IsNot Nothing AndAlso dtDocs.Rows.Count > 0 Then
                Dim bindingTable As New CLS_BindingBAL
                ' The source field is looked up once for all children. If it is Nothing, no child
                ' field is changed.
                Dim bindingfield_source As CLS_Template_Fields = GetTemplateField(CStr(bookControl.GetBook(BindingBookName).TemplateId), BindingFieldName, "E")
                For Each drDoc As DataRow In dtDocs.Rows
                    ' CVE_DOC is turned into text here because GetTemplateField takes the template
                    ' id as a string and parses it back to Integer.
                    Dim docField As CLS_Template_Fields = GetTemplateField(CType(drDoc("CVE_DOC"), String), FieldName, SectionType)
                    If docField IsNot Nothing AndAlso bindingfield_source IsNot Nothing Then
                        docField.BindingTable = bindingTable.GetBindingTableId(BindingBookName, bindingfield_source.FieldName, bindingfield_source.Description)
                        docField.BindingField = bindingfield_source.FieldName
                        docField.isKeyField = IsKeyField
                        docField.Save()
                    End If
                Next
            End If

        Catch ex As Exception
            Throw New Exception($"SetImportDocuments: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Obtiene los campos de control estándar de los libros
    ''' </summary>
    ''' <returns>Colección con los campos estándar</returns>
    Public Shared Function GetBookControlFields() As CLS_Template_Field_Collection

        Try
            Dim tfColl As New CLS_Template_Field_Collection
            'Campos estándar de libros
            Dim bkControlFld As New CLS_Template_Fields
            bkControlFld.FieldName = "CVE_ENC"
            bkControlFld.Description = "Clave de encabezado"
            bkControlFld.FieldType = "NUMERO"
            ' Converting a string to Char keeps only its first character, which here gives 'E'.
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "CVE_BLOQ"
            bkControlFld.Description = "Clave de bloque"
            bkControlFld.FieldType = "NUMERO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "NUM_DOC"
            bkControlFld.Description = "Folio"
            bkControlFld.FieldType = "NUMERO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "FHA_ALTA"
            bkControlFld.Description = "Fecha de alta"
            bkControlFld.FieldType = "FECHA"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "FHA_CAMBIO"
            bkControlFld.Description = "Fecha de cambio"
            bkControlFld.FieldType = "FECHA"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "USUARIO"
            bkControlFld.Description = "Usuario"
            bkControlFld.FieldType = "TEXTO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "ULTIMOUSR"
            bkControlFld.Description = "Último usuario"
            bkControlFld.FieldType = "TEXTO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "ACTUALIZADO"
            bkControlFld.Description = "Actualizado"
            bkControlFld.FieldType = "SINO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "NUMDOCPADRE"
            bkControlFld.Description = "Folio padre"
            bkControlFld.FieldType = "NUMERO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "BLQPADRE"
            bkControlFld.Description = "Bloque padre"
            bkControlFld.FieldType = "NUMERO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)
            bkControlFld = New CLS_Template_Fields
            bkControlFld.FieldName = "CONT_ENC"
            bkControlFld.Description = "Contenido de encabezado"
            bkControlFld.FieldType = "NUMERO"
            bkControlFld.SectionType = CType("E", Char)
            tfColl.Add(bkControlFld)

            Return tfColl
        Catch ex As Exception
            Throw New Exception($"GetBookControlFields: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Obtiene el campo buscado de cualquier libro
    ''' </summary>
    ''' <param name="TemplateId">Clave de la plantilla a explorar</param>
    ''' <param name="FieldName">Nombre interno del campo a buscar</param>
    ''' <param name="SectionType">Tipo de sección (E)ncabezados o (F)ichero</param>
    ''' <returns>Objeto CLS_Template_Fields si se encontró regresa el campo, de lo contrario regresará Nothing</returns>
    Public Shared Function GetTemplateField(TemplateId As String, FieldName As String, SectionType As String) As CLS_Template_Fields

        Try
            Dim tfLibres As New CLS_Template_Fields With {.FieldName = FieldName, .SectionType = CType(SectionType, Char), .TemplateId = CType(TemplateId, Integer)}
            Dim result As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(tfLibres)
            If result IsNot Nothing AndAlso result.Count > 0 Then
                Return result.Item(0)
            Else
                Dim tfColl As CLS_Template_Field_Collection = GetBookControlFields()
                ' The fallback is the standard control set, searched by name and section. So
                ' "NUM_DOC" with "E" returns the unsaved control field even when the template does
                ' not store it.
                tfLibres = tfColl.GetField(FieldName, CType(SectionType, Char))
                If tfLibres IsNot Nothing Then
                    Return tfLibres
                End If
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception($"GetTemplateFields: {ex.Message}")
        End Try

    End Function

    ''' <summary>
    ''' Asigna la clave de ayuda a un campo del libro
    ''' </summary>
    ''' <param name="BookName">Nombre del Libro</param>
    ''' <param name="FieldName">Nombre interno del campo</param>
    ''' <param name="SectionType">Tipo de sección</param>
    ''' <param name="HelpId">Clave de ayuda</param>
    ''' <param name="MultiHelp">Define si la ayuda acepta selección múltiple</param>
    Public Shared Sub SetHelpField(BookName As String, FieldName As String, SectionType As String, HelpId As Integer, Optional MultiHelp As Boolean = False)

        Try
            Dim bookControl As New CLS_Book
            Dim bkData = bookControl.GetBook(BookName)
            Dim bindingfield As New CLS_Template_Fields With {.FieldName = FieldName, .SectionType = CType(SectionType, Char), .TemplateId = bkData.TemplateId}
            Dim bindingfields = CLS_Template_Fields.FindBy(bindingfield)
            If bindingfields IsNot Nothing AndAlso bindingfields.Count > 0 Then
                'Se actualiza la llave de ayuda
                bindingfield = bindingfields(0)
                ' A nonzero help is never replaced by another nonzero help. For a field with
                ' HelpId 12, a call with 15 changes nothing, while a call with 0 clears the help
                ' and sets Multiple. A field with HelpId 0 accepts any value.
                If bindingfield.HelpId = 0 OrElse HelpId = 0 Then
                    bindingfield.Multiple = MultiHelp
                    bindingfield.HelpId = HelpId
                    bindingfield.Save()
                End If
            End If

        Catch ex As Exception
            Throw New Exception($"SetHelpField: {ex.Message}")
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 for a Nothing or empty book name or description, for an empty Fields, or for a
    ''' book that is missing or has Id 0. Otherwise it returns the id of the help described as
    ''' "AYUDA-" plus HelpDescription, creating that help when none exists.
    ''' </summary>
    Public Shared Function GetOrCreateHelp(BookName As String, HelpDescription As String, Fields As Dictionary(Of String, String), FilterId As Integer) As Integer
        Try
            If BookName Is Nothing OrElse String.IsNullOrEmpty(BookName) Then Return 0
            If HelpDescription Is Nothing OrElse String.IsNullOrEmpty(HelpDescription) Then Return 0
            If Fields Is Nothing OrElse Fields.Count <= 0 Then Return 0
            Dim HelpId As Integer
            Dim bkHelpHeaders As CLS_BookInfo = New CLS_Book().GetBook(BookName)
            If bkHelpHeaders IsNot Nothing AndAlso bkHelpHeaders.Id > 0 Then
                Dim helpControl As New CLS_HELP
                Dim tabInfo As New CLS_TabEstInfo
                tabInfo.Description = $"AYUDA-{HelpDescription}"
                Dim listTabInfo As List(Of CLS_TabEstInfo) = helpControl.FindBy(tabInfo)
                If listTabInfo IsNot Nothing AndAlso listTabInfo.Count > 0 Then
                    ' An existing help is returned as it is, and Fields and FilterId are not
                    ' applied to it.
                    HelpId = listTabInfo(0).Id
                Else
                    Dim i As Int32 = 0
                    ' Slots are filled in the dictionary's enumeration order. Entries after the
                    ' sixth only move i on. A blank value makes the key its own header, so ("RFC",
                    ' "") gives Field1 = Header1 = "RFC".
                    For Each field As KeyValuePair(Of String, String) In Fields
                        Dim fieldname As String = field.Key
                        Dim fieldheader As String = If(String.IsNullOrWhiteSpace(field.Value), field.Key, field.Value)
                        Select Case i
                            Case 0
                                tabInfo.Field1 = fieldname
                                tabInfo.Header1 = fieldheader
                            Case 1
                                tabInfo.Field2 = fieldname
                                tabInfo.Header2 = fieldheader
                            Case 2
                                tabInfo.Field3 = fieldname
                                tabInfo.Header3 = fieldheader
                            Case 3
                                tabInfo.Field4 = fieldname
                                tabInfo.Header4 = fieldheader
                            Case 4
                                tabInfo.Field5 = fieldname
                                tabInfo.Header5 = fieldheader
                            Case 5
                                tabInfo.Field6 = fieldname
                                tabInfo.Header6 = fieldheader
                        End Select
                        i += 1
                    Next
                    tabInfo.TableName = bkHelpHeaders.HeaderTableName
                    tabInfo.Code = $"AF4-{bkHelpHeaders.Id.ToString}"
                    ' Unlike GetOrCreateHelpFields, this marks the new record Initialized and
                    ' always sets FilterId, even to 0.
                    tabInfo.Status = CLS_TabEstInfo.eStatus.Initialized
                    tabInfo.FilterId = FilterId
                    HelpId = helpControl.Save(tabInfo)
                End If
            End If
            Return HelpId
        Catch ex As Exception
            Throw New Exception($"GetHelp: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Replaces the columns of an existing help in place. It returns False only when Fields is
    ''' Nothing or empty or Headers is Nothing, and in those cases nothing changes.
    ''' </summary>
    Public Shared Function UpdateHelpFields(HelpId As Int32, Fields As List(Of String), Headers As List(Of String)) As Boolean
        Try

            If Fields Is Nothing OrElse Fields.Count <= 0 Then Return False
            If Headers Is Nothing OrElse Fields.Count <= 0 Then Return False

            Dim helpControl As New CLS_HELP
            Dim tabInfo As CLS_TabEstInfo = helpControl.GetHelp(HelpId)
            If tabInfo IsNot Nothing Then
                ' Every slot is blanked first, so any slot not supplied in this call ends up empty
                ' instead of keeping its old value.
                tabInfo.Field1 = String.Empty
                tabInfo.Field2 = String.Empty
                tabInfo.Field3 = String.Empty
                tabInfo.Field4 = String.Empty
                tabInfo.Field5 = String.Empty
                tabInfo.Field6 = String.Empty
                tabInfo.Header1 = String.Empty
                tabInfo.Header2 = String.Empty
                tabInfo.Header3 = String.Empty
                tabInfo.Header4 = String.Empty
                tabInfo.Header5 = String.Empty
                tabInfo.Header6 = String.Empty
                For i As Int32 = 0 To Fields.Count - 1
                    ' At most six fields are used, each at its own position. An empty entry leaves
                    ' that slot blank without moving later entries, so ("A", "", "C") sets Field1
                    ' = "A" and Field3 = "C".
                    If i > 5 Then Exit For
                    Dim fieldname As String = Fields(i)
                    If fieldname IsNot Nothing AndAlso Not String.IsNullOrEmpty(fieldname) Then
                        Select Case i
                            Case 0
                                tabInfo.Field1 = fieldname
                            Case 1
                                tabInfo.Field2 = fieldname
                            Case 2
                                tabInfo.Field3 = fieldname
                            Case 3
                                tabInfo.Field4 = fieldname
                            Case 4
                                tabInfo.Field5 = fieldname
                            Case 5
                                tabInfo.Field6 = fieldname
                        End Select
                    End If
                Next
                For i As Int32 = 0 To Headers.Count - 1
                    ' A header is applied only where Fields has an entry at the same position, so
                    ' headers beyond Fields.Count are dropped.
                    If i > 5 OrElse i > Fields.Count - 1 Then Exit For
                    Dim fieldheader As String = Headers(i)
                    If fieldheader IsNot Nothing AndAlso Not String.IsNullOrEmpty(fieldheader) Then
                        Select Case i
                            Case 0
                                tabInfo.Header1 = fieldheader
                            Case 1
                                tabInfo.Header2 = fieldheader
                            Case 2
                                tabInfo.Header3 = fieldheader
                            Case 3
                                tabInfo.Header4 = fieldheader
                            Case 4
                                tabInfo.Header5 = fieldheader
                            Case 5
                                tabInfo.Header6 = fieldheader
                        End Select
                    End If
                Next
                helpControl.Save(tabInfo)
            End If
            ' True is returned even when GetHelp finds nothing and no save happens.
            Return True
        Catch ex As Exception
            Throw New Exception($"UpdateHelpFields: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Encodes the bitmap as PNG into memory and returns the bytes. The bitmap passed in is
    ''' disposed, so the caller must not use it after this call.
    ''' </summary>
    Public Shared Function BmpToBytes(ByVal bmp As Bitmap) As Byte()
        Dim memoryStream As New MemoryStream()
        bmp.Save(memoryStream, ImageFormat.Png)
        Dim bytes As Byte() = memoryStream.ToArray()
        bmp.Dispose()
        memoryStream.Close()
        Return bytes
    End Function

End Class
End Namespace
