' Defines the Carta Porte complement book and manages its records: its template fields, three
' derived views, two lookup helps, a default subset and the save path for its records. The fixed
' field list built by GetTemplateFields is the base for everything else: GetBookStructure wraps it
' with book metadata, and each private view builder takes a fresh copy of it, then hides, moves or
' presets fields before a GetOrCreateView method saves it as a child template of the book. Record
' reads and writes go straight to CLS_ComplementoCartaPorte_DAL, which also holds the connection
' string and book name shared by every method here. The view, help and subset methods look the
' book up by BookName, so they need that book to be returned by CLS_Book.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.General

Namespace BusinessLayer

Public Class CLS_ComplementoCartaPorte_BAL


    ''' <summary>
    ''' Versión del Template  &lt;Mayor&gt;.&lt;Menor&gt;.&lt;Release&gt;.&lt;ReleaseMenor&gt;
    ''' </summary>
    ''' <remarks>
    ''' Agregada la columna RegistroISTMO
    ''' </remarks>
    Public Const TemplateVersion As String = "1.0.0.6"
    ''' <summary>
    ''' Created in the constructor and never replaced. ConnectionString and BookName read and write
    ''' through to it, so the DAL holds the only copy of both settings.
    ''' </summary>
    Protected m_ComplementoCartaPorte_DAL As CLS_ComplementoCartaPorte_DAL
    ''' <summary>
    ''' Each GetOrCreateView method passes one of these names to the CLS_Template constructor and
    ''' also stores it as the view's Description. Renaming a constant therefore changes the key the
    ''' view is loaded with as well as its label.
    ''' </summary>
    Public Const DefaultView_CP_ATF_COMP = "CP_ATF_COMP"
    Public Const DefaultView_CP_ATF_COMP_NAC = "CP_ATF_COMP_NAC"
    Public Const DefaultView_CP_ATF_COMP_INT_ENT = "CP_ATF_COMP_INT_ENT"
    Public Const DefaultView_CP_ATF_COMP_INT_SAL = "CP_ATF_COMP_INT_SAL"
    ''' <summary>
    ''' Used by GetOrCreateDefaultSubset both to load the existing subset configuration and as the
    ''' Code written back on save.
    ''' </summary>
    Public Const DefaultSubsetCode As String = "Subset_CP_ATF_COMP"
    Property ConnectionString() As String
        Get
            Return m_ComplementoCartaPorte_DAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ComplementoCartaPorte_DAL.ConnectionString = value
        End Set
    End Property
    ReadOnly Property BookName() As String
        Get
            Return m_ComplementoCartaPorte_DAL.BookName
        End Get
    End Property
    Public Sub New()
        m_ComplementoCartaPorte_DAL = New CLS_ComplementoCartaPorte_DAL
    End Sub
    ''' <summary>
    ''' Assembles the registration structure for the book. The header table takes the book name, and
    ''' the detail table takes the same name with "DET" appended: a book named X gets detail table
    ''' XDET. The template carries TemplateVersion and the current GetTemplateFields list. Any
    ''' failure is written to the console, then rethrown as a new exception whose message is the
    ''' original one prefixed with "GetBookStructure: ".
    ''' </summary>
    Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim nameMethod As String = String.Format("Book {0}", BookName)
            Dim bookInfo As New CLS_BookInfo
            bookInfo.Name = BookName
            bookInfo.Description = "Información relacionada al transporte de bienes o mercancías."
            bookInfo.HeaderTableName = BookName
            bookInfo.DetailTableName = BookName & "DET"
            bookInfo.Status = CLS_BookInfo.eStatus.ENABLED
            Dim bookTemplate As New CLS_Template
            bookTemplate.Version = TemplateVersion
            bookTemplate.Description = BookName
            bookTemplate.Fields = GetTemplateFields()
            Dim BookStructure As New CLS_BookStructure(AssemblyName, bookInfo, nameMethod, bookTemplate)
            Return BookStructure
        Catch ex As Exception
            Dim Msg As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try
    End Function
    ''' <summary>
    ''' Obtiene la definición de los campos de la plantilla.
    ''' </summary>
    ''' <remarks>
    ''' SI SE AGREGA UN CAMPO NUEVO NO OLVIDAR DE AGREGAR UNA ENTRADA EN 
    ''' (GetTemplateFieldsCartaPorteATFComplemento* si aplicara)
    ''' </remarks>
    Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
        ' Each field is placed from the collection's count at the moment it is configured. The
        ' field at position n gets Coord_Y = 5 + n*21 and TabIndex = n*4. The first field lands at
        ' Y 5, the second at Y 26 with tab 4, and the 21st (ComprobanteId) at Y 425 with tab 80.
        ' Inserting a field in the middle shifts the position and tab order of every field after
        ' it.
        Dim Fields As New CLS_Template_Field_Collection
        Dim field As CLS_Template_Fields
        field = New CLS_Template_Fields
        field.Description = "Versión"
        field.SectionType = "E"
        ' Mandatory but hidden, so the user never types it. It always carries the "3.1" default
        ' set below.
        field.isMandatory = True
        field.FieldType = "TEXTO"
        field.Length = 5
        field.FieldName = "Version"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.DefaultValue = "3.1"
        field.Hide = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Transp. Internacional"
        field.SectionType = "E"
        field.FieldType = "SINO"
        ' Version never has its TabIndex assigned, so tab indexes start at 4 with this second
        ' field.
        field.TabIndex = Fields.Count * 4
        field.FieldName = "TransporteInternacional"
        field.DefaultValue = "False"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Entrada/Salida Merc."
        field.SectionType = "E"
        field.FieldType = "CLAVE"
        field.TabIndex = Fields.Count * 4
        field.FieldName = "EntradaSalidaMercancia"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Vía Entrada/Salida"
        field.SectionType = "E"
        field.FieldType = "CLAVE"
        field.TabIndex = Fields.Count * 4
        field.FieldName = "ViaEntradaSalida"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "País Origen/Destino"
        field.SectionType = "E"
        field.FieldType = "CLAVE"
        field.TabIndex = Fields.Count * 4
        field.FieldName = "PaisOrigenDestino"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Total Dist. Recorrida"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        ' Numeric fields get consecutive letters in list order, from B here through J on
        ' ComprobanteId. Keep the sequence when adding another NUMERO field.
        field.Letter = "B"
        field.FieldName = "TotalDistanciaRecorrida"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Folio Complemento Carta Porte"
        field.SectionType = "E"
        field.FieldType = "TEXTO"
        ' Hidden 36-character text that holds the complement folio. Like the other hidden fields,
        ' no view makes it visible.
        field.Length = 36
        field.TabIndex = Fields.Count * 4
        field.FieldName = "IdCCP"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.Hide = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Registro ISTMO"
        field.SectionType = "E"
        field.FieldType = "SINO"
        field.Length = 50
        field.TabIndex = Fields.Count * 4
        field.FieldName = "RegistroISTMO"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Ubicación Polo Origen"
        field.SectionType = "E"
        field.FieldType = "TEXTO"
        field.Length = 50
        field.TabIndex = Fields.Count * 4
        field.FieldName = "UbicacionPoloOrigen"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Ubicación Polo Destino"
        field.SectionType = "E"
        field.FieldType = "TEXTO"
        field.Length = 36
        field.TabIndex = Fields.Count * 4
        field.FieldName = "UbicacionPoloDestino"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Figura Cve Transp."
        field.SectionType = "E"
        field.FieldType = "CLAVE"
        field.TabIndex = Fields.Count * 4
        field.FieldName = "FiguraCveTransporte"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        ' Read-only, hidden and explicitly not mandatory. Because every view sends it to its Case
        ' Else branch, it is hidden in all of them too.
        field.Read_Only = True
        field.isMandatory = False
        field.Hide = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Peso Bruto Total"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "C"
        field.FieldName = "PesoBrutoTotal"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Unidad Peso"
        field.SectionType = "E"
        field.FieldType = "CLAVE"
        field.TabIndex = Fields.Count * 4
        field.FieldName = "UnidadPeso"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        ' Mandatory in the base template. Of the three views, only the national one keeps it
        ' visible and mandatory.
        field.isMandatory = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Peso Neto Total"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "D"
        field.FieldName = "PesoNetoTotal"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Núm Total Merc."
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "E"
        field.FieldName = "NumTotalMercancias"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.isMandatory = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Cargo por Tasación"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "F"
        field.FieldName = "CargoPorTasacion"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "Logistica Inversa Recolección Devolución"
        ' The only field here with Documentation text. The text is stored with the field
        ' definition.
        field.Documentation = "Para expresar si se hace uso de alguno de los servicios de logística inversa, recolección o devolución para el traslado de los bienes y/o mercancías."
        field.SectionType = "E"
        field.FieldType = "SINO"
        field.TabIndex = Fields.Count * 4
        field.Length = 50
        field.FieldName = "LogisticaInversaRecoleccionDevolucion"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        Fields.Add(field)
        field = New CLS_Template_Fields
        ' OperacionBookId and OperacionId link a complement to the operation it belongs to. They
        ' are hidden. GetComplementoCartaPorteGeneral reads by the same pair, and the default
        ' subset filter only lists rows where both are greater than 0.
        field.Description = "OperacionBookId"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "G"
        field.FieldName = "OperacionBookId"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.Hide = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "OperacionId"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "H"
        field.FieldName = "OperacionId"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.Hide = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        ' TipoTransporte is hidden here, but every view makes it visible, read-only and placed at
        ' (5,5) with a preset default.
        field.Description = "TipoTransporte"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "I"
        field.FieldName = "TipoTransporte"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.Hide = True
        Fields.Add(field)
        field = New CLS_Template_Fields
        field.Description = "ComprobanteId"
        field.SectionType = "E"
        field.FieldType = "NUMERO"
        field.TabIndex = Fields.Count * 4
        field.Letter = "J"
        field.FieldName = "ComprobanteId"
        field.Coord_X = 5
        field.Coord_Y = 5 + Fields.Count * 21
        field.Width = 112
        field.Hide = True
        Fields.Add(field)
        ' Returns 21 newly constructed field objects. The view builders rely on getting new
        ' objects from each call, so that edits made for one view do not leak into another view or
        ' into the base template.
        Return Fields
    End Function
    ''' <summary>
    ''' Pure delegation to the DAL. How a missing Id is reported depends on that DAL method.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_ComplementoCartaPorte_Info
        Return m_ComplementoCartaPorte_DAL.GetEntityObject(Id)
    End Function
    ''' <summary>
    ''' Turns an already fetched DataRow into the header entity by delegating to the DAL.
    ''' </summary>
    Public Function GetEntityHeader(ByVal row As DataRow) As CLS_ComplementoCartaPorte_Info
        Return m_ComplementoCartaPorte_DAL.GetEntityHeader(row)
    End Function
    ''' <summary>
    ''' Fetches the complement attached to one operation, identified by the book id and record id of
    ''' that operation. These are the same values stored in the OperacionBookId and OperacionId
    ''' fields.
    ''' </summary>
    Public Function GetComplementoCartaPorteGeneral(ByVal operacion_bookid As Integer, ByVal operacion_id As Integer) As CLS_ComplementoCartaPorte_Info
        Return m_ComplementoCartaPorte_DAL.GetComplementoCartaPorteGeneral(operacion_bookid, operacion_id)
    End Function
    ''' <summary>
    ''' Returns the record Id on success. An Id of 0 marks a new record and goes to Insert, and the
    ''' result is whatever Insert returns. Any other Id goes to Update, and the method returns that
    ''' same Id only when Update reports more than 0 affected rows; otherwise it returns 0. Callers
    ''' must check for 0. A Nothing argument raises the error below, which the Catch then rethrows
    ''' with the "Save: " prefix like every other failure.
    ''' </summary>
    Function Save(ByVal EntityObject As CLS_ComplementoCartaPorte_Info) As Integer
        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        Return m_ComplementoCartaPorte_DAL.Insert(EntityObject)
                    Else
                        Return If(m_ComplementoCartaPorte_DAL.Update(EntityObject) > 0, .Id, 0)
                    End If
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Registers two lookup helps on the book. The first is a filter over AyudasGenerales rows
    ''' whose Clasificacion equals ENTRADA_SALIDA; it feeds the Clave column into
    ''' EntradaSalidaMercancia. The second draws on the c_ClaveUnidadPeso catalog and returns CLAVE
    ''' and NOMBRE for UnidadPeso, passing 0 where the first help passes its filter id.
    ''' </summary>
    Public Sub GetOrCreateHelpsComplementoCartaPorte()
        Try


            Dim funciones As New CLS_Funciones
            Dim FilterId = funciones.GetOrCreateFilterHelp("entrada / salidad de mercancia internacional", String.Format("[{0}] = 'ENTRADA_SALIDA'", "Clasificacion"), "@ftro1", "Clasificacion", "Clasificacion", "TEXTO", "=", "ENTRADA_SALIDA", "AyudasGenerales")
            Dim listFields_OUT_Default As New ArrayList()
            listFields_OUT_Default.Add("Clave")

            funciones.GetOrCreateHelpFields(BookName, "AyudasGenerales", "ENTRADA-SALIDA", "EntradaSalidaMercancia", listFields_OUT_Default, "", "", FilterId)

            ' A new list is built for the second help so the first help's output columns are not
            ' reused.
            listFields_OUT_Default = New ArrayList
            listFields_OUT_Default.Add("CLAVE")
            listFields_OUT_Default.Add("NOMBRE")
            funciones.GetOrCreateHelpFields(BookName, "c_ClaveUnidadPeso", "Clave-Unidad-Peso", "UnidadPeso", listFields_OUT_Default, "", "", 0)

        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateHelpsComplementoCartaPorte: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Collapses the base template to two visible controls: TipoTransporte at (5,5), preset to
    ''' NACIONAL and read-only, and UnidadPeso at (300,5), mandatory. Every other field is hidden
    ''' and its mandatory flag cleared. That includes Version and NumTotalMercancias, which are
    ''' mandatory in the base template.
    ''' </summary>
    Private Function GetTemplateFieldsCartaPorteATFComplementoNacional() As CLS_Template_Field_Collection
        Dim Fields As CLS_Template_Field_Collection = Me.GetTemplateFields()
        For Each field As CLS_Template_Fields In Fields
            Select Case field.FieldName
                Case "TipoTransporte"
                    field.Hide = False
                    field.Read_Only = True
                    field.Coord_X = 5
                    field.Coord_Y = 5
                    field.DefaultValue = CLS_Enumeradores.eTipoTransporte.NACIONAL
                Case "UnidadPeso"
                    field.Coord_X = 300
                    field.Coord_Y = 5
                    field.isMandatory = True
                    field.Hide = False
                Case Else
                    ' Clearing isMandatory together with Hide means no field the user cannot see
                    ' is left required.
                    field.Hide = True
                    field.isMandatory = False
            End Select

        Next
        Return Fields
    End Function
    ''' <summary>
    ''' Shared by the entrada and salida views. Visible controls sit in one row at X 5, 255, 505 and
    ''' 755, spaced 250 apart. ViaEntradaSalida and PaisOrigenDestino become mandatory. The caller's
    ''' enum value is written through ToString(), so the default stored is the member name, ENTRADA
    ''' or SALIDA, and that field is read-only. All fields without a Case, UnidadPeso among them,
    ''' end up hidden and not mandatory.
    ''' </summary>
    Private Function GetTemplateFieldsCartaPorteATFComplementoInternacionalEntradaSalida(ValueEntradaSalidaMercancia As CLS_Enumeradores.eEntradaSalidaMercancia) As CLS_Template_Field_Collection
        Dim Fields As CLS_Template_Field_Collection = Me.GetTemplateFields()
        For Each field As CLS_Template_Fields In Fields
            Select Case field.FieldName
                Case "TipoTransporte"
                    field.Hide = False
                    field.Read_Only = True
                    field.Coord_X = 5
                    field.Coord_Y = 5
                    ' An international view records federal motor transport, not the NACIONAL
                    ' default of the national view. Only the EntradaSalidaMercancia default
                    ' differs between the two international views.
                    field.DefaultValue = CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL
                ' TransporteInternacional is hidden but forced to "True" in both international
                ' views. It has its own Case, so its mandatory flag is left as the base template
                ' set it.
                Case "TransporteInternacional"
                    field.Hide = True
                    field.DefaultValue = "True"
                Case "EntradaSalidaMercancia"
                    field.Hide = False
                    field.DefaultValue = ValueEntradaSalidaMercancia.ToString()
                    field.Read_Only = True
                    field.Coord_X = 255
                    field.Coord_Y = 5
                Case "ViaEntradaSalida"
                    field.Hide = False
                    field.isMandatory = True
                    field.Coord_X = 505
                    field.Coord_Y = 5
                Case "PaisOrigenDestino"
                    field.Hide = False
                    field.isMandatory = True
                    field.Coord_X = 755
                    field.Coord_Y = 5
                Case Else
                    field.Hide = True
                    field.isMandatory = False
            End Select
        Next
        Return Fields
    End Function
    ''' <summary>
    ''' Used by the general CP_ATF_COMP view. It leaves only TipoTransporte visible, read-only and
    ''' preset to NACIONAL. Every other field, UnidadPeso included, is hidden and not mandatory.
    ''' </summary>
    Private Function GetTemplateFieldsCartaPorteATFComplemento() As CLS_Template_Field_Collection
        Dim Fields As CLS_Template_Field_Collection = Me.GetTemplateFields()
        For Each field As CLS_Template_Fields In Fields
            Select Case field.FieldName
                Case "TipoTransporte"
                    field.Coord_X = 5
                    field.Coord_Y = 5
                    field.Read_Only = True
                    field.DefaultValue = CLS_Enumeradores.eTipoTransporte.NACIONAL
                    field.Hide = False
                Case Else
                    field.Hide = True
                    field.isMandatory = False
            End Select
        Next
        Return Fields
    End Function

    ''' <summary>
    ''' Loads the view by its name. If the loaded template has no ParentTemplate above 0, it is
    ''' treated as absent and a blank template replaces it. Either way, the book id, the parent
    ''' template (the book's own template), version and description are set again, and the field
    ''' list is rebuilt from scratch. Repeated calls therefore overwrite the view's fields with the
    ''' current definition. Returns the value of templateInfo.Save.
    ''' </summary>
    Public Function GetOrCreateViewCartaPorteATFComplementoNacional() As Integer
        Try
            Dim BookBO As New CLS_Book
            Dim BookInfo = BookBO.GetBook(BookName)
            Dim templateInfo As New CLS_Template(DefaultView_CP_ATF_COMP_NAC)
            ' A ParentTemplate of 0 or less is the signal that no saved view was loaded under this
            ' name.
            If templateInfo.ParentTemplate <= 0 Then
                templateInfo = New CLS_Template
            End If
            templateInfo.BookId = BookInfo.Id
            templateInfo.ParentTemplate = BookInfo.TemplateId
            templateInfo.Version = "1.0.0.0"
            templateInfo.Description = DefaultView_CP_ATF_COMP_NAC
            templateInfo.Fields = GetTemplateFieldsCartaPorteATFComplementoNacional()
            Return templateInfo.Save
        Catch ex As Exception
            Throw New Exception($"GetOrCreateViewCartaPorteATFComplementoNacional: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Same get-or-create sequence as the national view, with the international field set fixed to
    ''' ENTRADA.
    ''' </summary>
    Public Function GetOrCreateViewCartaPorteATFComplementoInternacionalEntrada() As Integer
        Try
            Dim BookBO As New CLS_Book
            Dim BookInfo = BookBO.GetBook(BookName)
            Dim templateInfo As New CLS_Template(DefaultView_CP_ATF_COMP_INT_ENT)
            If templateInfo.ParentTemplate <= 0 Then
                templateInfo = New CLS_Template
            End If
            templateInfo.BookId = BookInfo.Id
            templateInfo.ParentTemplate = BookInfo.TemplateId
            templateInfo.Version = "1.0.0.0"
            templateInfo.Description = DefaultView_CP_ATF_COMP_INT_ENT
            templateInfo.Fields = GetTemplateFieldsCartaPorteATFComplementoInternacionalEntradaSalida(CLS_Enumeradores.eEntradaSalidaMercancia.ENTRADA)
            Return templateInfo.Save
        Catch ex As Exception
            Throw New Exception($"GetOrCreateViewCartaPorteATFComplementoInternacionalEntrada: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Same get-or-create sequence, with the international field set fixed to SALIDA. It differs
    ''' from the entrada view only in that default.
    ''' </summary>
    Public Function GetOrCreateViewCartaPorteATFComplementoInternacionalSalida() As Integer
        Try
            Dim BookBO As New CLS_Book
            Dim BookInfo = BookBO.GetBook(BookName)
            Dim templateInfo As New CLS_Template(DefaultView_CP_ATF_COMP_INT_SAL)
            If templateInfo.ParentTemplate <= 0 Then
                templateInfo = New CLS_Template
            End If
            templateInfo.BookId = BookInfo.Id
            templateInfo.ParentTemplate = BookInfo.TemplateId
            templateInfo.Version = "1.0.0.0"
            templateInfo.Description = DefaultView_CP_ATF_COMP_INT_SAL
            templateInfo.Fields = GetTemplateFieldsCartaPorteATFComplementoInternacionalEntradaSalida(CLS_Enumeradores.eEntradaSalidaMercancia.SALIDA)
            Return templateInfo.Save
        Catch ex As Exception
            Throw New Exception($"GetOrCreateViewCartaPorteATFComplementoInternacionalSalida: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Same get-or-create sequence for the general view, which shows TipoTransporte only.
    ''' </summary>
    Public Function GetOrCreateViewCartaPorteATFComplemento() As Integer
        Try
            Dim BookBO As New CLS_Book
            Dim BookInfo = BookBO.GetBook(BookName)
            Dim templateInfo As New CLS_Template(DefaultView_CP_ATF_COMP)
            If templateInfo.ParentTemplate <= 0 Then
                templateInfo = New CLS_Template
            End If
            templateInfo.BookId = BookInfo.Id
            templateInfo.ParentTemplate = BookInfo.TemplateId
            templateInfo.Version = "1.0.0.0"
            templateInfo.Description = DefaultView_CP_ATF_COMP
            templateInfo.Fields = GetTemplateFieldsCartaPorteATFComplemento()
            Return templateInfo.Save
        Catch ex As Exception
            Throw New Exception($"GetOrCreateViewCartaPorteATFComplemento: {ex.Message}")
        End Try
    End Function
    ''' <summary>
    ''' Creates or refreshes the subset that lists this book's records. When the book id is above 0,
    ''' any existing configuration is reused or a new one is created. In both cases it is
    ''' overwritten with the same fixed settings: a filter id, edit, new and delete allowed, email,
    ''' Excel and preview buttons off, and a book source. It is then saved. When the book id is not
    ''' above 0, nothing is saved, and the configuration as first loaded is returned, which can be
    ''' Nothing.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
        Dim SubSetBO As New CLS_SubSet
        Dim SubsetInfo As CLS_SubsetInfo = SubSetBO.GetSubSetConfiguration(DefaultSubsetCode)
        Dim BookId As Integer
        Dim bookBO As New CLS_Book
        BookId = bookBO.GetId(BookName)
        If BookId > 0 Then
            If SubsetInfo Is Nothing Then
                SubsetInfo = New CLS_SubsetInfo
            End If
            ' The filter is requested on every call, and its returned id is stored in the subset
            ' before saving.
            Dim FilterId As Integer = getOrCreateFilter()
            SubsetInfo.Code = DefaultSubsetCode
            SubsetInfo.Title = "Complemento CartaPorte registrados"
            SubsetInfo.FilterId = FilterId
            SubsetInfo.AllowEdit = True
            SubsetInfo.AllowNew = True
            SubsetInfo.AllowDelete = True
            SubsetInfo.DisplayEmailButton = False
            SubsetInfo.DisplayExcelButton = False
            SubsetInfo.DisplayPreviewButton = False
            SubsetInfo.SourceId = BookId
            SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.BJT
            SubSetBO.Save(SubsetInfo)
        End If
        Return SubsetInfo
    End Function
    Private Function getOrCreateFilter() As Integer
        Dim FiltroId As Integer
        Try
            Dim fields As New List(Of CLS_TemplateFilters_Detail)
            Dim Fields_In = New CLS_TemplateFilters_Detail
            With Fields_In
                .VariableName = "@ftro1"
                .Concatena = "Y"
                .FieldName = "OperacionId"
                .FieldDescription = "OperacionId"
                .FieldBookType = "NUMERO"
                .SectionType = "E"
                .Operator = ">"
                .DefValue = "0"
            End With
            fields.Add(Fields_In)
            Fields_In = New CLS_TemplateFilters_Detail
            With Fields_In
                .VariableName = "@ftro2"
                .Concatena = "Y"
                .FieldName = "OperacionBookId"
                .FieldDescription = "OperacionBookId"
                .FieldBookType = "NUMERO"
                .SectionType = "E"
                .Operator = ">"
                .DefValue = "0"
            End With
            fields.Add(Fields_In)
            Fields_In = New CLS_TemplateFilters_Detail
            With Fields_In
                .VariableName = "@ftro3"
                .Concatena = "Y"
                .FieldName = "NUM_DOC"
                .FieldDescription = "Folio"
                .FieldBookType = "NUMERO"
                .SectionType = "E"
                .Operator = ">"
                .DefValue = "0"
            End With
            fields.Add(Fields_In)
            Dim funciones As New CLS_Funciones
            FiltroId = funciones.GetOrCreateFilterHelp("FILTER_CP_ATF_COMP", "[OperacionId] > 0 AND [OperacionBookId] > 0 AND [NUM_DOC] > 0", BookName, fields)
        Catch ex As Exception
            Throw New Exception(String.Format("getOrCreateFilter: {0}", ex.Message))
        End Try
        ' Holds the id returned by GetOrCreateFilterHelp. If anything fails, the Catch rethrows
        ' instead of returning the initial 0.
        Return FiltroId
    End Function

End Class
End Namespace
