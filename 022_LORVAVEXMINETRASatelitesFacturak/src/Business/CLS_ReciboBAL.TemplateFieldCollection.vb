' Builds the fixed list of field definitions that CLS_ReciboBAL exposes through
' GetTemplateFieldCollection, one CLS_Template_Fields record per field, and returns them in a new
' CLS_Template_Field_Collection. Each record carries its placement (Coord_X, Coord_Y, Width,
' TabIndex), a FieldType string (NUMERO, TEXTO, FECHA or CLAVE), a Length limit, a Hide flag and
' an optional Letter naming a column. Records sit in two columns, Coord_X 300 first and then
' Coord_X 5, and each column steps Coord_Y down by 20. No fields are declared, so nothing is
' shared between calls and every call rebuilds the same list from the literals below.
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Security
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.CorePackage.ExtensionMethods
Imports LORVAVEX.MINETRA.BuildService
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Services
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.CoreFoundation.Base
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace Business
Partial Public Class CLS_ReciboBAL
#Region "Definición de propiedades privadas"
#End Region


#Region "Métodos Públicos"
    'Metodo que obtiene los campos de la plantilla.
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        ' Everything runs inside one Try, so an exception while building any record ends the call
        ' with no return value. A caller never receives a collection that holds only some of the
        ' fields.
        Try
            ' A new collection is created on every call, so each caller gets its own list.
            ' Changing the returned collection cannot affect what the next call returns, because
            ' nothing is kept between calls.
            Dim oCollection As New CLS_Template_Field_Collection
            ' One variable serves every record. Each block below rebinds it with New before
            ' setting any property, so every Add gets a freshly constructed record that starts
            ' from the class's own defaults.
            Dim orecord As CLS_Template_Fields
            orecord = New CLS_Template_Fields

            ' IsInZalrevik opens the right-hand column. At Coord_Y 745 it sits at the highest
            ' position in the template, and no record anywhere in the list has a larger Coord_Y.
            orecord = New CLS_Template_Fields
            ' Coord_X 300 marks every record in the first, right-hand group; from
            ' NumSeguridadSocial on, all records use Coord_X 5. Coord_X is the only thing the code
            ' uses to split the two columns.
            orecord.Coord_X = 300
            orecord.Coord_Y = 745
            orecord.Description = "IsInZalrevik"
            orecord.FieldName = "IsInZalrevik"
            ' FieldType is set from a string literal, so nothing here checks the spelling. Across
            ' the method only four values appear: NUMERO, TEXTO, FECHA and CLAVE.
            orecord.FieldType = "NUMERO"
            ' IsInZalrevik is one of exactly three records that end with Hide = True. The other
            ' two are Version, next, and TipoHorasExtra further down. Every other record ends with
            ' Hide = False.
            orecord.Hide = True
            ' Length differs per field. It runs from 30 on NoInterior to 4000 on ErrorMessage.
            ' Most fields use 70, and most of the records from TipoNomina on use 50.
            orecord.Length = 100
            ' An empty Letter marks a field with no column letter. Every record in this method
            ' without a letter gets the explicit empty string, except NoControl, whose block never
            ' assigns Letter.
            orecord.Letter = ""
            ' Read_Only is False on every record built here, so this template marks none of its
            ' fields as read-only.
            orecord.Read_Only = False
            ' SectionType is "E" on every record in the method, so all fields belong to the same
            ' section.
            orecord.SectionType = "E"
            ' TabIndex 66 is the highest value in the list. Values fall toward 1 as records are
            ' added, but several records share a value, so TabIndex is neither unique nor a
            ' reliable way to recover the order in which records were added.
            orecord.TabIndex = 66
            ' Width 112 is identical on every record, whatever its column, type or Length, so no
            ' field here is drawn wider than another.
            orecord.Width = 112
            ' Once added, this instance is never touched again. The next block rebinds the
            ' variable to a new record before setting any property.
            oCollection.Add(orecord)

            ' Version is stored as TEXTO while IsInZalrevik above it is NUMERO. Both have Hide =
            ' True, so they are in the collection but flagged as hidden.
            orecord = New CLS_Template_Fields
            ' Version repeats IsInZalrevik's Coord_X, Coord_Y, Length, Width and TabIndex exactly.
            ' Only FieldName, Description and FieldType tell the two records apart.
            orecord.Coord_X = 300
            orecord.Coord_Y = 745
            orecord.Description = "Version"
            orecord.FieldName = "Version"
            orecord.FieldType = "TEXTO"
            orecord.Hide = True
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 66
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Series_Folios is the first visible record. It still shares position (300, 745) and
            ' TabIndex 66 with the two hidden records above, so three records start at the top of
            ' the right column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 745
            orecord.Description = "Series_Folios"
            orecord.FieldName = "Series_Folios"
            orecord.FieldType = "TEXTO"
            ' Hide = False here and on every later record, apart from TipoHorasExtra, whose block
            ' later overrides its own False.
            orecord.Hide = False
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 66
            orecord.Width = 112
            oCollection.Add(orecord)

            ' From IsCanceled on, the right column steps Coord_Y down by 20 per record: 745, 725,
            ' 705, 685, and so on down to Pais at 25. A record added in between has to take its
            ' own Coord_Y and shift those below it to keep that spacing.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 725
            orecord.Description = "IsCanceled"
            orecord.FieldName = "IsCanceled"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            ' IsCanceled and ComprobanteBookId both get TabIndex 65. Two or more records regularly
            ' share a TabIndex in this list.
            orecord.TabIndex = 65
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 705
            orecord.Description = "ComprobanteBookId"
            orecord.FieldName = "ComprobanteBookId"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 65
            orecord.Width = 112
            oCollection.Add(orecord)

            ' ComprobanteId at Coord_Y 685 is 20 below ComprobanteBookId at 705, the usual step.
            ' Its TabIndex drops by one, to 64.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 685
            orecord.Description = "ComprobanteId"
            orecord.FieldName = "ComprobanteId"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 64
            orecord.Width = 112
            oCollection.Add(orecord)

            ' ConceptoPago is TEXTO with Length 100 and no Letter. Like every text field here, it
            ' has an empty column letter, because only NUMERO fields ever receive one.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 665
            orecord.Description = "ConceptoPago"
            orecord.FieldName = "ConceptoPago"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 63
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 645
            orecord.Description = "ClaveNomina"
            orecord.FieldName = "ClaveNomina"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            ' ClaveNomina allows Length 300, three times the 100 of ConceptoPago above it. It is
            ' the second-largest limit in the right column, after ErrorMessage.
            orecord.Length = 300
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 62
            orecord.Width = 112
            oCollection.Add(orecord)

            ' FormaPago, CondicionesDePago and MetodoPago form a run of three TEXTO fields that
            ' all use Length 40. Only NoInterior, at 30, has a smaller limit.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 625
            orecord.Description = "FormaPago"
            orecord.FieldName = "FormaPago"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 40
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 61
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 605
            orecord.Description = "CondicionesDePago"
            orecord.FieldName = "CondicionesDePago"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 40
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            ' CondicionesDePago repeats FormaPago's TabIndex 61 even though it sits 20 lower, at
            ' Coord_Y 605.
            orecord.TabIndex = 61
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 585
            orecord.Description = "MetodoPago"
            orecord.FieldName = "MetodoPago"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 40
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 60
            orecord.Width = 112
            oCollection.Add(orecord)

            ' ErrorMessage sits at Coord_Y 565, continuing the 20-unit step from MetodoPago at
            ' 585.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 565
            orecord.Description = "ErrorMessage"
            orecord.FieldName = "ErrorMessage"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            ' Length 4000 is the largest limit in the whole list, eight times the 500 given to
            ' OrigenRecurso and OtroPagoConcepto.
            orecord.Length = 4000
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            ' ErrorMessage and NoInterior share TabIndex 59. The next value used is 57, so no
            ' record gets TabIndex 58.
            orecord.TabIndex = 59
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 545
            orecord.Description = "NoInterior"
            orecord.FieldName = "NoInterior"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            ' NoInterior has Length 30, the smallest limit of any record in the method.
            orecord.Length = 30
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 59
            orecord.Width = 112
            oCollection.Add(orecord)

            ' IdBitacora and IdOperation share Coord_Y 525 and TabIndex 57. IdBitacora reads
            ' column S; IdOperation has no column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 525
            orecord.Description = "IdBitacora"
            orecord.FieldName = "IdBitacora"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "S"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 57
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 525
            orecord.Description = "IdOperation"
            orecord.FieldName = "IdOperation"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 57
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Folio is TEXTO with no Letter, so it stays outside the lettered set, just like Serie
            ' further down.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 505
            orecord.Description = "Folio"
            orecord.FieldName = "Folio"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 56
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 485
            orecord.Description = "Procesado"
            orecord.FieldName = "Procesado"
            orecord.FieldType = "NUMERO"
            ' Procesado is the only record given an explicit DefaultValue. Every other record
            ' leaves DefaultValue at whatever CLS_Template_Fields sets when it is constructed.
            orecord.DefaultValue = 0
            orecord.Hide = False
            orecord.Length = 70
            ' Letter R is one step below IdBitacora's S, following the falling sequence: S at 525,
            ' R at 485, Q at 465, P at 365.
            orecord.Letter = "R"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            ' After Procesado at 55 the next value used is 53, so TabIndex 54 is skipped. Total
            ' and TipoRegimen then both take 53.
            orecord.TabIndex = 55
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Total is NUMERO with Letter Q. Every record given a non-empty Letter in this method
            ' is NUMERO, although some NUMERO records, such as IsCanceled and ComprobanteId, have
            ' none.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 465
            orecord.Description = "Total"
            orecord.FieldName = "Total"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "Q"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 53
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoRegimen sits 20 below Total, at Coord_Y 445, but keeps Total's TabIndex 53.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 445
            orecord.Description = "TipoRegimen"
            orecord.FieldName = "TipoRegimen"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 53
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoPercepcion_Deduccion is TEXTO with Length 70. From here down the right column,
            ' every text field uses that same limit.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 425
            orecord.Description = "TipoPercepcion_Deduccion"
            orecord.FieldName = "TipoPercepcion_Deduccion"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 52
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoMovimiento continues the right column at Coord_Y 405 with TabIndex 51. Position
            ' and TabIndex each drop in step here.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 405
            orecord.Description = "TipoMovimiento"
            orecord.FieldName = "TipoMovimiento"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 51
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoJornada sits at Coord_Y 385, TabIndex 50. It has no Letter, like the other text
            ' fields around it.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 385
            orecord.Description = "TipoJornada"
            orecord.FieldName = "TipoJornada"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 50
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 365
            ' TipoIncapacidad is the one NUMERO record among the surrounding Tipo fields, which
            ' are all TEXTO. That is why it alone carries a Letter, P.
            orecord.Description = "TipoIncapacidad"
            orecord.FieldName = "TipoIncapacidad"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "P"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 49
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoHorasExtra holds Coord_Y 345 and TabIndex 48, keeping the 20-unit and one-step
            ' spacing of this stretch.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 345
            orecord.Description = "TipoHorasExtra"
            orecord.FieldName = "TipoHorasExtra"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            ' This second assignment overrides the False set earlier in the block, so
            ' TipoHorasExtra ends hidden. It is the third hidden record, after IsInZalrevik and
            ' Version.
            orecord.Hide = True
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 48
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipodeCambio is NUMERO with Letter N, the next letter after P in the falling
            ' sequence, because O is not used.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 325
            orecord.Description = "TipodeCambio"
            orecord.FieldName = "TipodeCambio"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "N"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 47
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoContrato sits at Coord_Y 305, TabIndex 46, just above the two Sucursal records.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 305
            orecord.Description = "TipoContrato"
            orecord.FieldName = "TipoContrato"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 46
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Sucursal is added twice: here at Coord_Y 285 and in the next block at 265. Both have
            ' the same type, Length and TabIndex 45, so the collection ends up with two records of
            ' the same FieldName and Description. Which of them a lookup by name returns depends
            ' on CLS_Template_Field_Collection.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 285
            orecord.Description = "Sucursal"
            orecord.FieldName = "Sucursal"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 45
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 265
            orecord.Description = "Sucursal"
            orecord.FieldName = "Sucursal"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 45
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Subtotal is NUMERO with Letter M. Its Coord_Y of 245 keeps the 20-unit step even
            ' though the duplicate Sucursal takes a slot above it.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 245
            orecord.Description = "Subtotal"
            orecord.FieldName = "Subtotal"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "M"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 44
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Serie is TEXTO with no Letter and TabIndex 43, placed between Subtotal and the two
            ' salary fields.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 225
            orecord.Description = "Serie"
            orecord.FieldName = "Serie"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 43
            orecord.Width = 112
            oCollection.Add(orecord)

            ' SalarioDiarioIntegrado gets Letter L and SalarioBaseCotApor, next, gets K. These are
            ' the last two letters given out in the right column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 205
            orecord.Description = "SalarioDiarioIntegrado"
            orecord.FieldName = "SalarioDiarioIntegrado"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "L"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 42
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 185
            orecord.Description = "SalarioBaseCotApor"
            orecord.FieldName = "SalarioBaseCotApor"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "K"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 41
            orecord.Width = 112
            oCollection.Add(orecord)

            ' RiesgoPuesto is TEXTO at Coord_Y 165, TabIndex 40. From here to Pais, no
            ' right-column record has a Letter.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 165
            orecord.Description = "RiesgoPuesto"
            orecord.FieldName = "RiesgoPuesto"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 40
            orecord.Width = 112
            oCollection.Add(orecord)

            ' RFC sits at Coord_Y 145, TabIndex 39, one step above RegistroPatronal.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 145
            orecord.Description = "RFC"
            orecord.FieldName = "RFC"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 39
            orecord.Width = 112
            oCollection.Add(orecord)

            ' RegistroPatronal and RfcPatronOrigen, next, share Coord_Y 125 and TabIndex 38.
            ' Referencia then continues at 105, so the 20-unit step resumes after this pair.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 125
            orecord.Description = "RegistroPatronal"
            orecord.FieldName = "RegistroPatronal"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 38
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 125
            orecord.Description = "RfcPatronOrigen"
            orecord.FieldName = "RfcPatronOrigen"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 38
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Referencia sits at Coord_Y 105, TabIndex 37, directly below the pair at 125.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 105
            orecord.Description = "Referencia"
            orecord.FieldName = "Referencia"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 37
            orecord.Width = 112
            oCollection.Add(orecord)

            ' RazonSocial is TEXTO with Length 70 at Coord_Y 85, TabIndex 36.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 85
            orecord.Description = "RazonSocial"
            orecord.FieldName = "RazonSocial"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 36
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Puesto sits at Coord_Y 65, TabIndex 35. Only PeriodicidadPago and Pais remain below
            ' it in the right column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 65
            orecord.Description = "Puesto"
            orecord.FieldName = "Puesto"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 35
            orecord.Width = 112
            oCollection.Add(orecord)

            ' PeriodicidadPago holds Coord_Y 45, TabIndex 34, one step above the bottom of the
            ' column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 45
            orecord.Description = "PeriodicidadPago"
            orecord.FieldName = "PeriodicidadPago"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 34
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Pais closes the right column at Coord_Y 25 with TabIndex 33. From IsCanceled at 725
            ' down to 25 is (725 − 25) / 20 = 35 steps; the shared 125 slot and the extra Sucursal
            ' slot are absorbed within that range.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 300
            orecord.Coord_Y = 25
            orecord.Description = "Pais"
            orecord.FieldName = "Pais"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 33
            orecord.Width = 112
            oCollection.Add(orecord)

            ' NumSeguridadSocial opens the left column at Coord_X 5. It starts at Coord_Y 665,
            ' four 20-unit steps below the right column's 745, and its TabIndex of 32 continues
            ' one below Pais's 33.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 665
            orecord.Description = "NumSeguridadSocial"
            orecord.FieldName = "NumSeguridadSocial"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 32
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 645
            orecord.Description = "NumEmpleado"
            orecord.FieldName = "NumEmpleado"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 31
            orecord.Width = 112
            oCollection.Add(orecord)

            ' NumDiasPagados carries Letter J, the first letter in the left column. It follows K
            ' on SalarioBaseCotApor, so the falling sequence continues across both columns.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 625
            orecord.Description = "NumDiasPagados"
            orecord.FieldName = "NumDiasPagados"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "J"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 30
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 605
            orecord.Description = "NoExterior"
            orecord.FieldName = "NoExterior"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 29
            orecord.Width = 112
            oCollection.Add(orecord)

            ' This block sets no Letter, so NoControl keeps whatever Letter value
            ' CLS_Template_Fields gives a new instance, instead of the explicit empty string the
            ' other unlettered records get. Its Length of 100 is also above the left column's
            ' usual 70.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 585
            orecord.Description = "NoControl"
            orecord.FieldName = "NoControl"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 100
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 28
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 565
            orecord.Description = "Municipio"
            orecord.FieldName = "Municipio"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 27
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 545
            orecord.Description = "Moneda"
            orecord.FieldName = "Moneda"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 26
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 525
            orecord.Description = "Localidad"
            orecord.FieldName = "Localidad"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 25
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 505
            orecord.Description = "IVAImporte"
            orecord.FieldName = "IVAImporte"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "H"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 24
            orecord.Width = 112
            oCollection.Add(orecord)

            ' ImportePagadoHorasExtra through HorasExtra get G, F, E and D in that order. Four
            ' consecutive records each drop one letter and one TabIndex and sit 20 lower on the
            ' page.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 485
            orecord.Description = "ImportePagadoHorasExtra"
            orecord.FieldName = "ImportePagadoHorasExtra"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "G"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 23
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 465
            orecord.Description = "ImporteGravado"
            orecord.FieldName = "ImporteGravado"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "F"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 22
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 445
            orecord.Description = "ImporteExento"
            orecord.FieldName = "ImporteExento"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "E"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 21
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 425
            orecord.Description = "HorasExtra"
            orecord.FieldName = "HorasExtra"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "D"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 20
            orecord.Width = 112
            oCollection.Add(orecord)

            ' FechaPago is the first FECHA record. All five date fields are in the left column
            ' between Coord_Y 405 and 325.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 405
            orecord.Description = "FechaPago"
            orecord.FieldName = "FechaPago"
            orecord.FieldType = "FECHA"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 19
            orecord.Width = 112
            oCollection.Add(orecord)

            ' FechaInicioRelLaboral is added twice: here at Coord_Y 385 with TabIndex 18 and in
            ' the next block at 365 with TabIndex 17. Unlike the two Sucursal records, the pair
            ' differs in TabIndex as well as position.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 385
            orecord.Description = "FechaInicioRelLaboral"
            orecord.FieldName = "FechaInicioRelLaboral"
            orecord.FieldType = "FECHA"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 18
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 365
            orecord.Description = "FechaInicioRelLaboral"
            orecord.FieldName = "FechaInicioRelLaboral"
            orecord.FieldType = "FECHA"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 17
            orecord.Width = 112
            oCollection.Add(orecord)

            ' FechaInicialPago and FechaFinalPago, next, sit at 345 and 325 with TabIndex 16 and
            ' 15, continuing the one-step drop.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 345
            orecord.Description = "FechaInicialPago"
            orecord.FieldName = "FechaInicialPago"
            orecord.FieldType = "FECHA"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 16
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 325
            orecord.Description = "FechaFinalPago"
            orecord.FieldName = "FechaFinalPago"
            orecord.FieldType = "FECHA"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 15
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Estado is TEXTO at Coord_Y 305, TabIndex 14, just above Email.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 305
            orecord.Description = "Estado"
            orecord.FieldName = "Estado"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 14
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 285
            orecord.Description = "Email"
            orecord.FieldName = "Email"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            ' Email is the only record that sets IsEmail. Every other record leaves IsEmail at the
            ' class default.
            orecord.IsEmail = True
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 13
            orecord.Width = 112
            oCollection.Add(orecord)

            ' DiasIncapacidad (Letter C) and DiasHorasExtra (Letter B) share TabIndex 12 even
            ' though they sit at different heights, 265 and 245.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 265
            orecord.Description = "DiasIncapacidad"
            orecord.FieldName = "DiasIncapacidad"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "C"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 12
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 245
            orecord.Description = "DiasHorasExtra"
            orecord.FieldName = "DiasHorasExtra"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = "B"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 12
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 225
            orecord.Description = "DescuentoIncapacidad"
            orecord.FieldName = "DescuentoIncapacidad"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 70
            ' A is the last letter in the falling run that began with S on IdBitacora. From
            ' MontoRecursoPropio on, letters rise again from T.
            orecord.Letter = "A"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 11
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Departamento is TEXTO at Coord_Y 205, TabIndex 10, one step below
            ' DescuentoIncapacidad.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 205
            orecord.Description = "Departamento"
            orecord.FieldName = "Departamento"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 10
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 185
            orecord.Description = "CURP"
            orecord.FieldName = "CURP"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 9
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Concepto takes Length 100 rather than the left column's usual 70, matching
            ' ConceptoPago in the right column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 165
            orecord.Description = "Concepto"
            orecord.FieldName = "Concepto"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 100
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 8
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 145
            orecord.Description = "Colonia"
            orecord.FieldName = "Colonia"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 7
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 125
            orecord.Description = "CodigoPostal"
            orecord.FieldName = "CodigoPostal"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 6
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Clave, CLABE and Calle hold Coord_Y 105, 85 and 65 with TabIndex 5, 4 and 3, each
            ' one step below the last.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 105
            orecord.Description = "Clave"
            orecord.FieldName = "Clave"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 5
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 85
            orecord.Description = "CLABE"
            orecord.FieldName = "CLABE"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 4
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 65
            orecord.Description = "Calle"
            orecord.FieldName = "Calle"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 3
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Banco and CuentaBancaria, next, share position (5, 45) and TabIndex 2, the same kind
            ' of overlap as the pair at 125 in the right column.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 45
            orecord.Description = "Banco"
            orecord.FieldName = "Banco"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 2
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 45
            orecord.Description = "CuentaBancaria"
            orecord.FieldName = "CuentaBancaria"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 2
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Antiguedad is the first record placed at (5, 25) with TabIndex 1. It and every
            ' record added after it share that position and TabIndex, so placement and TabIndex
            ' cannot tell any of them apart.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "Antiguedad"
            orecord.FieldName = "Antiguedad"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            orecord.Length = 70
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoNomina is the first CLAVE record. All CLAVE records in the method use Length 50
            ' and have an empty Letter.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "TipoNomina"
            orecord.FieldName = "TipoNomina"
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "EmisorCurp"
            orecord.FieldName = "EmisorCurp"
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "OrigenRecurso"
            orecord.FieldName = "OrigenRecurso"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            ' OrigenRecurso allows Length 500, ten times the 50 used by most of the records around
            ' it.
            orecord.Length = 500
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "MontoRecursoPropio"
            orecord.FieldName = "MontoRecursoPropio"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' Letter T resumes the column letters after S, which IdBitacora holds. From here they
            ' rise one per lettered record: T, U, V, W, X, Y, Z.
            orecord.Letter = "T"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "Sindicalizado"
            orecord.FieldName = "Sindicalizado"
            ' Sindicalizado, ClaveEntFed and SubRFCLabora are CLAVE records placed back to back,
            ' each with Length 50 and no Letter.
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "ClaveEntFed"
            orecord.FieldName = "ClaveEntFed"
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SubRFCLabora"
            orecord.FieldName = "SubRFCLabora"
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SubPorcentajeTiempo"
            orecord.FieldName = "SubPorcentajeTiempo"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' SubPorcentajeTiempo takes U. The CLAVE records in between take no letter, so the
            ' sequence skips nothing.
            orecord.Letter = "U"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "AccionValorMercado"
            orecord.FieldName = "AccionValorMercado"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "V"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "AccionPrecioAlOtorgarse"
            orecord.FieldName = "AccionPrecioAlOtorgarse"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' AccionPrecioAlOtorgarse takes W, right after AccionValorMercado's V.
            orecord.Letter = "W"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "JubTotalPagado"
            orecord.FieldName = "JubTotalPagado"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "X"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "JubTotalParcialidad"
            orecord.FieldName = "JubTotalParcialidad"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "Y"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "JubMontoDiario"
            orecord.FieldName = "JubMontoDiario"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' Z on JubMontoDiario is the last single-letter column. The next lettered record,
            ' JubIngresoAcumulable, moves on to AA.
            orecord.Letter = "Z"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "JubIngresoAcumulable"
            orecord.FieldName = "JubIngresoAcumulable"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' AA follows Z in the two-letter sequence. From here each lettered record takes the
            ' next pair: AB, AC, and so on, up to AN on the final record.
            orecord.Letter = "AA"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "JubIngresoNoAcumulable"
            orecord.FieldName = "JubIngresoNoAcumulable"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AB"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            ' SepTotalPagado opens a run of five NUMERO records lettered AC to AG in order.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SepTotalPagado"
            orecord.FieldName = "SepTotalPagado"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AC"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SepNumAniosServicio"
            orecord.FieldName = "SepNumAniosServicio"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AD"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SepUltimoSueldoMensOrd"
            orecord.FieldName = "SepUltimoSueldoMensOrd"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AE"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SepIngresoAcumulable"
            orecord.FieldName = "SepIngresoAcumulable"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AF"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "SepIngresoNoAcumulable"
            orecord.FieldName = "SepIngresoNoAcumulable"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AG"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            ' TipoOtroPago and OtroPagoClave, next, are CLAVE records with no Letter, so the
            ' lettered sequence jumps straight from AG to AH on OtroPagoImporte.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "TipoOtroPago"
            orecord.FieldName = "TipoOtroPago"
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "OtroPagoClave"
            orecord.FieldName = "OtroPagoClave"
            orecord.FieldType = "CLAVE"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "OtroPagoConcepto"
            orecord.FieldName = "OtroPagoConcepto"
            orecord.FieldType = "TEXTO"
            orecord.Hide = False
            ' OtroPagoConcepto shares OrigenRecurso's Length of 500, the second-largest limit
            ' after ErrorMessage.
            orecord.Length = 500
            orecord.Letter = ""
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "OtroPagoImporte"
            orecord.FieldName = "OtroPagoImporte"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' OtroPagoImporte takes AH, and OtroPagoSubsidioCausado, next, takes AI.
            orecord.Letter = "AH"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "OtroPagoSubsidioCausado"
            orecord.FieldName = "OtroPagoSubsidioCausado"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AI"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            ' The three Compensacion records take AJ, AK and AL in the order they are added.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "CompensacionSaldoAFavor"
            orecord.FieldName = "CompensacionSaldoAFavor"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AJ"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "CompensacionAnio"
            orecord.FieldName = "CompensacionAnio"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AK"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "CompensacionRemanenteSalFav"
            orecord.FieldName = "CompensacionRemanenteSalFav"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AL"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "DeduccionImporte"
            orecord.FieldName = "DeduccionImporte"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            ' DeduccionImporte takes AM, leaving AN for the final record.
            orecord.Letter = "AM"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            ' ImporteMonetario is the last record added. Its Letter AN is the highest column
            ' letter in the list.
            orecord = New CLS_Template_Fields
            orecord.Coord_X = 5
            orecord.Coord_Y = 25
            orecord.Description = "ImporteMonetario"
            orecord.FieldName = "ImporteMonetario"
            orecord.FieldType = "NUMERO"
            orecord.Hide = False
            orecord.Length = 50
            orecord.Letter = "AN"
            orecord.Read_Only = False
            orecord.SectionType = "E"
            orecord.TabIndex = 1
            orecord.Width = 112
            oCollection.Add(orecord)

            ' Reached only once every block above has run without an exception. The caller gets
            ' back the collection holding every record added here.
            Return oCollection
        Catch ex As Exception
            ' The exception is rethrown as a base Exception that carries only the original
            ' message. Its type, stack trace and inner exception do not reach the caller, so
            ' callers can only catch a plain Exception here.
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region
End Class
End Namespace
