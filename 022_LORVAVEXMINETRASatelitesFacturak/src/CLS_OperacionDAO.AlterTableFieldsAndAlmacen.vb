' Keeps a book's header table and its document template in step with a fixed set of fields. Two
' public methods each widen one header column from int to float: they look up the book's header
' table by name and run a conditional ALTER on the system connection. The private check reads the
' header table's schema and queues an ADD clause for every expected column that is missing. It
' also inserts a template field record for every expected field the template lacks, then issues
' one ALTER TABLE on the instance connection string. Each step tests before it changes anything,
' so repeated calls leave an already updated book as it is.
Imports LORVAVEX.MINETRA.Satelites.CFDv40
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    Public Shared ReadOnly Property BookName As String

    ''' <summary>
    ''' Widens the deDescuento column of the book's header table from int to float. The BookName
    ''' parameter shadows the shared property of the same name, so the caller's value picks the
    ''' book. The type test and the ALTER run as one batch, so a column that is already float, or
    ''' absent, is left untouched and a repeated call does nothing.
    ''' </summary>
    Public Function AlterTableFieldDescuentoPct(ByVal BookName As String) As Integer
        Try
            Dim sSQL As String
            Dim oBookBL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' GetBook supplies HeaderTableName, which is spliced unquoted into the statement text,
            ' so it must be usable as a bare table identifier.
            Dim oBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBookBL.GetBook(BookName)

            ' If the column does not exist the subquery yields NULL, the comparison is not true
            ' and the ALTER is skipped. Example: a header table whose deDescuento is int ends with
            ' it as float, and one where it is already float is not touched.
            sSQL = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='int') begin" _
                       & "      ALTER TABLE {0} ALTER COLUMN {1} float end", oBookInfo.HeaderTableName, "deDescuento")
            ' Runs on the system connection string, unlike CheckFieldHeaderToAlmacen, which uses
            ' the instance ConnectionString, so the header table must be reachable through this
            ' connection.
            SqlHelper.ExecuteNonQuery(sSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same conditional int-to-float widening as AlterTableFieldDescuentoPct, applied to the numIVA
    ''' column; the two methods differ only in the column name passed to the format string.
    ''' </summary>
    Public Function AlterTableFieldIvaPct(ByVal BookName As String) As Integer
        Try
            Dim sSQL As String
            Dim oBookBL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim oBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBookBL.GetBook(BookName)

            sSQL = String.Format("if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))='int') begin" _
                       & "      ALTER TABLE {0} ALTER COLUMN {1} float end", oBookInfo.HeaderTableName, "numIVA")
            SqlHelper.ExecuteNonQuery(sSQL, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Brings the book's header table and the template numbered TemplateId up to eleven expected
    ''' fields. Three are text fields (ClaveAgente, NombreAgente, Ruta), held as varchar(50) columns
    ''' and CLS_DOC_GRL01 records. Eight are numeric, held as float columns and CLS_Doc_Num03
    ''' records. For each field the column check and the template check are independent, so a book
    ''' may gain a column, a template record, both or neither. Missing columns are gathered and
    ''' added in one statement at the end.
    ''' </summary>
    Private Function CheckFieldHeaderToAlmacen(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        ' The Columns collection of this schema is the only thing consulted when deciding which
        ' ADD clauses are needed.
        Dim H0 As DataTable = GetHeaderTableSchema(BookName)
        ' Accumulates comma-separated column definitions for the final ALTER TABLE; it stays empty
        ' when every expected column already exists.
        Dim FieldCommands As String = ""
        ' With no schema, a schema without columns, or a TemplateId of zero or less, the whole
        ' method does nothing: no template records are written and no column is added.
        If Not H0 Is Nothing AndAlso H0.Columns.Count > 0 AndAlso TemplateId > 0 Then
            Dim FN As String = "ClaveAgente"
            Dim FC As String = "[" & FN & "] varchar(50)"
            ' Only the first definition goes in without a leading comma. Example: if ClaveAgente
            ' and Castigo are missing, FieldCommands ends as [ClaveAgente] varchar(50), [Castigo]
            ' float.
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            Dim clsField As New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            clsField.Nombre = FN
            clsField.Cve_Doc = TemplateId
            ' The probe object has only Nombre and Cve_Doc set; a Nothing or empty result is
            ' treated as the field being absent from the template.
            Dim fields1() As CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01 = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsField)
            If fields1 Is Nothing OrElse fields1.Length = 0 Then
                ' A fresh object is built for the insert instead of reusing the probe, so the
                ' record is made from the values set below.
                clsField = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With clsField
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    ' The three text fields share this position, tab index, length and width, and
                    ' are all inserted hidden with Oculto set to Si.
                    .Coord_X = 46
                    .Coord_Y = 291
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Clave Agente:"
                    .DefValue = ""
                    .Documentacion = ""
                    .Idx_Tab = 120
                    .Llave = "No"
                    .Longitud = 200
                    .Nombre = FN
                    .O_Dato = "0"c
                    .Oculto = "Si"
                    ' Plantilla and Cve_Doc both take TemplateId, the same Cve_Doc the lookup
                    ' above sets, so a later call's lookup uses the value this record carries.
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Width = 700
                    .Insert()
                End With
            End If

            ' Repeats the ClaveAgente steps for NombreAgente; only the name and the Dato_Gen
            ' caption differ.
            FN = "NombreAgente"
            FC = "[" & FN & "] varchar(50)"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsField = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            clsField.Nombre = FN
            clsField.Cve_Doc = TemplateId
            fields1 = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsField)
            If fields1 Is Nothing OrElse fields1.Length = 0 Then
                clsField = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With clsField
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = 46
                    .Coord_Y = 291
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Nombre Agente:"
                    .DefValue = ""
                    .Documentacion = ""
                    .Idx_Tab = 120
                    .Llave = "No"
                    .Longitud = 200
                    .Nombre = FN
                    .O_Dato = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Width = 700
                    .Insert()
                End With
            End If

            ' Same pattern for Ruta, whose caption has no trailing colon, unlike the other two
            ' text fields.
            FN = "Ruta"
            FC = "[" & FN & "] varchar(50)"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsField = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            clsField.Nombre = FN
            clsField.Cve_Doc = TemplateId
            fields1 = CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(clsField)
            If fields1 Is Nothing OrElse fields1.Length = 0 Then
                clsField = New CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
                With clsField
                    .C_Dato = 0
                    .Cmp_Binding = ""
                    .Coord_X = 46
                    .Coord_Y = 291
                    .Cve_Doc = TemplateId
                    .Dato_Gen = "Ruta"
                    .DefValue = ""
                    .Documentacion = ""
                    .Idx_Tab = 120
                    .Llave = "No"
                    .Longitud = 200
                    .Nombre = FN
                    .O_Dato = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Width = 700
                    .Insert()
                End With
            End If

            ' From here on the fields are numeric: the column is float and the template record is
            ' a CLS_Doc_Num03, looked up and inserted the same way as the text fields.
            FN = "DescEspecial" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            Dim clsNumField As New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            Dim fields() As CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03 = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Desc. Especial:"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 104
                    .Letra = "E"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    ' Three numeric fields, DescEspecial, CastigoPorc and FManejoPorc, carry this
                    ' Valida string; the others leave it empty.
                    .Valida = "0-100^"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' DescEspPorc differs from DescEspecial only in name, caption and empty Valida;
            ' position, tab index and Letra are identical.
            FN = "DescEspPorc" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Desc. Esp. %:"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 104
                    .Letra = "E"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Castigo and CastigoPorc, then FManejo and FManejoPorc, follow as pairs that share
            ' layout values and differ in name, caption and Valida.
            FN = "Castigo" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Castigo"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 104
                    .Letra = "E"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            FN = "CastigoPorc" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Castigo %:"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 104
                    .Letra = "E"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = "0-100^"
                    .Width = 112
                    .Insert()
                End With
            End If

            FN = "FManejo" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "F.Manejo:"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 104
                    .Letra = "E"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            FN = "FManejoPorc" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "F.Manejo %:"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 104
                    .Letra = "E"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = "0-100^"
                    .Width = 112
                    .Insert()
                End With
            End If

            ' TOT_PrecioPublico moves to tab index 310 and Letra T, unlike the tab index 104 and
            ' Letra E of the preceding numeric fields.
            FN = "TOT_PrecioPublico" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 225
                    .Cve_Doc = TemplateId
                    .Dato_Num = "TOT_PrecioPublico:"
                    .DefValue = "0"
                    .Documentacion = ""
                    .Idx_Tab = 310
                    .Letra = "T"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' SumaHoja is the only numeric field with Coord_Y 265, and it takes tab index 315,
            ' Letra BK and a Documentacion text.
            FN = "SumaHoja" : FC = "[" & FN & "] float"
            If Not H0.Columns.Contains(FN) Then FieldCommands &= IIf(FieldCommands.Trim = "", FC, ", " & FC)
            clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            clsNumField.Nombre = FN
            clsNumField.Cve_Doc = TemplateId
            fields = CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(clsNumField)
            If fields Is Nothing OrElse fields.Length = 0 Then
                clsNumField = New CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
                With clsNumField
                    .Cmp_Binding = ""
                    .Coord_X = 633
                    .Coord_Y = 265
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Suma Hoja:"
                    .DefValue = "0"
                    .Documentacion = "Suma de la hoja"
                    .Idx_Tab = 315
                    .Letra = "BK"
                    .Llave = "No"
                    .Nombre = FN
                    .O_Num = "0"c
                    .Oculto = "Si"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"c
                    .Valida = ""
                    .Width = 112
                    .Insert()
                End With
            End If

            ' Reached only after all eleven template checks, so any records inserted above are
            ' already written if this ALTER fails; nothing in this method undoes them.
            If FieldCommands.Trim <> "" Then
                Dim oHeaderDA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
                ' The table name comes from CLS_MAESTRA.GetHeaderTableName on the instance
                ' ConnectionString, not from CLS_Book as in the two widening methods.
                oHeaderDA.ConnectionString = ConnectionString
                ' One statement adds every missing column. Example: with the FieldCommands value
                ' traced above it reads alter table, the header table name, add [ClaveAgente]
                ' varchar(50), [Castigo] float.
                Dim ALTER_TABLE As String = "alter table " & oHeaderDA.GetHeaderTableName(BookName) & " add " & FieldCommands
                ' Any SQL error propagates to the caller, since this method has no Try block.
                SqlHelper.ExecuteNonQuery(ALTER_TABLE, ConnectionString)
            End If
        End If
    End Function
End Class
