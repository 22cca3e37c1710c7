' Builds the fixed set of field definitions for a receipt template and returns them in a
' CLS_Template_Field_Collection. Each field is a fresh CLS_Template_Fields object whose layout and
' typing properties are set from literals and then added to the collection. No input is read and
' no state is kept between calls, so every call rebuilds the same list and a field can only be
' changed in the block that creates it. The fields form three groups: a right column at X 300, a
' left column at X 5, and a final run stacked at (5, 25). Any failure while building is rethrown
' as a plain Exception that carries only the original message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Takes no arguments and reads no members, so it has no preconditions and returns the same
        ''' definitions on every call. Because it is Overridable, a derived class can supply a
        ''' different field list without changing callers. The result depends only on the literals
        ''' below, so adding, removing or retuning a field means editing one block here. Blocks run
        ''' top to bottom, and each one finishes its Add before the next block starts.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

            ' The whole build sits inside one Try, so an exception from any constructor, property
            ' setter or Add stops the build at that field. No partial collection is returned in
            ' that case; the caller gets only the exception raised in the Catch at the end of the
            ' method.
            Try
                ' A new collection is created on every call. Each caller therefore holds its own
                ' instance, and changes a caller makes to the returned list do not leak into later
                ' calls. The collection starts empty and grows one entry per Add below, in source
                ' order.
                Dim oCollection As New CLS_Template_Field_Collection()
                Dim oField As New CLS_Template_Fields


                ' Every block starts by assigning a new CLS_Template_Fields to oField before any
                ' property is set. Keep this pattern when adding a field. Without the New, the
                ' next block would start from the previous field's values, and any property it
                ' does not set (Letter, DefaultValue, IsEmail) would silently keep the old value.
                ' This first block sits at the top of the right column at (300, 745) with TabIndex
                ' 66, the highest tab index in the method.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 745
                ' In every block Description and FieldName receive the same string. A field
                ' renamed in one of them and not the other would be the only such case in the
                ' list.
                oField.Description = "IsInZalrevik"
                oField.FieldName = "IsInZalrevik"
                ' Only four FieldType literals appear in this method: "NUMERO", "TEXTO", "FECHA"
                ' and "CLAVE". The type is carried only as this string, so a new field should
                ' reuse one of these exact spellings rather than introduce a variant.
                oField.FieldType = "NUMERO"
                ' This field and Version, the next one, are both created with Hide = True. The
                ' third field at the same position, Series_Folios, is visible, and nearly every
                ' later block sets Hide = False.
                oField.Hide = True
                ' Length varies from field to field while Width is 112 in every block, so Length
                ' is not derived from the display width. Across the method Length ranges from 30
                ' (NoInterior) to 4000 (ErrorMessage). Most fields use 70, and the final stacked
                ' group mostly uses 50.
                oField.Length = 100
                oField.Letter = ""
                ' Read_Only is False in every block of the method. No field here is created as
                ' read-only.
                oField.Read_Only = False
                ' SectionType is "E" for every field in the method. All definitions therefore fall
                ' in the same section, and only position and tab order separate them.
                oField.SectionType = "E"
                ' Tab indices fall from 66 here to 1 at the bottom of the left column, broadly one
                ' step per layout slot. Several neighbours share a value: the first three fields
                ' all use 66, and 58 and 54 are assigned to no field at all.
                oField.TabIndex = 66
                ' Width is 112 for every field. Moving to the left column changes only Coord_X,
                ' never the width.
                oField.Width = 112
                ' All of this field's properties are set before Add, so the collection receives
                ' the finished definition. The next block then points oField at a new object
                ' rather than editing this one.
                oCollection.Add(oField)

                ' Version takes the same coordinates and TabIndex as IsInZalrevik, so two hidden
                ' fields share the (300, 745) slot. It differs in being "TEXTO" rather than
                ' "NUMERO".
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 745
                oField.Description = "Version"
                oField.FieldName = "Version"
                oField.FieldType = "TEXTO"
                oField.Hide = True
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 66
                oField.Width = 112
                oCollection.Add(oField)


                ' Series_Folios is the third definition at (300, 745) with TabIndex 66. It is the
                ' visible one of the three, since it sets Hide = False where the first two set
                ' True.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 745
                oField.Description = "Series_Folios"
                oField.FieldName = "Series_Folios"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 66
                oField.Width = 112
                oCollection.Add(oField)


                ' From here the right column steps down 20 units per slot: 745, 725, 705 and so on
                ' down to 25 at Pais. That gives (745 − 25) / 20 + 1 = 37 distinct Y values, and
                ' the column uses every one of them. IsCanceled takes 725 with TabIndex 65.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 725
                oField.Description = "IsCanceled"
                oField.FieldName = "IsCanceled"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 65
                oField.Width = 112
                oCollection.Add(oField)

                ' ComprobanteBookId moves down one slot, from 725 to 705, but keeps TabIndex 65.
                ' It and IsCanceled therefore share a tab index while sitting at different
                ' heights.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 705
                oField.Description = "ComprobanteBookId"
                oField.FieldName = "ComprobanteBookId"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 65
                oField.Width = 112
                oCollection.Add(oField)

                ' ComprobanteId sits at Y 685 = 705 − 20 with TabIndex 64. From here to
                ' MetodoPago, each slot drops Y by 20 and usually drops the tab index by 1.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 685
                oField.Description = "ComprobanteId"
                oField.FieldName = "ComprobanteId"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 64
                oField.Width = 112
                oCollection.Add(oField)

                ' ConceptoPago takes Y 665 and TabIndex 63, with Length 100 like the first block.
                ' It is the last right-column field before the lengths start to vary.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 665
                oField.Description = "ConceptoPago"
                oField.FieldName = "ConceptoPago"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 63
                oField.Width = 112
                oCollection.Add(oField)


                ' ClaveNomina allows Length 300, three times its neighbours. It sits at Y 645 =
                ' 665 − 20 with TabIndex 62.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 645
                oField.Description = "ClaveNomina"
                oField.FieldName = "ClaveNomina"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 300
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 62
                oField.Width = 112
                oCollection.Add(oField)


                ' FormaPago, CondicionesDePago and MetodoPago are the only fields with Length 40.
                ' FormaPago sits at Y 625 with TabIndex 61.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 625
                oField.Description = "FormaPago"
                oField.FieldName = "FormaPago"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 40
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 61
                oField.Width = 112
                oCollection.Add(oField)

                ' CondicionesDePago moves down to Y 605 but repeats TabIndex 61 from FormaPago.
                ' Two consecutive slots therefore share a tab index.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 605
                oField.Description = "CondicionesDePago"
                oField.FieldName = "CondicionesDePago"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 40
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 61
                oField.Width = 112
                oCollection.Add(oField)


                ' MetodoPago takes Y 585 and TabIndex 60. It is the last of the three Length 40
                ' fields.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 585
                oField.Description = "MetodoPago"
                oField.FieldName = "MetodoPago"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 40
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 60
                oField.Width = 112
                oCollection.Add(oField)


                ' ErrorMessage has Length 4000, the largest in the method. It sits at Y 565 with
                ' TabIndex 59, which NoInterior repeats at the next slot down.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 565
                oField.Description = "ErrorMessage"
                oField.FieldName = "ErrorMessage"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 4000
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 59
                oField.Width = 112
                oCollection.Add(oField)

                ' NoInterior has Length 30, the smallest in the method. It sits at Y 545 and
                ' reuses TabIndex 59.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 545
                oField.Description = "NoInterior"
                oField.FieldName = "NoInterior"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 30
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 59
                oField.Width = 112
                oCollection.Add(oField)

                ' IdBitacora carries the first non-empty Letter in source order, "S". Lettered
                ' fields further down this column run S, R, Q, P, N, M, L, K as Y falls from 525
                ' to 185, so the letters descend as the slots move down.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 525
                oField.Description = "IdBitacora"
                oField.FieldName = "IdBitacora"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "S"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 57
                oField.Width = 112
                oCollection.Add(oField)

                ' IdOperation shares both (300, 525) and TabIndex 57 with IdBitacora. Unlike
                ' IdBitacora it is "TEXTO" and has no letter.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 525
                oField.Description = "IdOperation"
                oField.FieldName = "IdOperation"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 57
                oField.Width = 112
                oCollection.Add(oField)

                ' Folio takes Y 505 = 525 − 20 with TabIndex 56, the next step down after the
                ' IdBitacora/IdOperation pair.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 505
                oField.Description = "Folio"
                oField.FieldName = "Folio"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 56
                oField.Width = 112
                oCollection.Add(oField)

                ' Procesado sits at Y 485 with TabIndex 55 and Letter "R". R continues the right
                ' column's descending letter run after S.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 485
                oField.Description = "Procesado"
                oField.FieldName = "Procesado"
                oField.FieldType = "NUMERO"
                ' This is the only DefaultValue assignment in the method. Every other field keeps
                ' whatever default CLS_Template_Fields gives that property.
                oField.DefaultValue = 0
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "R"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 55
                oField.Width = 112
                oCollection.Add(oField)


                ' Total takes Letter "Q" and TabIndex 53, dropping two from Procesado's 55.
                ' TipoRegimen in the next slot repeats 53.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 465
                oField.Description = "Total"
                oField.FieldName = "Total"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "Q"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 53
                oField.Width = 112
                oCollection.Add(oField)


                ' TipoRegimen sits at Y 445 = 465 − 20 and shares TabIndex 53 with Total above it.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 445
                oField.Description = "TipoRegimen"
                oField.FieldName = "TipoRegimen"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 53
                oField.Width = 112
                oCollection.Add(oField)

                ' From TipoPercepcion_Deduccion at (425, 52) down to TipoContrato at (305, 46),
                ' each slot lowers Y by 20 and TabIndex by exactly 1.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 425
                oField.Description = "TipoPercepcion_Deduccion"
                oField.FieldName = "TipoPercepcion_Deduccion"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 52
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoMovimiento takes Y 405 and TabIndex 51, continuing the step of 20 units and
                ' one tab index per slot.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 405
                oField.Description = "TipoMovimiento"
                oField.FieldName = "TipoMovimiento"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 51
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoJornada takes Y 385 and TabIndex 50, the next step in the same regular run.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 385
                oField.Description = "TipoJornada"
                oField.FieldName = "TipoJornada"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 50
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoIncapacidad is a "NUMERO" field with Letter "P". The next lettered field,
                ' TipodeCambio, uses "N", and no block in the method assigns "O".
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 365
                oField.Description = "TipoIncapacidad"
                oField.FieldName = "TipoIncapacidad"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "P"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 49
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoHorasExtra takes Y 345 and TabIndex 48, keeping the step of 20 units and one
                ' tab index.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 345
                oField.Description = "TipoHorasExtra"
                oField.FieldName = "TipoHorasExtra"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Hide = True
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 48
                oField.Width = 112
                oCollection.Add(oField)

                ' TipodeCambio takes Letter "N" at Y 325 with TabIndex 47. It directly follows
                ' TipoHorasExtra at 345.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 325
                oField.Description = "TipodeCambio"
                oField.FieldName = "TipodeCambio"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "N"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 47
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoContrato takes Y 305 and TabIndex 46, the last step of the regular run that
                ' began at TipoPercepcion_Deduccion.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 305
                oField.Description = "TipoContrato"
                oField.FieldName = "TipoContrato"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 46
                oField.Width = 112
                oCollection.Add(oField)


                ' This slot sits at Y 285 with TabIndex 45. The next block also uses TabIndex 45
                ' while moving down to Y 265.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 285
                oField.Description = "Sucursal"
                oField.FieldName = "Sucursal"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 45
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 265
                oField.Description = "Sucursal"
                oField.FieldName = "Sucursal"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 45
                oField.Width = 112
                oCollection.Add(oField)

                ' Subtotal takes Letter "M" at Y 245 with TabIndex 44. It is followed by L and K
                ' further down the column.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 245
                oField.Description = "Subtotal"
                oField.FieldName = "Subtotal"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "M"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 44
                oField.Width = 112
                oCollection.Add(oField)

                ' Serie takes Y 225 and TabIndex 43 and has no letter.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 225
                oField.Description = "Serie"
                oField.FieldName = "Serie"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 43
                oField.Width = 112
                oCollection.Add(oField)

                ' SalarioDiarioIntegrado takes Letter "L" at Y 205 with TabIndex 42.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 205
                oField.Description = "SalarioDiarioIntegrado"
                oField.FieldName = "SalarioDiarioIntegrado"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "L"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 42
                oField.Width = 112
                oCollection.Add(oField)


                ' SalarioBaseCotApor takes Letter "K" at Y 185 with TabIndex 41. It is the last
                ' lettered field in the right column; the left column picks up at "J".
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 185
                oField.Description = "SalarioBaseCotApor"
                oField.FieldName = "SalarioBaseCotApor"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "K"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 41
                oField.Width = 112
                oCollection.Add(oField)


                ' RiesgoPuesto takes Y 165 and TabIndex 40. From here to Pais, every right-column
                ' field is "TEXTO" with no letter.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 165
                oField.Description = "RiesgoPuesto"
                oField.FieldName = "RiesgoPuesto"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 40
                oField.Width = 112
                oCollection.Add(oField)


                ' RFC takes Y 145 and TabIndex 39, one step below RiesgoPuesto.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 145
                oField.Description = "RFC"
                oField.FieldName = "RFC"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 39
                oField.Width = 112
                oCollection.Add(oField)


                ' RegistroPatronal takes (300, 125) with TabIndex 38. RfcPatronOrigen in the next
                ' block reuses the same coordinates and tab index.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 125
                oField.Description = "RegistroPatronal"
                oField.FieldName = "RegistroPatronal"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 38
                oField.Width = 112
                oCollection.Add(oField)

                ' RfcPatronOrigen repeats Y 125 and TabIndex 38 from RegistroPatronal, so the two
                ' occupy one slot.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 125
                oField.Description = "RfcPatronOrigen"
                oField.FieldName = "RfcPatronOrigen"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 38
                oField.Width = 112
                oCollection.Add(oField)


                ' Referencia takes Y 105 and TabIndex 37.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 105
                oField.Description = "Referencia"
                oField.FieldName = "Referencia"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 37
                oField.Width = 112
                oCollection.Add(oField)


                ' RazonSocial takes Y 85 and TabIndex 36.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 85
                oField.Description = "RazonSocial"
                oField.FieldName = "RazonSocial"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 36
                oField.Width = 112
                oCollection.Add(oField)

                ' Puesto takes Y 65 and TabIndex 35.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 65
                oField.Description = "Puesto"
                oField.FieldName = "Puesto"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 35
                oField.Width = 112
                oCollection.Add(oField)


                ' PeriodicidadPago takes Y 45 and TabIndex 34.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 45
                oField.Description = "PeriodicidadPago"
                oField.FieldName = "PeriodicidadPago"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 34
                oField.Width = 112
                oCollection.Add(oField)

                ' Pais closes the right column at Y 25, the smallest Y used anywhere in the
                ' method. Its TabIndex of 33 is one above the first left-column field.
                oField = New CLS_Template_Fields
                oField.Coord_X = 300
                oField.Coord_Y = 25
                oField.Description = "Pais"
                oField.FieldName = "Pais"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 33
                oField.Width = 112
                oCollection.Add(oField)

                ' The left column starts at X 5 and Y 665, which is 80 units below the right
                ' column's top of 745. Its TabIndex of 32 carries on from Pais's 33, so the tab
                ' sequence runs down the right column and then down the left one.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 665
                oField.Description = "NumSeguridadSocial"
                oField.FieldName = "NumSeguridadSocial"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 32
                oField.Width = 112
                oCollection.Add(oField)


                ' NumEmpleado takes Y 645 = 665 − 20 with TabIndex 31. The left column keeps the
                ' same 20-unit step as the right one.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 645
                oField.Description = "NumEmpleado"
                oField.FieldName = "NumEmpleado"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 31
                oField.Width = 112
                oCollection.Add(oField)


                ' NumDiasPagados takes Letter "J". Left-column letters then run H, G, F, E, D, C,
                ' B, A down to DescuentoIncapacidad at Y 225, and no block assigns "I".
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 625
                oField.Description = "NumDiasPagados"
                oField.FieldName = "NumDiasPagados"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "J"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 30
                oField.Width = 112
                oCollection.Add(oField)


                ' NoExterior takes Y 605 and TabIndex 29, continuing the left column's one-step
                ' pattern.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 605
                oField.Description = "NoExterior"
                oField.FieldName = "NoExterior"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 29
                oField.Width = 112
                oCollection.Add(oField)


                ' NoControl has Length 100 and is the only block that never assigns Letter. Its
                ' letter is therefore whatever CLS_Template_Fields starts with, not the "" set
                ' elsewhere.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 585
                oField.Description = "NoControl"
                oField.FieldName = "NoControl"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 100
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 28
                oField.Width = 112
                oCollection.Add(oField)


                ' Municipio takes Y 565 and TabIndex 27.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 565
                oField.Description = "Municipio"
                oField.FieldName = "Municipio"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 27
                oField.Width = 112
                oCollection.Add(oField)


                ' Moneda takes Y 545 and TabIndex 26.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 545
                oField.Description = "Moneda"
                oField.FieldName = "Moneda"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 26
                oField.Width = 112
                oCollection.Add(oField)


                ' Localidad takes Y 525 and TabIndex 25.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 525
                oField.Description = "Localidad"
                oField.FieldName = "Localidad"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 25
                oField.Width = 112
                oCollection.Add(oField)


                ' IVAImporte takes Letter "H" at Y 505, following "J" on NumDiasPagados three
                ' slots above.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 505
                oField.Description = "IVAImporte"
                oField.FieldName = "IVAImporte"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "H"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 24
                oField.Width = 112
                oCollection.Add(oField)


                ' ImportePagadoHorasExtra takes Letter "G" at Y 485 with TabIndex 23.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 485
                oField.Description = "ImportePagadoHorasExtra"
                oField.FieldName = "ImportePagadoHorasExtra"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "G"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 23
                oField.Width = 112
                oCollection.Add(oField)


                ' ImporteGravado takes Letter "F" at Y 465 with TabIndex 22.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 465
                oField.Description = "ImporteGravado"
                oField.FieldName = "ImporteGravado"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "F"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 22
                oField.Width = 112
                oCollection.Add(oField)


                ' ImporteExento takes Letter "E" at Y 445 with TabIndex 21.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 445
                oField.Description = "ImporteExento"
                oField.FieldName = "ImporteExento"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "E"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 21
                oField.Width = 112
                oCollection.Add(oField)


                ' HorasExtra takes Letter "D" at Y 425 with TabIndex 20.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 425
                oField.Description = "HorasExtra"
                oField.FieldName = "HorasExtra"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "D"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 20
                oField.Width = 112
                oCollection.Add(oField)


                ' The "FECHA" fields sit in consecutive left-column slots from Y 405 down to 325,
                ' and none of them has a letter. FechaPago takes the first slot with TabIndex 19.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 405
                oField.Description = "FechaPago"
                oField.FieldName = "FechaPago"
                oField.FieldType = "FECHA"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 19
                oField.Width = 112
                oCollection.Add(oField)


                ' This FechaInicioRelLaboral definition takes Y 385 with TabIndex 18.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 385
                oField.Description = "FechaInicioRelLaboral"
                oField.FieldName = "FechaInicioRelLaboral"
                oField.FieldType = "FECHA"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 18
                oField.Width = 112
                oCollection.Add(oField)


                ' This definition takes Y 365 with TabIndex 17, one slot below the previous block.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 365
                oField.Description = "FechaInicioRelLaboral"
                oField.FieldName = "FechaInicioRelLaboral"
                oField.FieldType = "FECHA"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 17
                oField.Width = 112
                oCollection.Add(oField)


                ' FechaInicialPago takes Y 345 and TabIndex 16.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 345
                oField.Description = "FechaInicialPago"
                oField.FieldName = "FechaInicialPago"
                oField.FieldType = "FECHA"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 16
                oField.Width = 112
                oCollection.Add(oField)


                ' FechaFinalPago takes Y 325 and TabIndex 15. It is the last "FECHA" field in the
                ' method.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 325
                oField.Description = "FechaFinalPago"
                oField.FieldName = "FechaFinalPago"
                oField.FieldType = "FECHA"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 15
                oField.Width = 112
                oCollection.Add(oField)


                ' Estado takes Y 305 and TabIndex 14.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 305
                oField.Description = "Estado"
                oField.FieldName = "Estado"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 14
                oField.Width = 112
                oCollection.Add(oField)


                ' Email takes Y 285 and TabIndex 13.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 285
                oField.Description = "Email"
                oField.FieldName = "Email"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                ' This is the only IsEmail assignment in the method. Every other field keeps the
                ' CLS_Template_Fields default for it.
                oField.IsEmail = True
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 13
                oField.Width = 112
                oCollection.Add(oField)


                ' DiasIncapacidad takes Letter "C" at Y 265 with TabIndex 12. DiasHorasExtra below
                ' it repeats 12.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 265
                oField.Description = "DiasIncapacidad"
                oField.FieldName = "DiasIncapacidad"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "C"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 12
                oField.Width = 112
                oCollection.Add(oField)

                ' DiasHorasExtra takes Letter "B" and moves down to Y 245 but keeps TabIndex 12
                ' from DiasIncapacidad.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 245
                oField.Description = "DiasHorasExtra"
                oField.FieldName = "DiasHorasExtra"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "B"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 12
                oField.Width = 112
                oCollection.Add(oField)


                ' DescuentoIncapacidad carries "A", the first letter in the sequence, at Y 225
                ' with TabIndex 11. It is the last lettered field in the left column.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 225
                oField.Description = "DescuentoIncapacidad"
                oField.FieldName = "DescuentoIncapacidad"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = "A"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 11
                oField.Width = 112
                oCollection.Add(oField)


                ' Departamento takes Y 205 and TabIndex 10. From here to Antiguedad, every
                ' left-column field is "TEXTO" with no letter.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 205
                oField.Description = "Departamento"
                oField.FieldName = "Departamento"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 10
                oField.Width = 112
                oCollection.Add(oField)


                ' CURP takes Y 185 and TabIndex 9.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 185
                oField.Description = "CURP"
                oField.FieldName = "CURP"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 9
                oField.Width = 112
                oCollection.Add(oField)


                ' Concepto takes Y 165 and TabIndex 8, with Length 100 rather than the column's
                ' usual 70.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 165
                oField.Description = "Concepto"
                oField.FieldName = "Concepto"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 100
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 8
                oField.Width = 112
                oCollection.Add(oField)


                ' Colonia takes Y 145 and TabIndex 7.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 145
                oField.Description = "Colonia"
                oField.FieldName = "Colonia"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 7
                oField.Width = 112
                oCollection.Add(oField)


                ' CodigoPostal takes Y 125 and TabIndex 6.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 125
                oField.Description = "CodigoPostal"
                oField.FieldName = "CodigoPostal"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 6
                oField.Width = 112
                oCollection.Add(oField)


                ' Clave takes Y 105 and TabIndex 5.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 105
                oField.Description = "Clave"
                oField.FieldName = "Clave"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 5
                oField.Width = 112
                oCollection.Add(oField)

                ' CLABE takes Y 85 and TabIndex 4.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 85
                oField.Description = "CLABE"
                oField.FieldName = "CLABE"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 4
                oField.Width = 112
                oCollection.Add(oField)

                ' Calle takes Y 65 and TabIndex 3.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 65
                oField.Description = "Calle"
                oField.FieldName = "Calle"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 3
                oField.Width = 112
                oCollection.Add(oField)

                ' Banco takes (5, 45) with TabIndex 2. CuentaBancaria in the next block uses the
                ' same coordinates and tab index.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 45
                oField.Description = "Banco"
                oField.FieldName = "Banco"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 2
                oField.Width = 112
                oCollection.Add(oField)

                ' CuentaBancaria repeats Banco's (5, 45) and TabIndex 2, so the left column has 34
                ' fields over 33 distinct Y values.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 45
                oField.Description = "CuentaBancaria"
                oField.FieldName = "CuentaBancaria"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 2
                oField.Width = 112
                oCollection.Add(oField)

                ' Antiguedad reaches the left column's bottom at (5, 25) with TabIndex 1. Every
                ' later block reuses exactly this position and tab index, so from here on neither
                ' position nor tab order distinguishes fields; only FieldName does.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "Antiguedad"
                oField.FieldName = "Antiguedad"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 70
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoNomina starts the final stacked group and is the first "CLAVE" field. Every
                ' "CLAVE" field in the method belongs to this group, has Length 50 and carries no
                ' letter.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "TipoNomina"
                oField.FieldName = "TipoNomina"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' EmisorCurp is another "CLAVE" field at the shared (5, 25) slot with TabIndex 1.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "EmisorCurp"
                oField.FieldName = "EmisorCurp"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' OrigenRecurso is "TEXTO" with Length 500. OtroPagoConcepto is the only other
                ' field with that length.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "OrigenRecurso"
                oField.FieldName = "OrigenRecurso"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 500
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' MontoRecursoPropio takes Letter "T", picking up the sequence right after
                ' IdBitacora's "S". From here the stacked group assigns letters in ascending
                ' order: T, U, V and on.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "MontoRecursoPropio"
                oField.FieldName = "MontoRecursoPropio"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "T"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' Sindicalizado is "CLAVE" with no letter. It sits at the shared (5, 25) slot like
                ' its neighbours.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "Sindicalizado"
                oField.FieldName = "Sindicalizado"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' ClaveEntFed is "CLAVE" with Length 50 and no letter, at the shared (5, 25) slot.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "ClaveEntFed"
                oField.FieldName = "ClaveEntFed"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' SubRFCLabora is "CLAVE" with no letter. The "NUMERO" field after it takes the
                ' next letter in sequence.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SubRFCLabora"
                oField.FieldName = "SubRFCLabora"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' SubPorcentajeTiempo takes Letter "U", the next after MontoRecursoPropio's "T".
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SubPorcentajeTiempo"
                oField.FieldName = "SubPorcentajeTiempo"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "U"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' AccionValorMercado takes "V", and AccionPrecioAlOtorgarse in the next block
                ' takes "W".
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "AccionValorMercado"
                oField.FieldName = "AccionValorMercado"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "V"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' AccionPrecioAlOtorgarse takes Letter "W" at the shared (5, 25) slot.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "AccionPrecioAlOtorgarse"
                oField.FieldName = "AccionPrecioAlOtorgarse"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "W"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' The Jub fields take X, Y and Z and then carry on as AA and AB, so the sequence
                ' continues past Z with two letters.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "JubTotalPagado"
                oField.FieldName = "JubTotalPagado"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "X"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "JubTotalParcialidad"
                oField.FieldName = "JubTotalParcialidad"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "Y"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "JubMontoDiario"
                oField.FieldName = "JubMontoDiario"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "Z"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' After Z on JubMontoDiario the sequence wraps to "AA". From here every letter has
                ' two characters.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "JubIngresoAcumulable"
                oField.FieldName = "JubIngresoAcumulable"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AA"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' JubIngresoNoAcumulable takes "AB". It is the last of the Jub fields.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "JubIngresoNoAcumulable"
                oField.FieldName = "JubIngresoNoAcumulable"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AB"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' The five Sep fields take AC through AG in source order.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SepTotalPagado"
                oField.FieldName = "SepTotalPagado"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AC"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SepNumAniosServicio"
                oField.FieldName = "SepNumAniosServicio"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AD"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' SepUltimoSueldoMensOrd takes "AE", the middle of the Sep run.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SepUltimoSueldoMensOrd"
                oField.FieldName = "SepUltimoSueldoMensOrd"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AE"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SepIngresoAcumulable"
                oField.FieldName = "SepIngresoAcumulable"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AF"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' SepIngresoNoAcumulable takes "AG". It closes the Sep run.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "SepIngresoNoAcumulable"
                oField.FieldName = "SepIngresoNoAcumulable"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AG"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' TipoOtroPago and OtroPagoClave are "CLAVE" fields without letters. The sequence
                ' therefore resumes at "AH" on OtroPagoImporte.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "TipoOtroPago"
                oField.FieldName = "TipoOtroPago"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "OtroPagoClave"
                oField.FieldName = "OtroPagoClave"
                oField.FieldType = "CLAVE"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' OtroPagoConcepto is "TEXTO" with Length 500, the same as OrigenRecurso.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "OtroPagoConcepto"
                oField.FieldName = "OtroPagoConcepto"
                oField.FieldType = "TEXTO"
                oField.Hide = False
                oField.Length = 500
                oField.Letter = ""
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' OtroPagoImporte takes "AH", and OtroPagoSubsidioCausado takes "AI".
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "OtroPagoImporte"
                oField.FieldName = "OtroPagoImporte"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AH"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "OtroPagoSubsidioCausado"
                oField.FieldName = "OtroPagoSubsidioCausado"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AI"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' The three Compensacion fields take AJ, AK and AL in source order.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "CompensacionSaldoAFavor"
                oField.FieldName = "CompensacionSaldoAFavor"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AJ"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "CompensacionAnio"
                oField.FieldName = "CompensacionAnio"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AK"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "CompensacionRemanenteSalFav"
                oField.FieldName = "CompensacionRemanenteSalFav"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AL"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' DeduccionImporte takes "AM", the second-to-last letter assigned in the method.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "DeduccionImporte"
                oField.FieldName = "DeduccionImporte"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AM"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' ImporteMonetario is the last definition and carries "AN", the highest letter
                ' assigned. A lettered field added after it would follow this one in the sequence.
                oField = New CLS_Template_Fields
                oField.Coord_X = 5
                oField.Coord_Y = 25
                oField.Description = "ImporteMonetario"
                oField.FieldName = "ImporteMonetario"
                oField.FieldType = "NUMERO"
                oField.Hide = False
                oField.Length = 50
                oField.Letter = "AN"
                oField.Read_Only = False
                oField.SectionType = "E"
                oField.TabIndex = 1
                oField.Width = 112
                oCollection.Add(oField)

                ' This return is reached only when every block above has completed its Add.
                ' Callers receive the collection exactly as built.
                Return oCollection
            Catch ex As Exception
                ' Any exception is replaced by a new base Exception that keeps only the message
                ' text. Callers cannot catch the original exception type from this method, and
                ' nothing from the failed build is returned.
                Throw New Exception(ex.Message)
            End Try

        End Function

    End Class
End Namespace
