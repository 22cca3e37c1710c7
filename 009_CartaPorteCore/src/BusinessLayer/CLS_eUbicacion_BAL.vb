' Defines the "eUbicaciones" book of origin and destination locations and connects it to the data
' layer and to the help catalogs it uses. GetBookStructure pairs the book's header and detail
' table names with a versioned template whose field list comes from the shared GetTemplateFields.
' Reads and saves all go through one CLS_eUbicacion_DAL instance, which the constructor creates
' and ConnectionString configures. GetOrCreateDefaultSubset and GetOrCreateHelpseUbicacion
' register the subset, lookups and imports by book name. The subset is saved only once
' CLS_Book.GetId can already find a book with that name.
Option Strict On
Option Explicit On 


Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.ChangeLogInAudit.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ChangeLogInAudit.BusinessLayer
Imports CartaPorteCore.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports CFDLib


Namespace BusinessLayer
''' <summary>
''' Every data operation in this class shares the single DAL held in m_CartaPorteUbicacion_DAL, so a
''' connection string set once applies to all later reads and saves of the same instance.
''' </summary>
Public Class CLS_eUbicacion_BAL
    '------------------------------------------------------------------------------------------------------------------
    Public Const TemplateVersion As String = "1.0.0.1"

    '------------------------------------------------------------------------------------------------------------------
    Public Const BookName As String = "eUbicaciones"
    '------------------------------------------------------------------------------------------------------------------
    Protected m_CartaPorteUbicacion_DAL As CLS_eUbicacion_DAL

    '------------------------------------------------------------------------------------------------------------------
    Public Property ConnectionString As String
        Set(value As String)
            ' Nothing is stored here; the value lives in the DAL. This works from construction on,
            ' because the constructor always creates the DAL first.
            Me.m_CartaPorteUbicacion_DAL.ConnectionString = value
        End Set
        Get
            Return Me.m_CartaPorteUbicacion_DAL.ConnectionString
        End Get
    End Property
    '------------------------------------------------------------------------------------------------------------------
    Public Sub New()
        ' The DAL is created once per business object and never replaced, which is what lets the
        ' ConnectionString property forward to it.
        Me.m_CartaPorteUbicacion_DAL = New CLS_eUbicacion_DAL
    End Sub

    '------------------------------------------------------------------------------------------------------------------
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        ' Any failure while building the structure is written to the console and thrown again as a
        ' new Exception whose message is prefixed with "GetBookStructure: ". Only the message text
        ' is carried over.
        Try

            ' With BookName "eUbicaciones" the folder name becomes "Book eUbicaciones".
            Dim sFolder As String = $"Book {BookName}"
            Dim oBookSettings As New CLS_BookInfo
            With oBookSettings
                .Name = BookName
                .Description = "Ubicaciones que sirven para reflejar el domicilio del origen y/o destino parcial o final que tienen los bienes o mercancías que se trasladan."
                ' The header table takes the book's own name, and the detail table adds the suffix
                ' "DET", giving "eUbicacionesDET".
                .HeaderTableName = BookName
                .DetailTableName = "eUbicacionesDET"
                .Status = CLS_BookInfo.eStatus.Activo
            End With

            Dim oTemplate As New CLS_Template
            With oTemplate
                ' The template is stamped with the class constant, so changing the field list and
                ' TemplateVersion together keeps the two in step.
                .Version = TemplateVersion
                .Description = BookName
                ' The field list comes from the shared GetTemplateFields, so callers without an
                ' instance get the same layout.
                .Fields = GetTemplateFields()
            End With

            Return New CLS_BookStructure(AssemblyName, oBookSettings, sFolder, oTemplate)
        Catch ex As Exception
            Dim sMessage As String = $"GetBookStructure: {ex.Message}"
            Console.WriteLine(sMessage)
            Throw New Exception(sMessage)
        End Try
    End Function

    '------------------------------------------------------------------------------------------------------------------
    Public Shared Function GetTemplateFields() As CLS_Template_Field_Collection
        ' Each field is built, configured and added in turn. TabIndex is read as Fields.Count * 4
        ' before the Add, so tab order follows the order of addition, not screen position.
        ' Extranjero gets 4, RFC 8 and Nombre 12. Municipio (Y 294) is added after Referencia (Y
        ' 336), so it comes later in tab order even though it sits higher on the form. Inserting
        ' or moving a field renumbers every field after it. Coord_X uses three columns (5, 260,
        ' 500), and Coord_Y sets the row.
        Dim Fields As New CLS_Template_Field_Collection


        ' The key field is first and is the only one with no TabIndex assigned, so it keeps
        ' whatever default CLS_Template_Fields gives it.
        Dim oField As New CLS_Template_Fields()
        With oField
            .Description = "ID Ubicación"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .FieldName = "IDUbicacion"
            .Coord_X = 5
            .Coord_Y = 5
            .Width = 112
            .isMandatory = True
        End With
        Fields.Add(oField)


        oField = New CLS_Template_Fields()
        With oField
            .Description = "Extranjero"
            .SectionType = "E"c
            .FieldType = "SINO"
            .TabIndex = Fields.Count * 4
            .FieldName = "Extranjero"
            .Coord_X = 5
            .Coord_Y = 65
            .Width = 112
            ' The Extranjero yes/no field names a special function and passes it a ";"-joined list
            ' of other fields, here "NumRegIdTrib;ResidenciaFiscal".
            .SpecialFunction = "Habilitar_Deshabilitar_Campos"
            ' These strings must match the FieldName values set further down. Renaming either
            ' field without changing this list leaves the function pointing at a name that no
            ' longer exists.
            .FunctionInParameters = String.Join(";", New String() {"NumRegIdTrib", "ResidenciaFiscal"})
        End With
        Fields.Add(oField)


        oField = New CLS_Template_Fields()
        With oField
            .Description = "RFC"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = Fields.Count * 4
            .FieldName = "RFC"
            .Coord_X = 5
            .Coord_Y = 86
            .Width = 112
            .isMandatory = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Nombre"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 254
            .TabIndex = Fields.Count * 4
            .FieldName = "Nombre"
            .Coord_X = 260
            .Coord_Y = 86
            .Width = 112
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "NumRegIdTrib"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 40
            .TabIndex = Fields.Count * 4
            .FieldName = "NumRegIdTrib"
            .Coord_X = 5
            .Coord_Y = 107
            .Width = 112
            ' NumRegIdTrib and ResidenciaFiscal are both mandatory, and both are the fields listed
            ' for Extranjero's special function above.
            .isMandatory = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Residencia Fiscal"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = Fields.Count * 4
            .FieldName = "ResidenciaFiscal"
            .Coord_X = 260
            .Coord_Y = 107
            .Width = 112
            .isMandatory = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Núm. Estación"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = Fields.Count * 4
            ' This FieldName is also the target of the "Estaciones" help and of two document
            ' imports in GetOrCreateHelpseUbicacion, so all three places must use the same name.
            .FieldName = "NumEstacion"
            .Coord_X = 260
            .Coord_Y = 181
            .Width = 112
            ' The four station fields (NumEstacion, NombreEstacion, NavegacionTrafico,
            ' TipoEstacion) all set Hide to True and sit in rows 181 and 202.
            .Hide = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Nombre Estación"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = Fields.Count * 4
            .FieldName = "NombreEstacion"
            .Coord_X = 5
            .Coord_Y = 202
            .Width = 112
            .Hide = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Navegación Tráfico"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = Fields.Count * 4
            .FieldName = "NavegacionTrafico"
            .Coord_X = 260
            .Coord_Y = 202
            .Width = 112
            .Hide = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Tipo Estación"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = Fields.Count * 4
            .FieldName = "TipoEstacion"
            .Coord_X = 5
            .Coord_Y = 181
            .Width = 112
            .Hide = True
        End With
        Fields.Add(oField)


        oField = New CLS_Template_Fields()
        With oField
            .Description = "Calle"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 100
            .TabIndex = Fields.Count * 4
            .FieldName = "Calle"
            .Coord_X = 5
            .Coord_Y = 315
            .Width = 112
            ' Calle is the only field that sets isMandatory to False explicitly; the other
            ' non-mandatory fields leave the property untouched.
            .isMandatory = False
        End With
        Fields.Add(oField)
        oField = New CLS_Template_Fields()
        With oField
            .Description = "Número Exterior"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 55
            .TabIndex = Fields.Count * 4
            .FieldName = "NumeroExterior"
            .Coord_X = 260
            .Coord_Y = 315
            .Width = 112
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Número Interior"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 55
            .TabIndex = Fields.Count * 4
            .FieldName = "NumeroInterior"
            .Coord_X = 500
            .Coord_Y = 315
            .Width = 112
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Colonia"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 120
            .TabIndex = Fields.Count * 4
            .FieldName = "Colonia"
            .Coord_X = 500
            .Coord_Y = 294
            .Width = 112
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Localidad"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 120
            .TabIndex = Fields.Count * 4
            .FieldName = "Localidad"
            .Coord_X = 260
            .Coord_Y = 294
            .Width = 112
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Referencia"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 250
            .TabIndex = Fields.Count * 4
            .FieldName = "Referencia"
            .Coord_X = 5
            .Coord_Y = 336
            ' Referencia is three times as wide as the other fields (366 against 112), so starting
            ' at X 5 it reaches across the first column into the second.
            .Width = 366
        End With
        Fields.Add(oField)


        oField = New CLS_Template_Fields()
        With oField
            .Description = "Municipio"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 120
            .TabIndex = Fields.Count * 4
            .FieldName = "Municipio"
            .Coord_X = 5
            .Coord_Y = 294
            .Width = 112
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Estado"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = Fields.Count * 4
            .FieldName = "Estado"
            .Coord_X = 260
            .Coord_Y = 273
            .Width = 112
            ' Estado, Pais and CodigoPostal are the mandatory address fields. Their names are also
            ' the second field given to the Municipio, Estado, Localidad and Colonia helps.
            .isMandatory = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "País"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = Fields.Count * 4
            .FieldName = "Pais"
            .Coord_X = 5
            .Coord_Y = 273
            .Width = 112
            .isMandatory = True
        End With
        Fields.Add(oField)

        oField = New CLS_Template_Fields()
        With oField
            .Description = "Código Postal"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = Fields.Count * 4
            .FieldName = "CodigoPostal"
            .Coord_X = 500
            .Coord_Y = 273
            .Width = 112
            .isMandatory = True
        End With
        Fields.Add(oField)

        Return Fields
    End Function

    ''' <summary>
    ''' Looks up by numeric Id. The result for an unknown Id is whatever the DAL returns.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_eUbicacion_Info
        Return Me.m_CartaPorteUbicacion_DAL.GetEntityObject(Id)
    End Function
    ''' <summary>
    ''' An overload that looks up by the IDUbicacion key string instead of the numeric Id.
    ''' </summary>
    Public Function GetEntityObject(ByVal IDUbicacion As String) As CLS_eUbicacion_Info
        Return Me.m_CartaPorteUbicacion_DAL.GetEntityObject(IDUbicacion)
    End Function
    ''' <summary>
    ''' Converts a DataRow the caller already has, without another query.
    ''' </summary>
    Public Function GetEntityHeader(ByVal row As DataRow) As CLS_eUbicacion_Info
        Return Me.m_CartaPorteUbicacion_DAL.GetEntityHeader(row)
    End Function

    ''' <summary>
    ''' An Id of 0 marks a new record and goes to Insert, whose return value is passed straight
    ''' back. Any other Id goes to Update. If at least one row changed, the existing Id comes back;
    ''' if none matched, the result is 0, so 0 can mean either an insert result of 0 or an update
    ''' that touched nothing.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_eUbicacion_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        Return Me.m_CartaPorteUbicacion_DAL.Insert(EntityObject)
                    Else
                        Dim RowsAffected As Integer = Me.m_CartaPorteUbicacion_DAL.Update(EntityObject)
                        If RowsAffected > 0 Then
                            Return .Id
                        Else
                            Return 0
                        End If
                    End If
                End With
            Else
                ' A Nothing argument is rejected here, and the Catch below wraps the error, so the
                ' caller sees "Save: No recibí el parámetro correcto...". Every error from the DAL
                ' gets the same "Save: " prefix.
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Throw New Exception($"Save: {ex.Message}")
        End Try
    End Function

    '------------------------------------------------------------------------------------------------------------------
    Public Const DefaultSubsetCode As String = "Subset_Ubicaciones"
    ''' <summary>
    ''' The subset configuration is fetched by code before the book is checked. When GetId returns 0
    ''' or less, nothing is saved and 0 is returned, even if a subset with this code already exists.
    ''' </summary>
    Public Function GetOrCreateDefaultSubset() As Integer
        Dim oSubset As New CLS_SubSet
        Dim oSubsetInfo As CLS_SubsetInfo
        Dim oBook As CLS_Book
        Dim BookId As Integer

        '--- Inicializar el subconjunto -------------------------------------------------------------------------------
        oSubsetInfo = oSubset.GetSubSetConfiguration(DefaultSubsetCode)

        '--- Obtener el Identificador del libro virtual "eUbicaciones" ------------------------------------------------
        oBook = New CLS_Book
        BookId = oBook.GetId(BookName)
        If BookId > 0 Then
            If oSubsetInfo Is Nothing Then
                ' When there is no stored configuration yet, a new one is created, so the same
                ' path both creates and updates the subset.
                oSubsetInfo = New CLS_SubsetInfo
            End If
            ' These values are written on every call, including onto a configuration that already
            ' exists. Any other edit to these properties is overwritten by the next call.
            With oSubsetInfo
                .Code = DefaultSubsetCode
                .Title = "Ubicaciones registradas"
                .AllowEdit = True
                .AllowNew = True
                .AllowDelete = True
                .DisplayEmailButton = False
                .DisplayExcelButton = False
                .DisplayPreviewButton = False
                .SourceId = BookId
                ' The subset gets its records from the virtual book found above, linked through
                ' SourceId.
                .SourceType = CLS_SubsetInfo.eSubSetSourceType.VirtualBook
            End With

            ' The return value is whatever CLS_SubSet.Save returns for the saved configuration.
            Return oSubset.Save(oSubsetInfo)
        Else
            Return 0
        End If
    End Function
    '------------------------------------------------------------------------------------------------------------------
    Public Sub GetOrCreateHelpseUbicacion()
        Try
            Dim oFunctions As New CartaPorteCore.General.CLS_Funciones
            ' A new list is made before each registration instead of clearing the old one, so each
            ' call gets its own column set.
            Dim Lista As New ArrayList


            With oFunctions
                '------------------------------------------------------------------------------
                'Residencia Fiscal
                Lista = New ArrayList
                Lista.Add("Clave")
                Lista.Add("Descripcion")
                ' The same CFDIPais catalog serves two fields, ResidenciaFiscal here and Pais
                ' below, under different help titles.
                .GetOrCreateHelpFields(BookName, "CFDIPais", "Residencia-Fiscal", "ResidenciaFiscal", Lista)
                '------------------------------------------------------------------------------
                'Estaciones
                Lista = New ArrayList
                Lista.Add("CLAVE")
                Lista.Add("DESCRIPCION")
                ' Column names are written in the case each catalog uses, upper case here and
                ' mixed case in CFDIPais.
                .GetOrCreateHelpFields(BookName, "c_Estaciones", "Estaciones", "NumEstacion", Lista)
                '------------------------------------------------------------------------------
                Lista = New ArrayList
                Lista.Add("CLAVE")
                Lista.Add("DESCRIPCION")
                .GetOrCreateHelpFields(BookName, "c_TipoEstacion", "Tipo-Estaciones", "TipoEstacion", Lista)
                '------------------------------------------------------------------------------

                '------------------------------------------------------------------------------
                'País
                Lista = New ArrayList
                Lista.Add("Clave")
                Lista.Add("Descripcion")
                .GetOrCreateHelpFields(BookName, "CFDIPais", "País", "Pais", Lista)
                '------------------------------------------------------------------------------
                'Municipio
                Lista = New ArrayList
                Lista.Add("Municipio")
                Lista.Add("Estado")
                Lista.Add("Descripcion")
                ' Municipio, Estado, Localidad and Colonia each pass a further pair of names
                ' (Estado, Pais, Estado, CodigoPostal), which are also field names of this book.
                .GetOrCreateHelpFields(BookName, "CCEMunicipio", "Municipio", "Municipio", Lista, "Estado", "Estado")
                '------------------------------------------------------------------------------
                'Estado
                Lista = New ArrayList
                Lista.Add("Clave")
                Lista.Add("Pais")
                Lista.Add("NombreEstado")
                .GetOrCreateHelpFields(BookName, "CCEEstado", "Estado", "Estado", Lista, "Pais", "Pais")
                '------------------------------------------------------------------------------
                'Localidad
                Lista = New ArrayList
                Lista.Add("Localidad")
                Lista.Add("Estado")
                Lista.Add("Descripcion")
                .GetOrCreateHelpFields(BookName, "CCELocalidad", "Localidad", "Localidad", Lista, "Estado", "Estado")
                '------------------------------------------------------------------------------
                'Colonia
                Lista = New ArrayList
                Lista.Add("Colonia")
                Lista.Add("CodigoPostal")
                Lista.Add("NombreAsentamiento")
                .GetOrCreateHelpFields(BookName, "CCEColonia", "Colonia", "Colonia", Lista, "CodigoPostal", "CodigoPostal")
                '------------------------------------------------------------------------------

                Dim FilterId1 As Integer = .GetOrCreateFilterHelp( _
                            "altura / cabotaje ", String.Format("[{0}] = 'ALTURA_CABOTAJE'", "Clasificacion"), "@ftro1", _
                             "Clasificacion", "Clasificacion", _
                             "TEXTO", "=", "ALTURA_CABOTAJE", "AyudasGenerales")

                Lista = New ArrayList
                Lista.Add("Clave")
                ' The two optional arguments are left empty so that FilterId1 lands in the filter
                ' position. The help reads the AyudasGenerales catalog through that filter.
                .GetOrCreateHelpFields(BookName, "AyudasGenerales", "ALTURA-CABOTAJE", "NavegacionTrafico", Lista, , , FilterId1)
                '------------------------------------------------------------------------------
            End With

            ' Document imports map a field of this book to a column of a source book. RFC and
            ' Nombre come from eUbicaciones itself. The station number and name come from the
            ' CLAVE and DESCRIPCION columns of c_Estaciones, and only the NumEstacion import
            ' passes True.
            With New CartaPorteCore.General.CLS_Funciones
                .GetOrCreateDocumentImport("RFC", "RFC", BookName, BookName)
                .GetOrCreateDocumentImport("Nombre", "Nombre", BookName, BookName)
                .GetOrCreateDocumentImport("NumEstacion", "CLAVE", BookName, "c_Estaciones", True)
                .GetOrCreateDocumentImport("NombreEstacion", "DESCRIPCION", BookName, "c_Estaciones")
            End With

        Catch ex As Exception
            ' Unlike GetBookStructure, this handler does not write to the console. It only
            ' rethrows with the method name as a prefix, so a failure stops any registrations that
            ' had not run yet.
            Dim sMessage As String = $"GetOrCreateHelpseUbicacion: {ex.Message}"
            Throw New Exception(sMessage)
        End Try
    End Sub
    '------------------------------------------------------------------------------------------------------------------
End Class

End Namespace
