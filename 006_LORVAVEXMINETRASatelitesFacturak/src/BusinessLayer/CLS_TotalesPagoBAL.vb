' Describes and stores payment totals. GetBookStructure builds the eBook definition named
' eFact_TotalesPago, taking its fields from GetTemplateFields, which declares thirteen numeric
' header fields. Save and the three readers pass entity objects straight to a CLS_TotalesDAL
' created in the constructor. That DAL instance is the only shared state: ConnectionString reads
' and writes its property, so a connection string set on this object applies to every later Save
' or read made through it. Each method catches any error and rethrows a new Exception whose
' message starts with the method name.
Namespace BusinessLayer
    Public Class CLS_TotalesPagoBAL
        ''' <summary>
        ''' Created once per instance in New and never replaced, so all data calls made through one
        ''' object share its settings.
        ''' </summary>
        Private TotalesDAL As DataLayer.CLS_TotalesDAL

        ''' <summary>
        ''' Pass-through to the DAL; this class stores no copy, so the value read here is always the
        ''' DAL's current one.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return TotalesDAL.ConnectionString
            End Get
            Set(value As String)
                TotalesDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Without this, the ConnectionString property and every data method would hit a null DAL.
        ''' </summary>
        Public Sub New()
            TotalesDAL = New DataLayer.CLS_TotalesDAL()
        End Sub

        Public Const TemplateVersion As String = "1.0.0.0"
        Public Const BookName As String = "eFact_TotalesPago"

        ''' <summary>
        ''' The book info sets only the name, the description and the Active status; folios and last
        ''' user keep their defaults. The template carries TemplateVersion, BookName and the fields
        ''' from GetTemplateFields, and the plain text "Book" is passed as the scroll text.
        ''' </summary>
        Public Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo() With {
                    .Name = BookName,
                    .Description = "Almacena la información del monto total de los pagos.",
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
                }

                Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template() With {
                    .Version = TemplateVersion,
                    .Description = BookName,
                    .Fields = GetTemplateFields()
                }

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, "Book", oTemplate)
            Catch ex As Exception
                ' Only the original message text survives, prefixed with the method name.
                Throw New Exception($"GetBookStructure: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Returns thirteen numeric fields in section "E", lettered A to M in order, each at X 5
        ''' with width 112. Y starts at 26 and grows by 20, and TabIndex starts at 4 and grows by 4,
        ''' so field n (counting from 1) has Y = 6 + 20n and TabIndex = 4n. For example,
        ''' MontoTotalPagos, the 13th field, lands at Y 266 with TabIndex 52.
        ''' </summary>
        Public Function GetTemplateFields() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim oFieldsCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                ' Every field below repeats the same SectionType, FieldType, X, Width and
                ' ActualizaChecka; only name, description, letter, Y and TabIndex change. A new
                ' field should continue the letter, Y and TabIndex progressions to keep the layout
                ' and tab order in step.
                Dim oField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "OperacionId",
                        .Description = "Id de operación",
                        .Letter = "A",
                        .Coord_X = 5,
                        .Coord_Y = 26,
                        .Width = 112,
                        .TabIndex = 4,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                ' oField is assigned a new instance before each Add, so no two entries share an
                ' object.
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "BookId",
                        .Description = "Book Id",
                        .Letter = "B",
                        .Coord_X = 5,
                        .Coord_Y = 46,
                        .Width = 112,
                        .TabIndex = 8,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalRetencionesIVA",
                        .Description = "Total retenciones IVA",
                        .Letter = "C",
                        .Coord_X = 5,
                        .Coord_Y = 66,
                        .Width = 112,
                        .TabIndex = 12,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalRetencionesISR",
                        .Description = "Total retenciones ISR",
                        .Letter = "D",
                        .Coord_X = 5,
                        .Coord_Y = 86,
                        .Width = 112,
                        .TabIndex = 16,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalRetencionesIEPS",
                        .Description = "Total retenciones IEPS",
                        .Letter = "E",
                        .Coord_X = 5,
                        .Coord_Y = 106,
                        .Width = 112,
                        .TabIndex = 20,
                        .ActualizaChecka = True
                    }

                oFieldsCollection.Add(oField)

                ' From here the traslados fields form two groups. The base group covers IVA 16, 8,
                ' 0 and Exento (letters F to I), and the impuesto group that follows covers IVA
                ' 16, 8 and 0 (letters J to L), with no exento field in that group.
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosBaseIVA16",
                        .Description = "Total traslado base IVA 16",
                        .Letter = "F",
                        .Coord_X = 5,
                        .Coord_Y = 126,
                        .Width = 112,
                        .TabIndex = 24,
                        .ActualizaChecka = True
                    }

                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosBaseIVA8",
                        .Description = "Total traslados base IVA 8",
                        .Letter = "G",
                        .Coord_X = 5,
                        .Coord_Y = 146,
                        .Width = 112,
                        .TabIndex = 28,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosBaseIVA0",
                        .Description = "Total traslados base IVA 0",
                        .Letter = "H",
                        .Coord_X = 5,
                        .Coord_Y = 166,
                        .Width = 112,
                        .TabIndex = 32,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosBaseIVAExento",
                        .Description = "Total traslados base IVA Excento",
                        .Letter = "I",
                        .Coord_X = 5,
                        .Coord_Y = 186,
                        .Width = 112,
                        .TabIndex = 36,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosImpuestoIVA16",
                        .Description = "Total traslados impuesto IVA 16",
                        .Letter = "J",
                        .Coord_X = 5,
                        .Coord_Y = 206,
                        .Width = 112,
                        .TabIndex = 40,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosImpuestoIVA8",
                        .Description = "Total traslados impuesto IVA 8",
                        .Letter = "K",
                        .Coord_X = 5,
                        .Coord_Y = 226,
                        .Width = 112,
                        .TabIndex = 44,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "TotalTrasladosImpuestoIVA0",
                        .Description = "Total traslados impuesto IVA 0",
                        .Letter = "L",
                        .Coord_X = 5,
                        .Coord_Y = 246,
                        .Width = 112,
                        .TabIndex = 48,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                ' Last field, letter M; a field added after it would take letter N, Y 286 and
                ' TabIndex 56.
                oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
                        .SectionType = Char.Parse("E"),
                        .FieldType = "NUMERO",
                        .FieldName = "MontoTotalPagos",
                        .Description = "Monto total pagos",
                        .Letter = "M",
                        .Coord_X = 5,
                        .Coord_Y = 266,
                        .Width = 112,
                        .TabIndex = 52,
                        .ActualizaChecka = True
                    }
                oFieldsCollection.Add(oField)

                Return oFieldsCollection
            Catch ex As Exception
                Throw New Exception($"GetTemplateFields: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' The entity's Id picks the operation: a value above 0 updates, and 0 or a negative value
        ''' inserts. The integer returned is whatever the chosen DAL call returns.
        ''' </summary>
        Public Function Save(TotalesInfo As EntityObjects.CLS_TotalesPagoInfo) As Integer
            Try
                Return If(TotalesInfo.Id > 0, TotalesDAL.Update(TotalesInfo), TotalesDAL.Insert(TotalesInfo))
            Catch ex As Exception
                Throw New Exception($"Save : {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Loads one record by its own Id; what comes back when no row matches is up to the DAL.
        ''' </summary>
        Public Function GetEntityObject(Id As Long) As EntityObjects.CLS_TotalesPagoInfo
            Try
                Return TotalesDAL.GetEntityObject(Id)
            Catch ex As Exception
                Throw New Exception($"GetEntityObject: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Looks up by operation Id instead of the record's own Id; the result for a missing or
        ''' repeated operation is up to the DAL.
        ''' </summary>
        Public Function GetEntityObjectByOperationId(OperationId As Long) As EntityObjects.CLS_TotalesPagoInfo
            Try
                Return TotalesDAL.GetEntityObjectByOperationId(OperationId)
            Catch ex As Exception
                Throw New Exception($"GetEntityObjectByOperationId: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Returns whatever list the DAL yields, with no filtering applied here.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of EntityObjects.CLS_TotalesPagoInfo)
            Try
                Return TotalesDAL.GetEntityObjects()
            Catch ex As Exception
                Throw New Exception($"GetEntityObjects: {ex.Message}")
            End Try
        End Function
    End Class
End Namespace
