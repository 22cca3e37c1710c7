' Describes the eBook templates of the payment-reception complement as data. Each
' GetTemplateFieldCollection function builds a fresh CLS_Template_Field_Collection of
' CLS_Template_Fields, and each entry gives a field's name, type, screen position, size,
' visibility and editability. GetBookStructure3 and GetBookStructure4 wrap the third and fourth
' collections in a CLS_Template stamped with the class's _Version, then pair it with a
' CLS_BookInfo inside a new CLS_BookStructure. The only class state read is the two book-name
' fields and _Version, and nothing is cached, so every call rebuilds its lists. Every list carries
' a hidden, read-only NUMERO field, OperacionID, documented as the prefactura document number the
' rows belong to.
Imports System.Reflection
Imports System.Xml.Serialization
Imports ClosedXML
Imports MinetraCore
Imports MinetraCore.Business.eBook.Entities
Imports MinetraLogic
Imports LORVAVEX.Comprobantes
Imports LORVAVEX.Comprobantes.Enums
Imports LORVAVEX.Comprobantes.Node
Imports LORVAVEX.Comprobantes.Node.Complemento
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.My.Resources
Imports OracleComand = Oracle.ManagedDataAccess.Client.OracleCommand
Imports OracleDataReader = Oracle.ManagedDataAccess.Client.OracleDataReader
Imports OracleParameter = Oracle.ManagedDataAccess.Client.OracleParameter
Imports LORVAVEX.Comprobantes.Node.Generales
Imports DevExpress.Utils.KeyTools
Imports DevExpress.DataProcessing
Imports LORVAVEX.Comprobantes.Serializar
Imports LORVAVEX.Comprobantes.CoreComprobante
Imports LORVAVEX.Comprobantes.Node.Complemento.Pagos


Namespace BusinessLayer.Complementos

Partial Public Class CLS_RecepcionPagosBAL

