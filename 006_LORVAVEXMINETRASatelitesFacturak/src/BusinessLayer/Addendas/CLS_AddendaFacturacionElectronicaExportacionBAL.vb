' Defines the fields and book for an export invoicing addenda, following the same two-function
' pattern. GetFieldCollectionStructure returns four editable text fields, three of them mandatory.
' GetBookStructure wraps those fields with Active book metadata named by a modEFacturaV4 constant.
' Both functions log failures to the console and rethrow a plain Exception whose prefix reads
' CLS_AddendaBAL, not this class's name.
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

    Public Class CLS_AddendaFacturacionElectronicaExportacionBAL
        Inherits CLS_AddendaBAL


        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim ListFields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

                Dim t7 As New eBook.BusinessLayer.CLS_Template_Fields


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' Incoterms and TipoOperacion both use TabIndex 10. Letter is an empty string for
                ' every field in this list.
                t7.Coord_X = 5
                t7.Coord_Y = 25
                t7.DefaultValue = ""
                t7.Description = "Incoterms :"
                t7.Documentation = "Atributo requerido para expresar obligaciones de entrega del vendedor en todo el mundo."
                t7.FieldName = "Incoterms"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 3
                t7.Letter = ""
                t7.Read_Only = False
                t7.Hide = False
                t7.SectionType = "E"

                t7.TabIndex = 10
                t7.Width = 300
                ListFields.Add(t7)


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                t7.Coord_X = 5
                t7.Coord_Y = 45
                ' TipoOperacion starts as "NORMAL", six characters within its Length of 15.
                t7.DefaultValue = "NORMAL"
                t7.Description = "Tipo de Operación :"
                t7.Documentation = "Atributo requerido para expresar el motivo de exportación para el que se emitirá el CFDI."
                t7.FieldName = "TipoOperacion"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 15
                t7.Letter = ""
                t7.Read_Only = False
                t7.Hide = False
                t7.SectionType = "E"

                t7.TabIndex = 10
                t7.Width = 300
                ListFields.Add(t7)

                '---------destino


                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' Coord_Y jumps here from 45 to 85, so one 20-unit row stays empty between
                ' TipoOperacion and this field.
                t7.Coord_X = 5
                t7.Coord_Y = 85
                t7.DefaultValue = ""
                t7.Description = "Domicilio Fiscal Receptor :"
                t7.Documentation = "Clave del Domicilio Fiscal del Receptor Cliente"
                ' The FieldName is spelled with an accented "ó", unlike CodigoPostaLugarExpedicion
                ' below, so any lookup by field name must match it exactly. This is the only
                ' optional field, and Hide is not set on it.
                t7.FieldName = "LugarExpedición"
                t7.FieldType = "TEXTO"
                t7.isMandatory = False
                t7.Length = 5
                t7.Letter = ""
                t7.Read_Only = False
                t7.SectionType = "E"

                t7.TabIndex = 30
                t7.Width = 300
                ListFields.Add(t7)

                t7 = New eBook.BusinessLayer.CLS_Template_Fields

                ' This field is mandatory, with DefaultValue "0" and Length 5. It has TabIndex 0,
                ' the lowest in the list even though it is added last, and leaves Width unset.
                t7.Coord_X = 5
                t7.Coord_Y = 105
                t7.DefaultValue = "0"
                t7.Description = "Código postal del Lugar de Expedición"
                t7.Documentation = "Lugar de Expedición"
                t7.FieldName = "CodigoPostaLugarExpedicion"
                t7.FieldType = "TEXTO"
                t7.isMandatory = True
                t7.Length = 5
                t7.Letter = ""
                t7.Read_Only = False
                t7.Hide = False
                t7.SectionType = "E"

                t7.TabIndex = 0
                ListFields.Add(t7)


                Return ListFields

            Catch ex As Exception

                ' Any failure is logged and rethrown as a new Exception without the original as
                ' its inner exception. Logs show the prefix CLS_AddendaBAL.GetFieldCollection.
                Dim S As String = $"CLS_AddendaBAL.GetFieldCollection: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)

            End Try

        End Function

        ''' <summary>
        ''' Assembles the book from a fresh field list. BookInfo's Name and the template's
        ''' Description share the same module constant.
        ''' </summary>
        Public Shared Function GetBookStructure(AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Try

                Dim BookDescription As String = $"Book para almacenar la información de la addenda Fact Elect Exportacion Profact"
                Dim BookInfo = New eBook.EntityObjects.CLS_BookInfo
                ' Both folios start at 1, LastUser comes from the global gUsuario, and the status
                ' is Active.
                BookInfo.ActualFolio = 1
                BookInfo.InitialFolio = 1
                BookInfo.LastUser = gUsuario.Login
                BookInfo.Name = modEFacturaV4.FACTURACIONELECTRONICAEXPORTACION_BOOKNAME
                BookInfo.Description = $"Addenda Fact Elect Exportacion"
                BookInfo.Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Active

                Dim T = New eBook.BusinessLayer.CLS_Template
                T.Description = modEFacturaV4.FACTURACIONELECTRONICAEXPORTACION_BOOKNAME
                T.Fields = GetFieldCollectionStructure()

                Dim Bal As New eBook.BusinessLayer.CLS_BookStructure(
                                                                AssemblyName,
                                                                BookInfo, BookDescription,
                                                                T)

                Return Bal

            Catch ex As Exception
                ' Failures from the nested field-list call arrive already prefixed, so the final
                ' message carries both prefixes.
                Dim S As String = $"CLS_AddendaBAL.GetBookStructure: {ex.Message}"
                Console.WriteLine(S)
                Throw New Exception(S)
            End Try

        End Function

    End Class

End Namespace
