' Sits between the user forms and the data layer for location records of a carta porte, and also
' declares how those records are laid out, looked up and imported. Every property and data call
' goes through one DAL instance created in the constructor, so BookName and ConnectionString both
' come from it. GetTemplateFields builds the field layout that GetBookStructure packs into a book
' structure and that the CP_ATF_UBICACION view reuses after hiding the station fields. Save picks
' insert or update from the entity Id, and GetOrCreateHelpsUbicacion registers lookup helps,
' filtered helps and import mappings for the book's fields. Each method with a Try block rethrows
' failures as a new Exception whose message carries a prefix.
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.CartaPorte
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CartaPorteCore.General

Namespace BusinessLayer
    Public Class CLS_CartaPorteUbicacion_BAL
        ''' <summary>
        ''' Clase de BAL 
        ''' </summary>
        '''<remarks>
        ''' Esta clase tiene el objetivo de interacturar 
        ''' entre los formularios de Usario y las clases de DAL.
        '''</remarks>

#Region "Atributos"

        ''' <summary>
        ''' Version stamped on both the base template built in GetBookStructure and the
        ''' CP_ATF_UBICACION view, so changing it changes both at once.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.0"

        ''' <summary>
        ''' The class's only data-access object; it is created in the constructor and not reassigned
        ''' in this class, so every property and data method relies on the constructor having run.
        ''' </summary>
        Protected m_CartaPorteUbicacion_DAL As CLS_CartaPorteUbicacion_DAL
        ''' <summary>
        ''' Template name used both to look up an existing view in
        ''' GetOrCreateViewCartaPorteATFUbicacion and as that view's Description when it is saved.
        ''' </summary>
        Public Const DefaultView_CP_ATF_UBICACION As String = "CP_ATF_UBICACION"


#End Region

#Region "Propiedades"

        ''' <summary>
        ''' Pure pass-through to the DAL with no copy kept here, so setting it changes the
        ''' connection used by Save, GetEntityObject and GetEntityHeader.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_CartaPorteUbicacion_DAL.ConnectionString
            End Get
            Set(ByVal ConnectionString As String)
                m_CartaPorteUbicacion_DAL.ConnectionString = ConnectionString
            End Set
        End Property

        ''' <summary>
        ''' Read from the DAL on every access; GetBookStructure, GetOrCreateHelpsUbicacion and the
        ''' view method all key their work on this name.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return m_CartaPorteUbicacion_DAL.BookName
            End Get
        End Property

#End Region

#Region "Constructor"

        Public Sub New()
            m_CartaPorteUbicacion_DAL = New CLS_CartaPorteUbicacion_DAL()
        End Sub

#End Region