#Region "Properties"
    ''' <summary>
    ''' Name of the related-documents book, copied once when the instance is created.
    ''' GetBookStructure3 uses it both as the CLS_BookInfo name and as the template description, so
    ''' those two always agree for one instance.
    ''' </summary>
    Private _BookName3 As String = BookName3
    ''' <summary>
    ''' Name of the tax book, used the same way by GetBookStructure4 for its book name and its
    ''' template description.
    ''' </summary>
    Private _BookName4 As String = BookName4
#End Region

    ''' <summary>
    ''' Builds the 24-field template for the payment level. The first 16 fields, CuentaPago through
    ''' SelloPago, are visible and editable. The last 8, from OperacionID on, are hidden. Coord_Y is
    ''' typed by hand for each field, so reordering or inserting a field means renumbering the
    ''' positions of the fields below it.
    ''' </summary>
    Private Function GetTemplateFieldCollection2() As CLS_Template_Field_Collection
#Region "Logic"

        Try

            Dim objTemplateFieldCollection As New CLS_Template_Field_Collection
            Dim item As New CLS_Template_Fields
            item = New CLS_Template_Fields()
            ' Every field in this file uses Coord_X = 5 and Width = 112, so all fields sit in one
            ' column of one width and only Coord_Y tells them apart on the form.
            item.Coord_X = 5
            item.Coord_Y = 0
            item.Description = "Cuenta Pago"
            item.FieldName = "CuentaPago"
            ' CuentaPago is the only CLAVE field in the file and FechaPago the only FECHA field.
            ' In each list, OperacionID is the only NUMERO field. Every other field is TEXTO,
            ' including amounts such as Monto and TipoCambioP.
            item.FieldType = "CLAVE"
            item.Hide = False
            item.Length = 50
            ' No field in the three lists is flagged mandatory, so none of these templates marks a
            ' value as required.
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            ' The c suffix makes "E"c a Char literal rather than a String. Every field in all
            ' three lists is placed in this same section.
            item.SectionType = "E"c
            ' All 16 visible fields here share TabIndex 1. The hidden fields take distinct indexes
            ' from 29 to 36, one per field, in the order they are added.
            item.TabIndex = 1
            item.Width = 112
            ' Documentation holds the field's help text. For most fields in this file it only
            ' repeats the field name.
            item.Documentation = "Cuenta donde se registrara el pago."
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 20
            item.Description = "FechaPago"
            item.FieldName = "FechaPago"
            item.FieldType = "FECHA"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "Fecha de Pago"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 40
            item.Description = "FormaDePagoP"
            item.FieldName = "FormaDePagoP"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "Forma de PagoP"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 60
            item.Description = "MonedaP"
            item.FieldName = "MonedaP"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "MonedaP"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 80
            item.Description = "TipoCambioP"
            item.FieldName = "TipoCambioP"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "TipoCambioP"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 100
            item.Description = "Monto"
            item.FieldName = "Monto"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "Monto"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 120
            item.Description = "NumOperacion"
            item.FieldName = "NumOperacion"
            item.FieldType = "TEXTO"
            item.Hide = False
            ' Most fields use Length 50. NumOperacion is sized 100, and NomBancoOrdExt further
            ' down is sized 300.
            item.Length = 100
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "NumOperacion"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            ' Coord_Y steps by 20 from CuentaPago at 0 to NumOperacion at 120, then jumps to 160
            ' here. That leaves the 140 row empty, so from this field on a field at index k sits
            ' at 20 * (k + 1) instead of 20 * k.
            item.Coord_Y = 160
            item.Description = "RfcEmisorCtaOrd"
            item.FieldName = "RfcEmisorCtaOrd"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "RfcEmisorCtaOrd"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 180
            item.Description = "NomBancoOrdExt"
            item.FieldName = "NomBancoOrdExt"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 300
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "NomBancoOrdExt"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 200
            item.Description = "CtaOrdenante"
            item.FieldName = "CtaOrdenante"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "CtaOrdenante"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 220
            item.Description = "RfcEmisorCtaBen"
            item.FieldName = "RfcEmisorCtaBen"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "RfcEmisorCtaBen"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 240
            item.Description = "CtaBeneficiario"
            item.FieldName = "CtaBeneficiario"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "CtaBeneficiario"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 260
            item.Description = "TipoCadPago"
            item.FieldName = "TipoCadPago"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "TipoCadPago"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 280
            item.Description = "CertPago"
            item.FieldName = "CertPago"
            item.FieldType = "TEXTO"
            item.Hide = False
            ' CertPago and SelloPago are sized 500, and CadPago between them is the largest field
            ' in the file at 8200.
            item.Length = 500
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "CertPago"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 300
            item.Description = "CadPago"
            item.FieldName = "CadPago"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 8200
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "CadPago"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 320
            item.Description = "SelloPago"
            item.FieldName = "SelloPago"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 500
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "SelloPago"
            objTemplateFieldCollection.Add(item)

            ' From here on every field has Hide = True. OperacionID, RFC, IsGenerated,
            ' ComprobanteId and ComprobanteBookId are also Read_Only. TotalPropina, GranTotalPago
            ' and NoDeControl stay writable even though they are hidden.
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 340
            item.Description = "OperacionID"
            item.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
            item.FieldName = "OperacionID"
            ' OperacionID sets no Length, so it keeps whatever default CLS_Template_Fields
            ' provides. The same holds in the other two lists.
            item.FieldType = "NUMERO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 29
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 360
            item.Description = "RFC"
            item.Documentation = "RFC relacion de factura"
            item.FieldName = "RFC"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 30
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 380
            ' IsGenerated is declared TEXTO, as are ComprobanteId and ComprobanteBookId after it,
            ' so values written to these fields take the same text form as the visible ones.
            item.Description = "IsGenerated"
            item.Documentation = "IsGenerated"
            item.FieldName = "IsGenerated"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 31
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 400
            item.Description = "ComprobanteId"
            item.Documentation = "ComprobanteId"
            item.FieldName = "ComprobanteId"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 32
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 420
            item.Description = "ComprobanteBookId"
            item.Documentation = "ComprobanteBookId"
            item.FieldName = "ComprobanteBookId"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 33
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            ' TotalPropina and GranTotalPago are hidden but not read-only, unlike the identifier
            ' fields just above them.
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 440
            item.Description = "TotalPropina"
            item.FieldName = "TotalPropina"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 34
            item.Width = 112
            item.Documentation = "TotalPropina"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 460
            item.Description = "GranTotalPago"
            item.FieldName = "GranTotalPago"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 35
            item.Width = 112
            item.Documentation = "GranTotalPago"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 480
            item.Description = "NoDeControl"
            item.FieldName = "NoDeControl"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 36
            item.Width = 112
            item.Documentation = "NoDeControl"
            objTemplateFieldCollection.Add(item)

            ' Assigning to the function name sets the return value. Fields appear in the
            ' collection in the order of the Add calls above.
            GetTemplateFieldCollection2 = objTemplateFieldCollection
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception that carries only the original message.
            ' The original exception is not attached as InnerException, unlike in
            ' GetBookStructure3 and GetBookStructure4.
            Throw New Exception(ex.Message)
        End Try

#End Region
    End Function

    ''' <summary>
    ''' Assembles the book for the related-document level. CLS_BookInfo receives a fixed
    ''' description, the _BookName3 name and IsForModule = True. The CLS_Template receives the same
    ''' name, the 16 fields from GetTemplateFieldCollection3 and _Version, and both objects go into
    ''' a new CLS_BookStructure.
    ''' </summary>
    Public Function GetBookStructure3(AssemblyName As String) As CLS_BookStructure
#Region "Logic"
        ' This Nothing default never reaches the caller on failure, because the Catch block always
        ' throws.
        GetBookStructure3 = Nothing
        Try
            Dim _BookInfo As New CLS_BookInfo
            _BookInfo.Description = "Complemento RecepcionPagos DoctoRelacionado"
            _BookInfo.IsForModule = True
            _BookInfo.Name = _BookName3
            ' ModuleName comes from Resources.AssemblyName, while the AssemblyName argument goes
            ' only to the CLS_BookStructure constructor. Nothing here checks that the two values
            ' match.
            _BookInfo.ModuleName = Resources.AssemblyName

            Dim _Template As New CLS_Template

            _Template.Description = _BookName3

            _Template.Fields = GetTemplateFieldCollection3()
            ' GetBookStructure4 stamps its template with the same _Version, so both books carry
            ' one template version.
            _Template.Version = _Version

            ' The description text is passed again as the third constructor argument, duplicating
            ' _BookInfo.Description. Editing one literal without the other makes the two differ.
            GetBookStructure3 = New CLS_BookStructure(AssemblyName, _BookInfo, "Complemento RecepcionPagos DoctoRelacionado", _Template)
        Catch ex As Exception
            ' Failures are rethrown with the method name as a prefix, for example
            ' "GetBookStructure3: " followed by the original message. The original exception is
            ' kept as InnerException.
            Throw New Exception(String.Format("GetBookStructure3: {0}", ex.Message), ex)
        End Try
#End Region
    End Function

    ''' <summary>
    ''' Builds the 16 fields kept for each related document. The ten visible, editable fields run
    ''' from IdDocumento at Coord_Y 20 to ImpSaldoInsoluto at 200, in steps of 20. Six hidden fields
    ''' follow at 220 to 320. This list starts at 20, not at 0 as the payment list does.
    ''' </summary>
    Private Function GetTemplateFieldCollection3() As CLS_Template_Field_Collection
