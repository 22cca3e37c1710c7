' Builds two eBook book structures for the payment-receipt complement: one described as Retencion
' (GetBookStructure5) and one described as Traslado (GetBookStructure6). Each public builder fills
' a CLS_BookInfo, asks its private helper for a fresh field collection, wraps that collection in a
' CLS_Template stamped with the class's _Version, and passes everything to the CLS_BookStructure
' constructor. Both helpers define the same six field names: Impuesto, Importe, OperacionID, Base,
' TipoFactor and TasaOCuota. They differ in field order and in the type of TasaOCuota, so the two
' books share a shape but are not interchangeable. The builders only read the _BookName5,
' _BookName6 and _Version fields and change no state.
Imports System.Xml.Serialization

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

#Region "Propiedadesed"

#End Region

#Region "GetBookStructures"

        ''' <summary>
        ''' Returns a new structure on each call. A failure while building the info, the template or
        ''' the fields is rethrown with a "GetBookStructure5: " prefix, and the original exception
        ''' is kept as InnerException. Callers therefore never receive the Nothing assigned on the
        ''' next line.
        ''' </summary>
        Public Function GetBookStructure5(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            GetBookStructure5 = Nothing

            Try
                Dim info As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With info
                    .Description = "Complemento RecepcionPagos Retencion"
                    .IsForModule = True
                    .Name = _BookName5
                    ' ModuleName comes from the project resources, not from the AssemblyName
                    ' argument. The argument is only passed to the CLS_BookStructure constructor
                    ' below, so the two values may differ.
                    .ModuleName = My.Resources.AssemblyName
                End With

                'Campos del Template-------------------------------
                Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                ' The template Description reuses the book name. Version stamps the shared
                ' _Version, which both books in this class also use, so changing _Version affects
                ' each of them.
                With template
                    .Description = _BookName5
                    .Fields = GetTemplateFieldCollection5()
                    .Version = _Version
                End With
                'Campos del Template-------------------------------

                'INICIALIZAR
                GetBookStructure5 = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, info, "Complemento RecepcionPagos Retencion", template)

            Catch ex As Exception
                Dim msg As String = String.Format("GetBookStructure5: {0}", ex.Message)
                Throw New Exception(msg, ex)
            End Try

        End Function

        ''' <summary>
        ''' Builds the six fields of the Retencion book in display order. Coord_Y grows by 20 per
        ''' field, from 20 for Impuesto to 120 for TasaOCuota, all at Coord_X 5, width 112 and
        ''' section type E. Only the first two fields set Length (50); the rest keep whatever
        ''' default CLS_Template_Fields gives. Any failure is rethrown as a plain Exception that
        ''' carries only the message, not the original type or stack, and GetBookStructure5 then
        ''' wraps it again.
        ''' </summary>
        Private Function GetTemplateFieldCollection5() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                'Creamos la coleccion
                Dim FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                'Inicializacion de variables
                Dim Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                'Campos del Template-------------------------------
                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "Impuesto"
                    .FieldName = "Impuesto"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Impuesto and Importe both use TabIndex 1, so this value does not fix their
                    ' relative tab order. The later fields continue at 29 to 32.
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Impuesto"
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "Importe"
                    .FieldName = "Importe"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Importe"
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    ' OperacionID is hidden and read-only, so the user neither sees nor edits it.
                    ' As a NUMERO field it holds the number of the related pre-invoice named in
                    ' its Documentation.
                    .Description = "OperacionID"
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = "OperacionID"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 29
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "Base"
                    .Documentation = "Base"
                    .FieldName = "Base"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "Tipo Factor"
                    .Documentation = "Tipo Factor"
                    .FieldName = "TipoFactor"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 31
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "Tasa o cuota"
                    .Documentation = "Tasa o cuota"
                    .FieldName = "TasaOCuota"
                    ' TasaOCuota is NUMERO here but TEXTO in the Traslado book, so code that reads
                    ' this value has to handle its type per book.
                    .FieldType = "NUMERO"
                    .Hide = False
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Return FieldCollection

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try
        End Function


#End Region

#Region "GetBookStructure6"
        ''' <summary>
        ''' Follows the same steps as GetBookStructure5 for the Traslado book. It uses _BookName6
        ''' and GetTemplateFieldCollection6, and errors carry a "GetBookStructure6: " prefix with
        ''' the original exception kept as InnerException.
        ''' </summary>
        Public Function GetBookStructure6(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            GetBookStructure6 = Nothing

            Try
                Dim info As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With info
                    .Description = "Complemento RecepcionPagos Traslado"
                    .IsForModule = True
                    .Name = _BookName6
                    .ModuleName = My.Resources.AssemblyName
                End With

                'Campos del Template-------------------------------
                Dim template As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With template
                    .Description = _BookName6
                    .Fields = GetTemplateFieldCollection6()
                    .Version = _Version
                End With
                'Campos del Template-------------------------------

                'INICIALIZAR
                GetBookStructure6 = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, info, "Complemento RecepcionPagos Traslado", template)

            Catch ex As Exception
                Dim msg As String = String.Format("GetBookStructure6: {0}", ex.Message)
                Throw New Exception(msg, ex)
            End Try

        End Function

        ''' <summary>
        ''' Builds the six fields of the Traslado book, again stepping Coord_Y by 20 from 20 to 120
        ''' at Coord_X 5. Compared with the Retencion list, TipoFactor and TasaOCuota move up to
        ''' second and third place, TasaOCuota becomes TEXTO with Length 50, and Importe drops to
        ''' fourth. The first four fields all use TabIndex 1, while OperacionID and Base keep 29 and
        ''' 30. Failures are rethrown with only the message.
        ''' </summary>
        Private Function GetTemplateFieldCollection6() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                'Creamos la coleccion
                Dim FieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                'Inicializacion de variables
                Dim Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                'Campos del Template-------------------------------
                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "Impuesto"
                    .FieldName = "Impuesto"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Impuesto"
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "TipoFactor"
                    .FieldName = "TipoFactor"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoFactor"
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "TasaOCuota"
                    .FieldName = "TasaOCuota"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TasaOCuota"
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "Importe"
                    .FieldName = "Importe"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Importe"
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "OperacionID"
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = "OperacionID"
                    ' OperacionID keeps the same hidden, read-only NUMERO definition it has in the
                    ' Retencion book, but here it is placed fifth at Coord_Y 100.
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 29
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                With Field
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "Base"
                    .Documentation = "Base"
                    .FieldName = "Base"
                    ' Base is the only visible NUMERO field in this book, and unlike the TEXTO
                    ' fields above it sets no Length.
                    .FieldType = "NUMERO"
                    .Hide = False
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                    .Width = 112
                End With
                FieldCollection.Add(Field)

                Return FieldCollection

            Catch ex As Exception

                Throw New Exception(ex.Message)

            End Try
        End Function

#End Region

    End Class

End Namespace
