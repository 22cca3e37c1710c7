' Brings a book's header table and its template field catalogs up to date. The two public
' functions each look up the book's header table, then run a conditional T-SQL batch that changes
' one column from int to float only while it is still int. CheckFieldHeaderToAlmacen reads the
' header table's current columns and builds one comma-separated list of definitions for whichever
' of ten fixed columns are missing. For each of those fields it also adds a row to a field
' catalog, CLS_DOC_GRL01 for the three varchar fields and CLS_Doc_Num03 for the seven float
' fields, when no row with that name and template exists yet. It then issues a single ALTER TABLE
' ADD, so a second run finds every column and row present and changes nothing.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.DataAccess.SqlHelper
Imports LORVAVEX.PROCNASA.GLOBAL

Imports MinetraLogic.GEN_AccountTypeBLL

Imports MinetraData.GEN_ACREEDOR
Imports ClosedXML.Excel
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG

Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.CoreFoundation.eCFD.Invoices

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Partial Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


    ''' <summary>
    ''' Changes deDescuento on the book's header table from int to float. Running it again does
    ''' nothing, because the column is no longer int.
    ''' </summary>
    Public Function AlterTableFieldDescuentoPct(BookName As String) As Integer
        Try
            Dim BLL As New CLS_Book
            Dim oBook As CLS_BookInfo
            ' HeaderTableName from the returned book info supplies the table name used in both the
            ' INFORMATION_SCHEMA filter and the ALTER. If GetBook returns Nothing, the property
            ' access throws and the Catch rethrows it.
            oBook = BLL.GetBook(BookName)

            ' The IF compares the column's data_type with 'int'. When the column does not exist,
            ' the subquery yields NULL, the comparison is not true, and the ALTER is skipped. A
            ' column that is already float is skipped the same way. Example: deDescuento typed int
            ' becomes float on the first call and is left alone on every later call.
            Dim sql As String = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='int') " &
                                              "begin " &
                                              "     ALTER TABLE {0} ALTER COLUMN {1} float " &
                                              "end",
                                              oBook.HeaderTableName, "deDescuento")
            ' This runs against CONFIG.SystemConnectionString. CheckFieldHeaderToAlmacen uses the
            ' inherited ConnectionString instead, so the two only touch the same database when
            ' those strings point to it.
            SqlHelper.ExecuteNonQuery(sql,
                                        CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Works like AlterTableFieldDescuentoPct, but for the numIVA column: it becomes float only
    ''' while its current type is int.
    ''' </summary>
    Public Function AlterTableFieldIvaPct(BookName As String) As Integer
        Try
            Dim BLL As New CLS_Book
            Dim oBook As CLS_BookInfo
            oBook = BLL.GetBook(BookName)

            Dim sql As String = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='int') " &
                                              "begin " &
                                              "     ALTER TABLE {0} ALTER COLUMN {1} float " &
                                              "end",
                                              oBook.HeaderTableName, "numIVA")
            SqlHelper.ExecuteNonQuery(sql,
                                        CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Makes sure the header table has the columns ClaveAgente, NombreAgente, Ruta, DescEspecial,
    ''' DescEspPorc, Castigo, CastigoPorc, FManejo, FManejoPorc and SumaHoja, and that template
    ''' TemplateId has a catalog entry for each. The column check and the catalog check are
    ''' independent. A catalog row is inserted even when its column already existed, and a column is
    ''' added even when its catalog row already existed.
    ''' </summary>
    Private Function CheckFieldHeaderToAlmacen(BookName As String,
                                               TemplateId As Integer) As Integer

        Dim rColumns As DataTable
        ' Only the Columns collection of this table is read, to learn which column names the
        ' header table already has. Its rows play no part.
        rColumns = MOD_Funciones.GetHeaderTableSchema(BookName)
        Dim FieldName As String
        Dim FieldSchema As String
        Dim FieldSchemaToAdd As String

        ' Accumulates column definitions separated by commas, for example "[ClaveAgente]
        ' varchar(50), [Ruta] varchar(50)" when only those two are missing.
        FieldSchemaToAdd = ""

        ' A Nothing schema, a schema with no columns or a TemplateId of zero or less skips
        ' everything. In that case no catalog rows are written and no ALTER is issued.
        If Not (rColumns Is Nothing OrElse rColumns.Columns.Count = 0 OrElse TemplateId <= 0) Then

            'ClaveAgente
            FieldName = "ClaveAgente"
            ' The square brackets quote the column name inside the generated ALTER TABLE text.
            FieldSchema = "[" & FieldName & "] " & "varchar(50)"
            If rColumns.Columns.Contains(FieldName) = False Then

                ' The separator is chosen by whether anything has been collected yet. The first
                ' definition goes in bare and each later one gets a leading ", ". This yields
                ' valid syntax for a multi-column ADD.
                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            ' The bean serves as a lookup filter on Nombre and Cve_Doc, so existing entries are
            ' matched per field name within this template.
            Dim BeanCLS_DOC_GRL01 As New CLS_DOC_GRL01
            BeanCLS_DOC_GRL01.Nombre = FieldName
            BeanCLS_DOC_GRL01.Cve_Doc = TemplateId

            Dim RCLS_DOC_GRL01() As CLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(BeanCLS_DOC_GRL01)

            ' Read without the double negation, this means "insert when the lookup returned
            ' Nothing or an empty array". One catalog row per field name and template is kept, and
            ' reruns add no duplicates.
            If Not (Not (RCLS_DOC_GRL01 Is Nothing) AndAlso RCLS_DOC_GRL01.Length <> 0) Then

                ' Cve_Doc and Plantilla are both set to TemplateId, and Oculto is "Si". The three
                ' varchar fields share the same coordinates, width, length and Idx_Tab 120.
                Dim A As New CLS_DOC_GRL01
                A.C_Dato = 0
                A.Cmp_Binding = ""
                A.Coord_X = 46
                A.Coord_Y = 291
                A.Cve_Doc = TemplateId
                A.Dato_Gen = "Clave Agente:"
                A.DefValue = ""
                A.Documentacion = ""
                A.Idx_Tab = 120
                A.Llave = "No"
                A.Longitud = 200
                A.Nombre = FieldName
                A.O_Dato = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Width = 700
                ' The catalog row is written here, before the ALTER at the end. If that ALTER
                ' later fails, the rows inserted by this call remain.
                A.Insert()

            End If


            'NombreAgente
            FieldName = "NombreAgente"
            FieldSchema = "[" & FieldName & "] " & "varchar(50)"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            ' A fresh bean is created for each lookup so that only Nombre and Cve_Doc are set as
            ' filter values.
            BeanCLS_DOC_GRL01 = New CLS_DOC_GRL01
            BeanCLS_DOC_GRL01.Nombre = FieldName
            BeanCLS_DOC_GRL01.Cve_Doc = TemplateId
            RCLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(BeanCLS_DOC_GRL01)
            If Not (Not (RCLS_DOC_GRL01 Is Nothing) AndAlso RCLS_DOC_GRL01.Length <> 0) Then

                Dim A As New CLS_DOC_GRL01
                A.C_Dato = 0
                A.Cmp_Binding = ""
                A.Coord_X = 46
                A.Coord_Y = 291
                A.Cve_Doc = TemplateId
                A.Dato_Gen = "Nombre Agente:"
                A.DefValue = ""
                A.Documentacion = ""
                A.Idx_Tab = 120
                A.Llave = "No"
                A.Longitud = 200
                A.Nombre = FieldName
                A.O_Dato = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Width = 700
                A.Insert()

            End If

            'Ruta
            FieldName = "Ruta"
            ' Ruta follows the same pattern as the two agent fields: varchar(50) in the table and
            ' a text entry in CLS_DOC_GRL01.
            FieldSchema = "[" & FieldName & "] " & "varchar(50)"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_DOC_GRL01 = New CLS_DOC_GRL01
            BeanCLS_DOC_GRL01.Nombre = FieldName
            BeanCLS_DOC_GRL01.Cve_Doc = TemplateId
            RCLS_DOC_GRL01 = CLS_DOC_GRL01.SimpleHelp_FindBy(BeanCLS_DOC_GRL01)
            If Not (Not (RCLS_DOC_GRL01 Is Nothing) AndAlso RCLS_DOC_GRL01.Length <> 0) Then


                Dim A As New CLS_DOC_GRL01
                A.C_Dato = 0
                A.Cmp_Binding = ""
                A.Coord_X = 46
                A.Coord_Y = 291
                A.Cve_Doc = TemplateId
                A.Dato_Gen = "Ruta"
                A.DefValue = ""
                A.Documentacion = ""
                A.Idx_Tab = 120
                A.Llave = "No"
                A.Longitud = 200
                A.Nombre = FieldName
                A.O_Dato = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Width = 700
                A.Insert()


            End If

            'DescEspecial
            FieldName = "DescEspecial"
            ' From here on, the fields are float columns registered in the numeric catalog
            ' CLS_Doc_Num03 rather than in CLS_DOC_GRL01.
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            ' The existence check searches only CLS_Doc_Num03. A row with the same name in
            ' CLS_DOC_GRL01 would not prevent this insert.
            Dim BeanCLS_Doc_Num03 As New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            Dim RCLS_Doc_Num03() As CLS_Doc_Num03
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                ' The numeric entries share X coordinate 633 and width 112. DescEspecial through
                ' FManejoPorc also share Y 225, Idx_Tab 104 and Letra "E".
                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "Desc. Especial:"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 104
                A.Letra = "E"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                ' "0-100^" is set on DescEspecial, CastigoPorc and FManejoPorc. DescEspPorc,
                ' Castigo, FManejo, TOT_PrecioPublico and SumaHoja get an empty Valida.
                A.Valida = "0-100^"
                A.Width = 112
                A.Insert()

            End If

            'DescEspPorc
            FieldName = "DescEspPorc"
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "Desc. Esp. %:"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 104
                A.Letra = "E"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = ""
                A.Width = 112
                A.Insert()


            End If

            'Castigo
            FieldName = "Castigo"
            ' Castigo and CastigoPorc follow the same pairing as DescEspecial and DescEspPorc:
            ' each field gets its own float column and its own catalog row.
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "Castigo"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 104
                A.Letra = "E"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = ""
                A.Width = 112
                A.Insert()

            End If

            'CastigoPorc
            FieldName = "CastigoPorc"
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "Castigo %:"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 104
                A.Letra = "E"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = "0-100^"
                A.Width = 112
                A.Insert()

            End If

            'FManejo
            FieldName = "FManejo"
            ' FManejo and FManejoPorc repeat that pattern, and only FManejoPorc carries the
            ' "0-100^" Valida.
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "F.Manejo:"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 104
                A.Letra = "E"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = ""
                A.Width = 112
                A.Insert()

            End If

            'FManejoPorc
            FieldName = "FManejoPorc"
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "F.Manejo %:"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 104
                A.Letra = "E"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = "0-100^"
                A.Width = 112
                A.Insert()

            End If

            'TOT_PrecioPublico
            FieldName = "TOT_PrecioPublico"
            ' TOT_PrecioPublico differs from the "E" group only in its catalog values: Idx_Tab 310
            ' and Letra "T".
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 225
                A.Cve_Doc = TemplateId
                A.Dato_Num = "TOT_PrecioPublico:"
                A.DefValue = "0"
                A.Documentacion = ""
                A.Idx_Tab = 310
                A.Letra = "T"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = ""
                A.Width = 112
                A.Insert()

            End If

            'SumaHoja
            FieldName = "SumaHoja"
            ' SumaHoja is the only entry with Y 265, Idx_Tab 315, Letra "BK" and a non-empty
            ' Documentacion.
            FieldSchema = "[" & FieldName & "] " & "float"
            If rColumns.Columns.Contains(FieldName) = False Then

                FieldSchemaToAdd = FieldSchemaToAdd & IIf(FieldSchemaToAdd.Trim = "", FieldSchema, ", " & FieldSchema)

            End If
            BeanCLS_Doc_Num03 = New CLS_Doc_Num03
            BeanCLS_Doc_Num03.Nombre = FieldName
            BeanCLS_Doc_Num03.Cve_Doc = TemplateId
            RCLS_Doc_Num03 = CLS_Doc_Num03.SimpleHelp_FindBy(BeanCLS_Doc_Num03)
            If Not (Not (RCLS_Doc_Num03 Is Nothing) AndAlso RCLS_Doc_Num03.Length <> 0) Then

                Dim A As New CLS_Doc_Num03
                A.Cmp_Binding = ""
                A.Coord_X = 633
                A.Coord_Y = 265
                A.Cve_Doc = TemplateId
                A.Dato_Num = "Suma Hoja:"
                A.DefValue = "0"
                A.Documentacion = "Suma de la hoja"
                A.Idx_Tab = 315
                A.Letra = "BK"
                A.Llave = "No"
                A.Nombre = FieldName
                A.O_Num = "0"
                A.Oculto = "Si"
                A.Plantilla = TemplateId
                A.Tab_Bng = 0
                A.Tipo_Sec = "E"
                A.Valida = ""
                A.Width = 112
                A.Insert()


            End If

            ' When every column already existed, the list is empty and no statement runs. Example:
            ' if only Castigo and SumaHoja are missing, one statement adds "[Castigo] float,
            ' [SumaHoja] float".
            If FieldSchemaToAdd.Trim <> "" Then

                ' The table name is resolved again through CLS_MAESTRA rather than from book info.
                ' The connection string is copied first so the lookup and the ALTER use the same
                ' database.
                Dim DAO_TABLE_HEADER As New CLS_MAESTRA
                DAO_TABLE_HEADER.ConnectionString = ConnectionString
                ' The statement has no existence guard and depends on the schema snapshot taken at
                ' the start. If any listed column has appeared since then, the whole ALTER fails.
                ' With no Try here, the exception reaches the caller.
                SqlHelper.ExecuteNonQuery("alter table " & DAO_TABLE_HEADER.GetHeaderTableName(BookName) & " add " & FieldSchemaToAdd, ConnectionString)


            End If

        End If

    End Function

End Class
