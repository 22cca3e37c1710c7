' Describes the ArcelorMittal addenda as an eBook book. GetFieldCollectionStructure builds eleven
' template fields, and GetBookStructure wraps them in a template with book metadata and returns a
' CLS_BookStructure for the given assembly name. Nothing is cached: each call constructs new
' field, template and info objects, so changes a caller makes to what it receives do not affect
' later calls. The first five fields use section "E" and the last six use section "D", and two
' hidden fields hold the link to the prefactura operation. Both methods write any failure to the
' console and rethrow it with a prefixed message.
Imports LORVAVEX.MINETRA.CoreFoundation


Namespace BusinessLayer.Addendas
    Public Class CLS_AddendaArcelorMittalBAL
        ''' <summary>
        ''' Used both as the book's Name and as the template Description in GetBookStructure, so
        ''' changing it renames both at once.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaArcelorMittal"
        Public Const AddendaTypeCode As String = "ArcelorMittal"


        ''' <summary>
        ''' Builds the fields in a fixed order, and TabIndex rises with it: 0, 0, 10, 15, 20, 25,
        ''' 30, 45, 50, 55, 60. Coord_Y mostly advances in steps of 20, from 5 to 185. Every NUMERO
        ''' field gets a Letter (A, AA, B, D, E, F), while every TEXTO field leaves Letter empty.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As eBOOK.BusinessLayer.CLS_Template_Field_Collection


            Try
                Dim oRet As New eBOOK.BusinessLayer.CLS_Template_Field_Collection


                ' One variable is reused for every field, but each block assigns a fresh instance
                ' before its With. Without that New, the same object would be added twice and
                ' later settings would overwrite earlier ones.
                Dim otmpField As eBook.BusinessLayer.CLS_Template_Fields

                'REFERENCIA A OPERACION ID 
                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Id Operacion"
                    .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta addenda."
                    .FieldName = "OperacionId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    ' Hidden and not mandatory, with TabIndex 0. Together with OperacionBookId it
                    ' identifies the linked prefactura by id and by book.
                    .Hide = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oRet.Add(otmpField)
                'REFERENCIA A OPERACION BOOK ID
                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Id Book Operacion"
                    .Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta addenda."
                    .FieldName = "OperacionBookId"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "AA"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                oRet.Add(otmpField)

                ' First visible header field: mandatory text of up to 100 characters, and the only
                ' field in this collection that assigns DefaultValue.
                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .DefaultValue = ""
                    .Description = "Version:"
                    .Documentation = "Version."
                    .FieldName = "version"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "No. Proveedor:"
                    .Documentation = "Numero de proveedor"
                    .FieldName = "noProveedor"
                    .FieldType = "TEXTO"
                    ' From here on Hide is not assigned, so these fields keep whatever default
                    ' CLS_Template_Fields gives them.
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Dias de Plazo:"
                    .Documentation = "Dias de plazo"
                    .FieldName = "plazoDias"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                oRet.Add(otmpField)

                ' First field of section "D": the purchase order number, typed NUMERO with Letter
                ' B. Every later field down to total also uses section "D".
                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Numero de Orden"
                    .Documentation = "Numero de orden de compra."
                    .FieldName = "numero"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 25
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Material"
                    .Documentation = "Material."
                    .FieldName = "material"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 30
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Posicion"
                    .Documentation = "Posicion."
                    .FieldName = "posicion"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 45
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Cantidad"
                    .Documentation = "Cantidad."
                    .FieldName = "Cantidad"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = "D"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 50
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "Precio"
                    .Documentation = "Precio."
                    .FieldName = "precio"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    ' Length is 10 for precio against 100 for the other visible fields, the
                    ' shortest limit in this collection.
                    .Length = 10
                    .Letter = "E"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 55
                End With
                oRet.Add(otmpField)

                otmpField = New eBook.BusinessLayer.CLS_Template_Fields
                With otmpField
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Total"
                    .Documentation = "Total."
                    .FieldName = "total"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = "F"
                    .Read_Only = False
                    .SectionType = "D"
                    .TabIndex = 60
                End With
                oRet.Add(otmpField)

                ' The collection comes back in insertion order: two hidden reference fields, three
                ' header fields, then six detail fields.
                Return oRet
            Catch ex As Exception
                ' The rethrown exception carries only this prefixed text, so callers see a plain
                ' Exception whatever the original type was.
                Dim sMsg As String = String.Format("CLS_AddendaArcelorMittal.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function

        ''' <summary>
        ''' Assembles the full book definition from three parts. The book info has folio counters
        ''' starting at 1 and ACTIVO status. The template's Description is BookName and its fields
        ''' come from GetFieldCollectionStructure. AssemblyName is passed through unchanged to
        ''' CLS_BookStructure.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try
                Dim sBookDescription As String = "Book para almacenar la información de la addenda de Arcelor Mittal."
                'Preparo la información del book
                Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With oBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Read from the global user at call time, so the structure records whoever is
                    ' logged in when it is built.
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = BookName
                    .Description = "Addenda ArcelorMittal"
                    .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO
                End With
                'Creo el template
                Dim oTemplate As New eBook.BusinessLayer.CLS_Template
                With oTemplate
                    .Description = BookName
                    ' A failure inside GetFieldCollectionStructure is wrapped a second time by
                    ' this method's handler. For example, the message becomes
                    ' "CLS_AddendaArcelorMittal.GetBookStructure:
                    ' CLS_AddendaArcelorMittal.GetFieldCollection: <original message>".
                    .Fields = GetFieldCollectionStructure()
                End With

                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, sBookDescription, oTemplate)
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_AddendaArcelorMittal.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
    End Class
End Namespace
