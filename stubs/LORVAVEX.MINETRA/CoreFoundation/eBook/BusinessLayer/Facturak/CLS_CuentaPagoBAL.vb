' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_CuentaPagoBAL: the
' accounts payments are received in (the book eFact_CuentaPago: Clave, Descripcion, Banco, Cuenta), with their help table.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
    Public Class CLS_CuentaPagoBAL
        Public Const BookName As String = "eFact_CuentaPago"
        Public Property ConnectionString As String = ""

        ''' <summary>The book of the payment accounts for the assembly to create.</summary>
        Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
            Dim tpl As New CLS_Template With {.Description = BookName, .Version = "1"}
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Clave", .Description = "Clave", .Length = 50, .Letter = "A", .isMandatory = True, .isKeyField = True})
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Descripcion", .Description = "Descripción", .Length = 250, .Letter = "B", .TabIndex = 1})
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Banco", .Description = "Banco", .Length = 100, .Letter = "C", .TabIndex = 2})
            tpl.Fields.Add(New CLS_Template_Fields With {.FieldName = "Cuenta", .Description = "Cuenta", .Length = 50, .Letter = "D", .TabIndex = 3})
            Return New CLS_BookStructure(assemblyName, New CLS_BookInfo With {.Name = BookName, .Description = "Cuentas de pago"}, "Cuentas de pago", tpl)
        End Function

        ''' <summary>Adds the default account (cash, EFECTIVO) when the book has none.</summary>
        Public Sub GetDefaultData()
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return
            If CInt(Scalar(String.Format("select count(*) from {0} where NUM_DOC > 0", tbl), ConnectionString)) > 0 Then Return
            eBOOK.DataLayer.Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {New CLS_FieldValues("Clave", "EFECTIVO"), New CLS_FieldValues("Descripcion", "Efectivo")}, Nothing, ConnectionString)
        End Sub

        ''' <summary>The accounts as a help table: NUM_DOC, Clave, Descripcion, then Clave again (the value stored).</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return Nothing
            Return Table(String.Format("select NUM_DOC, Clave, Descripcion, Clave as CuentaPago from {0} where NUM_DOC > 0 order by Clave", tbl), ConnectionString)
        End Function
    End Class
End Namespace
