' Builds the eBook definitions for the RecepcionPagos complement. GetBookStructure3 and
' GetBookStructure4 each fill a CLS_BookInfo and a CLS_Template and wrap them in a
' CLS_BookStructure. They take the template's fields from GetTemplateFieldCollection3 or
' GetTemplateFieldCollection4, and GetTemplateFieldCollection2 builds a further list the same way.
' Each field list is made in blocks: a fresh CLS_Template_Fields is filled in a With block and
' added to a new CLS_Template_Field_Collection, so block order is field order; visible fields come
' first with TabIndex 1 and hidden fields follow with TabIndex 29 or higher. Both structures share
' the class's _Version field, field-builder failures come back as plain Exceptions holding only
' the message, and the structure builders prefix that message with their own name. Option Strict
' Off permits implicit narrowing conversions and late binding throughout this file.
Option Strict Off

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Foundation.BusinessLogic
Imports LORVAVEX.MINETRA.Foundation.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CFDI.Entities
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.DataObjects

Namespace BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' Builds a 24-field list in fixed block order and reads no argument or shared state, so
        ''' every call returns an equivalent new collection. The first 16 blocks are visible,
        ''' editable fields with TabIndex 1, from CuentaPago through SelloPago. The last 8 are
        ''' hidden, with TabIndex 29 through 36: OperacionID, RFC, IsGenerated, ComprobanteId,
        ''' ComprobanteBookId, TotalPropina, GranTotalPago and NoDeControl.
        ''' </summary>
        Private Function GetTemplateFieldCollection2() As CLS_Template_Field_Collection

            Try

                ' Created on each call, so the returned list is never shared with an earlier
                ' caller and fields do not pile up across calls.
                Dim objTemplateFieldCollection As New CLS_Template_Field_Collection

                ' One variable serves every field; the next line and each later block point it at
                ' a new instance before any property is set, so this first instance never receives
                ' values.
                Dim objTemplateFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                ' CuentaPago is the only CLAVE field in the file. Its Description "Cuenta Pago" is
                ' one of only two Descriptions in the file that differ from the FieldName; the
                ' other is ObjetoImpDR.
                With objTemplateFields
                    .Coord_X = 5
                    ' Coord_X is 5 for every field in the file, so the fields form a single
                    ' column. Coord_Y starts at 0 here and grows by 20 per block, e.g. FechaPago
                    ' at 20 and FormaDePagoP at 40, up to NumOperacion at 120.
                    .Coord_Y = 0
                    .Description = "Cuenta Pago"
                    .FieldName = "CuentaPago"
                    .FieldType = "CLAVE"
                    .Hide = False
                    ' Most fields use Length 50. The exceptions in this collection are
                    ' NumOperacion (100), NomBancoOrdExt (300), CertPago and SelloPago (500) and
                    ' CadPago (8200), and OperacionID, which leaves Length unassigned.
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    ' Every field built in this file uses SectionType "E" and Width 112, so all
                    ' three collections share one section code and one control width.
                    .SectionType = "E"
                    ' Every visible field in the file shares TabIndex 1; only the hidden fields
                    ' lower down get distinct higher values.
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Cuenta donde se registrara el pago."
                    ' Add runs last inside the With block, after every property is assigned, so
                    ' the collection receives a fully configured field.
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                ' A fresh instance per block means an entry already added cannot be changed by the
                ' next block's assignments, whatever the collection does with the object it
                ' receives.
                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "FechaPago"
                    .FieldName = "FechaPago"
                    ' FECHA appears only here in the whole file; the other visible fields of this
                    ' collection are TEXTO, apart from CuentaPago.
                    .FieldType = "FECHA"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Fecha de Pago"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "FormaDePagoP"
                    .FieldName = "FormaDePagoP"
                    ' FormaDePagoP and the visible fields after it use TEXTO with Length 50 unless
                    ' a different Length is set in their own block.
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Forma de PagoP"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "MonedaP"
                    .FieldName = "MonedaP"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "MonedaP"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "TipoCambioP"
                    .FieldName = "TipoCambioP"
                    ' TipoCambioP, and Monto in the next block, are typed TEXTO rather than
                    ' NUMERO, so the template does not declare these amounts numeric; in this file
                    ' NUMERO is used only for OperacionID.
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoCambioP"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "Monto"
                    .FieldName = "Monto"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Monto"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "NumOperacion"
                    .FieldName = "NumOperacion"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' NumOperacion is the only field in the file with Length 100.
                    .Length = 100
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "NumOperacion"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    ' Coord_Y moves from 120 to 160 at this block rather than to 140. From here it
                    ' again grows by 20 per block, up to 480 for NoDeControl.
                    .Coord_Y = 160
                    .Description = "RfcEmisorCtaOrd"
                    .FieldName = "RfcEmisorCtaOrd"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "RfcEmisorCtaOrd"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 180
                    .Description = "NomBancoOrdExt"
                    .FieldName = "NomBancoOrdExt"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' NomBancoOrdExt gets Length 300, the only field in the file with that length.
                    .Length = 300
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "NomBancoOrdExt"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 200
                    .Description = "CtaOrdenante"
                    .FieldName = "CtaOrdenante"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CtaOrdenante"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 220
                    .Description = "RfcEmisorCtaBen"
                    .FieldName = "RfcEmisorCtaBen"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "RfcEmisorCtaBen"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 240
                    .Description = "CtaBeneficiario"
                    .FieldName = "CtaBeneficiario"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CtaBeneficiario"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 260
                    .Description = "TipoCadPago"
                    .FieldName = "TipoCadPago"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoCadPago"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 280
                    .Description = "CertPago"
                    .FieldName = "CertPago"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' CertPago, like SelloPago further down, gets Length 500.
                    .Length = 500
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CertPago"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 300
                    .Description = "CadPago"
                    .FieldName = "CadPago"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' 8200 is the largest Length in the file and is set only for CadPago.
                    .Length = 8200
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "CadPago"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 320
                    .Description = "SelloPago"
                    .FieldName = "SelloPago"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 500
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "SelloPago"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                ' OperacionID opens the hidden part of this collection. It is hidden, read-only
                ' and typed NUMERO, and since Length is not assigned it keeps whatever value a new
                ' CLS_Template_Fields starts with. The same definition, Documentation text
                ' included, appears in the other two collections in this file.
                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 340
                    .Description = "OperacionID"
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = "OperacionID"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    ' The hidden fields here number their TabIndex consecutively from 29 to 36,
                    ' apart from the TabIndex 1 shared by the visible fields.
                    .TabIndex = 29
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 360
                    .Description = "RFC"
                    .Documentation = "RFC relacion de factura"
                    .FieldName = "RFC"
                    .FieldType = "TEXTO"
                    ' RFC, IsGenerated, ComprobanteId and ComprobanteBookId are hidden and
                    ' read-only like OperacionID, but each one sets Length 50 and is typed TEXTO.
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 380
                    .Description = "IsGenerated"
                    .Documentation = "IsGenerated"
                    .FieldName = "IsGenerated"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 31
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 400
                    .Description = "ComprobanteId"
                    .Documentation = "ComprobanteId"
                    .FieldName = "ComprobanteId"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 32
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 420
                    .Description = "ComprobanteBookId"
                    .Documentation = "ComprobanteBookId"
                    .FieldName = "ComprobanteBookId"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 33
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 440
                    .Description = "TotalPropina"
                    .FieldName = "TotalPropina"
                    .FieldType = "TEXTO"
                    ' TotalPropina, GranTotalPago and NoDeControl are hidden but keep Read_Only
                    ' False, unlike the five hidden fields before them.
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 34
                    .Width = 112
                    .Documentation = "TotalPropina"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 460
                    .Description = "GranTotalPago"
                    .FieldName = "GranTotalPago"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                    .Width = 112
                    .Documentation = "GranTotalPago"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 480
                    .Description = "NoDeControl"
                    .FieldName = "NoDeControl"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                    .Width = 112
                    .Documentation = "NoDeControl"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                ' Reached only when every block ran without an exception; the collection then
                ' holds all 24 fields in block order.
                Return objTemplateFieldCollection

            Catch ex As Exception

                ' Any failure is rethrown as a plain Exception carrying only the message text, so
                ' a caller sees the type Exception and that message.
                Throw New Exception(ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Builds the DoctoRelacionado book. It describes the book in a CLS_BookInfo, puts the
        ''' fields from GetTemplateFieldCollection3 into a CLS_Template and passes both, with
        ''' AssemblyName and a description text, to the CLS_BookStructure constructor. Every object
        ''' is created anew on each call. The method returns only after the constructor succeeds,
        ''' because every failure is rethrown.
        ''' </summary>
        Public Function GetBookStructure3(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            ' Declared outside the Try so that the Return after End Try can reach it; Nothing
            ' never reaches a caller, because the Catch always throws.
            Dim objBookStructure As CLS_BookStructure = Nothing

            Try

                Dim objBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                With objBookInfo
                    .Description = "Complemento RecepcionPagos DoctoRelacionado"
                    .IsForModule = True
                    ' _BookName3 names the book here and is also the template's Description below,
                    ' so changing that field changes both values together.
                    .Name = _BookName3
                    ' ModuleName comes from the resource string AssemblyName, not from the
                    ' AssemblyName parameter; the parameter goes only to the CLS_BookStructure
                    ' constructor, and the two values are independent.
                    .ModuleName = My.Resources.AssemblyName
                    'Nota: no se agrega el ProjectName ni el Collaboration
                End With

                Dim objTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template

                With objTemplate
                    .Description = _BookName3
                    ' Fields come from a fresh GetTemplateFieldCollection3 call, so this template
                    ' gets its own collection that no earlier structure shares.
                    .Fields = GetTemplateFieldCollection3()
                    ' _Version is also used by GetBookStructure4, so both templates carry the same
                    ' version value.
                    .Version = _Version
                End With

                ' The description literal repeats the text given to BookInfo.Description above.
                ' The two are written separately, so editing one leaves the other unchanged.
                objBookStructure = New CLS_BookStructure(AssemblyName, objBookInfo, "Complemento RecepcionPagos DoctoRelacionado", objTemplate)

            Catch ex As Exception
                ' Wraps any failure with the method name and keeps the caught exception as
                ' InnerException; e.g. a field-builder message X reaches the caller as
                ' "GetBookStructure3: X".
                Throw New Exception(String.Format("GetBookStructure3: {0}", ex.Message), ex)
            End Try

            ' Reached only after a successful build, so the value returned here is the newly
            ' constructed structure.
            Return objBookStructure
        End Function

        ''' <summary>
        ''' Builds the 16 fields of the DoctoRelacionado book with the same block pattern as the
        ''' other builders. Ten visible, editable TEXTO fields run from IdDocumento to
        ''' ImpSaldoInsoluto, followed by six hidden fields; five of those are read-only. Coord_Y
        ''' starts at 20 here rather than 0 and grows by 20 per block up to 320 for ObjetoImpDR.
        ''' </summary>
        Private Function GetTemplateFieldCollection3() As CLS_Template_Field_Collection

            Try

                Dim objTemplateFieldCollection As New CLS_Template_Field_Collection

                Dim objTemplateFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                '---------------------------------------------------------------------Empieza Pagos DoctoRelacionado
                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "IdDocumento"
                    .FieldName = "IdDocumento"
                    .FieldType = "TEXTO"
                    .Hide = False
                    ' Every visible field in this collection uses Length 50 and TabIndex 1.
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "IdDocumento"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "Serie"
                    .FieldName = "Serie"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Serie"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 60
                    .Description = "Folio"
                    .FieldName = "Folio"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "Folio"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Description = "MonedaDR"
                    .FieldName = "MonedaDR"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "MonedaDR"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 100
                    .Description = "TipoCambioDR"
                    .FieldName = "TipoCambioDR"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TipoCambioDR"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Description = "MetodoDePagoDR"
                    .FieldName = "MetodoDePagoDR"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "MetodoDePagoDR"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 140
                    ' NumParcialidad is typed TEXTO like every other visible field here, so the
                    ' template declares no numeric type for the instalment number.
                    .Description = "NumParcialidad"
                    .FieldName = "NumParcialidad"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "NumParcialidad"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 160
                    ' ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto come in that order, which is
                    ' both their order in the returned collection and, at Coord_Y 160, 180 and
                    ' 200, their top-to-bottom order in the layout.
                    .Description = "ImpSaldoAnt"
                    .FieldName = "ImpSaldoAnt"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "ImpSaldoAnt"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 180
                    .Description = "ImpPagado"
                    .FieldName = "ImpPagado"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "ImpPagado"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 200
                    .Description = "ImpSaldoInsoluto"
                    .FieldName = "ImpSaldoInsoluto"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "ImpSaldoInsoluto"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 220
                    ' The same OperacionID definition as in GetTemplateFieldCollection2: hidden,
                    ' read-only, NUMERO, TabIndex 29, with no Length assigned.
                    .Description = "OperacionID"
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = "OperacionID"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 240
                    ' PropinaAnt, PropinaPagada, PropinaInsoluto and GranTotal are hidden and
                    ' read-only and, like OperacionID, leave Length unassigned.
                    .Description = "PropinaAnt"
                    .Documentation = "Propina anterior de la factura pagada."
                    .FieldName = "PropinaAnt"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 260
                    .Description = "PropinaPagada"
                    .Documentation = "Cantidad de propina pagado de la factura pagada."
                    .FieldName = "PropinaPagada"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 31
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 280
                    .Description = "PropinaInsoluto"
                    .Documentation = "Saldo de la propina de la factura pagada."
                    .FieldName = "PropinaInsoluto"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    ' PropinaInsoluto takes TabIndex 31, the same value as PropinaPagada, and
                    ' GranTotal then takes 32, so the hidden TabIndex values in this collection
                    ' are 29, 30, 31, 31, 32 and 36.
                    .TabIndex = 31
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 300
                    .Description = "GranTotal"
                    .Documentation = "GranTotal de la factura pagada."
                    .FieldName = "GranTotal"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 32
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 320
                    ' Description and FieldName differ here ("Objeto impuesto" vs ObjetoImpDR).
                    ' They are set independently, so renaming one leaves the other as it is.
                    .Description = "Objeto impuesto"
                    .Documentation = "El pago del documento relacionado es objeto o no de impuesto."
                    .FieldName = "ObjetoImpDR"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    ' ObjetoImpDR is the only hidden field in this collection with Read_Only
                    ' False.
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                '---------------------------------------------------------------------Termina Pagos DoctoRelacionado

                Return objTemplateFieldCollection

            Catch ex As Exception

                ' A failure is rethrown as a plain Exception holding only the message, which
                ' GetBookStructure3 then prefixes with "GetBookStructure3: ".
                Throw New Exception(ex.Message)

            End Try
        End Function


        ''' <summary>
        ''' Follows the same steps as GetBookStructure3 for the Impuestos book. It fills BookInfo
        ''' and the template, gives the template a fresh collection from GetTemplateFieldCollection4
        ''' and passes everything, with AssemblyName, to CLS_BookStructure.
        ''' </summary>
        Public Function GetBookStructure4(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim objBookStructure As CLS_BookStructure = Nothing

            Try

                Dim objBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo

                With objBookInfo
                    .Description = "Complemento RecepcionPagos Impuestos"
                    .IsForModule = True
                    ' _BookName4 again serves as both BookInfo.Name and the template's
                    ' Description.
                    .Name = _BookName4
                    .ModuleName = My.Resources.AssemblyName
                    'Nota: no se agrega el ProjectName ni el Collaboration
                End With

                Dim objTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template

                With objTemplate
                    .Description = _BookName4
                    .Fields = GetTemplateFieldCollection4()
                    .Version = _Version
                End With

                ' This literal matches BookInfo.Description above; it has to be edited together
                ' with that text to keep the two equal.
                objBookStructure = New CLS_BookStructure(AssemblyName, objBookInfo, "Complemento RecepcionPagos Impuestos", objTemplate)

            Catch ex As Exception
                ' A failure reaches the caller as "GetBookStructure4: " followed by the caught
                ' message, with the caught exception as InnerException.
                Throw New Exception(String.Format("GetBookStructure4: {0}", ex.Message), ex)
            End Try

            Return objBookStructure
        End Function

        ''' <summary>
        ''' Builds the three fields of the Impuestos book: two visible TEXTO totals at Coord_Y 20
        ''' and 40, then the hidden OperacionID at 60. Every call returns a new collection.
        ''' </summary>
        Private Function GetTemplateFieldCollection4() As CLS_Template_Field_Collection

            Try

                Dim objTemplateFieldCollection As New CLS_Template_Field_Collection

                Dim objTemplateFields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                ' Both totals use TEXTO, Length 50 and TabIndex 1, the same settings as the
                ' visible fields in the other collections.
                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 20
                    .Description = "TotalImpuestosRetenidos"
                    .FieldName = "TotalImpuestosRetenidos"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TotalImpuestosRetenidos"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 40
                    .Description = "TotalImpuestosTrasladados"
                    .FieldName = "TotalImpuestosTrasladados"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 1
                    .Width = 112
                    .Documentation = "TotalImpuestosTrasladados"
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                objTemplateFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                With objTemplateFields
                    .Coord_X = 5
                    .Coord_Y = 60
                    ' The same OperacionID definition as the other two collections, so all three
                    ' field lists built in this file carry a hidden, read-only NUMERO field named
                    ' OperacionID.
                    .Description = "OperacionID"
                    .Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
                    .FieldName = "OperacionID"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .isMandatory = False
                    .Letter = ""
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 29
                    .Width = 112
                    objTemplateFieldCollection.Add(objTemplateFields)
                End With

                Return objTemplateFieldCollection

            Catch ex As Exception

                ' Rethrown with only the message, which GetBookStructure4 then prefixes with
                ' "GetBookStructure4: ".
                Throw New Exception(ex.Message)

            End Try
        End Function


    End Class

End Namespace