#Region "Logic"

        Try

            Dim objTemplateFieldCollection As New CLS_Template_Field_Collection
            Dim item As New CLS_Template_Fields
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 20
            item.Description = "IdDocumento"
            item.FieldName = "IdDocumento"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "IdDocumento"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 40
            item.Description = "Serie"
            item.FieldName = "Serie"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "Serie"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 60
            item.Description = "Folio"
            item.FieldName = "Folio"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "Folio"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 80
            ' MonedaDR and TipoCambioDR are free TEXTO fields, so the template does not restrict
            ' their values to any set of codes or to numbers.
            item.Description = "MonedaDR"
            item.FieldName = "MonedaDR"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "MonedaDR"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 100
            item.Description = "TipoCambioDR"
            item.FieldName = "TipoCambioDR"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "TipoCambioDR"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 120
            item.Description = "MetodoDePagoDR"
            item.FieldName = "MetodoDePagoDR"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "MetodoDePagoDR"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 140
            item.Description = "NumParcialidad"
            item.FieldName = "NumParcialidad"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "NumParcialidad"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 160
            ' ImpSaldoAnt, ImpPagado and ImpSaldoInsoluto are all TEXTO. The template neither
            ' types them as numbers nor relates one to another.
            item.Description = "ImpSaldoAnt"
            item.FieldName = "ImpSaldoAnt"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "ImpSaldoAnt"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 180
            item.Description = "ImpPagado"
            item.FieldName = "ImpPagado"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "ImpPagado"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 200
            item.Description = "ImpSaldoInsoluto"
            item.FieldName = "ImpSaldoInsoluto"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "ImpSaldoInsoluto"
            objTemplateFieldCollection.Add(item)

            ' OperacionID has the same definition as in the payment list, but sits at Coord_Y 220.
            ' Its TabIndex is 29 in both lists.
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 220
            item.Description = "OperacionID"
            item.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
            item.FieldName = "OperacionID"
            item.FieldType = "NUMERO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 29
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            ' PropinaAnt, PropinaPagada, PropinaInsoluto and GranTotal are hidden, read-only and,
            ' like OperacionID, set no Length.
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 240
            item.Description = "PropinaAnt"
            item.Documentation = "Propina anterior de la factura pagada."
            item.FieldName = "PropinaAnt"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 30
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 260
            item.Description = "PropinaPagada"
            item.Documentation = "Cantidad de propina pagado de la factura pagada."
            item.FieldName = "PropinaPagada"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 31
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 280
            item.Description = "PropinaInsoluto"
            item.Documentation = "Saldo de la propina de la factura pagada."
            item.FieldName = "PropinaInsoluto"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            ' PropinaInsoluto reuses TabIndex 31, the same value as PropinaPagada, so the two
            ' fields cannot be ordered by tab index alone.
            item.TabIndex = 31
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 300
            item.Description = "GranTotal"
            item.Documentation = "GranTotal de la factura pagada."
            item.FieldName = "GranTotal"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 32
            item.Width = 112
            objTemplateFieldCollection.Add(item)

            ' ObjetoImpDR is the only field in this list whose Description, "Objeto impuesto",
            ' differs from its FieldName. It is hidden but left editable, with TabIndex 36.
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 320
            item.Description = "Objeto impuesto"
            item.Documentation = "El pago del documento relacionado es objeto o no de impuesto."
            item.FieldName = "ObjetoImpDR"
            item.FieldType = "TEXTO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 36
            item.Width = 112
            objTemplateFieldCollection.Add(item)
            ' The result holds the fields in the order added: the ten visible ones, then
            ' OperacionID and the hidden tip and total fields.
            GetTemplateFieldCollection3 = objTemplateFieldCollection
        Catch ex As Exception
            ' As in the payment list, the rethrow keeps only the message and drops the original
            ' exception.
            Throw New Exception(ex.Message)
        End Try

