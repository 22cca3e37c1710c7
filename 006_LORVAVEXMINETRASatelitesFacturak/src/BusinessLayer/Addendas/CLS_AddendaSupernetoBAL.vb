' Supplies the field template and book definition for this addenda. The book name and the addenda
' type code are public constants. GetBookStructure calls GetFieldCollectionStructure and names
' both the book and its template after BookName. The list holds two hidden link fields, three
' fields under the header comment with SectionType "E", and ten concept fields with SectionType
' "D". Every visible field is mandatory. The class does not inherit CLS_AddendaBAL, so all its
' behaviour is the two shared functions shown here.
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

    Public Class CLS_AddendaSupernetoBAL

        ''' <summary>
        ''' BookName becomes both BookInfo.Name and the template Description in GetBookStructure, so
        ''' changing it renames both.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaSuperneto"
        Public Const AddendaTypeCode As String = "Superneto"


        ''' <summary>
        ''' Builds the list in a single column at Coord_X 5, with Coord_Y rising by 20 from 5 to
        ''' 265. The two hidden fields and Observaciones share 25. TabIndex runs 0, 0, 10, 15 ...
        ''' 80, with one larger step further down.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Try
                Dim ListFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection


                Dim t7 As New eBook.BusinessLayer.CLS_Template_Fields

                'Campos ocultos para no perder esta info y 
                'poder realizar las referencias que se necesiten en caso de 
                'requerir borrar la factura y generar una nuevas
                t7.Coord_X = 5
                ' The two hidden NUMERO fields (Hide True, Length 50, TabIndex 0) match those in
                ' the other addenda books field for field.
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


                '-------------encabezado >> 1 por archivo

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                ' Observaciones shares Coord_Y 25 with the hidden OperacionBookId. It is the
                ' widest field in the list (Width 700) and allows the most text (Length 1000).
                t7.Coord_Y = 25
                t7.DefaultValue = ""
                t7.Description = "Observaciones :"
                t7.Documentation = "Atributo opcional para agregar información relevante relacionada con la Orden de Compra."
                t7.FieldName = "Observaciones"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Hide = False
                t7.Length = 1000
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"
                t7.TabIndex = 10
                t7.Width = 700
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 45
                ' plazodePago sets neither DefaultValue nor Hide, so both keep their class
                ' defaults. The same holds for every field that follows, except impuesto, which
                ' sets a default.
                t7.Description = "Plazo de Pago :"
                t7.Documentation = "Atributo requerido para expresar el plazo de pago de acuerdo con las condiciones y momento de compra."
                t7.FieldName = "plazodePago"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 100
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 15
                t7.Width = 300
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 65
                ' The default "FE" fills the full Length of 2. The other codes named in
                ' Documentation, NC and ND, are also two characters.
                t7.DefaultValue = "FE"
                t7.Description = "Tipo de comprobante :"
                t7.Documentation = "Atributo requerido para expresar el tipo de operación de acuerdo con el tipo de comprobante. Factura (FE), Nota de Crédito (NC), Nota de Débito (ND)."
                t7.FieldName = "tipodeComprobante"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 2
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 20
                t7.Width = 50
                ListFields.Add(t7)

                '------------detalle >>  detalle de conceptos

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' From here on SectionType is "D". Coord_X and Coord_Y keep the same column (85 up
                ' to 265) and do not reset to 0.
                t7.Coord_X = 5
                t7.Coord_Y = 85
                t7.Description = "Folio"
                t7.Documentation = "Atributo requerido para especificar el folio de la Orden de compra."
                t7.FieldName = "folio"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 100
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 25
                t7.Width = 100
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 105
                t7.Description = "Precio unitario pieza"
                t7.Documentation = "Atributo requerido para definir el precio unitario del producto recibido."
                t7.FieldName = "precioUnitarioPieza"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = "B"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 30
                t7.Width = 100
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 125
                t7.Description = "Piezas Entregadas"
                t7.Documentation = "Atributo requerido para definir la cantidad de piezas recibidas contenidas en el numero de cajas especificadas anteriormente."
                t7.FieldName = "piezasEntregadas"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = "C"
                t7.Read_Only = False
                t7.SectionType = "D"

                ' TabIndex jumps from 30 to 45 here, skipping 35 and 40. Later fields step by 5
                ' again.
                t7.TabIndex = 45
                t7.Width = 100
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 145
                t7.Description = "Precio Unitario Caja"
                t7.Documentation = "Atributo requerido para definir el precio unitario por caja recibida."
                t7.FieldName = "precioUnitarioCaja"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = "D"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 50

                t7.Width = 100
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 165
                t7.Description = "Cajas Entregadas"
                t7.Documentation = "Atributo requerido para definir la cantidad de cajas recibidas en centro de distribucion y puntos de venta correspendientes al numero de piezas entregadas."
                t7.FieldName = "cajasEntregadas"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = "E"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 55

                t7.Width = 150
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 185
                t7.Description = "Código de Barras"
                t7.Documentation = "Atributo requerido para la expresión del identificador o número de producto."
                t7.FieldName = "codigodeBarras"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 100
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 60
                t7.Width = 150
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 205
                t7.Description = "Total de impuestos trasladados"
                t7.Documentation = "Atributo opcional para expresar el total de los impuestos trasladados que se desprenden de los conceptos expresados en el comprobante fiscal digital"
                t7.FieldName = "totalImpuestosTrasladados"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                ' The two amount fields, totalImpuestosTrasladados and importe, allow Length 12.
                ' Price and quantity fields allow 10.
                t7.Length = 12
                t7.Letter = "F"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 65
                t7.Width = 200
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 225
                t7.Description = "Importe"
                t7.Documentation = "Atributo requerido para definir el importe o monto del impuesto trasladado."
                t7.FieldName = "importe"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = "G"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 70
                t7.Width = 100
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 245
                t7.Description = "Tasa"
                t7.Documentation = "Atributo requerido para señalar la tasa del impuesto que se traslada por cada concepto amparado en el comprobante."
                t7.FieldName = "tasa"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                ' tasa is limited to Length 3 and Width 50, the narrowest numeric field.
                t7.Length = 3
                t7.Letter = "H"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 75
                t7.Width = 50
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 265
                t7.Description = "Impuesto"
                ' "IVA" uses 3 of the 5 characters allowed. IVAEX, the other value named in
                ' Documentation, is exactly 5.
                t7.DefaultValue = "IVA"
                t7.Documentation = "Atributo requerido para definir el tipo de impuesto trasladado (IVA, IVAEX)."
                t7.FieldName = "impuesto"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 5
                t7.Letter = "I"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 80
                t7.Width = 100
                ListFields.Add(t7)


                ' Returns the fifteen fields in the order they were added.
                Return ListFields

            Catch ex As Exception
                ' The logged prefix reads CLS_AddendaVSupernetoBAL.GetFieldCollection, and that is
                ' the text to search for in console output. The original exception is not kept as
                ' the inner exception.
                Dim S As String = $"CLS_AddendaVSupernetoBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function

        ''' <summary>
        ''' Combines BookInfo, the description text and a template holding a newly built field list
        ''' into a CLS_BookStructure for AssemblyName.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim BookDescription As String = $"Book para almacenar la información de la addenda de Comercios Superneto."
                Dim BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                ' Folios start at 1, LastUser is taken from the global gUsuario at call time, and
                ' the book is created Active.
                BookInfo.ActualFolio = 1
                BookInfo.InitialFolio = 1
                BookInfo.LastUser = gUsuario.Login
                BookInfo.Name = BookName
                BookInfo.Description = $"Addenda Superneto"
                BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active

                Dim T = New CoreFoundation.eBook.BusinessLayer.CLS_Template
                T.Description = BookName
                ' An error in the field list is logged once with its own prefix and again here, so
                ' the final message carries both prefixes.
                T.Fields = GetFieldCollectionStructure()

                Dim Bal As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(
                                                                AssemblyName,
                                                                BookInfo,
                                                                BookDescription,
                                                                T)

                Return Bal

            Catch ex As Exception
                ' Rethrows as a plain Exception with only the prefixed message.
                Dim S As String = $"CLS_AddendaSupernetoBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function

    End Class

End Namespace
