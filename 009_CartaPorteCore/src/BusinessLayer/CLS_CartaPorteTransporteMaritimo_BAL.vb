' Defines the business-layer class for the maritime-transport Carta Porte book in the eBook,
' sitting in front of a data-layer object that holds the connection string and book name.
' GetBookStructure builds the book header and detail metadata, then asks the overridable
' GetTemplateFields for the field layout, which is a sequence where each field's position in the
' collection feeds its tab order and some of its coordinates. GetEntityObject, GetEntityHeader,
' GetEntityDetail and Save pass entities to and from the data layer.
' GetOrCreateHelpsTransporteMaritimo registers a catalog lookup for each of the six CLAVE fields
' declared in the template.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace BusinessLayer
''' <summary>
''' Clase para controlar la estructura de la Carta Porte Transporte Maritimo en el eBook.
''' </summary>
Public Class CLS_CartaPorteTransporteMaritimo_BAL
    'Versión de la plantilla
    Public Const TemplateVersion As String = "1.0.0.0"

    ''' <summary>
    ''' Created in the constructor and shared by every property and method here. It is protected, so
    ''' a derived class can reach it, and it may replace it before these members run.
    ''' </summary>
    Protected m_CartaPorteTransporteMaritimo_DAL As DataLayer.CLS_CartaPorteTransporteMaritimo_DAL

    ''' <summary>
    ''' Obtiene o asigna el nombre de la cadena de conexión de la base de datos.
    ''' </summary>
    ''' <value>ConnectionString</value>
    ''' <returns>Nombre de la cadena de conexión</returns>
    ''' <remarks>ReadWrite</remarks>
    Public Property ConnectionString() As String
        Get
            ' The class stores no connection string of its own. Reads and writes go straight
            ' through to the data-layer instance, so the value set here is the one its queries
            ' use.
            Return m_CartaPorteTransporteMaritimo_DAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_CartaPorteTransporteMaritimo_DAL.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Obtiene el nombre del libro
    ''' </summary>
    ''' <value>ReadOnly</value>
    ''' <returns>Nombre del libro</returns>
    ''' <remarks>ReadOnly</remarks>
    Public ReadOnly Property BookName() As String
        Get
            ' The book name comes from the data layer and is never set here. GetBookStructure
            ' derives both table names from it, and GetOrCreateHelpsTransporteMaritimo attaches
            ' each help to it.
            Return m_CartaPorteTransporteMaritimo_DAL.BookName
        End Get
    End Property

    Sub New()
        MyBase.New()
        ' Without this line every property and data method would dereference Nothing, because no
        ' other code in the class creates the data-layer object.
        m_CartaPorteTransporteMaritimo_DAL = New DataLayer.CLS_CartaPorteTransporteMaritimo_DAL()
    End Sub

    ''' <summary>
    ''' Obtiene o crea la estructura del libro
    ''' </summary>
    ''' <returns>Estructura del libro</returns>
    ''' <remarks></remarks>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' Any failure while building the info, template or fields is caught below, written to the
        ' console and rethrown as a new exception. That new exception carries only the message
        ' text with a "GetBookStructure:" prefix.
        Try
            Dim Description As String = String.Format("Book {0}", Me.BookName)
            Dim oBookInfo As New CLS_BookInfo
            Dim oTemplate As CLS_Template

            With oBookInfo
                .Name = Me.BookName
                .Description = "Información para identificar la embarcación por medio del cual se transportan los bienes o mercancías, vía marítima."
                .HeaderTableName = Me.BookName
                ' The detail table is the header table name plus "DET". For example, a BookName of
                ' "CPMaritimo" gives header "CPMaritimo" and detail "CPMaritimoDET". The fields
                ' with SectionType "D" in GetTemplateFields are the detail-side columns.
                .DetailTableName = Me.BookName & "DET"
                .Status = CLS_BookInfo.eStatus.Activo
            End With

            oTemplate = New CLS_Template
            With oTemplate
                .Version = Me.TemplateVersion
                .Description = Me.BookName
                ' Campos de la plantilla
                .Fields = Me.GetTemplateFields()
            End With
            Return New CLS_BookStructure(AssemblyName, oBookInfo, Description, oTemplate)
        Catch ex As Exception
            Dim Message As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns 28 fields, 25 with SectionType "E" (header) and 3 with "D" (detail). The order of
    ''' the Add calls matters, because TabIndex and some Coord_Y values are computed from
    ''' Coleccion.Count before each Add. Inserting or moving a field therefore shifts the tab order
    ''' and the hidden-field positions of every field after it.
    ''' </summary>
    Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
        Dim Coleccion As New CLS_Template_Field_Collection
        Dim Campo As New CLS_Template_Fields

        With Campo
            ' 1 E - Clave Permiso SCT Transporte Maritimo 
            .Description = "Permiso SCT"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .FieldName = "PermisoSCT"
            .Coord_X = 5
            ' Count is 0 here, so Coord_Y works out to 5. No TabIndex is assigned to this first
            ' field, unlike most of the ones after it.
            .Coord_Y = 5 + (Coleccion.Count * 21)
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 2 E - Núm. Permiso SCT
            .Description = "Núm. Permiso SCT"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            ' TabIndex is four times the number of fields already added. Count is 1 here, so this
            ' field gets 4. The next one gets 8, and so on.
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumPermisoSCT"
            .Coord_X = 280
            .Coord_Y = 5
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 3 E - Nombre Aseguradora
            .Description = "Nombre Asegur."
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NombreAseguradora"
            .Coord_X = 280
            .Coord_Y = 26
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 4 E - Número Póliza Seguro
            .Description = "Núm. Póliza Seguro"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumPolizaSeguro"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 5 E - Tipo Embarcación
            .Description = "Tipo Embarcación"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "TipoEmbarcacion"
            .Coord_X = 5
            ' Visible header fields use hand-set coordinates in three columns at X = 5, 280 and
            ' 580, so their screen placement does not depend on their order in the collection.
            .Coord_Y = 125
            .Width = 112
            ' This field is the first with isMandatory set. The template marks nine header fields
            ' as mandatory: TipoEmbarcacion, Matricula, NumeroOMI, NacionalidadEmbarcacion,
            ' UnidadesArqueoBruto, TipoCarga, NumeroCertificadoITC, NombreAgenteNaviero and
            ' NumAutorizacionNaviero.
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 6 E - Matrícula
            .Description = "Matrícula"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "Matricula"
            .Coord_X = 280
            .Coord_Y = 104
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 7 E - Número OMI
            .Description = "Número OMI"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 10
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumeroOMI"
            .Coord_X = 5
            .Coord_Y = 104
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 8 E - Año Embarcación
            .Description = "Año Embarcación"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            ' Each NUMERO field gets its own Letter. The visible numeric fields use A to E in
            ' order, and the hidden numeric identifiers continue with F and G, then X and Y.
            .Letter = "A"
            .FieldName = "AnioEmbarcacion"
            .Coord_X = 580
            .Coord_Y = 26
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 9 E - Nombre de la Embarcación
            .Description = "Nombre Embarca."
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NombreEmbarcacion"
            .Coord_X = 5
            .Coord_Y = 146
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 10 E - Nacionalidad Embarcación
            .Description = "Nacionalidad Embarc."
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NacionalidadEmbarcacion"
            .Coord_X = 280
            .Coord_Y = 127
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 11 E - Unidad Arqueo Bruto
            .Description = "Uds. Arqueo Bruto"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "B"
            .FieldName = "UnidadesArqueoBruto"
            .Coord_X = 580
            .Coord_Y = 47
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 12 E - Tipo Carga
            .Description = "Tipo Carga"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "TipoCarga"
            .Coord_X = 280
            .Coord_Y = 155
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 13 E - Número Certificado ITC
            .Description = "Núm. Certificado ITC"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 20
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumeroCertificadoITC"
            .Coord_X = 5
            .Coord_Y = 167
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 14 E - Eslora
            .Description = "Eslora"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "C"
            .FieldName = "Eslora"
            .Coord_X = 580
            .Coord_Y = 68
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 15 E - Manga
            .Description = "Manga"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "D"
            .FieldName = "Manga"
            .Coord_X = 580
            .Coord_Y = 115
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 16 E - Calado
            .Description = "Calado"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "E"
            .FieldName = "Calado"
            .Coord_X = 580
            .Coord_Y = 143
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 17 E - Línea Naviera
            .Description = "Línea Naviera"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "LineaNaviera"
            .Coord_X = 5
            .Coord_Y = 47
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 18 E - Nombre Agente Naviero
            .Description = "Nombre Agente Nav."
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 100
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NombreAgenteNaviero"
            .Coord_X = 280
            .Coord_Y = 47
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 19 E - Num Autorizacion Naviero
            .Description = "Núm. Autorización Nav."
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumAutorizacionNaviero"
            .Coord_X = 5
            .Coord_Y = 68
            .Width = 112
            .isMandatory = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 20 E - Número de Viaje
            .Description = "Núm. Viaje"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumViaje"
            .Coord_X = 280
            .Coord_Y = 68
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 21 E - Número Conocimiento Embarque
            .Description = "Núm. Conocimiento Embarque"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumConocimientoEmbarque"
            .Coord_X = 580
            .Coord_Y = 5
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 22 E - OperacionBookId Oculto
            .Description = "OperacionBookId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "F"
            .FieldName = "OperacionBookId"
            .Coord_X = 5
            ' Hidden fields are stacked by collection position instead of fixed coordinates. Count
            ' is 21 here, so Coord_Y = 5 + 21 × 21 = 446 and TabIndex = 84.
            .Coord_Y = (5 + (Coleccion.Count * 21))
            .Width = 112
            .Hide = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 23 E - OperacionId Oculto
            .Description = "OperacionId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "G"
            .FieldName = "OperacionId"
            .Coord_X = 5
            ' Count is 22, giving Coord_Y = 467 and TabIndex = 88.
            .Coord_Y = (5 + (Coleccion.Count * 21))
            .Width = 112
            .Hide = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 24 E - CartaPorteId Oculto Transporte Maritimo
            .Description = "CartaPorteId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "X"
            .FieldName = "CartaPorteId"
            .Coord_X = 5
            ' Count is 23, giving Coord_Y = 488 and TabIndex = 92.
            .Coord_Y = (5 + (Coleccion.Count * 21))
            .Width = 112
            .Hide = True
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 1 D - Clave Tipo Contenedor
            .Description = "Tipo Contenedor"
            ' The three detail fields get neither Coord_X nor Coord_Y. This first one also gets no
            ' TabIndex, but it still takes position 24, so MatriculaContenedor gets TabIndex 100
            ' and NumPrecinto gets 104.
            .SectionType = "D"c
            .FieldType = "CLAVE"
            .FieldName = "TipoContenedor"
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 2 D - Matrícula Contenedor
            .Description = "Matricula Contenedor"
            .SectionType = "D"c
            .FieldType = "TEXTO"
            .Length = 15
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "MatriculaContenedor"
            .Width = 112
        End With
        Coleccion.Add(Campo)

        Campo = New CLS_Template_Fields
        With Campo
            ' 3 D - Número Precinto
            .Description = "Núm. Precinto"
            .SectionType = "D"c
            .FieldType = "TEXTO"
            .Length = 20
            .TabIndex = (Coleccion.Count * 4)
            .FieldName = "NumPrecinto"
            .Width = 112
        End With
        Coleccion.Add(Campo)

        ' This header field is added after the three detail fields, so its values count them too.
        ' Count is 27, giving TabIndex 108 and Coord_Y = 5 + 27 × 21 = 572.
        Campo = New CLS_Template_Fields
        With Campo
            ' 25 E - ComprobanteId Oculto
            .Description = "ComprobanteId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = (Coleccion.Count * 4)
            .Letter = "Y"
            .FieldName = "ComprobanteId"
            .Coord_X = 5
            .Coord_Y = (5 + (Coleccion.Count * 21))
            .Width = 112
            .Hide = True
        End With
        Coleccion.Add(Campo)

        Return Coleccion
    End Function

    ''' <summary>
    ''' Loads one entity by Id through the data layer. This layer adds no checks or transformation.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.CLS_CartaPorteTransporteMaritimo_Info
        Return m_CartaPorteTransporteMaritimo_DAL.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Maps a header DataRow to the entity through the data layer.
    ''' </summary>
    Public Function GetEntityHeader(ByVal row As DataRow) As EntityObjects.CLS_CartaPorteTransporteMaritimo_Info
        Return m_CartaPorteTransporteMaritimo_DAL.GetEntityHeader(row)
    End Function

    ''' <summary>
    ''' Maps a DataRow to one container entry of the entity, which is the detail-section type
    ''' matching the "D" fields.
    ''' </summary>
    Public Function GetEntityDetail(ByVal row As DataRow) As EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
        Return m_CartaPorteTransporteMaritimo_DAL.GetEntityDetail(row)
    End Function

    ''' <summary>
    ''' An Id of 0 means the entity is new and goes to Insert, and whatever Insert returns is passed
    ''' back. Any other Id goes to Update. If no rows change, the result is 0 rather than the Id, so
    ''' a caller can tell a missed update from a successful one.
    ''' </summary>
    Public Function Save(ByVal EntityObject As EntityObjects.CLS_CartaPorteTransporteMaritimo_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        Return m_CartaPorteTransporteMaritimo_DAL.Insert(EntityObject)
                    Else
                        Dim NumRows As Integer = m_CartaPorteTransporteMaritimo_DAL.Update(EntityObject)
                        If NumRows > 0 Then
                            Return .Id
                        Else
                            Return 0
                        End If
                    End If
                End With
            Else
                ' A Nothing entity is rejected here. Because this throw sits inside the Try, the
                ' Catch below rewraps it, so the caller sees the message prefixed with "Save:".
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            ' Data-layer errors and the Nothing check both leave as a new exception whose message
            ' is prefixed with "Save:", carrying only the inner message text.
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Obtiene o crea las ayudas relacionadas con Transporte Marítimo
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetOrCreateHelpsTransporteMaritimo()
        ' Each GetOrCreateHelpFields call links one catalog to one template field of this book by
        ' FieldName. Those six fields (PermisoSCT, TipoEmbarcacion, NacionalidadEmbarcacion,
        ' TipoCarga, NumAutorizacionNaviero and TipoContenedor) are the ones declared as CLAVE in
        ' GetTemplateFields. Renaming one of them means changing both places.
        Try
            Dim oCLS_Funciones As New General.CLS_Funciones
            Dim oArrayList As New ArrayList
            Dim PermisoId As Integer
            ' First creates or fetches a filter on the c_TipoPermiso catalog that keeps rows whose
            ' CLAVE_TRANSPORTE contains "02", with the condition built as "[CLAVE_TRANSPORTE] LIKE
            ' '%02%'". The returned id must exist before the PermisoSCT help is registered,
            ' because it is passed as that help's last argument.
            PermisoId = oCLS_Funciones.GetOrCreateFilterHelp("Permiso SCT-TransporteMarítimo", String.Format("[{0}] LIKE '%02%'", "CLAVE_TRANSPORTE"), "@ftro1", "CLAVE_TRANSPORTE", "Clave de Transporte", "TEXTO", "LIKE", "02", "c_TipoPermiso")
            oArrayList.Add("CLAVE")
            oArrayList.Add("DESCRIPCION")
            ' This is the only help given a filter id. The other five calls below pass 0.
            oCLS_Funciones.GetOrCreateHelpFields(Me.BookName, "c_TipoPermiso", "Permiso-SCT-TransporteMarítimo", "PermisoSCT", oArrayList, String.Empty, String.Empty, PermisoId)
            ' A fresh list is created before each help, so one help's column names are not carried
            ' into the next call.
            oArrayList = New ArrayList
            oArrayList.Add("NUMERO_AUTORIZACION")
            oCLS_Funciones.GetOrCreateHelpFields(Me.BookName, "c_NumAutorizacionNaviero", "Número-de-Autorización", "NumAutorizacionNaviero", oArrayList, String.Empty, String.Empty, 0)
            oArrayList = New ArrayList
            oArrayList.Add("CLAVE")
            oArrayList.Add("DESCRIPCION")
            oCLS_Funciones.GetOrCreateHelpFields(Me.BookName, "c_ConfigMaritima", "Configuración-Marítima", "TipoEmbarcacion", oArrayList, String.Empty, String.Empty, 0)
            oArrayList = New ArrayList
            ' The CFDIPais catalog is given "Clave" and "Descripcion" in mixed case, unlike the
            ' upper-case column names used for the other catalogs.
            oArrayList.Add("Clave")
            oArrayList.Add("Descripcion")
            oCLS_Funciones.GetOrCreateHelpFields(Me.BookName, "CFDIPais", "País", "NacionalidadEmbarcacion", oArrayList, String.Empty, String.Empty, 0)
            oArrayList = New ArrayList
            oArrayList.Add("CLAVE")
            oArrayList.Add("DESCRIPCION")
            oCLS_Funciones.GetOrCreateHelpFields(Me.BookName, "c_ClaveTipoCarga", "Tipo-de-Carga", "TipoCarga", oArrayList, String.Empty, String.Empty, 0)
            oArrayList = New ArrayList
            oArrayList.Add("CLAVE")
            oArrayList.Add("DESCRIPCION")
            oCLS_Funciones.GetOrCreateHelpFields(Me.BookName, "c_ContenedorMaritimo", "Contenedores-Marítimos", "TipoContenedor", oArrayList, String.Empty, String.Empty, 0)
        Catch ex As Exception
            ' Any failure in the filter or help registration is rethrown with the method name as a
            ' prefix. Helps registered before the failure are not undone here.
            Throw New Exception(String.Format("GetOrCreateHelpsTransporteMaritimo: {0}", ex.Message))
        End Try
    End Sub

End Class
End Namespace
