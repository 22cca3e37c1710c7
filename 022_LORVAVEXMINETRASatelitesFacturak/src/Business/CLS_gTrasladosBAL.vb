' Lays out and writes the transferred-tax rows of imported CFDI. TypeModule chooses the physical
' book through NameBook, so it must be set before GetBookStructure or Save. Both methods read it
' on every call, so changing it between them splits the layout and the rows across books.
' GetBookStructure builds a fixed six-field header layout by hand, and Save turns one
' CLS_gTrasladosInfo into field values and then inserts or updates it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports FN = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gTrasladosInfo.DataBaseFieldName

Namespace Business
    ''' <summary>
    ''' Impuestos trasladados de los comprobantes importados: one row per tax of a CFDI, in book gTraslados (Zalrevik) or vTraslados (ValidaNET), as TypeModule says
    ''' (the same split as CLS_TrasladosLocalesBAL).
    ''' </summary>
    Public Class CLS_gTrasladosBAL
        Public Const BookName As String = "gTraslados"
        ''' <summary>
        ''' If left unset it holds the enum's first member, ValidaNET, so NameBook answers
        ''' vTraslados unless the caller picks Zalrevik.
        ''' </summary>
        Public Property TypeModule As TypeSystem

        Public Enum TypeSystem
            ValidaNET
            Zalrevik
        End Enum

        Public Function NameBook() As String
            Return If(TypeModule = TypeSystem.Zalrevik, BookName, "vTraslados")
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Folios start at 1, and the header table takes the same name as the book, whichever
            ' of the two names NameBook returns.
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = NameBook(), .HeaderTableName = NameBook(), .IsForModule = True, .Description = "Impuestos trasladados de los comprobantes importados"}
            ' Each entry is field name, template type and label. TipoFactor is text, while tasa
            ' and importe are numbers.
            Dim defs = {({FN.IdComprobante, "NUMERO", "Comprobante"}), ({FN.Clave_Impuesto, "TEXTO", "Clave del impuesto"}), ({FN.impuesto, "TEXTO", "Impuesto"}), ({FN.TipoFactor, "TEXTO", "Tipo factor"}), ({FN.tasa, "NUMERO", "Tasa o cuota"}), ({FN.importe, "NUMERO", "Importe"})}
            Dim fields As New CLS_Template_Field_Collection
            ' Each field is 50 long and sits in section E, stacked 25 units down: the six fields
            ' land at Y 5, 30, 55, 80, 105 and 130 with TabIndex 0 to 5.
            For i As Integer = 0 To defs.Length - 1
                fields.Add(New CLS_Template_Fields With {.FieldName = defs(i)(0), .FieldType = defs(i)(1), .Description = defs(i)(2), .Documentation = defs(i)(2),
                    .Length = 50, .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = NameBook(), .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>Stores the tax row (new when its Id is 0) in the module's book; returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_gTrasladosInfo, Optional ByVal ConnectionStringDB As String = "") As Integer
            Dim values As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(FN.IdComprobante, Info.IdComprobante, ModEnums.FieldType._Number),
                New CLS_FieldValues(FN.Clave_Impuesto, Info.Clave_Impuesto, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.impuesto, Info.impuesto, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.TipoFactor, Info.TipoFactor, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.tasa, Info.tasa, ModEnums.FieldType._Number),
                New CLS_FieldValues(FN.importe, Info.importe, ModEnums.FieldType._Number)}
            ' Only an Id above 0 updates. An Id of 0 or below inserts a new row, and the returned
            ' Id is written back into Info, so saving the same object again updates that row.
            If Info.Id > 0 Then
                Functions.UpdateinBook(NameBook(), values, Nothing, Info.Id, ConnectionStringDB)
            Else
                Info.Id = Functions.InsertinBook(NameBook(), values, Nothing, ConnectionStringDB)
            End If
            Return Info.Id
        End Function
    End Class
End Namespace
