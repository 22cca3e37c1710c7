' Keeps the book of CFDI relation types. It builds the book's layout of three text fields, and
' fills in the seven SAT relation keys that the book lacks. It also queries the book's valid rows
' with caller-given columns and filter. VerifyDefault compares rows by Code only, so a row whose
' text was edited is not touched again.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer
    ''' <summary>
    ''' The relation types of related CFDIs (book eFact_TipoRelacion: Code, Description, Note; see
    ''' CLS_TipoRelacionInfo), with the SAT c_TipoRelacion keys installed by default.
    ''' </summary>
    Public Class CLS_TipoRelacionBAL
        Public Const BookName As String = "eFact_TipoRelacion"
        Public Const TemplateVersion As String = "1.0.0.0"

        ''' <summary>
        ''' Each entry is a code followed by its text; codes 01 to 07 contain no quotes, so they go
        ''' into the Select filter unescaped.
        ''' </summary>
        Private Shared ReadOnly Defaults As String()() = {
            New String() {"01", "Nota de crédito de los documentos relacionados"},
            New String() {"02", "Nota de débito de los documentos relacionados"},
            New String() {"03", "Devolución de mercancía sobre facturas o traslados previos"},
            New String() {"04", "Sustitución de los CFDI previos"},
            New String() {"05", "Traslados de mercancías facturados previamente"},
            New String() {"06", "Factura generada por los traslados previos"},
            New String() {"07", "CFDI por aplicación de anticipo"}}

        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            ' Each array gives a field name, its type and its caption; the book's description is
            ' passed separately.
            Return BuildBook(AssemblyName, BookName, "Tipos de Relación CFDI", TemplateVersion,
                {CLS_TipoRelacionInfo.FieldName.Code, "TEXTO", "Clave"}, {CLS_TipoRelacionInfo.FieldName.Description, "TEXTO", "Descripción"},
                {CLS_TipoRelacionInfo.FieldName.Note, "TEXTO", "Nota"})
        End Function

        ''' <summary>Adds the SAT relation types the book does not hold yet (by Code).</summary>
        Public Sub VerifyDefault()
            ' Only rows with num_doc greater than 0 are loaded, so only those count when checking
            ' which codes already exist.
            Dim ds As New CLS_BookDataset(BookName, "num_doc > 0")
            For Each item As String() In Defaults
                ' A code already present is skipped, so repeated calls add nothing twice; for
                ' example, when only 01 to 05 exist, rows 06 and 07 are added.
                If ds.HeaderTable.Select(String.Format("{0} = '{1}'", CLS_TipoRelacionInfo.FieldName.Code, item(0))).Length > 0 Then Continue For
                Dim r As DataRow = ds.HeaderTable.NewRow
                r(CLS_TipoRelacionInfo.FieldName.Code) = item(0)
                r(CLS_TipoRelacionInfo.FieldName.Description) = item(1)
                ' Note starts with the same text as Description.
                r(CLS_TipoRelacionInfo.FieldName.Note) = item(1)
                ds.HeaderTable.Rows.Add(r)
            Next
            ' A single update saves all the added rows at once, and it runs even when none were
            ' added.
            ds.Update()
        End Sub

        ''' <summary>The columns Fields of the book's rows that meet Filter (e.g. "Code in ('07')").</summary>
        Public Function GetTiposRelacionesTable(Fields As String, Filter As String) As DataTable
            Dim table As String = New CLS_MAESTRA().GetHeaderTableName(BookName)
            ' Fields is inserted into the SQL as given, so it must name real columns, for example
            ' Code,Description.
            Dim sql As String = String.Format("select {0} from {1} where num_doc > 0", Fields, table)
            ' The filter is appended after num_doc > 0 only when it is not empty; for example,
            ' Code in ('07') gives "where num_doc > 0 and Code in ('07')".
            If Not String.IsNullOrEmpty(Filter) Then sql &= " and " & Filter
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
    End Class
End Namespace