#Region "Metodos Publicos"

        ''' <summary>
        ''' Assembles the structure used to register the book: book info plus a template whose
        ''' fields come from GetTemplateFields, with AssemblyName passed through untouched.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' For a book named N the structure's table name becomes "Book N".
                Dim TableName = String.Format("Book {0}", BookName)
                ' Header and detail table names both derive from BookName, so a book named N uses
                ' N for the header and NDET for the detail, and the book starts out active.
                Dim objBook As New CLS_BookInfo With
                {
                        .Name = BookName,
                        .Description = "Ubicaciones que sirven para reflejar el domicilio del origen y/o destino parcial o final que tienen los bienes o mercancías que se trasladan.",
                        .HeaderTableName = BookName,
                        .DetailTableName = BookName & "DET",
                        .Status = CLS_BookInfo.eStatus.Active
                }

                ' Fields are generated fresh from the overridable GetTemplateFields, so an
                ' override there also changes the template registered with the book.
                Dim objTemplate As New CLS_Template() With
                {
                        .Version = TemplateVersion,
                        .Description = BookName,
                        .Fields = GetTemplateFields()
                }

                Return New CLS_BookStructure(AssemblyName, objBook, TableName, objTemplate)
            Catch ex As Exception
                ' The error is printed to the console and rethrown as a plain Exception carrying
                ' only the prefixed message, so callers get neither the original exception type
                ' nor its stack trace.
                Dim Msg = String.Format("GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Declares every field of the location form, all in the header section (SectionType E), in
        ''' the order that drives tab order. Being Overridable, subclasses can replace the list, and
        ''' GetTemplateFieldsCartaPorteATFUbicacion starts from whatever this returns.
        ''' </summary>
        Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection

            Dim objTemplate_Fields As New CLS_Template_Field_Collection

            '------------------------------------------------------------------
            '                   Campos Principales y Comunes
            '------------------------------------------------------------------
            Dim Campo As New CLS_Template_Fields
            ' The first field sets no TabIndex and keeps whatever CLS_Template_Fields defaults to;
            ' every later field sets TabIndex to Count * 4 before its Add, so the field at
            ' zero-based position n gets n * 4.
            With Campo
                .Description = "ID Ubicación"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .FieldName = "IDUbicacion"
                ' The visible layout uses three columns at X 5, 260 and 500, each 112 wide, with
                ' rows 21 units apart (86 and 107, 181 and 202, then 273 through 336), so a new
                ' field must take a free column and row slot.
                .Coord_X = 5
                .Coord_Y = 5
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Tipo Ubicación"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                ' Count is 1 here, so TipoUbicacion gets TabIndex 4; Intermedio then gets 8,
                ' Extranjero 12, RFC 16, always in steps of 4.
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "TipoUbicacion"
                .Coord_X = 260
                .Coord_Y = 5
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Ubic. Intermedia"
                .SectionType = "E"c
                .FieldType = "SINO"
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Intermedio"
                .Coord_X = 500
                .Coord_Y = 5
                .Width = 112
                ' Kept in the template but hidden and optional, so the form neither shows nor
                ' requires it.
                .Hide = True
                .isMandatory = False
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Extranjero"
                .SectionType = "E"c
                .FieldType = "SINO"
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Extranjero"
                .Coord_X = 5
                .Coord_Y = 107
                .Width = 112
                ' Ties the checkbox to a named special function whose parameters are the two
                ' foreign-tax fields joined by a semicolon, giving NumRegIdTrib;ResidenciaFiscal;
                ' renaming either field means updating this string too.
                .SpecialFunction = "Habilitar_Deshabilitar_Campos"
                .FunctionInParameters = String.Join(";", "NumRegIdTrib", "ResidenciaFiscal")
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "RFC"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                ' RFC sits above Extranjero on screen (Y 86 against 107) but is added after it, so
                ' its TabIndex 16 follows Extranjero's 12: tab order tracks insertion order, not
                ' screen position.
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "RFC"
                .Coord_X = 260
                .Coord_Y = 86
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Nombre"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                ' Length caps the text entered; Nombre allows up to 254 characters, while other
                ' text fields here range from 30 to 250.
                .Length = 254
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Nombre"
                .Coord_X = 500
                .Coord_Y = 86
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Núm. Reg. Id Trib."
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 40
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "NumRegIdTrib"
                .Coord_X = 260
                .Coord_Y = 107
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Residencia Fiscal"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "ResidenciaFiscal"
                .Coord_X = 500
                .Coord_Y = 107
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)


            '------------------------------------------------------------------
            '                 Campos Principales y Comunes
            '------------------------------------------------------------------
            Campo = New CLS_Template_Fields()
            ' NumEstacion, NombreEstacion, NavegacionTrafico and TipoEstacion are the four fields
            ' the ATF view hides; their FieldName values must stay in step with the Select Case
            ' there.
            With Campo
                .Description = "Núm. Estación"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                ' Count is 8 here, so NumEstacion gets TabIndex 32 even though TipoEstacion, added
                ' later with TabIndex 48, sits to its left on the same row.
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "NumEstacion"
                .Coord_X = 260
                .Coord_Y = 181
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Nombre Estación"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 50
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "NombreEstacion"
                .Coord_X = 500
                .Coord_Y = 181
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Navegación Tráfico"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = objTemplate_Fields.Count * 4
                ' NavegacionTrafico is filled from the filtered ALTURA-CABOTAJE help registered in
                ' GetOrCreateHelpsUbicacion.
                .FieldName = "NavegacionTrafico"
                .Coord_X = 500
                .Coord_Y = 202
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Fecha/Hora"
                .SectionType = "E"c
                .FieldType = "FECHA"
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "FechaHora"
                .Coord_X = 5
                .Coord_Y = 202
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Tipo Estación"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "TipoEstacion"
                .Coord_X = 5
                .Coord_Y = 181
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Dist. Recorrida"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = objTemplate_Fields.Count * 4
                .Letter = "D"
                .FieldName = "DistanciaRecorrida"
                .Coord_X = 260
                .Coord_Y = 202
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)


            '------------------------------------------------------------------
            '                Campos Principales y Comunes
            '------------------------------------------------------------------
            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Calle"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 100
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Calle"
                .Coord_X = 5
                .Coord_Y = 315
                .Width = 112
                .isMandatory = False
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Número Exterior"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 55
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "NumeroExterior"
                .Coord_X = 260
                .Coord_Y = 315
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Número Interior"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 55
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "NumeroInterior"
                .Coord_X = 500
                .Coord_Y = 315
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Colonia"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 120
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Colonia"
                .Coord_X = 500
                .Coord_Y = 294
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Localidad"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 120
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Localidad"
                .Coord_X = 260
                .Coord_Y = 294
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Referencia"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 250
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Referencia"
                .Coord_X = 5
                .Coord_Y = 336
                ' Referencia is the only field 366 wide, running from X 5 to about the right edge
                ' of the middle column (260 + 112 = 372).
                .Width = 366
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Municipio"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 120
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Municipio"
                .Coord_X = 5
                .Coord_Y = 294
                .Width = 112
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Estado"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 30
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Estado"
                .Coord_X = 260
                .Coord_Y = 273
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "País"
                .SectionType = "E"c
                .FieldType = "CLAVE"
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "Pais"
                .Coord_X = 5
                .Coord_Y = 273
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "Código Postal"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .Length = 50
                .TabIndex = objTemplate_Fields.Count * 4
                .FieldName = "CodigoPostal"
                .Coord_X = 500
                .Coord_Y = 273
                .Width = 112
                .isMandatory = True
            End With
            objTemplate_Fields.Add(Campo)

            '------------------------------------------------------------------
            '                   Campos Auxiliares y Ocultos
            '------------------------------------------------------------------
            Campo = New CLS_Template_Fields()
            ' Hidden id fields are stacked in one column by count: Count is 24 here, so
            ' OperacionBookId gets TabIndex 96 and Y = 5 + 24 * 21 = 509, and the next three get Y
            ' 530, 551 and 572 with TabIndex 100, 104 and 108; adding a field anywhere above
            ' shifts all of them.
            With Campo
                .Description = "OperacionBookId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = objTemplate_Fields.Count * 4
                .Letter = "A"
                .FieldName = "OperacionBookId"
                .Coord_X = 5
                .Coord_Y = 5 + (objTemplate_Fields.Count * 21)
                .Width = 112
                .Hide = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "OperacionId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = objTemplate_Fields.Count * 4
                .Letter = "B"
                .FieldName = "OperacionId"
                .Coord_X = 5
                .Coord_Y = 5 + (objTemplate_Fields.Count * 21)
                .Width = 112
                .Hide = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "CartaPorteId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = objTemplate_Fields.Count * 4
                .Letter = "C"
                .FieldName = "CartaPorteId"
                .Coord_X = 5
                .Coord_Y = 5 + (objTemplate_Fields.Count * 21)
                .Width = 112
                .Hide = True
            End With
            objTemplate_Fields.Add(Campo)

            Campo = New CLS_Template_Fields()
            With Campo
                .Description = "ComprobanteId"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = objTemplate_Fields.Count * 4
                .Letter = "D"
                .FieldName = "ComprobanteId"
                .Coord_X = 5
                .Coord_Y = 5 + (objTemplate_Fields.Count * 21)
                .Width = 112
                .Hide = True
            End With
            objTemplate_Fields.Add(Campo)

            Return objTemplate_Fields
        End Function


        ''' <summary>
        ''' Returns the id of the stored record: whatever the DAL's Insert returns for a new one,
        ''' the existing Id when Update reports at least one row, or 0 when it reports none.
        ''' </summary>
        Public Function Save(EntityObject As CLS_CartaPorteUbicacion_Info) As Integer
            Try
                ' A missing entity raises here but is caught below, so the caller sees this
                ' message behind the Save: prefix.
                If EntityObject Is Nothing Then
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

                With EntityObject

                    ' Id 0 marks a record not yet stored; any other value, negatives included, is
                    ' sent to Update.
                    If .Id = 0 Then
                        Return m_CartaPorteUbicacion_DAL.Insert(EntityObject)
                    Else
                        ' An Update that touches no rows, for example for an Id that is not in the
                        ' table, yields 0 rather than an exception.
                        Return If(m_CartaPorteUbicacion_DAL.Update(EntityObject) > 0, .Id, 0)
                    End If

                End With


            Catch ex As Exception
                ' Any failure, including from the DAL, surfaces as a new Exception with only the
                ' prefixed message text.
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Delegates straight to the DAL without a Try, so its exceptions reach the caller
        ''' unwrapped and without a prefix.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As CLS_CartaPorteUbicacion_Info
            Return m_CartaPorteUbicacion_DAL.GetEntityObject(Id)
        End Function
        ''' <summary>
        ''' Builds an entity from an already loaded DataRow through the DAL; like GetEntityObject it
        ''' adds no error wrapping.
        ''' </summary>
        Public Function GetEntityHeader(row As DataRow) As CLS_CartaPorteUbicacion_Info
            Return m_CartaPorteUbicacion_DAL.GetEntityHeader(row)
        End Function

        ''' <summary>
        ''' Registers through CLS_Funciones the lookup helps for the book's fields, two filtered
        ''' helps over AyudasGenerales, and the import mappings from the eUbicaciones and
        ''' c_Estaciones tables, in that order.
        ''' </summary>
        Public Sub GetOrCreateHelpsUbicacion()
            Try
                Dim clas_funciones As New CLS_Funciones

                ' Each Mapping lists source-table columns for one help; the call's second argument
                ' is the source table and its fourth the form field filled, here IDUbicacion from
                ' eUbicaciones.
                Dim Mapping As New ArrayList
                Mapping.Add("IDUbicacion")
                Mapping.Add("RFC")
                Mapping.Add("Nombre")
                clas_funciones.GetOrCreateHelpFields(BookName, "eUbicaciones", "Ubicación", "IDUbicacion", Mapping, "", "", 0)

                Mapping = New ArrayList
                Mapping.Add("Clave")
                Mapping.Add("Descripcion")
                ' CFDIPais backs two helps, ResidenciaFiscal here and Pais further down, with
                ' different titles but the same Clave and Descripcion columns.
                clas_funciones.GetOrCreateHelpFields(BookName, "CFDIPais", "Residencia-Fiscal", "ResidenciaFiscal", Mapping, "", "", 0)

                Mapping = New ArrayList
                Mapping.Add("CLAVE")
                Mapping.Add("DESCRIPCION")
                clas_funciones.GetOrCreateHelpFields(BookName, "c_Estaciones", "Estaciones", "NumEstacion", Mapping, "", "", 0)

                Mapping = New ArrayList
                Mapping.Add("CLAVE")
                Mapping.Add("DESCRIPCION")
                clas_funciones.GetOrCreateHelpFields(BookName, "c_TipoEstacion", "Tipo-Estaciones", "TipoEstacion", Mapping, "", "", 0)

                Mapping = New ArrayList
                Mapping.Add("Clave")
                Mapping.Add("Descripcion")
                clas_funciones.GetOrCreateHelpFields(BookName, "CFDIPais", "País", "Pais", Mapping, "", "", 0)

                Mapping = New ArrayList
                Mapping.Add("Municipio")
                Mapping.Add("Estado")
                Mapping.Add("Descripcion")
                ' For Municipio, Estado, Localidad and Colonia the sixth and seventh arguments
                ' name another form field twice (Estado, Pais or CodigoPostal), while every other
                ' help passes empty strings there.
                clas_funciones.GetOrCreateHelpFields(BookName, "CCEMunicipio", "Municipio", "Municipio", Mapping, "Estado", "Estado", 0)

                Mapping = New ArrayList
                Mapping.Add("Clave")
                Mapping.Add("Pais")
                Mapping.Add("NombreEstado")
                clas_funciones.GetOrCreateHelpFields(BookName, "CCEEstado", "Estado", "Estado", Mapping, "Pais", "Pais", 0)

                Mapping = New ArrayList
                Mapping.Add("Localidad")
                Mapping.Add("Estado")
                Mapping.Add("Descripcion")
                clas_funciones.GetOrCreateHelpFields(BookName, "CCELocalidad", "Localidad", "Localidad", Mapping, "Estado", "Estado", 0)

                Mapping = New ArrayList
                Mapping.Add("Colonia")
                Mapping.Add("CodigoPostal")
                Mapping.Add("NombreAsentamiento")
                clas_funciones.GetOrCreateHelpFields(BookName, "CCEColonia", "Colonia", "Colonia", Mapping, "CodigoPostal", "CodigoPostal", 0)

                ' FILTRO: ALTURA-CABOTAJE
                Dim HFProperty = 0
                ' Builds the where clause [Clasificacion] = 'ALTURA_CABOTAJE'; the same value is
                ' passed again below as the filter's comparison value with operator = on a TEXTO
                ' column.
                Dim Where = String.Format("[{0}] = 'ALTURA_CABOTAJE'", "Clasificacion")
                Dim Tabla = "AyudasGenerales"

                ' The integer returned is handed as the last argument of the help registered next;
                ' helps without a filter pass 0 in that slot.
                HFProperty = clas_funciones.GetOrCreateFilterHelp("altura / cabotaje", Where, "@ftro1", "Clasificacion", "Clasificacion", "TEXTO", "=", "ALTURA_CABOTAJE", Tabla)

                Mapping = New ArrayList
                Mapping.Add("Clave")
                clas_funciones.GetOrCreateHelpFields(BookName, "AyudasGenerales", "ALTURA-CABOTAJE", "NavegacionTrafico", Mapping, "", "", HFProperty)


                ' FILTRO: ORIGEN-DESTINO
                HFProperty = 0
                ' Same pattern for TIPO_UBICACION; both filters use AyudasGenerales and the
                ' parameter name @ftro1, differing only in title and comparison value.
                Where = String.Format("[{0}] = 'TIPO_UBICACION'", "Clasificacion")
                Tabla = "AyudasGenerales"

                HFProperty = clas_funciones.GetOrCreateFilterHelp("Origen / Destino", Where, "@ftro1", "Clasificacion", "Clasificacion", "TEXTO", "=", "TIPO_UBICACION", Tabla)

                Mapping = New ArrayList
                Mapping.Add("Clave")
                clas_funciones.GetOrCreateHelpFields(BookName, "AyudasGenerales", "TIPO_UBICACION", "TipoUbicacion", Mapping, "", "", HFProperty)


                '------------------------------------------------------------------------------------------------------
                Dim func As New CLS_Funciones
                ' Maps form fields to source columns for import; the True flag appears only on
                ' IDUbicacion and NumEstacion, the same fields the eUbicaciones and c_Estaciones
                ' helps were registered on, and False on every other mapping.
                func.GetOrCreateDocumentImport("IDUbicacion", "IDUbicacion", BookName, "eUbicaciones", True)
                func.GetOrCreateDocumentImport("RFC", "RFC", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Nombre", "Nombre", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Pais", "Pais", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Estado", "Estado", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("CodigoPostal", "CodigoPostal", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Municipio", "Municipio", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Localidad", "Localidad", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Colonia", "Colonia", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Calle", "Calle", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("NumeroInterior", "NumeroInterior", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("NumeroExterior", "NumeroExterior", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("Referencia", "Referencia", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("NumRegIdTrib", "NumRegIdTrib", BookName, "eUbicaciones", False)
                func.GetOrCreateDocumentImport("ResidenciaFiscal", "ResidenciaFiscal", BookName, "eUbicaciones", False)

                ' Station fields import from c_Estaciones, taking CLAVE into NumEstacion and
                ' DESCRIPCION into NombreEstacion, unlike the eUbicaciones rows above where source
                ' and target names match.
                func.GetOrCreateDocumentImport("NumEstacion", "CLAVE", BookName, "c_Estaciones", True)
                func.GetOrCreateDocumentImport("NombreEstacion", "DESCRIPCION", BookName, "c_Estaciones", False)


            Catch ex As Exception
                ' Any failure in the help, filter or import registrations stops the remaining
                ' calls and is rethrown with this prefix.
                Throw New Exception(String.Format("GetOrCreateHelpsUbicacion: {0}", ex.Message))
            End Try
        End Sub

#End Region

#Region "Metodos Privados"


        ''' <summary>
        ''' Starts from GetTemplateFields, whose base version builds a new collection on each call,
        ''' so changes here leave the book's own template fields untouched.
        ''' </summary>
        Private Function GetTemplateFieldsCartaPorteATFUbicacion() As CLS_Template_Field_Collection
            Dim fields = GetTemplateFields()

            For Each tmpField As CLS_Template_Fields In fields
                With tmpField
                    Select Case .FieldName
                        ' Only these four station fields change, becoming hidden and no longer
                        ' mandatory; every other field keeps the settings from GetTemplateFields.
                        Case "NombreEstacion", "TipoEstacion", "NavegacionTrafico", "NumEstacion"
                            .Hide = True
                            .isMandatory = False
                        Case Else
                    End Select
                End With
            Next

            Return fields
        End Function

        ''' <summary>
        ''' Creates or updates the CP_ATF_UBICACION view as a child template of the book and returns
        ''' whatever the template's Save returns.
        ''' </summary>
        Public Function GetOrCreateViewCartaPorteATFUbicacion() As Integer
            Try
                Dim objCLS_Book As New CLS_Book
                ' Relies on the book already existing under BookName, since its Id and TemplateId
                ' are read below.
                Dim objBook = objCLS_Book.GetBook(BookName)
                Dim objTemplate = New CLS_Template(DefaultView_CP_ATF_UBICACION)

                ' A loaded template whose ParentTemplate is 0 or less is replaced by a new one, so
                ' an existing view is reused only when it already points to a parent.
                If objTemplate.ParentTemplate <= 0 Then
                    objTemplate = New CLS_Template
                End If

                With objTemplate
                    .BookId = objBook.Id
                    ' ParentTemplate is reset to the book's current template and Fields replaced
                    ' wholesale on each call, so field edits made to the view elsewhere are
                    ' overwritten.
                    .ParentTemplate = objBook.TemplateId
                    .Version = TemplateVersion
                    .Description = DefaultView_CP_ATF_UBICACION
                    .Fields = GetTemplateFieldsCartaPorteATFUbicacion()
                    Return .Save
                End With

            Catch ex As Exception
                ' Wraps failures with a prefixed message in the same way as the other methods,
                ' dropping the original exception type.
                Throw New Exception(String.Format("GetOrCreateViewCartaPorteATFMercanciaNacional: {0}", ex.Message))
            End Try
        End Function


#End Region

    End Class
End Namespace
