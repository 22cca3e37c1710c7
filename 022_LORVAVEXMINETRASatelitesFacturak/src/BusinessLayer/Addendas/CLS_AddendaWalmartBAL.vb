' Builds the layout of the Walmart addenda book. Its name is taken from the data-access class, so
' both layers address the same book. GetFieldCollectionStructure produces the fields, and
' GetBookStructure wraps them in an active book info and a template. The addenda is tied to its
' prefactura through the hidden OperacionId field.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Addenda

Namespace BusinessLayer.Addendas
    ''' <summary>
    ''' Defines the Walmart addenda book (eFact_AddendaWalmart): the hidden link to the operation and the
    ''' delivery point (EntregarA key, name and address), all in section "E".
    ''' </summary>
    Public Class CLS_AddendaWalmartBAL
        Public Const BookName As String = DataLayer.Addendas.CLS_AddendaWalmartDAO.BookName

        Public Shared Function GetFieldCollectionStructure() As eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim oRet As New eBook.BusinessLayer.CLS_Template_Field_Collection
            ' The link field sits apart at X 305, is hidden and optional, and takes TabIndex 0,
            ' ahead of every visible field.
            oRet.Add(New eBook.BusinessLayer.CLS_Template_Fields With {.Coord_X = 305, .Coord_Y = 5, .Description = "Id Operacion",
                .Documentation = "En este campo se guarda el id de la prefactura a la cual está ligada esta addenda.",
                .FieldName = CLS_AddendaWalmartInfo.FieldName.OperacionId, .FieldType = "NUMERO", .isMandatory = False, .Hide = True,
                .Length = 50, .Letter = "A", .Read_Only = False, .SectionType = "E", .TabIndex = 0})
            Dim fields As String()() = {
                ({CLS_AddendaWalmartInfo.FieldName.EntregarAClave, "Clave Entregar A"}), ({CLS_AddendaWalmartInfo.FieldName.EntregarANombre, "Nombre"}),
                ({CLS_AddendaWalmartInfo.FieldName.EntregarACalle, "Calle"}), ({CLS_AddendaWalmartInfo.FieldName.EntregarANoExterior, "No. Exterior"}),
                ({CLS_AddendaWalmartInfo.FieldName.EntregarAColonia, "Colonia"}), ({CLS_AddendaWalmartInfo.FieldName.EntregarACiudad, "Ciudad"}),
                ({CLS_AddendaWalmartInfo.FieldName.EntregarAEstado, "Estado"}), ({CLS_AddendaWalmartInfo.FieldName.EntregarACP, "Código Postal"})}
            ' The eight delivery fields stack 20 units apart at X 5 (Y 5 to 145) with TabIndex 10,
            ' 15 and so on up to 45. Only the first, the EntregarA key, is mandatory. Each
            ' documentation line is the field's label followed by a fixed sentence, for example
            ' "Calle del punto de entrega de Walmart.".
            For i As Integer = 0 To fields.Length - 1
                oRet.Add(New eBook.BusinessLayer.CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5 + 20 * i, .Description = fields(i)(1),
                    .Documentation = String.Format("{0} del punto de entrega de Walmart.", fields(i)(1)), .FieldName = fields(i)(0),
                    .FieldType = "TEXTO", .isMandatory = (i = 0), .Length = 250, .Letter = "", .Read_Only = False, .SectionType = "E",
                    .TabIndex = 10 + 5 * i, .Width = 300})
            Next
            Return oRet
        End Function

        ''' <summary>An active book with folios from 1, the last user taken from the logged-in session.</summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            ' Any failure while building is printed to the console and rethrown as a new
            ' Exception. Its message starts with this method's name and carries only the original
            ' message text.
            Try
                ' Folios start at 1, and the last user is read from the logged-in session. A
                ' missing session ends in the wrapped exception below.
                Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1,
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login, .Name = BookName, .Description = "Addenda Walmart",
                    .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.ACTIVO}
                Dim oTemplate As New eBook.BusinessLayer.CLS_Template With {.Description = BookName, .Fields = GetFieldCollectionStructure()}
                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, "Book para almacenar la información de la addenda de Walmart.", oTemplate)
            Catch ex As Exception
                Dim sMsg As String = String.Format("CLS_AddendaWalmartBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(sMsg)
                Throw New Exception(sMsg)
            End Try
        End Function
    End Class
End Namespace
