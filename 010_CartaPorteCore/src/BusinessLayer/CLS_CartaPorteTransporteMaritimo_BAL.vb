' Describes a data-capture book for a vessel's maritime transport data: its header and detail
' table names, the layout of its template fields and the lookup helps for its key fields. It also
' passes entity reads and saves through to the data-access object. That object is created in the
' constructor, and the connection string and the book name both live on it. So the structure, the
' template and the help registrations all name the same book. GetBookStructure gets its fields
' from the overridable GetTemplateFields, so a subclass can change the template without touching
' how the structure is put together.
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Data.SqlClient
Imports CartaPorteCore.BusinessLayer

Namespace BusinessLayer
Public Class CLS_CartaPorteTransporteMaritimo_BAL

    ''' <summary>
    ''' Version string stamped onto the template built in GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.0.1"


    ''' <summary>
    ''' Data-access object behind every data call, the connection string and the book name; it is
    ''' protected, so derived classes share the same instance.
    ''' </summary>
    Protected m_CartaPorteTransporteMaritimo_DAL As CLS_CartaPorteTransporteMaritimo_DAL

    ''' <summary>
    ''' Holds no value of its own: both get and set go straight to the data-access object, so the
    ''' value lives as long as that object does.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_CartaPorteTransporteMaritimo_DAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_CartaPorteTransporteMaritimo_DAL.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Read from the data-access object and used as the book name, the template description, the
    ''' header table name, the base of the detail table name and the book passed to every help
    ''' registration.
    ''' </summary>
    Public ReadOnly Property BookName As String
        Get
            Return m_CartaPorteTransporteMaritimo_DAL.BookName
        End Get
    End Property

    ''' <summary>
    ''' Creates the data-access object that ConnectionString, BookName, the entity methods and Save
    ''' all read through.
    ''' </summary>
    Public Sub New()

        m_CartaPorteTransporteMaritimo_DAL = New CLS_CartaPorteTransporteMaritimo_DAL()


    End Sub

    ''' <summary>
    ''' Builds the book info and the template, then joins them with the assembly name and a title
    ''' into one structure. Any failure is written to the console and thrown again as a plain
    ''' Exception that carries only the prefixed message, without the original exception type or
    ''' inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure

        Try

            ' Title is the book name with a fixed prefix, so a book named "Abc" gets the title
            ' "Book Abc".
            Dim TableTitle As String = String.Format("Book {0}", BookName)

            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .Name = BookName
                .Description = "Información para identificar la embarcación por medio del cual se transportan los bienes o mercancías, vía marítima."
                .HeaderTableName = BookName
                ' Detail table name is the header table name with "DET" appended, so "Abc" gives
                ' "AbcDET".
                .DetailTableName = BookName & "DET"
                .Status = CLS_BookInfo.eStatus.Active
            End With


            Dim Template As New CLS_Template
            With Template
                .Version = TemplateVersion
                .Description = BookName
                ' Fields come from the overridable GetTemplateFields, so an override in a subclass
                ' changes the template built here.
                .Fields = GetTemplateFields()
            End With

            Return New CLS_BookStructure(AssemblyName, BookInfo, TableTitle, Template)

        Catch ex As Exception
            Dim msg As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            ' The original exception is not kept, so callers see only the message text.
            Throw New Exception(msg)
        End Try


    End Function
    ''' <summary>
    ''' Returns a new collection of 33 fields on each call, in a fixed order. Section "E" fields are
    ''' header fields and section "D" fields are detail fields. TabIndex is set from Count before
    ''' Add, so each field that sets it gets four times its position: the second field gets 4 and
    ''' the third gets 8. Visible header fields sit in three columns at X 5, 280 and 580. Reordering
    ''' the blocks changes every tab index and coordinate that is derived from Count.
    ''' </summary>
    Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection

        Dim FieldsCollection As New CLS_Template_Field_Collection
        Dim Field As CLS_Template_Fields

        Field = New CLS_Template_Fields
        With Field
            .Description = "Permiso SCT"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .FieldName = "PermisoSCT"
            .Coord_X = 5
            ' Count is 0 here, so this first field lands at Y 5 and, having no TabIndex set, keeps
            ' the default.
            .Coord_Y = 5 + FieldsCollection.Count * 21
            .Width = 112
        End With
        FieldsCollection.Add(Field)


        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Permiso SCT"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            ' Count is 1 when this runs, so the tab index is 4.
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumPermisoSCT"
            .Coord_X = 280
            .Coord_Y = 5
            .Width = 112
        End With
        FieldsCollection.Add(Field)


        Field = New CLS_Template_Fields
        With Field
            .Description = "Nombre Asegur."
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NombreAseguradora"
            .Coord_X = 280
            .Coord_Y = 26
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Póliza Seguro"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumPolizaSeguro"
            .Coord_X = 5
            .Coord_Y = 26
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Tipo Embarcación"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "TipoEmbarcacion"
            .Coord_X = 5
            .Coord_Y = 125
            .Width = 112
            ' Fields with isMandatory set are TipoEmbarcacion, Matricula, NumeroOMI,
            ' NacionalidadEmbarcacion, UnidadesArqueoBruto, TipoCarga, NumeroCertificadoITC,
            ' NombreAgenteNaviero and NumAutorizacionNaviero.
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Matrícula"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "Matricula"
            .Coord_X = 280
            .Coord_Y = 104
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)


        Field = New CLS_Template_Fields
        With Field
            .Description = "Número OMI"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 10
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumeroOMI"
            .Coord_X = 5
            .Coord_Y = 104
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Año Embarcación"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            ' Numeric fields get letters A through G, then X and Y for the hidden ids; Puntal is
            ' the only numeric field with no letter.
            .Letter = "A"
            .FieldName = "AnioEmbarcacion"
            .Coord_X = 580
            .Coord_Y = 26
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Nombre Embarca."
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NombreEmbarcacion"
            .Coord_X = 5
            .Coord_Y = 146
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Nacionalidad Embarc."
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NacionalidadEmbarcacion"
            .Coord_X = 280
            .Coord_Y = 127
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)


        Field = New CLS_Template_Fields
        With Field
            .Description = "Uds. Arqueo Bruto"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "B"
            .FieldName = "UnidadesArqueoBruto"
            .Coord_X = 580
            .Coord_Y = 47
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Tipo Carga"
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "TipoCarga"
            .Coord_X = 280
            .Coord_Y = 155
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)


        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Certificado ITC"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 20
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumeroCertificadoITC"
            .Coord_X = 5
            .Coord_Y = 167
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Eslora"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "C"
            .FieldName = "Eslora"
            .Coord_X = 580
            .Coord_Y = 68
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Manga"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "D"
            .FieldName = "Manga"
            .Coord_X = 580
            .Coord_Y = 115
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Calado"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "E"
            .FieldName = "Calado"
            .Coord_X = 580
            .Coord_Y = 143
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Línea Naviera"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 50
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "LineaNaviera"
            .Coord_X = 5
            .Coord_Y = 47
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Nombre Agente Nav."
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 100
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NombreAgenteNaviero"
            .Coord_X = 280
            .Coord_Y = 47
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Autorización Nav."
            .SectionType = "E"c
            .FieldType = "CLAVE"
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumAutorizacionNaviero"
            .Coord_X = 5
            .Coord_Y = 68
            .Width = 112
            .isMandatory = True
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Viaje"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumViaje"
            .Coord_X = 280
            .Coord_Y = 68
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Conocimiento Embarque"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumConocimientoEmbarque"
            .Coord_X = 580
            .Coord_Y = 5
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Puntal"
            ' Only Puntal and three of the detail fields carry Documentation text.
            .Documentation = "Para registrar la longitud del puntal, definida en pies, con la que cuenta la embarcación o el buque en el que se transportan los bienes y/o mercancías."
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "Puntal"
            .Coord_X = 580
            .Coord_Y = 89
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Permiso Temporal Navegación"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .Length = 30
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "PermisoTempNavegacion"
            .Coord_X = 580
            .Coord_Y = 164
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        'OPERACIONBOOKID
        Field = New CLS_Template_Fields
        With Field
            .Description = "OperacionBookId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "F"
            .FieldName = "OperacionBookId"
            .Coord_X = 5
            ' With 23 fields already added, this hidden field gets Y 5 + 23*21 = 488 and tab index
            ' 92. The next two hidden ids follow at Y 509 and 530.
            .Coord_Y = 5 + FieldsCollection.Count * 21
            .Width = 112
            .Hide = True        'Oculto
        End With
        FieldsCollection.Add(Field)

        'OPERACIONID
        Field = New CLS_Template_Fields
        With Field
            .Description = "OperacionId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "G"
            .FieldName = "OperacionId"
            .Coord_X = 5
            .Coord_Y = 5 + FieldsCollection.Count * 21
            .Width = 112
            .Hide = True        'Oculto
        End With
        FieldsCollection.Add(Field)

        'CARTAPORTEID
        Field = New CLS_Template_Fields
        With Field
            .Description = "CartaPorteId"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "X"
            .FieldName = "CartaPorteId"
            .Coord_X = 5
            .Coord_Y = 5 + FieldsCollection.Count * 21
            .Width = 112
            .Hide = True        'Oculto
        End With
        FieldsCollection.Add(Field)

        'Detalle.

        Field = New CLS_Template_Fields()
        ' Detail fields set no coordinates. This first detail field also sets no TabIndex, while
        ' the later detail fields continue the Count*4 sequence, starting at 108 for
        ' MatriculaContenedor.
        With Field
            .Description = "Tipo Contenedor"
            .SectionType = "D"c
            .FieldType = "CLAVE"
            .FieldName = "TipoContenedor"
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Matricula Contenedor"
            .SectionType = "D"c
            .FieldType = "TEXTO"
            .Length = 15
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "MatriculaContenedor"
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Núm. Precinto"
            .SectionType = "D"c
            .FieldType = "TEXTO"
            .Length = 20
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "NumPrecinto"
            .Width = 112
        End With
        FieldsCollection.Add(Field)


        Field = New CLS_Template_Fields
        With Field
            .Description = "Id CCP Relacionado"
            ' This field and the next two describe a link to an autotransport carta porte and, per
            ' their documentation, apply only to ferry transfers.
            .Documentation = "Para registrar el identificador del complemento Carta Porte (IdCCP) de un CFDI previamente certificado para el traslado de bienes o mercancías mediante autotransporte, únicamente aplica para traslados mediante ferri."
            .SectionType = "D"c
            .FieldType = "TEXTO"
            .Length = 20
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "IdCCPRelacionado"
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Placa VMCCP"
            .Documentation = "Para registrar los caracteres alfanuméricos, sin guiones ni espacios de la placa vehicular del autotransporte registrado en el CFDI con complemento Carta Porte del autotransporte, únicamente aplica para traslado mediante ferri."
            .SectionType = "D"c
            .FieldType = "TEXTO"
            .Length = 20
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "PlacaVMCCP"
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        Field = New CLS_Template_Fields
        With Field
            .Description = "Fecha Certificación CCP"
            .Documentation = "Para registrar la fecha y hora de certificación del CDFI con complemento Carta Porte del autotransporte, únicamente aplica para traslado mediante ferri."
            .SectionType = "D"c
            ' Only date-typed field in the template.
            .FieldType = "FECHA"
            .TabIndex = FieldsCollection.Count * 4
            .FieldName = "FechaCertificacionCCP"
            .Width = 112
        End With
        FieldsCollection.Add(Field)

        'COMPROBANTEID
        Field = New CLS_Template_Fields
        With Field
            .Description = "ComprobanteId"
            ' Section "E" even though it is added after the detail fields: list order does not
            ' group fields by section. With 32 fields before it, it gets Y 5 + 32*21 = 677 and tab
            ' index 128.
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = FieldsCollection.Count * 4
            .Letter = "Y"
            .FieldName = "ComprobanteId"
            .Coord_X = 5
            .Coord_Y = 5 + FieldsCollection.Count * 21
            .Width = 112
            .Hide = True        'Oculto
        End With
        FieldsCollection.Add(Field)

        ' Callers get a fresh collection each time, so changes to it do not affect later calls.
        Return FieldsCollection

    End Function

    ''' <summary>
    ''' Loads one entity by Id through the data-access object.
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_CartaPorteTransporteMaritimo_Info
        Return m_CartaPorteTransporteMaritimo_DAL.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Maps a header row to an entity through the data-access object.
    ''' </summary>
    Public Function GetEntityHeader(ByVal row As DataRow) As CLS_CartaPorteTransporteMaritimo_Info
        Return m_CartaPorteTransporteMaritimo_DAL.GetEntityHeader(row)
    End Function

    ''' <summary>
    ''' Maps a detail row to a container entry through the data-access object.
    ''' </summary>
    Public Function GetEntityDetail(ByVal row As DataRow) As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
        Return m_CartaPorteTransporteMaritimo_DAL.GetEntityDetail(row)
    End Function

    ''' <summary>
    ''' An Id of 0 means new, so the object is inserted and the insert's return value is passed
    ''' back; any other Id is updated. Passing Nothing raises an exception, and every failure, that
    ''' one included, is thrown again with a "Save:" prefix on its message.
    ''' </summary>
    Public Function Save(ByVal EntityObject As CLS_CartaPorteTransporteMaritimo_Info) As Integer

        Try

            If EntityObject IsNot Nothing Then
                Dim e As CLS_CartaPorteTransporteMaritimo_Info = EntityObject

                If e.Id = 0 Then
                    Return m_CartaPorteTransporteMaritimo_DAL.Insert(EntityObject)
                Else
                    ' Returns the existing Id only if the update reports rows greater than zero:
                    ' with Id 15 and a result of 1 the method returns 15, and with a result of 0
                    ' it returns 0.
                    Return If(m_CartaPorteTransporteMaritimo_DAL.Update(EntityObject) > 0, e.Id, 0)

                End If
            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If


        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try

    End Function


    ''' <summary>
    ''' Registers a lookup help for each of the six CLAVE fields in the template, linking each one
    ''' to a catalog, a help name and the catalog columns to show. Only PermisoSCT gets a filter
    ''' help, and its identifier is passed along; the others pass 0. Any failure is rethrown with
    ''' the method name as a prefix.
    ''' </summary>
    Public Sub GetOrCreateHelpsTransporteMaritimo()
        Try
            Dim tmpFunciones As New CLS_Funciones


            'Trae catálogo para campo PermisoSCT
            Dim FieldList As New ArrayList()
            ' Builds the condition "[CLAVE_TRANSPORTE] LIKE '%02%'" on c_TipoPermiso, then returns
            ' the filter-help identifier used in the PermisoSCT registration below.
            Dim HelpIdentifierSCT As Integer = tmpFunciones.GetOrCreateFilterHelp("Permiso SCT-TransporteMarítimo",
                                                                        String.Format("[{0}] LIKE '%02%'", "CLAVE_TRANSPORTE"),
                                                                        "@ftro1",
                                                                        "CLAVE_TRANSPORTE",
                                                                        "Clave de Transporte", "TEXTO",
                                                                        "LIKE", "02", "c_TipoPermiso")

            FieldList.Add("CLAVE")
            FieldList.Add("DESCRIPCION")
            ' Links the PermisoSCT field of this book to c_TipoPermiso, showing CLAVE and
            ' DESCRIPCION and applying the filter-help identifier obtained above.
            tmpFunciones.GetOrCreateHelpFields(BookName, "c_TipoPermiso", "Permiso-SCT-TransporteMarítimo", "PermisoSCT", FieldList, "", "", HelpIdentifierSCT)


            'Trae catálogo para campo NumAutorizacionNaviero
            FieldList = New ArrayList()
            FieldList.Add("NUMERO_AUTORIZACION")
            ' Only help with a single display column.
            tmpFunciones.GetOrCreateHelpFields(BookName, "c_NumAutorizacionNaviero", "Número-de-Autorización", "NumAutorizacionNaviero", FieldList, "", "", 0)

            'Trae catálogo para campo TipoEmbarcacion
            FieldList = New ArrayList()
            FieldList.Add("CLAVE")
            FieldList.Add("DESCRIPCION")
            tmpFunciones.GetOrCreateHelpFields(BookName, "c_ConfigMaritima", "Configuración-Marítima", "TipoEmbarcacion", FieldList, "", "", 0)

            'Trae catálogo para campo NacionalidadEmbarcacion
            FieldList = New ArrayList()
            FieldList.Add("Clave")
            FieldList.Add("Descripcion")
            ' Column names are passed in mixed case for CFDIPais, unlike the other catalogs.
            tmpFunciones.GetOrCreateHelpFields(BookName, "CFDIPais", "País", "NacionalidadEmbarcacion", FieldList, "", "", 0)


            'Trae catálogo para campo TipoCarga
            FieldList = New ArrayList()
            FieldList.Add("CLAVE")
            FieldList.Add("DESCRIPCION")
            tmpFunciones.GetOrCreateHelpFields(BookName, "c_ClaveTipoCarga", "Tipo-de-Carga", "TipoCarga", FieldList, "", "", 0)

            'Trae catálogo para campo TipoContenedor
            FieldList = New ArrayList()
            FieldList.Add("CLAVE")
            FieldList.Add("DESCRIPCION")
            tmpFunciones.GetOrCreateHelpFields(BookName, "c_ContenedorMaritimo", "Contenedores-Marítimos", "TipoContenedor", FieldList, "", "", 0)


        Catch ex As Exception
            ' Only the message survives; the original exception is not attached.
            Throw New Exception(String.Format("GetOrCreateHelpsTransporteMaritimo: {0}", ex.Message))
        End Try
    End Sub

End Class
End Namespace
