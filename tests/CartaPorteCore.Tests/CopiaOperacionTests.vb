' Two tests each create a database of their own, point the framework's shared configuration at it,
' build the books they need with CLS_Book.CreateBook and fill them with Functions.InsertinBook.
' The first installs the copy procedure, runs it on an operation whose header carries an RFC, a
' set IsGenerated flag and a UUID plus two detail rows, and compares the copy's header and details
' with the source, which must keep its own rows. The second links a voucher book to an operation
' through numeric OperationBookId and OperationId fields and checks that GetInvoiceFromCartaPorte
' returns every detail row of that operation. The Rows helper reads any table by NUM_DOC through a
' bound @Id parameter.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

''' <summary>
''' A new pre-invoice from the operation of an issued voucher: the procedure CLS_ComprobanteCartaPorte_BAL creates
''' (usp_CopyOperation), run as CopyAndCreateOperationFromCartaPorte runs it, against the SQL Server stand-in; and the
''' voucher with its operation as sending it to Facturak reads them (CLS_InterfaseFacturak_DAL).
''' </summary>
Public Class CopiaOperacionTests
    <Fact>
    Public Sub CopyOperation_CopiesHeaderAndDetailsWithoutTheIssuedVoucher()
        ' A GUID in N format is only hex digits, so the name can be spliced into CREATE DATABASE
        ' without quoting, and no two runs share a database.
        Dim name As String = "CartaPorte_" & Guid.NewGuid().ToString("N")
        ' The database is created from master because the target does not exist yet; Server ends
        ' with an empty Initial Catalog, so appending a name selects that catalogue.
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Dim cs = Server & name
        ' GLOBAL.CONFIG is one global shared by every test in the assembly, which is why parallel
        ' runs are disabled; it is pointed at this database before any book is built.
        LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        ' Section type E fields are read back below from the header table and D fields from the
        ' detail table.
        Dim fields As New CLS_Template_Field_Collection From {
            New CLS_Template_Fields With {.FieldName = "RFC", .FieldType = "TEXTO", .SectionType = "E"c},
            New CLS_Template_Fields With {.FieldName = "IsGenerated", .FieldType = "SINO", .SectionType = "E"c},
            New CLS_Template_Fields With {.FieldName = "UUID", .FieldType = "TEXTO", .SectionType = "E"c},
            New CLS_Template_Fields With {.FieldName = "Descripcion", .FieldType = "TEXTO", .SectionType = "D"c},
            New CLS_Template_Fields With {.FieldName = "Cantidad", .FieldType = "NUMERO", .SectionType = "D"c}}
        Dim bookId = New CLS_Book(cs).CreateBook(New CLS_BookStructure("Facturak", New CLS_BookInfo With {.Name = "eFact_SA01", .Description = "Operaciones"}, "Operaciones",
                                                                     New CLS_Template With {.Description = "eFact_SA01", .Fields = fields}))
        ' Each call builds a fresh list of field values for one detail row, so the two rows handed
        ' to InsertinBook share no objects.
        Dim renglon = Function(d As String, c As String) New List(Of CLS_FieldValues) From {New CLS_FieldValues("Descripcion", d, ModEnums.FieldType.Texto), New CLS_FieldValues("Cantidad", c, ModEnums.FieldType.Numero)}
        ' The source header is marked generated and carries a UUID, the state the copy must not
        ' inherit.
        Dim id = Functions.InsertinBook("eFact_SA01", New List(Of CLS_FieldValues) From {New CLS_FieldValues("RFC", "AAA010101AAA", ModEnums.FieldType.Texto),
            New CLS_FieldValues("IsGenerated", "1", ModEnums.FieldType.Numero), New CLS_FieldValues("UUID", "6F1C2A34-0000-4000-8000-000000000001", ModEnums.FieldType.Texto)},
            New List(Of List(Of CLS_FieldValues)) From {renglon("Flete", "2"), renglon("Maniobra", "1")}, cs)

        ' The procedure has to exist in this new database before it can be called by name.
        Call New CartaPorteCore.BusinessLayer.CLS_ComprobanteCartaPorte_BAL With {.ConnectionString = cs}.CreateProcedure_CopyOperation()
        Dim resultado = SqlHelper.GetTableFromStoredProcedure("usp_CopyOperation", New Hashtable From {{"@OperacionBookId", bookId}, {"@OperacionId", id}, {"@Usr", "CAPTURA"}}, cs, 900)

        ' The first column of the first returned row is read as the number of the new document.
        Dim nuevo = CInt(resultado.Rows(0)(0))
        ' The database holds one operation only, so the copy is expected to take the next number,
        ' id + 1.
        Assert.Equal(id + 1, nuevo)
        Dim maestra As New CLS_MAESTRA With {.ConnectionString = cs}
        ' GetHeaderTableName resolves the physical header table behind the book name; Single fails
        ' if zero or several headers match.
        Dim copia = Rows("select * from " & maestra.GetHeaderTableName("eFact_SA01") & " where NUM_DOC = @Id", cs, nuevo).Single()
        Assert.Equal("AAA010101AAA", copia("RFC"))
        Assert.Equal("CAPTURA", copia("USUARIO"))
        ' The copy starts not generated and without UUID, while USUARIO takes the @Usr value,
        ' CAPTURA.
        Assert.Equal(0, CInt(copia("IsGenerated")))
        Assert.True(IsDBNull(copia("UUID")))
        Dim renglones = Rows("select * from " & maestra.GetDetailTableName("eFact_SA01") & " where NUM_DOC = @Id order by RENGLON", cs, nuevo)
        ' Ordering by RENGLON checks that the rows keep the source order, Flete before Maniobra.
        Assert.Equal({"Flete", "Maniobra"}, renglones.Select(Function(r) CStr(r("Descripcion"))))
        ' Cantidad, inserted from the strings 2 and 1 as a number, is expected back as 2.0 and
        ' 1.0.
        Assert.Equal({2.0, 1.0}, renglones.Select(Function(r) CDbl(r("Cantidad"))))
        ' The source operation still has both of its detail rows after the copy.
        Assert.Equal(2, Rows("select * from " & maestra.GetDetailTableName("eFact_SA01") & " where NUM_DOC = @Id", cs, id).Count)
    End Sub

    <Fact>
    Public Sub GetInvoiceFromCartaPorte_ReadsEveryDetailRowOfTheVouchersOperation()
        Dim name As String = "CartaPorte_" & Guid.NewGuid().ToString("N")
        Using cn As New SqlConnection(Server & "master"), cmd As New SqlCommand("CREATE DATABASE " & name, cn)
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
        Dim cs = Server & name
        LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 With {.SystemConnectionString = cs}
        Dim operacion As New CLS_Template_Field_Collection From {
            New CLS_Template_Fields With {.FieldName = "RFC", .FieldType = "TEXTO", .SectionType = "E"c},
            New CLS_Template_Fields With {.FieldName = "Descripcion", .FieldType = "TEXTO", .SectionType = "D"c}}
        Dim operacionBookId = New CLS_Book(cs).CreateBook(New CLS_BookStructure("Facturak", New CLS_BookInfo With {.Name = "eFact_SA01", .Description = "Operaciones"}, "Operaciones",
                                                                              New CLS_Template With {.Description = "eFact_SA01", .Fields = operacion}))
        Dim renglon = Function(d As String) New List(Of CLS_FieldValues) From {New CLS_FieldValues("Descripcion", d, ModEnums.FieldType.Texto)}
        Dim operacionId = Functions.InsertinBook("eFact_SA01", New List(Of CLS_FieldValues) From {New CLS_FieldValues("RFC", "AAA010101AAA", ModEnums.FieldType.Texto)},
            New List(Of List(Of CLS_FieldValues)) From {renglon("Flete"), renglon("Maniobra")}, cs)
        Dim comprobante As New CLS_Template_Field_Collection From {
            New CLS_Template_Fields With {.FieldName = "OperationBookId", .FieldType = "NUMERO", .SectionType = "E"c},
            New CLS_Template_Fields With {.FieldName = "OperationId", .FieldType = "NUMERO", .SectionType = "E"c}}
        ' The voucher book lives in the same database; its header holds only the ids of the
        ' operation it came from.
        Dim comprobanteBookId = New CLS_Book(cs).CreateBook(New CLS_BookStructure("CartaPorte", New CLS_BookInfo With {.Name = "CP_Cfds202405", .Description = "Comprobantes"}, "Comprobantes",
                                                                                New CLS_Template With {.Description = "CP_Cfds202405", .Fields = comprobante}))
        ' The voucher stores the operation's book id and document id, the link the read below
        ' follows; Nothing gives it no detail rows.
        Dim comprobanteId = Functions.InsertinBook("CP_Cfds202405", New List(Of CLS_FieldValues) From {New CLS_FieldValues("OperationBookId", CStr(operacionBookId), ModEnums.FieldType.Numero),
            New CLS_FieldValues("OperationId", CStr(operacionId), ModEnums.FieldType.Numero)}, Nothing, cs)

        Dim ds = New CartaPorteCore.DataLayer.CLS_InterfaseFacturak_DAL().GetInvoiceFromCartaPorte(comprobanteBookId, comprobanteId)

        ' Table 2 of the returned set holds the detail rows; they are sorted before comparing,
        ' since the check is on which rows come back, not their order.
        Assert.Equal({"Flete", "Maniobra"}, ds.Tables(2).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Descripcion"))).OrderBy(Function(d) d))
    End Sub

    Private Shared Function Rows(sql As String, cs As String, id As Integer) As List(Of DataRow)
        Using da As New SqlDataAdapter(sql, cs)
            da.SelectCommand.Parameters.AddWithValue("@Id", id)
            Dim t As New DataTable
            da.Fill(t)
            Return t.Rows.Cast(Of DataRow).ToList()
        End Using
    End Function
End Class
