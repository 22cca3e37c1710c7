' Builds the Retencion and Traslado book definitions for the RecepcionPagos complement, as part of
' the CLS_RecepcionPagosBAL partial class. Each public GetBookStructure method fills a
' CLS_BookInfo, gets its template fields from a private builder, stamps the class-wide _Version,
' and wraps the result in a CLS_BookStructure. The two pairs of methods do not depend on each
' other and can be called in any order. They share only _Version, and each uses its own book name
' held in _BookName5 or _BookName6. A failure in a field builder reaches callers as an exception
' whose message is prefixed with the public method's name.
Option Explicit On
Option Infer Off

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer.Complementos
   Partial Public Class CLS_RecepcionPagosBAL


#Region "Retencion"

      ''' <summary>
      ''' Set from BookName5 when the instance is created, and used for both the book name and the
      ''' template description, so the two carry the same value.
      ''' </summary>
      Private _BookName5 As String = BookName5

      Private _BookName6 As String = BookName6

      ''' <summary>
      ''' The AssemblyName parameter goes only to the CLS_BookStructure constructor, while
      ''' ModuleName is read from My.Resources.AssemblyName, so the two can differ. Any failure is
      ''' rethrown with the original as InnerException: a field-builder error with message X reaches
      ''' the caller as "GetBookStructure5: X".
      ''' </summary>
      Public Function GetBookStructure5(ByVal AssemblyName As String) As CLS_BookStructure
         Dim TemplateComplementoRecepcionPagosRetencion As CLS_BookStructure = Nothing
         Try
            Dim BookInfo As New CLS_BookInfo
            BookInfo.Description = "Complemento RecepcionPagos Retencion"
            BookInfo.IsForModule = True
            BookInfo.Name = _BookName5
            BookInfo.ModuleName = My.Resources.AssemblyName


            Dim Template As New CLS_Template
            Template.Description = _BookName5
            ' The builder creates a new collection on every call, so separate book structures
            ' never share field objects.
            Template.Fields = GetTemplateFieldCollection5()
            ' _Version is the same class-wide value that the Traslado book stamps on its template.
            Template.Version = _Version

            ' Creamos el objeto del book libre.
            TemplateComplementoRecepcionPagosRetencion = New CLS_BookStructure(AssemblyName, BookInfo, "Complemento RecepcionPagos Retencion", Template)
         Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure5: {0}", ex.Message), ex)
         End Try
         Return TemplateComplementoRecepcionPagosRetencion
      End Function

      ''' <summary>
      ''' Builds six header fields in section "E", all 112 wide, stacked at X=5 with Y rising by 20
      ''' from 20 to 120. The catch builds a new exception from the message alone, which
      ''' GetBookStructure5 then prefixes with its own name.
      ''' </summary>
      Private Function GetTemplateFieldCollection5() As CLS_Template_Field_Collection
         Dim dt_header_fields As New CLS_Template_Field_Collection
         Try
            Dim _fld As CLS_Template_Fields
            _fld = New CLS_Template_Fields
            _fld = New CLS_Template_Fields

            _fld.Coord_X = 5
            _fld.Coord_Y = 20
            _fld.Description = "Impuesto"
            _fld.FieldName = "Impuesto"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            ' Impuesto and Importe both use TabIndex 1, while the later fields use 29 through 32.
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.Documentation = "Impuesto"
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 40
            _fld.Description = "Importe"
            _fld.FieldName = "Importe"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.Documentation = "Importe"
            dt_header_fields.Add(_fld)

            ' Per its Documentation, OperacionID holds the document number of the related
            ' pre-invoice. It is hidden and read-only, so users neither see nor edit it.
            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 60
            _fld.Description = "OperacionID"
            _fld.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
            _fld.FieldName = "OperacionID"
            _fld.FieldType = "NUMERO"
            _fld.Hide = True
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = True
            _fld.SectionType = "E"
            _fld.TabIndex = 29
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            ' Like OperacionID, Base, TipoFactor and TasaOCuota leave Length unset, so they keep
            ' whatever value CLS_Template_Fields starts with.
            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 80
            _fld.Description = "Base"
            _fld.Documentation = "Base"
            _fld.FieldName = "Base"
            _fld.FieldType = "NUMERO"
            _fld.Hide = False
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 30
            _fld.Width = 112
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 100
            _fld.Description = "Tipo Factor"
            _fld.Documentation = "Tipo Factor"
            _fld.FieldName = "TipoFactor"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 31
            _fld.Width = 112
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 120
            _fld.Description = "Tasa o cuota"
            _fld.Documentation = "Tasa o cuota"
            _fld.FieldName = "TasaOCuota"
            _fld.FieldType = "NUMERO"
            _fld.Hide = False
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 32
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            Return dt_header_fields

         Catch ex As Exception
            Throw New Exception(ex.Message)
         End Try
      End Function


#End Region

#Region "Traslado"
      ''' <summary>
      ''' Built the same way as GetBookStructure5, but with _BookName6, the Traslado description and
      ''' GetTemplateFieldCollection6. Errors reach the caller as "GetBookStructure6:
      ''' &lt;message&gt;" with the original kept as InnerException.
      ''' </summary>
      Public Function GetBookStructure6(ByVal AssemblyName As String) As CLS_BookStructure
         Dim TemplateComplementoRecepcionPagosTraslado As CLS_BookStructure = Nothing
         Try
            Dim BookInfo As New CLS_BookInfo
            BookInfo.Description = "Complemento RecepcionPagos Traslado"
            BookInfo.IsForModule = True
            BookInfo.Name = _BookName6
            BookInfo.ModuleName = My.Resources.AssemblyName


            Dim Template As New CLS_Template
            Template.Description = _BookName6
            Template.Fields = GetTemplateFieldCollection6()
            Template.Version = _Version

            ' Creamos el objeto del book libre.
            TemplateComplementoRecepcionPagosTraslado = New CLS_BookStructure(AssemblyName, BookInfo, "Complemento RecepcionPagos Traslado", Template)
         Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure6: {0}", ex.Message), ex)
         End Try
         Return TemplateComplementoRecepcionPagosTraslado
      End Function

      ''' <summary>
      ''' Uses the same six field names as the Retencion template, in a different order. The four
      ''' TEXTO fields come first at Y=20 to 80, each with Length 50 and TabIndex 1. The hidden
      ''' OperacionID follows at Y=100 and Base at Y=120.
      ''' </summary>
      Private Function GetTemplateFieldCollection6() As CLS_Template_Field_Collection
         Dim dt_header_fields As New CLS_Template_Field_Collection
         Try
            Dim _fld As CLS_Template_Fields
            _fld = New CLS_Template_Fields
            _fld = New CLS_Template_Fields

            _fld.Coord_X = 5
            _fld.Coord_Y = 20
            _fld.Description = "Impuesto"
            _fld.FieldName = "Impuesto"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.Documentation = "Impuesto"
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 40
            _fld.Description = "TipoFactor"
            _fld.FieldName = "TipoFactor"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.Documentation = "TipoFactor"
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 60
            _fld.Description = "TasaOCuota"
            _fld.FieldName = "TasaOCuota"
            ' TasaOCuota is TEXTO in this template, whereas the Retencion template declares it
            ' NUMERO.
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.Documentation = "TasaOCuota"
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 80
            _fld.Description = "Importe"
            _fld.FieldName = "Importe"
            _fld.FieldType = "TEXTO"
            _fld.Hide = False
            _fld.Length = 50
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 1
            _fld.Width = 112
            _fld.Documentation = "Importe"
            dt_header_fields.Add(_fld)

            ' This is the hidden, read-only link to the pre-invoice, with the same TabIndex 29 it
            ' has in the Retencion template.
            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 100
            _fld.Description = "OperacionID"
            _fld.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
            _fld.FieldName = "OperacionID"
            _fld.FieldType = "NUMERO"
            _fld.Hide = True
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = True
            _fld.SectionType = "E"
            _fld.TabIndex = 29
            _fld.Width = 112
            dt_header_fields.Add(_fld)


            _fld = New CLS_Template_Fields
            _fld.Coord_X = 5
            _fld.Coord_Y = 120
            _fld.Description = "Base"
            _fld.Documentation = "Base"
            _fld.FieldName = "Base"
            _fld.FieldType = "NUMERO"
            _fld.Hide = False
            _fld.isMandatory = False
            _fld.Letter = ""
            _fld.Read_Only = False
            _fld.SectionType = "E"
            _fld.TabIndex = 30
            _fld.Width = 112
            dt_header_fields.Add(_fld)

            Return dt_header_fields

         Catch ex As Exception
            ' Only the message is kept here, and GetBookStructure6 adds its own prefix on top of
            ' it.
            Throw New Exception(ex.Message)
         End Try
      End Function


#End Region


   End Class
End Namespace
