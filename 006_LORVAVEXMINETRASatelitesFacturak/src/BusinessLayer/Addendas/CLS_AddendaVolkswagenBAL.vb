' Describes the fields and book for this addenda, with the book name and type code held as public
' constants. GetFieldCollectionStructure builds a list of hidden link fields, a header group with
' SectionType "E" and a line-item group with SectionType "D". GetBookStructure wraps that list in
' an Active book named after BookName. Every field except the two hidden link ids is mandatory,
' including the hidden PMT field. As in the other builders, failures are logged to the console and
' rethrown as a plain Exception with a method prefix.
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
    ''' The class does not inherit CLS_AddendaBAL. Its only members are the two constants and the
    ''' two shared functions.
    ''' </summary>
    Public Class CLS_AddendaVolkswagenBAL

        ''' <summary>
        ''' BookName is both the book's Name and the template's Description in GetBookStructure.
        ''' </summary>
        Public Const BookName As String = "eFact_AddendaVolkswagen"
        Public Const AddendaTypeCode As String = "Volkswagen"


        ''' <summary>
        ''' Header fields form a column at Coord_X 5, with Coord_Y rising by 20 from 5 to 265.
        ''' Detail fields are all left at 0, 0. TabIndex runs 0, 0, then 10, 15 ... 120, with a
        ''' single jump from 30 to 45.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Try
                Dim ListFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                Dim t7 As New eBook.BusinessLayer.CLS_Template_Fields

                'Campos ocultos para no perder esta info y 
                'poder realizar las referencias que se necesiten en caso de 
                'requerir borrar la factura y generar una nuevas
                t7.Coord_X = 5
                ' The two hidden NUMERO link fields have TabIndex 0 and Length 50. Neither is
                ' mandatory.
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

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' PMT is hidden yet mandatory. It is the only hidden field that sets a
                ' DefaultValue, and it shares Coord_Y 25 with OperacionBookId.
                t7.Coord_X = 5
                t7.Coord_Y = 25
                t7.DefaultValue = "http://www.vwnovedades.com/volkswagen/kanseilab/shcp/2009/Addenda/PMT"
                t7.Description = "PMT"
                t7.Documentation = "Materiales todos los tipos"
                t7.FieldName = "PMT"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Hide = True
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
                ' The default "1.0" uses 3 of the 4 characters that Length allows.
                t7.DefaultValue = "1.0"
                t7.Description = "Versión utilizada"
                t7.Documentation = "Versión del XML"
                t7.FieldName = "version"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 4
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 15
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 65
                ' tipodocumento defaults to "FA". Documentation lists FA, NC and ND, all well
                ' within Length 100.
                t7.DefaultValue = "FA"
                t7.Description = "Tipo de documento"
                t7.Documentation = "Se recibiran Notas de crédito/débito solo para servicios (se excluye materiales: PMT) FA = Factura Electrónica, NC = Nota de Crédito, ND = Nota de Débito"
                t7.FieldName = "tipodocumento"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 100
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 20
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                ' tipodocumentovwm has no DefaultValue. Length 4 covers the three-letter codes
                ' listed in its Documentation.
                t7.Coord_Y = 85
                t7.Description = "Tipo de Documento VWM"
                t7.Documentation = "Tipo de ADENDA. PMT / PSV / PSG / PFL / PCN /"
                t7.FieldName = "tipodocumentovwm"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 4
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 25
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 105
                t7.Description = "División"
                t7.Documentation = "Compañía a la que se factura. VW / INFODE / VWSP"
                t7.FieldName = "division"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 30
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 125
                t7.Description = "Tipo Moneda"
                ' The currency default is the lowercase "mxn". Any comparison against this field
                ' sees that exact case.
                t7.DefaultValue = "mxn"
                t7.Documentation = "De acuerdo a código VWM"
                t7.FieldName = "tipomoneda"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                ' TabIndex jumps here from 30 to 45. Every later field steps by 5.
                t7.TabIndex = 45
                t7.Width = 170
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 145
                t7.Description = "Código Impuesto"
                t7.Documentation = "De acuerdo a código VWM"
                t7.FieldName = "codigoimpuesto"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 10
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 50
                t7.Width = 170
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 165
                t7.Description = "Código"
                ' codigo and nombreProveedor allow Length 200. destinocodigo, referenciaProveedor,
                ' remision and nota below drop to 12.
                t7.Documentation = "Número de proveedor VWM. Código VWM 6001XXXXXX"
                t7.FieldName = "codigo"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 200
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 55
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 185
                t7.Description = "Nombre del Proveedor"
                t7.Documentation = "Nombre del proveedor"
                t7.FieldName = "nombreProveedor"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 200
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 60
                t7.Width = 170
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 205
                t7.Description = "Destino código"
                t7.Documentation = "Planta VWM de acuerdo a OC. Solo aplica para PMT"
                t7.FieldName = "destinocodigo"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 65
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 225
                t7.Description = "Referencia Proveedor"
                t7.Documentation = "Número de referencia interna del proveedor"
                t7.FieldName = "referenciaProveedor"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 70
                t7.Width = 170
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields
                t7.Coord_X = 5
                t7.Coord_Y = 245
                t7.Description = "Remisión"
                t7.Documentation = "En caso de entrgar materiales con factura, indicar número de folio fiscal. JIT - Número de concentrado TSL - Número de TSL. Todos los demás - Número de Remisión"
                t7.FieldName = "remision"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 75
                t7.Width = 170
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 265
                t7.Description = "Nota"
                t7.Documentation = ""
                t7.FieldName = "nota"
                t7.FieldType = "TEXTO"
                ' nota is mandatory even though its Documentation is an empty string.
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 80
                t7.Width = 170
                ListFields.Add(t7)

                '-------------detalle
                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' Line-item fields start here. Each has SectionType "D", Coord_X and Coord_Y 0,
                ' and isMandatory True.
                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Posición"
                t7.Documentation = "Posición de OC"
                t7.FieldName = "posicion"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 85
                t7.Width = 100
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Número Material"
                t7.Documentation = "Aplica solo para PMT. Solo materiales"
                t7.FieldName = "numeroMaterial"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 90
                t7.Width = 100
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields


                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Descripción Material"
                t7.Documentation = "Concepto."
                t7.FieldName = "descripcionMaterial"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                ' descripcionMaterial is the widest detail field (Width 400) but keeps the same
                ' Length 12 as its neighbours.
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 95
                t7.Width = 400
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Cantidad Material"
                t7.Documentation = ""
                t7.FieldName = "cantidadMaterial"
                ' cantidadMaterial, precio, montoLinea and ordenCompra are the NUMERO fields in
                ' this group. The others are TEXTO.
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 100
                t7.Width = 100
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Unidad Medida"
                t7.Documentation = "UM de OC."
                t7.FieldName = "unidadMedida"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 105
                t7.Width = 100
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Precio Unitario"
                t7.Documentation = "Unitario"
                t7.FieldName = "precio"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 12
                ' precio is the only field in the list with a non-empty Letter apart from the
                ' hidden ids ("A", "AA"). It uses "B".
                t7.Letter = "B"
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 110
                t7.Width = 100
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Monto Línea"
                t7.Documentation = ""
                t7.FieldName = "montoLinea"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 115
                t7.Width = 100
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 0
                t7.Coord_Y = 0
                t7.Description = "Orden Compra"
                t7.Documentation = ""
                t7.FieldName = "ordenCompra"
                t7.FieldType = "NUMERO"
                t7.isMandatory = True
                t7.Length = 12
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "D"

                t7.TabIndex = 120
                t7.Width = 100
                ListFields.Add(t7)

                ' Returns all twenty-five fields in the order they were added.
                Return ListFields

            Catch ex As Exception
                ' Logs and rethrows a new Exception carrying only the prefixed message. The
                ' original exception is not attached.
                Dim S As String = $"CLS_AddendaVolkswagenBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function

        ''' <summary>
        ''' Builds the book metadata and template, then hands them, with AssemblyName unchanged, to
        ''' CLS_BookStructure in the order: assembly name, book info, description, template.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim BookDescription As String = $"Book para almacenar la información de la addenda de Volkswagen."
                Dim BookInfo = New CoreFoundation.eBook.EntityObjects.CLS_BookInfo()
                ' Folios start at 1, and LastUser comes from the global gUsuario at call time.
                BookInfo.ActualFolio = 1
                BookInfo.InitialFolio = 1
                BookInfo.LastUser = gUsuario.Login
                BookInfo.Name = BookName
                BookInfo.Description = $"Addenda Volkswagen"
                BookInfo.Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active

                Dim T = New CoreFoundation.eBook.BusinessLayer.CLS_Template
                T.Description = BookName
                ' A failure while building the fields is logged first by
                ' GetFieldCollectionStructure and then again by this method's catch, so the
                ' message carries both prefixes.
                T.Fields = GetFieldCollectionStructure()

                Dim Bal As New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(
                                                                AssemblyName,
                                                                BookInfo,
                                                                BookDescription,
                                                                T)

                Return Bal

            Catch ex As Exception
                ' Same handling as the field builder: one console line, then a plain Exception
                ' with identical text.
                Dim S As String = $"CLS_AddendaVolkswagenBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function
    End Class

End Namespace