#End Region
    End Function

    ''' <summary>
    ''' Assembles the tax book. It mirrors GetBookStructure3, using _BookName4 and its own
    ''' description text for the CLS_BookInfo and the constructor, and the fields from
    ''' GetTemplateFieldCollection4.
    ''' </summary>
    Public Function GetBookStructure4(AssemblyName As String) As CLS_BookStructure
#Region "Logic"
        GetBookStructure4 = Nothing
        Try
            Dim _BookInfo As New CLS_BookInfo
            _BookInfo.Description = "Complemento RecepcionPagos Impuestos"
            _BookInfo.IsForModule = True
            _BookInfo.Name = _BookName4
            ' ModuleName again comes from Resources.AssemblyName rather than from the AssemblyName
            ' parameter, which only reaches the CLS_BookStructure constructor.
            _BookInfo.ModuleName = Resources.AssemblyName

            Dim _Template As New CLS_Template

            _Template.Description = _BookName4

            ' Only the three fields built by GetTemplateFieldCollection4 go into this template.
            _Template.Fields = GetTemplateFieldCollection4()
            _Template.Version = _Version

            GetBookStructure4 = New CLS_BookStructure(AssemblyName, _BookInfo, "Complemento RecepcionPagos Impuestos", _Template)
        Catch ex As Exception
            ' Failures carry the "GetBookStructure4: " prefix, with the original exception
            ' attached as InnerException.
            Throw New Exception(String.Format("GetBookStructure4: {0}", ex.Message), ex)
        End Try
#End Region
    End Function

    ''' <summary>
    ''' Builds the smallest list. The two visible tax totals sit at Coord_Y 20 and 40, and the
    ''' hidden OperacionID link field sits at 60.
    ''' </summary>
    Private Function GetTemplateFieldCollection4() As CLS_Template_Field_Collection
#Region "Logic"

        Try

            Dim objTemplateFieldCollection As New CLS_Template_Field_Collection
            Dim item As New CLS_Template_Fields
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 20
            item.Description = "TotalImpuestosRetenidos"
            item.FieldName = "TotalImpuestosRetenidos"
            ' Both totals are editable TEXTO fields. This template holds only metadata, so nothing
            ' here derives them from the related documents' amounts.
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "TotalImpuestosRetenidos"
            objTemplateFieldCollection.Add(item)

            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 40
            item.Description = "TotalImpuestosTrasladados"
            item.FieldName = "TotalImpuestosTrasladados"
            item.FieldType = "TEXTO"
            item.Hide = False
            item.Length = 50
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = False
            item.SectionType = "E"c
            item.TabIndex = 1
            item.Width = 112
            item.Documentation = "TotalImpuestosTrasladados"
            objTemplateFieldCollection.Add(item)

            ' OperacionID is repeated with the same type, flags and TabIndex 29 as in the other
            ' two lists. All three books therefore share the field that relates their rows to one
            ' prefactura document.
            item = New CLS_Template_Fields()
            item.Coord_X = 5
            item.Coord_Y = 60
            item.Description = "OperacionID"
            item.Documentation = "Numero de documento de la prefactura con la cual se relaciona esta información del complemento."
            item.FieldName = "OperacionID"
            item.FieldType = "NUMERO"
            item.Hide = True
            item.isMandatory = False
            item.Letter = ""
            item.Read_Only = True
            item.SectionType = "E"c
            item.TabIndex = 29
            item.Width = 112
            objTemplateFieldCollection.Add(item)


            ' The returned collection always holds exactly these three fields, in this order.
            GetTemplateFieldCollection4 = objTemplateFieldCollection
        Catch ex As Exception
            ' An error here is rethrown with its message only. GetBookStructure4 then wraps it
            ' again with its own prefix.
            Throw New Exception(ex.Message)
        End Try

#End Region
    End Function

End Class

End Namespace
