' Titulo: 		            Complemento Carta Porte
' Descripcion:	            Almacena las operaciones con los complementos de carta porte SAT
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports CartaPorteCore.General

Namespace BusinessLayer

    ''' <summary>
    ''' Expone los métodos que permiten ejecutar la funcionalidad para todas las operaciones con complementoCartaPorte
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_ComplementoCartaPorte_BAL
        Public Const TemplateVersion As String =
    "1.0.0.2"
        ''' <summary>
        ''' Every data access in this class goes through this DAL instance, which the constructor
        ''' creates. ConnectionString and BookName only forward to it, so the book name used for
        ''' book info, views, helps and the subset all comes from the DAL.
        ''' </summary>
        Protected m_ComplementoCartaPorte_DAL As CLS_ComplementoCartaPorte_DAL
        ''' <summary>
        ''' The four view names are each passed to the CLS_Template constructor by their GetOrCreate
        ''' method. They are then written back as the template Description before saving.
        ''' </summary>
        Public Const DefaultView_CP_ATF_COMP As String = "CP_ATF_COMP"
        Public Const DefaultView_CP_ATF_COMP_NAC As String = "CP_ATF_COMP_NAC"
        Public Const DefaultView_CP_ATF_COMP_INT_ENT As String = "CP_ATF_COMP_INT_ENT"
        Public Const DefaultView_CP_ATF_COMP_INT_SAL As String = "CP_ATF_COMP_INT_SAL"
        ''' <summary>
        ''' Used by GetOrCreateDefaultSubset both to look up an existing subset configuration and as
        ''' the Code saved on it.
        ''' </summary>
        Public Const DefaultSubsetCode As String = "Subset_CP_ATF_COMP"
        ''' <summary>
        ''' Has no storage of its own. Reading or setting it goes straight to the DAL, so a new
        ''' value applies to every later DAL call made through this object.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_ComplementoCartaPorte_DAL.ConnectionString
            End Get
            Set(value As String)
                m_ComplementoCartaPorte_DAL.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Read-only here. The value is whatever the DAL reports, and it names the book, its header
        ''' table and its detail table.
        ''' </summary>
        Public ReadOnly Property BookName As String
            Get
                Return m_ComplementoCartaPorte_DAL.BookName
            End Get
        End Property
        ''' <summary>
        ''' Creates the DAL before anything else. Every property and method of this class
        ''' dereferences it.
        ''' </summary>
        Sub New()
            m_ComplementoCartaPorte_DAL = New CLS_ComplementoCartaPorte_DAL
        End Sub
        ''' <summary>
        ''' Combines book metadata with the base template. The header table is named after BookName
        ''' and the detail table adds "DET", so a BookName of "X" gives template "Book X", header
        ''' table "X" and detail table "XDET". The fields come from the overridable
        ''' GetTemplateFields, so a subclass that overrides it changes this base template too.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Try
                Dim TemplateName As String = String.Format("Book {0}", Me.BookName)
                Dim bkinfo As New CLS_BookInfo
                With bkinfo
                    .Name = Me.BookName
                    .Description = "Información relacionada al transporte de bienes o mercancías."
                    .HeaderTableName = Me.BookName
                    .DetailTableName = Me.BookName & "DET"
                    .Status = CLS_BookInfo.eStatus.BETA
                End With


                Dim tplt As New CLS_Template
                With tplt
                    .Version = TemplateVersion
                    .Description = Me.BookName
                    .Fields = Me.GetTemplateFields
                End With
                Return New CLS_BookStructure(AssemblyName, bkinfo, TemplateName, tplt)

            Catch ex As Exception
                Dim sMessage As String = String.Format("GetBookStructure: {0}", ex.Message)
                System.Console.WriteLine(sMessage)
                Throw New Exception(sMessage)
            End Try
        End Function

        ''' <summary>
        ''' Builds the complete header field list, one field at a time. Every field has section "E",
        ''' X = 5 and width 112, and each one is placed from col.Count before it is added: Coord_Y =
        ''' 5 + 21 * index and TabIndex = index * 4. For example, EntradaSalidaMercancia is added at
        ''' index 2, so it gets Y = 47 and TabIndex = 8. Inserting or reordering fields shifts the
        ''' position and tab order of every later field.
        ''' </summary>
        Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
            Dim col As New CLS_Template_Field_Collection
            Dim fld As CLS_Template_Fields

            fld = New CLS_Template_Fields
            With fld
                .Description = "Versión"
                .SectionType = "E"c
                .isMandatory = True
                .FieldType = "TEXTO"
                .Length = 5
                .FieldName = "Version"
                .Coord_X = 5
                ' This is the first field, at index 0, so Y = 5. It is hidden and mandatory,
                ' defaults to "2.0", and is the only field that sets no TabIndex.
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                .DefaultValue = "2.0"
                .Hide = True
            End With

            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Transp. Internacional"
                .SectionType = "E"c
                .FieldType = "SINO"
                ' Index 1 here, so TabIndex = 4 and Y = 26. The SINO field starts with the default
                ' "False".
                .TabIndex = col.Count * 4
                .FieldName = "TransporteInternacional"
                .DefaultValue = "False"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Entrada/Salida Merc."
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = col.Count * 4
                .FieldName = "EntradaSalidaMercancia"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Vía Entrada/Salida"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = col.Count * 4
                .FieldName = "ViaEntradaSalida"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "País Origen/Destino"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = col.Count * 4
                .FieldName = "PaisOrigenDestino"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Total Dist. Recorrida"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                ' Every NUMERO field gets a Letter, assigned in order from B to J. The TEXTO, SINO
                ' and CLAVE fields get none.
                .Letter = "B"
                .FieldName = "TotalDistanciaRecorrida"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Figura Cve Transp."
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = col.Count * 4
                .FieldName = "FiguraCveTransporte"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                ' The only read-only field in the base template. It is also mandatory.
                .Read_Only = True
                .isMandatory = True
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Peso Bruto Total"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "C"
                .FieldName = "PesoBrutoTotal"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Unidad Peso"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = col.Count * 4
                .FieldName = "UnidadPeso"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                ' Mandatory in the base template. The national view sets this flag again and moves
                ' the field to a visible position.
                .isMandatory = True
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Peso Neto Total"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "D"
                .FieldName = "PesoNetoTotal"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Núm Total Merc."
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "E"
                .FieldName = "NumTotalMercancias"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                .isMandatory = True
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "Cargo por Tasación"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "F"
                .FieldName = "CargoPorTasacion"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
            End With
            col.Add(fld)

            ' The last four fields (OperacionBookId, OperacionId, TipoTransporte, ComprobanteId)
            ' are hidden in the base template. getOrCreateFilter and the view builders refer to
            ' them by FieldName, so renaming any of them breaks those matches silently.
            fld = New CLS_Template_Fields
            With fld
                .Description = "OperacionBookId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "G"
                .FieldName = "OperacionBookId"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                .Hide = True
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "OperacionId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "H"
                .FieldName = "OperacionId"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                .Hide = True
            End With
            col.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Description = "TipoTransporte"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "I"
                .FieldName = "TipoTransporte"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                .Hide = True
            End With
            col.Add(fld)

            ' This is the sixteenth and last field, at index 15, giving Y = 5 + 21 * 15 = 320 and
            ' TabIndex = 60.
            fld = New CLS_Template_Fields
            With fld
                .Description = "ComprobanteId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = col.Count * 4
                .Letter = "J"
                .FieldName = "ComprobanteId"
                .Coord_X = 5
                .Coord_Y = 5 + 21 * col.Count
                .Width = 112
                .Hide = True
            End With
            col.Add(fld)
            ' A new collection with new field objects is built on every call. The view builders
            ' can therefore change the returned fields freely without affecting one another or the
            ' base template.
            Return col
        End Function

        ''' <summary>
        ''' Loading by Id is delegated to the DAL without any check.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As CLS_ComplementoCartaPorte_Info
            Return m_ComplementoCartaPorte_DAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' The DAL maps the DataRow to the header entity.
        ''' </summary>
        Public Function GetEntityHeader(ByVal row As DataRow) As CLS_ComplementoCartaPorte_Info
            Return m_ComplementoCartaPorte_DAL.GetEntityHeader(row)
        End Function

        ''' <summary>
        ''' Looks up the complement by the pair of operation book id and operation id. The work is
        ''' delegated to the DAL.
        ''' </summary>
        Public Function GetComplementoCartaPorteGeneral(operacion_bookid As Integer, operacion_id As Integer) As CLS_ComplementoCartaPorte_Info
            Return m_ComplementoCartaPorte_DAL.GetComplementoCartaPorteGeneral(operacion_bookid, operacion_id)
        End Function

        ''' <summary>
        ''' An Id of 0 marks a new record, and the result of DAL.Insert is returned unchanged. Any
        ''' other Id is updated: the existing Id is returned when Update reports at least one
        ''' affected row, otherwise 0.
        ''' </summary>
        Public Function Save(EntityObject As CLS_ComplementoCartaPorte_Info) As Integer
            Try
                If (EntityObject IsNot Nothing) Then
                    With EntityObject

                        If .Id = 0 Then
                            Return m_ComplementoCartaPorte_DAL.Insert(EntityObject)
                        Else
                            If (m_ComplementoCartaPorte_DAL.Update(EntityObject) > 0) Then
                                Return .Id
                            Else
                                ' An update that reports no affected rows comes back as 0 rather
                                ' than an exception. Callers must test the result for 0.
                                Return 0
                            End If
                        End If

                    End With
                Else
                    ' This exception is caught by the handler below and rethrown with a "Save: "
                    ' prefix.
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                ' Every failure, including failures raised by the DAL, leaves as a plain Exception
                ' carrying only the prefixed message.
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Registers lookup helps for two CLAVE fields of this book. The filter help must be
        ''' created first, because its id is passed when the help for EntradaSalidaMercancia is
        ''' created. That filter restricts AyudasGenerales to rows whose Clasificacion equals
        ''' 'ENTRADA_SALIDA'. UnidadPeso is tied to c_ClaveUnidadPeso and shows CLAVE and NOMBRE,
        ''' with 0 passed in place of a filter id.
        ''' </summary>
        Public Sub GetOrCreateHelpsComplementoCartaPorte()
            Try
                Dim CLS_FUN As New CLS_Funciones
                Dim FilterHelpId As Integer
                Dim TargetFields As ArrayList

                FilterHelpId = CLS_FUN.GetOrCreateFilterHelp("entrada / salidad de mercancia internacional", String.Format("[{0}] = 'ENTRADA_SALIDA'", "Clasificacion"), "@ftro1", "Clasificacion", "Clasificacion", "TEXTO", "=", "ENTRADA_SALIDA", "AyudasGenerales")

                ' A new ArrayList is created for each help, so the target fields of one help do
                ' not leak into the next.
                TargetFields = New ArrayList
                TargetFields.Add("Clave")
                CLS_FUN.GetOrCreateHelpFields(Me.BookName, "AyudasGenerales", "ENTRADA-SALIDA", "EntradaSalidaMercancia", TargetFields, "", "", FilterHelpId)

                TargetFields = New ArrayList
                TargetFields.Add("CLAVE")
                TargetFields.Add("NOMBRE")
                CLS_FUN.GetOrCreateHelpFields(Me.BookName, "c_ClaveUnidadPeso", "Clave-Unidad-Peso", "UnidadPeso", TargetFields, "", "", 0)
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateHelpsComplementoCartaPorte: {0}", ex.Message))
            End Try

        End Sub

        ''' <summary>
        ''' Builds the national view from a fresh copy of the base fields. Only TipoTransporte is
        ''' shown, read-only at (5,5) with default MERCANCIA, and UnidadPeso, mandatory at (300,5),
        ''' so both sit on one row. Every other field is hidden and made optional, which drops the
        ''' base template's mandatory flags on Version, FiguraCveTransporte and NumTotalMercancias.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFComplementoNacional() As CLS_Template_Field_Collection
            Dim fields As CLS_Template_Field_Collection = GetTemplateFields()
            For Each field As CLS_Template_Fields In fields
                With field
                    Select Case .FieldName
                        Case "TipoTransporte"
                            .Hide = False
                            .Read_Only = True
                            .Coord_X = 5
                            .Coord_Y = 5
                            .DefaultValue = CLS_BookStructure.eTipoTransporte.MERCANCIA
                        Case "UnidadPeso"
                            .Coord_X = 300
                            .Coord_Y = 5
                            .isMandatory = True
                            .Hide = False

                        Case Else
                            .Hide = True
                            .isMandatory = False
                    End Select
                End With
            Next
            Return fields
        End Function

        ''' <summary>
        ''' Shared by the entrada and salida views. The parameter becomes the read-only default of
        ''' EntradaSalidaMercancia through ToString, which gives the enum member name, for example
        ''' "ENTRADA". TransporteInternacional stays hidden but defaults to "True". The four visible
        ''' fields line up in one row at X = 5, 255, 505 and 755, and ViaEntradaSalida and
        ''' PaisOrigenDestino become mandatory.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFComplementoInternacionalEntradaSalida(ValueEntradaSalidaMercancia As CLS_Enumeradores.eEntradaSalidaMercancia) As CLS_Template_Field_Collection
            Dim fields As CLS_Template_Field_Collection = GetTemplateFields()
            For Each field As CLS_Template_Fields In fields
                With field
                    Select Case .FieldName
                        Case "TipoTransporte"
                            .Hide = False
                            .Read_Only = True
                            .Coord_X = 5
                            .Coord_Y = 5
                            .DefaultValue = CLS_BookStructure.eTipoTransporte.MERCANCIA

                        Case "TransporteInternacional"
                            .Hide = True
                            .DefaultValue = "True"

                        Case "EntradaSalidaMercancia"
                            .Hide = False
                            .DefaultValue = ValueEntradaSalidaMercancia.ToString
                            .Read_Only = True
                            .Coord_X = 255
                            .Coord_Y = 5

                        Case "ViaEntradaSalida"
                            .Hide = False
                            .isMandatory = True
                            .Coord_X = 505
                            .Coord_Y = 5

                        Case "PaisOrigenDestino"
                            .Hide = False
                            .isMandatory = True
                            .Coord_X = 755
                            .Coord_Y = 5

                        ' This branch also catches UnidadPeso, so the international views hide it
                        ' and drop its mandatory flag, unlike the national view.
                        Case Else
                            .Hide = True
                            .isMandatory = False
                    End Select
                End With
            Next
            Return fields
        End Function

        ''' <summary>
        ''' The general view shows only TipoTransporte, read-only at (5,5) with default MERCANCIA.
        ''' All other fields are hidden and optional.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFComplemento() As CLS_Template_Field_Collection
            Dim fields As CLS_Template_Field_Collection = GetTemplateFields()
            For Each field As CLS_Template_Fields In fields
                With field
                    Select Case .FieldName
                        Case "TipoTransporte"
                            .Coord_X = 5
                            .Coord_Y = 5
                            .Read_Only = True
                            .DefaultValue = CLS_BookStructure.eTipoTransporte.MERCANCIA
                            .Hide = False
                        Case Else
                            .Hide = True
                            .isMandatory = False
                    End Select
                End With
            Next
            Return fields
        End Function

        ''' <summary>
        ''' Fetches the book by BookName and builds a template from the view name. If that
        ''' template's ParentTemplate is not positive, it is replaced with a blank template. The
        ''' template is then linked to the book and to the book's base template. A freshly built
        ''' field set is assigned on every call, and the result of Save is returned. This relies on
        ''' GetBook returning the info for BookName, since its Id and TemplateId are used directly.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFComplementoNacional() As Integer
            Try
                Dim Bk As New CLS_Book
                Dim bkinfo As CLS_BookInfo = Bk.GetBook(Me.BookName)
                Dim tplt As New CLS_Template(DefaultView_CP_ATF_COMP_NAC)
                ' A ParentTemplate of 0 or less is the only test used to decide between reusing
                ' the constructed template and starting from an empty one.
                If tplt.ParentTemplate <= 0 Then tplt = New CLS_Template
                With tplt
                    .BookId = bkinfo.Id
                    .ParentTemplate = bkinfo.TemplateId
                    .Version = "1.0.0.0"
                    .Description = DefaultView_CP_ATF_COMP_NAC
                    .Fields = GetTemplateFieldsCartaPorteATFComplementoNacional()
                End With
                Return tplt.Save
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFComplementoNacional: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the national view. The fields come from the shared international builder
        ''' with ENTRADA as the fixed default for EntradaSalidaMercancia.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFComplementoInternacionalEntrada() As Integer
            Try
                Dim Bk As New CLS_Book
                Dim bkinfo As CLS_BookInfo = Bk.GetBook(Me.BookName)
                Dim tplt As New CLS_Template(DefaultView_CP_ATF_COMP_INT_ENT)
                If tplt.ParentTemplate <= 0 Then tplt = New CLS_Template
                With tplt
                    .BookId = bkinfo.Id
                    .ParentTemplate = bkinfo.TemplateId
                    .Version = "1.0.0.0"
                    .Description = DefaultView_CP_ATF_COMP_INT_ENT
                    .Fields = GetTemplateFieldsCartaPorteATFComplementoInternacionalEntradaSalida(CartaPorteCore.General.CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA)
                End With
                Return tplt.Save
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFComplementoInternacionalEntrada: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the entrada view, but with SALIDA as the fixed default for
        ''' EntradaSalidaMercancia.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFComplementoInternacionalSalida() As Integer
            Try
                Dim Bk As New CLS_Book
                Dim bkinfo As CLS_BookInfo = Bk.GetBook(Me.BookName)
                Dim tplt As New CLS_Template(DefaultView_CP_ATF_COMP_INT_SAL)
                If tplt.ParentTemplate <= 0 Then tplt = New CLS_Template
                With tplt
                    .BookId = bkinfo.Id
                    .ParentTemplate = bkinfo.TemplateId
                    .Version = "1.0.0.0"
                    .Description = DefaultView_CP_ATF_COMP_INT_SAL
                    .Fields = GetTemplateFieldsCartaPorteATFComplementoInternacionalEntradaSalida(CartaPorteCore.General.CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA)
                End With
                Return tplt.Save
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFComplementoInternacionalSalida: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the other views, using the field set in which only TipoTransporte is
        ''' visible.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFComplemento() As Integer
            Try
                Dim Bk As New CLS_Book
                Dim bkinfo As CLS_BookInfo = Bk.GetBook(Me.BookName)
                Dim tplt As New CLS_Template(DefaultView_CP_ATF_COMP)
                If tplt.ParentTemplate <= 0 Then tplt = New CLS_Template
                With tplt
                    .BookId = bkinfo.Id
                    .ParentTemplate = bkinfo.TemplateId
                    .Version = "1.0.0.0"
                    .Description = DefaultView_CP_ATF_COMP
                    .Fields = GetTemplateFieldsCartaPorteATFComplemento()
                End With
                Return tplt.Save
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFComplemento: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Loads the subset configuration by DefaultSubsetCode and resolves the book id. Only when
        ''' the id is positive does it create or refresh the subset: edit, new and delete are
        ''' allowed, the email, Excel and preview buttons are off, and the book is the source. With
        ''' no positive id nothing is saved, and the lookup result, possibly Nothing, is returned.
        ''' Unlike the other methods, exceptions leave here without a prefixed message.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim bk As New CLS_SubSet
            Dim subinfo As CLS_SubsetInfo = bk.GetSubSetConfiguration(DefaultSubsetCode)
            Dim Bkk As New CLS_Book
            Dim BookId As Integer = Bkk.GetId(Me.BookName)
            Dim FilterId As Integer

            If BookId > 0 Then
                ' A new CLS_SubsetInfo is used only when the lookup found nothing. Otherwise the
                ' existing configuration is overwritten with the values below.
                If subinfo Is Nothing Then subinfo = New CLS_SubsetInfo

                ' The filter is created or fetched before the subset is saved, so its id can be
                ' stored in FilterId.
                FilterId = getOrCreateFilter()
                With subinfo
                    .Code = DefaultSubsetCode
                    .Title = "Complemento CartaPorte registrados"
                    .FilterId = FilterId
                    .AllowEdit = True
                    .AllowNew = True
                    .AllowDelete = True
                    .DisplayEmailButton = False
                    .DisplayExcelButton = False
                    .DisplayPreviewButton = False
                    .SourceId = BookId
                    .SourceType = CLS_SubsetInfo.eSubSetSourceType.BOOK
                End With
                ' The result of Save is not used. The method returns the subinfo object as it was
                ' filled in here.
                bk.Save(subinfo)
            End If
            Return subinfo
        End Function

        Private Function getOrCreateFilter() As Integer
            Try
                Dim ftros As New List(Of CLS_TemplateFilters_Detail)
                Dim ftro As CLS_TemplateFilters_Detail
                ftro = New CLS_TemplateFilters_Detail
                ftro.VariableName = "@ftro1"
                ftro.Concatena = "Y"
                ftro.FieldName = "OperacionId"
                ftro.FieldDescription = "OperacionId"
                ftro.FieldBookType = "NUMERO"
                ftro.SectionType = "E"
                ftro.Operator = ">"
                ftro.DefValue = "0"
                ftros.Add(ftro)

                ftro = New CLS_TemplateFilters_Detail
                ftro.VariableName = "@ftro2"
                ftro.Concatena = "Y"
                ftro.FieldName = "OperacionBookId"
                ftro.FieldDescription = "OperacionBookId"
                ftro.FieldBookType = "NUMERO"
                ftro.SectionType = "E"
                ftro.Operator = ">"
                ftro.DefValue = "0"
                ftros.Add(ftro)

                ' NUM_DOC is described as NUMERO, so the "> 0" comparison with the default "0" is
                ' numeric, like the other two conditions.
                ftro = New CLS_TemplateFilters_Detail
                ftro.VariableName = "@ftro3"
                ftro.Concatena = "Y"
                ftro.FieldName = "NUM_DOC"
                ftro.FieldDescription = "Folio"
                ftro.FieldBookType = "NUMERO"
                ftro.SectionType = "E"
                ftro.Operator = ">"
                ftro.DefValue = "0"
                ftros.Add(ftro)

                Dim CLS_FUN As New CLS_Funciones
                ' The expression string repeats the three detail conditions by hand. Adding,
                ' removing or changing a detail requires the same change in this string.
                Return CLS_FUN.GetOrCreateFilterHelp("FILTER_CP_ATF_COMP", "[OperacionId] > 0 AND [OperacionBookId] > 0 AND [NUM_DOC] > 0", Me.BookName, ftros)

            Catch ex As Exception
                ' Failures are rethrown with a "getOrCreateFilter: " prefix.
                ' GetOrCreateDefaultSubset passes them on without adding its own prefix.
                Throw New Exception(String.Format("getOrCreateFilter: {0}", ex.Message))
            End Try
        End Function

    End Class

End Namespace
