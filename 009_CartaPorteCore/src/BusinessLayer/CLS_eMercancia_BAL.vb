' Defines the "eMercancia" book, which records goods carried by different means of transport, and
' the business operations around it. GetBookStructure combines fixed book metadata with the field
' layout from GetTemplateFields. Loading and saving records go through the data-access object
' created in the constructor, which also holds the connection string. GetOrCreateHelpsMercancia
' links catalog lookups and document imports to the key fields. GetOrCreateDefaultSubset saves a
' default subset only when a book with this name already has a positive id, so it does nothing
' useful before that book exists.
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace BusinessLayer
    Public Class CLS_eMercancia_BAL

        ''' <summary>
        ''' Written into the template's Version in GetBookStructure, so changing it changes the
        ''' version reported for every structure built from this class.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.2"
        ''' <summary>
        ''' Serves as the book name, the header table name, the template description, part of the
        ''' title, the owner of every help and import, and the key used to look up the book id.
        ''' </summary>
        Public Const BookName As String = "eMercancia"
        ''' <summary>
        ''' Used both to read an existing subset configuration and as the code written back, so the
        ''' same subset is updated rather than duplicated.
        ''' </summary>
        Public Const DefaultSubsetCode As String = "Subset_Mercancias"
        ''' <summary>
        ''' Protected so subclasses can reach the data layer; every data operation and the
        ''' connection string pass through this single instance.
        ''' </summary>
        Protected m_eMercancia_DAL As CLS_eMercancia_DAL

        ''' <summary>
        ''' Has no backing field of its own and forwards reads and writes to the data-access object,
        ''' so the value lives only there.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_eMercancia_DAL.ConnectionString
            End Get
            Set(value As String)
                m_eMercancia_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Creating the data-access object here means ConnectionString and the data methods never
        ''' find it unset.
        ''' </summary>
        Public Sub New()
            m_eMercancia_DAL = New CLS_eMercancia_DAL()
        End Sub

        ''' <summary>
        ''' The header table is named after the book and the detail table is fixed as
        ''' "eMercanciaDET"; the title becomes "Book eMercancia". Because GetTemplateFields is
        ''' overridable, a subclass changes the fields this returns without touching this method.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Try

                Dim m_Title As String = $"Book {BookName}"

                Dim m_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo() With {
                        .Name = BookName,
                        .Description = "Información de los bienes o mercancías que se trasladan en los distintos medios de transporte.",
                        .HeaderTableName = BookName,
                        .DetailTableName = "eMercanciaDET",
                        .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active
                }

                Dim m_Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template()
                m_Template.Version = TemplateVersion
                m_Template.Description = BookName
                m_Template.Fields = GetTemplateFields()

                Dim m_BookStructure As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, m_BookInfo, m_Title, m_Template)

                Return m_BookStructure

            Catch ex As Exception
                ' The message is written to the console and rethrown as a plain Exception with a
                ' method prefix, so callers lose the original exception type and stack trace and
                ' keep only the text.
                Dim msg As String = $"GetBookStructure: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Builds 16 fields, all in section "E", and returns a new collection on each call.
        ''' TabIndex is read from Count before each Add, so the fields get 0, 4, 8 … 60 in insertion
        ''' order. Moving an Add block therefore changes tab order, while Coord_X and Coord_Y set
        ''' the screen position independently.
        ''' </summary>
        Public Overridable Function GetTemplateFields() As eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Dim m_TemplateFields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection()

            ' The collection is empty here, so this field gets TabIndex 0; rows on screen are laid
            ' out at Y 5, 26, 47, 89 and 110.
            Dim m_Field As New eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Clave",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "Clave",
                .Coord_X = 5,
                .Coord_Y = 5,
                .Width = 102,
                .isMandatory = True
            }
            m_TemplateFields.Add(m_Field)

            ' Count is 1 now, giving TabIndex 4; this field sits on the same row as Clave, at X
            ' 240.
            m_Field = New eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Bienes Transport.",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "BienesTransportados",
                .Coord_X = 240,
                .Coord_Y = 5,
                .Width = 102,
                .isMandatory = True
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Clave Unidad",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "ClaveUnidad",
                .Coord_X = 5,
                .Coord_Y = 26,
                .Width = 102,
                .isMandatory = True
            }
            m_TemplateFields.Add(m_Field)

            ' TEXTO fields carry a Length (1000 here, 100 and 150 below), while CLAVE fields leave
            ' it unset.
            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Descripción",
                .SectionType = "E"c,
                .FieldType = "TEXTO",
                .Length = 1000,
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "Descripcion",
                .Coord_X = 485,
                .Coord_Y = 5,
                .Width = 350
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Unidad",
                .SectionType = "E"c,
                .FieldType = "TEXTO",
                .Length = 100,
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "Unidad",
                .Coord_X = 240,
                .Coord_Y = 26,
                .Width = 350
            }
            m_TemplateFields.Add(m_Field)

            ' Hidden, and placed at X 965, further right than any visible field.
            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Clave STCC",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "ClaveSTCC",
                .Coord_X = 965,
                .Coord_Y = 5,
                .Width = 112,
                .Hide = True
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Moneda",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "Moneda",
                .Coord_X = 5,
                .Coord_Y = 47,
                .Width = 112
            }
            m_TemplateFields.Add(m_Field)

            ' The default for this SINO field is the string "False", not a Boolean.
            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Material Peligroso",
                .SectionType = "E"c,
                .FieldType = "SINO",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "MaterialPeligroso",
                .DefaultValue = "False",
                .Coord_X = 5,
                .Coord_Y = 89,
                .Width = 112
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Clave Mat. Pelig.",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "CveMaterialPeligroso",
                .Coord_X = 245,
                .Coord_Y = 89,
                .Width = 112
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Embalaje",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "Embalaje",
                .Coord_X = 5,
                .Coord_Y = 110,
                .Width = 112
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Desc. Embalaje",
                .SectionType = "E"c,
                .FieldType = "TEXTO",
                .Length = 150,
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "DescripcionEmbalaje",
                .Coord_X = 240,
                .Coord_Y = 110,
                .Width = 112
            }
            m_TemplateFields.Add(m_Field)

            ' This field and the four after it are hidden and sit lower, at Y 194, 215 and 236;
            ' their names start with "Det".
            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Unidad Peso",
                .SectionType = "E"c,
                .FieldType = "CLAVE",
                .TabIndex = m_TemplateFields.Count * 4,
                .FieldName = "DetUnidadPeso",
                .Coord_X = 5,
                .Coord_Y = 194,
                .Width = 92,
                .Hide = True
            }
            m_TemplateFields.Add(m_Field)

            ' Only the NUMERO fields set Letter, using D, E, F and G in order.
            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Peso Bruto",
                .SectionType = "E"c,
                .FieldType = "NUMERO",
                .TabIndex = m_TemplateFields.Count * 4,
                .Letter = "D",
                .FieldName = "DetPesoBruto",
                .Coord_X = 5,
                .Coord_Y = 215,
                .Width = 92,
                .Hide = True
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Peso Neto",
                .SectionType = "E"c,
                .FieldType = "NUMERO",
                .TabIndex = m_TemplateFields.Count * 4,
                .Letter = "E",
                .FieldName = "DetPesoNeto",
                .Coord_X = 240,
                .Coord_Y = 215,
                .Width = 92,
                .Hide = True
            }
            m_TemplateFields.Add(m_Field)

            ' Although Peso Tara comes after Peso Neto in tab order (56 after 52), it is drawn
            ' above it at Y 194, next to Unidad Peso.
            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Peso Tara",
                .SectionType = "E"c,
                .FieldType = "NUMERO",
                .TabIndex = m_TemplateFields.Count * 4,
                .Letter = "F",
                .FieldName = "DetPesoTara",
                .Coord_X = 240,
                .Coord_Y = 194,
                .Width = 92,
                .Hide = True
            }
            m_TemplateFields.Add(m_Field)

            m_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                .Description = "Núm. Piezas",
                .SectionType = "E"c,
                .FieldType = "NUMERO",
                .TabIndex = m_TemplateFields.Count * 4,
                .Letter = "G",
                .FieldName = "DetNumPiezas",
                .Coord_X = 5,
                .Coord_Y = 236,
                .Width = 92,
                .Hide = True
            }
            m_TemplateFields.Add(m_Field)

            Return m_TemplateFields

        End Function

        ''' <summary>
        ''' Passes straight to the data layer; no checks are done here.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_eMercancia_Info
            Return m_eMercancia_DAL.GetEntityObject(Id)
        End Function

        Public Function GetEntityHeader(ByVal row As DataRow) As CLS_eMercancia_Info
            Return m_eMercancia_DAL.GetEntityHeader(row)
        End Function

        ''' <summary>
        ''' An Id of 0 means a new record, and the result of Insert is returned as is. Any other Id,
        ''' including a negative one, goes to Update, whose row count only decides the outcome. For
        ''' example, Id 17 with 1 row updated returns 17, and with 0 rows it returns 0.
        ''' </summary>
        Public Function Save(ByVal EntityObject As CLS_eMercancia_Info) As Integer

            Try

                If EntityObject IsNot Nothing Then
                    With EntityObject

                        If .Id = 0 Then
                            Return m_eMercancia_DAL.Insert(EntityObject)
                        Else
                            Dim rows As Integer = m_eMercancia_DAL.Update(EntityObject)
                            If rows > 0 Then
                                Return .Id
                            Else
                                Return 0
                            End If
                        End If

                    End With
                Else
                    ' This is raised inside the Try, so the caller receives it re-wrapped as
                    ' "Save: No recibí el parámetro…".
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                ' Failures from Insert and Update are also reduced to their message with this
                ' prefix.
                Throw New Exception($"Save: {ex.Message}")
            End Try

        End Function

        ''' <summary>
        ''' Registers five catalog lookups for the book, each naming a catalog, a help name, the
        ''' target field and the catalog columns to show. It then maps catalog columns into fields
        ''' for three of those catalogs. Moneda and CveMaterialPeligroso get a help but no import
        ''' mapping.
        ''' </summary>
        Public Sub GetOrCreateHelpsMercancia()

            ' Crear el objeto Helpers
            Try
                Dim m_HelpFieldList As ArrayList
                Dim m_func As New General.CLS_Funciones()

                ' A new list is built for each help. Column names are passed with each catalog's
                ' own casing, so "CLAVE" and "Clave" are not interchangeable.
                m_HelpFieldList = New ArrayList()
                m_HelpFieldList.Add("CLAVE")
                m_HelpFieldList.Add("DESCRIPCION")
                m_HelpFieldList.Add("MATERIAL_PELIGROSO")
                ' The product catalog also lists MATERIAL_PELIGROSO, a third column that no other
                ' help here shows.
                m_func.GetOrCreateHelpFields(BookName, "c_ClaveProdServCP", "Bienes-Transportados", "BienesTransportados", m_HelpFieldList, "", "", 0)

                m_HelpFieldList = New ArrayList()
                m_HelpFieldList.Add("Clave")
                m_HelpFieldList.Add("Nombre")
                m_func.GetOrCreateHelpFields(BookName, "CFDIClaveUnidad", "Clave-Unidad", "ClaveUnidad", m_HelpFieldList, "", "", 0)

                m_HelpFieldList = New ArrayList()
                m_HelpFieldList.Add("Clave")
                m_HelpFieldList.Add("Descripcion")
                m_func.GetOrCreateHelpFields(BookName, "CFDIMoneda", "Moneda", "Moneda", m_HelpFieldList, "", "", 0)

                m_HelpFieldList = New ArrayList()
                m_HelpFieldList.Add("CLAVE")
                m_HelpFieldList.Add("DESCRIPCION")
                m_func.GetOrCreateHelpFields(BookName, "c_MaterialPeligroso", "Materiales-Peligrosos", "CveMaterialPeligroso", m_HelpFieldList, "", "", 0)

                m_HelpFieldList = New ArrayList()
                m_HelpFieldList.Add("CLAVE")
                m_HelpFieldList.Add("DESCRIPCION")
                m_func.GetOrCreateHelpFields(BookName, "c_TipoEmbalaje", "Tipo-de-Embalaje", "Embalaje", m_HelpFieldList, "", "", 0)

                ' Crear la importación a eDocuments (solo el encabezado)
                Dim m_funImport As New General.CLS_Funciones()
                ' Imports come in pairs over one catalog: the key field (BienesTransportados,
                ' ClaveUnidad, Embalaje) passes True, and its companion text field passes False.
                m_funImport.GetOrCreateDocumentImport("BienesTransportados", "CLAVE", BookName, "c_ClaveProdServCP", True)
                m_funImport.GetOrCreateDocumentImport("Descripcion", "DESCRIPCION", BookName, "c_ClaveProdServCP", False)

                m_funImport.GetOrCreateDocumentImport("ClaveUnidad", "Clave", BookName, "CFDIClaveUnidad", True)
                ' Fills the visible Unidad text field from the Nombre column of the same unit
                ' catalog used for ClaveUnidad.
                m_funImport.GetOrCreateDocumentImport("Unidad", "Nombre", BookName, "CFDIClaveUnidad", False)

                m_funImport.GetOrCreateDocumentImport("Embalaje", "CLAVE", BookName, "c_TipoEmbalaje", True)
                m_funImport.GetOrCreateDocumentImport("DescripcionEmbalaje", "DESCRIPCION", BookName, "c_TipoEmbalaje", False)

            Catch ex As Exception
                ' Any failure from the helpers is rethrown with only its message and this method
                ' name.
                Throw New Exception($"GetOrCreateHelpsMercancia: {ex.Message}")
            End Try

        End Sub

        ''' <summary>
        ''' Crea el subconjunto para las mercancias (cartas porte, facturas, documentos comerciales, etc.)
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As Integer

            Dim subset_bl As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
            Dim subsetObj As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subset_bl.GetSubSetConfiguration(DefaultSubsetCode)
            Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()

            ' The book is found by BookName; a result of 0 or less is treated as "not registered".
            Dim bookId As Integer = bookBAL.GetId(BookName)

            If bookId > 0 Then
                If subsetObj Is Nothing Then
                    ' With no stored configuration, a new object is created and filled below, so
                    ' the same Save call handles both creating and updating.
                    subsetObj = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo()
                End If
                With subsetObj
                    .Code = DefaultSubsetCode
                    .Title = "Mercancias registradas"
                    .AllowEdit = True
                    .AllowNew = True
                    .AllowDelete = True
                    .DisplayEmailButton = False
                    .DisplayExcelButton = False
                    .DisplayPreviewButton = False
                    ' Binds the subset to the book id just looked up, with the source type set to
                    ' Book.
                    .SourceId = bookId
                    .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Book
                End With
                ' Returns whatever the subset save returns.
                Return subset_bl.Save(subsetObj)
            Else
                ' Nothing is saved when the book is missing, and 0 tells the caller the subset was
                ' not created.
                Return 0
            End If

        End Function

    End Class

End Namespace
