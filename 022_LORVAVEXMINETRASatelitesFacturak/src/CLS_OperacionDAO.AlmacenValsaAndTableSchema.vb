' Keeps a book's detail table and its field definition records in step with a fixed set of
' columns. It also reads empty header and detail schemas, finds the highest control number of a
' series, and writes payment status or stamp data into a book record. CheckFieldDetailsToAlmacen
' reads the current detail schema and registers any missing field definition record, then adds
' every missing column in a single ALTER TABLE. The two schema readers look up a book id in
' dbCONF_BLOQ, turn it into a table name through CLS_MAESTRA and select no rows from that table.
' The update methods build CLS_FieldValues lists and pass them to
' eBOOK.DataLayer.Functions.UpdateinBook, keyed by book id and record id.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Handles eight fixed detail fields in the same way: four varchar(50) text fields and four
    ''' float numeric fields. For each one it may append a column definition to Campos and may
    ''' insert a field definition record. The two checks are independent, so a field can get a
    ''' definition record even when its column already exists, and the reverse.
    ''' </summary>
    Private Function CheckFieldDetailsToAlmacen(ByVal BookName As String, ByVal TemplateId As Integer) As Integer

        ' Collects the definitions of missing columns as a comma-separated list, which becomes the
        ' body of the final ALTER TABLE.
        Dim Campos As String = ""

        Dim TableSchema As DataTable = MOD_Funciones.GetDetailsTableSchema(BookName)

        ' Nothing at all happens, neither records nor ALTER, when the schema is missing or has no
        ' columns, or when TemplateId is zero or negative.
        If Not TableSchema Is Nothing AndAlso TableSchema.Columns.Count > 0 AndAlso TemplateId > 0 Then

            Dim aNombre As String
            Dim aDefinicion As String
            Dim aComentarios As String

            aNombre = "Grupo"
            aDefinicion = "[" & aNombre & "] varchar(50)"
            aComentarios = ""
            ' The leading comma is added only when Campos already holds something. For example, if
            ' Grupo and Laboratorio are both missing, Campos ends as "[Grupo] varchar(50),
            ' [Laboratorio] varchar(50)".
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            ' A text field's definition record is matched by name, template (Cve_Doc) and section
            ' "D". A new record is inserted only when the lookup returns nothing, so an existing
            ' match is never duplicated.
            Dim aField As New CLS_DOC_GRL01() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            Dim DGRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(aField)

            If DGRL01 Is Nothing OrElse DGRL01.Length = 0 Then
                ' Grupo is registered with O_Dato "0", Idx_Tab 24 and Width 110. The other three
                ' text fields use O_Dato "1", Idx_Tab 12 and Width 400. All four are hidden and
                ' are not keys.
                Dim aFieldToInsert = New CLS_DOC_GRL01() With
                        {.C_Dato = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Gen = "Grupo",
                         .Documentacion = aComentarios,
                         .Idx_Tab = 24, .Llave = "No", .Nombre = aNombre, .O_Dato = "0", .Oculto = "Si", .Plantilla = TemplateId, .Tab_Bng = 0,
                         .Tipo_Sec = "D", .Width = 110}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            ' The same two-part check is repeated for Laboratorio, then Obsequio and Ubicacion.
            ' Only the name and the values of the inserted record change.
            aNombre = "Laboratorio"
            aDefinicion = "[" & aNombre & "] varchar(50)"
            aComentarios = ""
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            aField = New CLS_DOC_GRL01() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            DGRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(aField)

            If DGRL01 Is Nothing OrElse DGRL01.Length = 0 Then
                Dim aFieldToInsert = New CLS_DOC_GRL01() With
                        {.C_Dato = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Gen = "Laboratorio",
                         .Documentacion = aComentarios,
                                 .Idx_Tab = 12, .Llave = "No", .Nombre = aNombre, .O_Dato = "1", .Oculto = "Si", .Plantilla = TemplateId, .Tab_Bng = 0,
                         .Tipo_Sec = "D", .Width = 400}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            aNombre = "Obsequio"
            aDefinicion = "[" & aNombre & "] varchar(50)"
            aComentarios = ""
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            aField = New CLS_DOC_GRL01() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            DGRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(aField)

            If DGRL01 Is Nothing OrElse DGRL01.Length = 0 Then
                Dim aFieldToInsert = New CLS_DOC_GRL01() With
                        {.C_Dato = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Gen = "Obsequio",
                         .Documentacion = aComentarios,
                                 .Idx_Tab = 12, .Llave = "No", .Nombre = aNombre, .O_Dato = "1", .Oculto = "Si", .Plantilla = TemplateId, .Tab_Bng = 0,
                         .Tipo_Sec = "D", .Width = 400}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            aNombre = "Ubicacion"
            aDefinicion = "[" & aNombre & "] varchar(50)"
            aComentarios = ""
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            aField = New CLS_DOC_GRL01() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            DGRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(aField)

            If DGRL01 Is Nothing OrElse DGRL01.Length = 0 Then
                Dim aFieldToInsert = New CLS_DOC_GRL01() With
                        {.C_Dato = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Gen = "Ubicacion",
                         .Documentacion = aComentarios,
                                 .Idx_Tab = 12, .Llave = "No", .Nombre = aNombre, .O_Dato = "1", .Oculto = "Si", .Plantilla = TemplateId, .Tab_Bng = 0,
                         .Tipo_Sec = "D", .Width = 400}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If


            ' Numeric fields are matched and registered through CLS_Doc_Num03 rather than
            ' CLS_DOC_GRL01, with the name stored in Dato_Num instead of Dato_Gen.
            aNombre = "PrecioPublico"
            aDefinicion = "[" & aNombre & "] float"
            aComentarios = ""
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            Dim aNumField As New CLS_Doc_Num03() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            Dim DNUM03 = CLS_Doc_Num03.SimpleHelp_FindBy(aNumField)

            If DNUM03 Is Nothing OrElse DNUM03.Length = 0 Then
                ' PrecioPublico is the only numeric field left visible (Oculto "No"). It carries
                ' the validation string ">0^", Letra "R" and Idx_Tab 4, and it sets neither
                ' Formula nor SoloLectura.
                Dim aFieldToInsert = New CLS_Doc_Num03() With
                        {.C_Num = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Num = aNombre,
                         .Documentacion = aComentarios,
                         .Idx_Tab = 4,
                         .Letra = "R",
                         .Llave = "No",
                         .Nombre = aNombre,
                         .O_Num = "0",
                         .Oculto = "No",
                         .Plantilla = TemplateId,
                         .Tab_Bng = 0,
                         .Tipo_Sec = "D", .Valida = ">0^", .Width = 112}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            aNombre = "MargenFarmacia"
            aDefinicion = "[" & aNombre & "] float"
            aComentarios = ""
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            aNumField = New CLS_Doc_Num03() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            DNUM03 = CLS_Doc_Num03.SimpleHelp_FindBy(aNumField)
            If DNUM03 Is Nothing OrElse DNUM03.Length = 0 Then

                ' MargenFarmacia, PrecioOferta and PrecioDescuento are all hidden, read-only and
                ' totalizable, with Idx_Tab 36 and an empty formula and validation. They differ
                ' only in Letra (Q, BF, BG) and in Documentacion.
                Dim aFieldToInsert = New CLS_Doc_Num03() With
                        {.C_Num = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Num = aNombre,
                         .Documentacion = aComentarios,
                         .Formula = "",
                         .Idx_Tab = 36,
                         .Letra = "Q",
                         .Llave = "No",
                         .Nombre = aNombre,
                         .O_Num = "0",
                         .Oculto = "Si",
                         .OrdenCalculo = 0,
                         .Plantilla = TemplateId,
                         .SoloLectura = "Si",
                         .Tab_Bng = 0,
                         .Tipo_Sec = "D",
                         .Totalizable = 1, .Valida = "", .Width = 112}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            aNombre = "PrecioOferta"
            aDefinicion = "[" & aNombre & "] float"
            aComentarios = "Precio oferta de este producto."
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            aNumField = New CLS_Doc_Num03() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            DNUM03 = CLS_Doc_Num03.SimpleHelp_FindBy(aNumField)
            If DNUM03 Is Nothing OrElse DNUM03.Length = 0 Then

                Dim aFieldToInsert = New CLS_Doc_Num03() With
                        {.C_Num = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Num = aNombre,
                         .Documentacion = aComentarios,
                         .Formula = "",
                         .Idx_Tab = 36,
                         .Letra = "BF",
                         .Llave = "No",
                         .Nombre = aNombre,
                         .O_Num = "0",
                         .Oculto = "Si",
                         .OrdenCalculo = 0,
                         .Plantilla = TemplateId,
                         .SoloLectura = "Si",
                         .Tab_Bng = 0,
                         .Tipo_Sec = "D",
                         .Totalizable = 1, .Valida = "", .Width = 112}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            aNombre = "PrecioDescuento"
            aDefinicion = "[" & aNombre & "] float"
            aComentarios = "Precio descuento adicional de este producto."
            If Not TableSchema.Columns.Contains(aNombre) Then Campos = Campos & IIf(Campos.Trim() = "", aDefinicion, ", " & aDefinicion)

            aNumField = New CLS_Doc_Num03() With {.Nombre = aNombre, .Cve_Doc = TemplateId, .Tipo_Sec = "D"}
            DNUM03 = CLS_Doc_Num03.SimpleHelp_FindBy(aNumField)
            If DNUM03 Is Nothing OrElse DNUM03.Length = 0 Then

                Dim aFieldToInsert = New CLS_Doc_Num03() With
                        {.C_Num = 0,
                         .Cmp_Binding = "",
                         .Coord_X = 0,
                         .Coord_Y = 0,
                         .Cve_Doc = TemplateId,
                         .Dato_Num = aNombre,
                         .Documentacion = aComentarios,
                         .Formula = "",
                         .Idx_Tab = 36,
                         .Letra = "BG",
                         .Llave = "No",
                         .Nombre = aNombre,
                         .O_Num = "0",
                         .Oculto = "Si",
                         .OrdenCalculo = 0,
                         .Plantilla = TemplateId,
                         .SoloLectura = "Si",
                         .Tab_Bng = 0,
                         .Tipo_Sec = "D",
                         .Totalizable = 1, .Valida = "", .Width = 112}
                aFieldToInsert.Insert()
                aFieldToInsert = Nothing
            End If

            ' The ALTER runs only when at least one column is missing, and it adds all of them in
            ' one statement. For example: "alter table <detail table> add [Grupo] varchar(50),
            ' [PrecioPublico] float".
            If Campos.Trim() <> "" Then

                Dim MASTER As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                ' The definition records above are inserted before this statement runs. If the
                ' ALTER fails, those records stay in place.
                Dim sql As String = "alter table " & MASTER.GetDetailTableName(BookName) & " add " & Campos
                ExecuteNonQuery(sql, Nothing, Nothing)
            End If

        End If

    End Function
    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Private Function CheckFieldsHeaderToValsa()

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns Nothing without touching the database.
    ''' </summary>
    Private Function CheckFieldsDetailsToValsa()

        Return Nothing

    End Function


    ''' <summary>
    ''' Returns an empty DataTable whose columns mirror the header table of the chosen book. It is
    ''' meant for reading the structure, not the data.
    ''' </summary>
    Public Function GetOperacionTableSchema() As DataTable
        Dim TableName As String = ""
        Try

            ' Takes one book id whose description starts with "eFact_S" but is not the branch book
            ' (CLS_SucursalDAO.BookName). Quotes in that name are doubled so they stay inside the
            ' SQL string literal.
            Dim sql As String = String.Format("select top 1 cve_bloq from dbCONF_BLOQ where (des_bloq like 'eFact_S%' and des_bloq<>'{1}');", TableName, Replace(CLS_SucursalDAO.BookName, "'", "''"))
            Dim lastid As Integer = ExecuteScalar(sql, Nothing, Nothing)

            Dim MASTER As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' CLS_MAESTRA maps the numeric book id to the physical header table name, which is
            ' then placed straight into the next query.
            TableName = MASTER.GetHeaderTableName(lastid)

            ' The condition 1>2 is never true, so no rows come back but the column set is still
            ' filled in.
            sql = String.Format("select * from {0} where (1>2);", TableName)
            Dim schema As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
            GetOperacionTableSchema = schema

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Follows the same steps as GetOperacionTableSchema but resolves the detail table name instead
    ''' of the header table name.
    ''' </summary>
    Public Function GetOperacionDetailTableSchema() As DataTable
        Dim TableName As String = ""
        Try

            Dim sql As String = String.Format("select top 1 cve_bloq from dbCONF_BLOQ where (des_bloq like 'eFact_S%' and des_bloq<>'{1}');", TableName, Replace(CLS_SucursalDAO.BookName, "'", "''"))
            Dim lastid As Integer = ExecuteScalar(sql, Nothing, Nothing)

            Dim MASTER As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            TableName = MASTER.GetDetailTableName(lastid)
            sql = String.Format("select * from {0} where (1>2);", TableName)
            Dim schema As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
            GetOperacionDetailTableSchema = schema

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns the largest absolute Nocontrol among the header rows of the series' book that have
    ''' num_doc greater than zero. It returns 0 when no row qualifies.
    ''' </summary>
    Public Function GetLastOperacion(ByVal serie As String) As Integer
        Dim qry As String

        Dim BAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        ' The series lookup sits outside the Try, so any error it raises reaches the caller
        ' directly. A series with no matching info fails at serieinfo.BookId below.
        Dim serieinfo As CLS_SerieInfo = BAL.GetSeriesBySerie(serie)
        Try

            Dim oMaster As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' ABS means negative control numbers count by their size. For example, values 5, -7
            ' and 3 give 7. ISNULL turns the NULL from an empty set into 0 before the int
            ' conversion.
            qry = String.Format("Select convert(int, isnull(max(ABS(Nocontrol)), 0)) as NoControl from {0} where num_doc > 0;", oMaster.GetHeaderTableName(serieinfo.BookId))
            ' Runs through SqlHelper with this object's ConnectionString rather than the base
            ' class ExecuteScalar.
            Return SqlHelper.ExecuteScalar(qry, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Writes only the EstadoPagado bit of record OperacionInfo.Id in book OperacionInfo.BookId. It
    ''' returns whatever UpdateinBook returns.
    ''' </summary>
    Public Function UpdateStatusPagado2(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try

            Dim Items As New List(Of CLS_FieldValues)

            Items.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("EstadoPagado", OperacionInfo.EstadoPagado, eBOOK.DataLayer.ModEnums.FieldType.Bit))
            ' No connection string is passed here, unlike UpdatePrepagoTEMP, so UpdateinBook is
            ' left to pick the connection itself.
            Return eBOOK.DataLayer.Functions.UpdateinBook(CInt(OperacionInfo.BookId), Items, Nothing, OperacionInfo.Id)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Stores the certificate, digital seal, certificate serial number and original string of the
    ''' receipt in the text fields Observaciones22 to Observaciones25. The record is
    ''' ComprobanteInfo.Id in the series' book.
    ''' </summary>
    Public Overridable Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer

        Dim Obj As Integer

        Dim Items As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        With ComprobanteInfo

            Items.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones22", .CertificadoSAT, eBOOK.DataLayer.ModEnums.FieldType.Text))
            Items.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones23", .DigitalSeal, eBOOK.DataLayer.ModEnums.FieldType.Text))
            Items.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones24", .CertificateSerialNumber, eBOOK.DataLayer.ModEnums.FieldType.Text))
            Items.Add(New LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones25", .OriginalString, eBOOK.DataLayer.ModEnums.FieldType.Text))

        End With

        ' The book comes from SerieInfo, not from ComprobanteInfo. The record id and this object's
        ' connection string are passed explicitly.
        Obj = eBOOK.DataLayer.Functions.UpdateinBook(SerieInfo.BookId, Items, Nothing, ComprobanteInfo.Id, ConnectionString)

        ' Maps the update result to the receipt id when UpdateinBook reports more than zero, and
        ' to 0 otherwise. For example, Obj = 1 with Id = 42 returns 42, while Obj = 0 returns 0.
        Return IIf(Obj > 0, ComprobanteInfo.Id, 0)


    End Function


End Class
