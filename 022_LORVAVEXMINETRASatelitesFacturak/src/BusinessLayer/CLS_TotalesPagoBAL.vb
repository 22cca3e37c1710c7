' Business layer for the book of payment totals. It describes an eBook template of thirteen
' numeric header fields and forwards save and lookup calls to a CLS_TotalesDAL created in the
' constructor. The ConnectionString property reads and writes straight through to that DAL, so
' setting it before Save or a Get method sends those calls to that database. Save chooses Update
' or Insert from the entity's Id. Each Get and Save method wraps a failure in a new Exception
' whose message is prefixed with the method name.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Namespace BusinessLayer
Public Class CLS_TotalesPagoBAL
    ''' <summary>
    ''' This field is assigned only in New. The ConnectionString property and every data call
    ''' therefore work on this one DAL object.
    ''' </summary>
    Private TotalesDAL As CLS_TotalesDAL
    ''' <summary>
    ''' The property has no backing field. The value lives in the DAL, so until it is set it is
    ''' whatever the DAL holds.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return TotalesDAL.ConnectionString
        End Get
        Set(value As String)
            TotalesDAL.ConnectionString = value
        End Set
    End Property
    Public Const TemplateVersion As String = "1.0.0.0"
    Public Const BookName As String = "eFact_TotalesPago"

    Public Sub New()
        TotalesDAL = New CLS_TotalesDAL()
    End Sub

    ''' <summary>
    ''' The book info sets only name, description and status. Folios and LastUser keep whatever
    ''' CLS_BookInfo starts them with.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
    Try
      Dim Info As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {
         .Name = BookName,
         .Description = "Almacena la información del monto total de los pagos.",
         .Status = 0
      }

      Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template With {
         .Version = TemplateVersion,
         .Description = BookName,
         .Fields = GetTemplateFields()
      }

      ' The literal "Book" is passed as the structure's description.
      Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, Info, "Book", Template)
    Catch ex As Exception
      Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message))
    End Try
  End Function

  ''' <summary>
  ''' Every field sits at X = 5 with width 112. Y rises by 20 from 26 to 266, TabIndex rises by 4
  ''' from 4 to 52, and Letter runs A through M in the same order. To insert a field in the middle,
  ''' shift every later field's Y, TabIndex and Letter. For example, a new field after BookId would
  ''' take Y 66, tab 12 and letter C.
  ''' </summary>
  Public Function GetTemplateFields() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
    Try
      Dim tfc = New Lorvavex.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()

      ' All thirteen fields are NUMERO and set ActualizaChecka to True, the two Id fields
      ' included.
      Dim tf = New Lorvavex.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "OperacionId",
         .Description = "Id de operación",
         .Letter = "A",
         .Coord_X = 5,
         .Coord_Y = 26,
         .Width = 112,
         .TabIndex = 4,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "BookId",
         .Description = "Book Id",
         .Letter = "B",
         .Coord_X = 5,
         .Coord_Y = 46,
         .Width = 112,
         .TabIndex = 8,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalRetencionesIVA",
         .Description = "Total retenciones IVA",
         .Letter = "C",
         .Coord_X = 5,
         .Coord_Y = 66,
         .Width = 112,
         .TabIndex = 12,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalRetencionesISR",
         .Description = "Total retenciones ISR",
         .Letter = "D",
         .Coord_X = 5,
         .Coord_Y = 86,
         .Width = 112,
         .TabIndex = 16,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalRetencionesIEPS",
         .Description = "Total retenciones IEPS",
         .Letter = "E",
         .Coord_X = 5,
         .Coord_Y = 106,
         .Width = 112,
         .TabIndex = 20,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      ' The traslado totals come as base and impuesto fields for rates 16, 8 and 0. An extra
      ' exempt field exists only on the base side.
      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosBaseIVA16",
         .Description = "Total traslado base IVA 16",
         .Letter = "F",
         .Coord_X = 5,
         .Coord_Y = 126,
         .Width = 112,
         .TabIndex = 24,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosBaseIVA8",
         .Description = "Total traslados base IVA 8",
         .Letter = "G",
         .Coord_X = 5,
         .Coord_Y = 146,
         .Width = 112,
         .TabIndex = 28,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosBaseIVA0",
         .Description = "Total traslados base IVA 0",
         .Letter = "H",
         .Coord_X = 5,
         .Coord_Y = 166,
         .Width = 112,
         .TabIndex = 32,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosBaseIVAExento",
         .Description = "Total traslados base IVA Excento",
         .Letter = "I",
         .Coord_X = 5,
         .Coord_Y = 186,
         .Width = 112,
         .TabIndex = 36,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosImpuestoIVA16",
         .Description = "Total traslados impuesto IVA 16",
         .Letter = "J",
         .Coord_X = 5,
         .Coord_Y = 206,
         .Width = 112,
         .TabIndex = 40,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosImpuestoIVA8",
         .Description = "Total traslados impuesto IVA 8",
         .Letter = "K",
         .Coord_X = 5,
         .Coord_Y = 226,
         .Width = 112,
         .TabIndex = 44,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "TotalTrasladosImpuestoIVA0",
         .Description = "Total traslados impuesto IVA 0",
         .Letter = "L",
         .Coord_X = 5,
         .Coord_Y = 246,
         .Width = 112,
         .TabIndex = 48,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      ' MontoTotalPagos is the last field, at Y 266, tab 52, letter M. A field appended after it
      ' would continue with Y 286, tab 56 and letter N.
      tf = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields() With {
         .SectionType = "E",
         .FieldType = "NUMERO",
         .FieldName = "MontoTotalPagos",
         .Description = "Monto total pagos",
         .Letter = "M",
         .Coord_X = 5,
         .Coord_Y = 266,
         .Width = 112,
         .TabIndex = 52,
         .ActualizaChecka = True
      }
      tfc.Add(tf)

      Return tfc
    Catch ex As Exception
      Throw New Exception(String.Format("GetTemplateFields: {0}", ex.Message))
    End Try
  End Function

  Public Function Save(TotalesInfo As CLS_TotalesPagoInfo) As Integer
    Try
      ' An Id above zero is treated as an existing record and updated. Zero or a negative Id goes
      ' to Insert. Either way, the DAL's integer result is returned as is.
      If TotalesInfo.Id > 0 Then
        Return TotalesDAL.Update(TotalesInfo)
      Else
        Return TotalesDAL.Insert(TotalesInfo)
      End If
    Catch ex As Exception
      Throw New Exception(String.Format("Save : {0}", ex.Message))
    End Try
  End Function

  Public Function GetEntityObject(Id As Long) As CLS_TotalesPagoInfo
    Try
      Return TotalesDAL.GetEntityObject(Id)
    Catch ex As Exception
      Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
    End Try
  End Function

  ''' <summary>
  ''' Looks a record up by operation id rather than by its own Id. What comes back when nothing
  ''' matches is decided by the DAL.
  ''' </summary>
  Public Function GetEntityObjectByOperationId(OperationId As Long) As CLS_TotalesPagoInfo
    Try
      Return TotalesDAL.GetEntityObjectByOperationId(OperationId)
    Catch ex As Exception
      Throw New Exception(String.Format("GetEntityObjectByOperationId: {0}", ex.Message))
    End Try
  End Function

  Public Function GetEntityObjects() As List(Of CLS_TotalesPagoInfo)
    Try
      ' The DAL's list is returned without filtering or copying here.
      Return TotalesDAL.GetEntityObjects()
    Catch ex As Exception
      Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
    End Try
  End Function
End Class
End Namespace
