' Defines the data-entry book for this addenda. GetFieldCollectionStructure builds an ordered list
' of template fields, and GetBookStructure wraps that list, together with book metadata, in a
' CLS_BookStructure for the assembly name the caller passes. GetBookStructure calls
' GetFieldCollectionStructure on every call, so each structure gets newly built field objects and
' the two functions share no state. Every field here is optional and editable: two hidden numeric
' fields hold the prefactura link, and the rest are text fields. Both functions log any failure to
' the console and rethrow it as a plain Exception whose message starts with a method prefix.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation

Imports CFDLib
Imports CFDLib.InvoiceTypes
Imports CFDLib.Entities
Imports CFDLib.Addendas
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer.Addendas

    ''' <summary>
    ''' The class inherits CLS_AddendaBAL but declares only Shared functions, so nothing in it reads
    ''' instance or inherited state.
    ''' </summary>
    Public Class CLS_AddendaAutozoneBAL
        Inherits CLS_AddendaBAL


        ''' <summary>
        ''' Fills one collection by reusing the variable t7, and each block gives t7 a new
        ''' CLS_Template_Fields before setting its properties. The fields form one column at Coord_X
        ''' 5, with Coord_Y rising by 20 from 5 to 325. TabIndex rises by 10 up to aduana (50) and
        ''' by 5 from there. The last field is the only one placed differently.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim ListFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                ' First of the two hidden fields (Hide True, NUMERO, Length 50). TabIndex 0 is the
                ' lowest value in the list, and DefaultValue and Width are left at the class
                ' defaults.
                Dim t7 As New eBook.BusinessLayer.CLS_Template_Fields

                'Campos ocultos para no perder esta info y 
                'poder realizar las referencias que se necesiten en caso de 
                'requerir borrar la factura y generar una nuevas
                t7.Coord_X = 5
                t7.Coord_Y = 5
                t7.Description = "Id Operacion"
                t7.Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta."
                t7.FieldName = "OperacionId"
                t7.FieldType = "NUMERO"
                t7.isMandatory = False
                t7.Hide = True
                t7.Length = 50
                t7.Letter = "A"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 0
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' OperacionBookId uses Coord_Y 25, the same value given to ncontrol below, and its
                ' Letter "AA" is the only two-character Letter in the list.
                t7.Coord_X = 5
                t7.Coord_Y = 25
                t7.Description = "Id Book Operacion"
                t7.Documentation = "En este campo se guarda el id del book de la prefactura a la cual está ligada esta."
                t7.FieldName = "OperacionBookId"
                t7.FieldType = "NUMERO"
                t7.isMandatory = False
                t7.Hide = True
                t7.Length = 50
                t7.Letter = "AA"
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 0
                ListFields.Add(t7)

                '---------comprobante

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' The visible fields from here on all set DefaultValue, Description and
                ' Documentation to empty strings, with Length 500 and Width 400. None of them is
                ' mandatory or read-only, and Hide is never set, so it keeps its class default.
                t7.Coord_X = 5
                t7.Coord_Y = 25
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "ncontrol"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                ' ncontrol reuses Letter "A", which the hidden OperacionId field already has.
                t7.Letter = "A"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 20
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 45
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "serial"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "B"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 30
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 65
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "lugar_expedicion"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "C"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 40
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 85
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "aduana"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "D"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 50
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 105
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "numero_pedimento"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                ' numero_pedimento takes Letter "Q", while the fields around it continue D and E,
                ' so Letter does not follow the list order at this point.
                t7.Letter = "Q"
                t7.Read_Only = False
                t7.SectionType = "E"
                ' From this field on, TabIndex steps by 5 instead of 10 (50, 55, 60, 65 ...).
                t7.TabIndex = 55
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 125
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "cuenta"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "E"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 60
                t7.Width = 400
                ListFields.Add(t7)

                '---------encabezado del documento
                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' These fields sit under the header comment and carry SectionType "E", the same
                ' section code as every field above them.
                t7.Coord_X = 5
                t7.Coord_Y = 145
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "faa_oc"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "F"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 65
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 165
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "pde_oc"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "G"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 70
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 185
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "puerto_embarque"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "H"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 75
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 205
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "pais_origen"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "I"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 80
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 225
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "pais_destino"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "J"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 85
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 245
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "sucursal"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "K"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 90
                t7.Width = 400
                ListFields.Add(t7)

                '------------------detalle del documento 
                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' These fields are grouped under the detail comment, yet po_number,
                ' displays_number, store_name and hs_item_vendor_upc keep SectionType "E".
                t7.Coord_X = 5
                t7.Coord_Y = 265
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "po_number"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "L"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 95
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 285
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "displays_number"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "M"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 100
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 305
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "store_name"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "N"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 105
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 325
                ' hs_item_vendor_upc is the only field in this list with a non-empty DefaultValue,
                ' "vendor sku".
                t7.DefaultValue = "vendor sku"
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "hs_item_vendor_upc"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "O"
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 110
                t7.Width = 400
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' sku_item_description is the only field with SectionType "D" and the only one at
                ' Coord_X 0 and Coord_Y 0, away from the X 5 column used above.
                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.DefaultValue = ""
                t7.Description = ""
                t7.Documentation = ""
                t7.FieldName = "sku_item_description"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 500
                t7.Letter = "P"
                t7.Read_Only = False
                t7.SectionType = "D"
                t7.TabIndex = 115
                t7.Width = 400
                ListFields.Add(t7)


                ' Returns the collection filled above. GetBookStructure assigns it straight to the
                ' template's Fields.
                Return ListFields

            Catch ex As Exception
                ' The catch writes one console line and throws a new Exception carrying only that
                ' prefixed text. The original exception is not attached as the inner exception, so
                ' its type and stack trace do not reach the caller. The prefix reads
                ' GetFieldCollection, not the full method name, which matters when searching logs.
                Dim S As String = $"CLS_AddendaAutozoneBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function

        ''' <summary>
        ''' Builds the book metadata and a template, then passes both, with the unchanged
        ''' AssemblyName, to the CLS_BookStructure constructor.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim BookDescription As String = $"Book para almacenar la información de la addenda de Autozone"
                Dim BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                ' Both folio counters start at 1, and the book is marked Active.
                BookInfo.ActualFolio = 1
                BookInfo.InitialFolio = 1
                ' LastUser is read from the global gUsuario at call time; it is not passed in as a
                ' parameter.
                BookInfo.LastUser = gUsuario.Login
                ' The book Name and the template Description below come from the same
                ' modEFacturaV4 constant, so the template always carries the book's name.
                BookInfo.Name = modEFacturaV4.AUTOZONE_BOOKNAME
                BookInfo.Description = $"Addenda Autozone"
                BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active

                Dim T = New CoreFoundation.eBook.BusinessLayer.CLS_Template
                T.Description = modEFacturaV4.AUTOZONE_BOOKNAME
                ' If the field list fails, the error is logged twice and wrapped twice. The final
                ' message reads "...GetBookStructure: ...GetFieldCollection: original text".
                T.Fields = GetFieldCollectionStructure()


                ' The constructor receives its arguments in this order: assembly name, book info,
                ' book description, template.
                Dim Bal As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(
                                                                AssemblyName,
                                                                BookInfo,
                                                                BookDescription,
                                                                T)

                Return Bal

            Catch ex As Exception
                ' The same wrapping as in GetFieldCollectionStructure: the console line and the
                ' new exception's message are identical, and no inner exception is kept.
                Dim S As String = $"CLS_AddendaAutozoneBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function

     End Class

End Namespace
