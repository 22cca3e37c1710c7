' Keeps a log of PAC operations in an eBook book whose fields all come from the shared Defs table,
' so the book template, the insert values, the central table's columns and the central insert
' parameters stay in step only while Defs and Values agree. A caller writes the row with
' CreateNewObject before calling the PAC and keeps the returned Id so UpdateObject can complete
' that same row afterwards. SendFoliosToCentral runs on its own: it reads the pending rows
' locally, creates the central table the first time it is needed, inserts every row centrally on
' one connection, and only then marks each row as sent locally on a second connection. The
' connection string defaults to the global system configuration and can be replaced before any
' call.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Consumed stamps (book eFact_FoliosConsumidos): one row per PAC operation (stamp, cancellation, status
    ''' query) with the company, licence, project and satellite that made it. CreateNewObject writes the row
    ''' before the PAC is called, UpdateObject completes it with the PAC and the UUID, and
    ''' SendFoliosToCentral copies the rows not yet sent (ProcessStatus 0) to the corporate Minetra database
    ''' (CONFIG_CORP), when the general configuration asks for it, and marks them sent.
    ''' </summary>
    Public Class CLS_FoliosConsumidos_BAL
        ''' <summary>
        ''' The name has three uses: it is the eBook book name, the key used to look up the local
        ''' header table, and the literal table name in the central database.
        ''' </summary>
        Public Const BookName As String = "eFact_FoliosConsumidos"
        Private Shared ReadOnly Defs As String()() = {
            ({"FechaConsumo", "FECHA"}), ({"NombreUsuario", "TEXTO"}), ({"License", "TEXTO"}), ({"ProjectId", "NUMERO"}), ({"SatelliteName", "TEXTO"}),
            ({"SatelliteVersion", "TEXTO"}), ({"OperationType", "TEXTO"}), ({"OperationInfo", "TEXTO"}), ({"PacCode", "TEXTO"}), ({"RFC", "TEXTO"}),
            ({"RazonSocial", "TEXTO"}), ({"UUID", "TEXTO"}), ({"GUID", "TEXTO"}), ({"ProcessStatus", "NUMERO"})}

        ''' <summary>
        ''' Read once, when the instance is created; it is empty when the global CONFIG is not
        ''' loaded yet.
        ''' </summary>
        Public Property ConnectionString As String = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")

        ''' <summary>
        ''' Builds a read-only, header-only template with one field per Defs entry, stacked 25 units
        ''' apart. For example, entry 3 (ProjectId) gets Coord_Y 5 + 25*3 = 80 and TabIndex 3. Every
        ''' field gets Length 250 whatever its type.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .HeaderTableName = BookName, .IsForModule = True, .Description = "Folios consumidos"}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To Defs.Length - 1
                fields.Add(New CLS_Template_Fields With {.FieldName = Defs(i)(0), .FieldType = Defs(i)(1), .Description = Defs(i)(0), .Length = 250,
                    .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i, .Read_Only = True})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>Writes the row of an operation about to be made at the PAC and returns it with its Id.</summary>
        Public Function CreateNewObject(ByVal RFC As String, ByVal RazonSocial As String, ByVal OperationType As String, ByVal OperationInfo As String) As CLS_FoliosConsumidos_Info
            Dim config = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            Dim user = LORVAVEX.PROCNASA.GLOBAL.gUsuario
            ' Missing globals fall back to "" or 0. Val reads only the leading number of
            ' ProjectCode, so "12A" gives 12 and "A12" gives 0.
            Dim info As New CLS_FoliosConsumidos_Info With {.FechaConsumo = Now, .NombreUsuario = If(user IsNot Nothing, user.Login, ""),
                .License = If(config IsNot Nothing, config.LicenseSerial, ""), .ProjectId = If(config IsNot Nothing, Val(config.ProjectCode), 0),
                .SatelliteName = LORVAVEX.PROCNASA.GLOBAL.SateliteProductName, .SatelliteVersion = LORVAVEX.PROCNASA.GLOBAL.SateliteProductVersion,
                .OperationType = OperationType, .OperationInfo = OperationInfo, .PacCode = "", .RFC = RFC, .RazonSocial = RazonSocial, .UUID = "",
                .GUID = Guid.NewGuid().ToString(), .ProcessStatus = 0}
            ' The Id returned by the book insert is the one UpdateObject needs later. Each row
            ' gets a fresh GUID, and ProcessStatus 0 is what makes SendFoliosToCentral pick it up.
            info.Id = Functions.InsertinBook(BookName, Values(info), Nothing, ConnectionString)
            Return info
        End Function

        ''' <summary>Completes the row Id with the PAC that answered and the UUID it gave (empty when none).</summary>
        Public Function UpdateObject(ByVal Id As Integer, ByVal PacCode As String, Optional ByVal UUID As String = "") As Integer
            ' Only PacCode and UUID change; Nothing is stored as "", so these two columns never
            ' receive a null from here.
            Return Functions.UpdateinBook(BookName, New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("PacCode", If(PacCode, ""), ModEnums.FieldType._Char), New CLS_FieldValues("UUID", If(UUID, ""), ModEnums.FieldType._Char)}, Nothing, Id, ConnectionString)
        End Function

        ''' <summary>Copies the rows not yet sent to the corporate database and marks them sent; returns how many were sent.</summary>
        Public Function SendFoliosToCentral() As Integer
            ' When the general configuration does not ask for the copy, the method returns 0, the
            ' same result as having nothing pending.
            If Not New CLS_GeneralConfigBAL With {.ConnectionString = ConnectionString}.SendFoliosToCentral() Then Return 0
            Dim central As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString
            ' The physical header table comes from the master catalog, while the central side uses
            ' BookName itself as the table name.
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Dim pending As New DataTable
            ' A null ProcessStatus counts as pending (isnull to 0). Rows with NUM_DOC 0 or less
            ' are never read, so they are never sent.
            Using cn As New SqlConnection(ConnectionString), da As New SqlDataAdapter(String.Format("select * from {0} where NUM_DOC > 0 and isnull(ProcessStatus, 0) = 0", table), cn)
                da.Fill(pending)
            End Using
            ' Returning early here means the central connection is not opened at all when nothing
            ' is pending.
            If pending.Rows.Count = 0 Then Return 0
            Dim columns = String.Join(", ", Defs.Select(Function(d) "[" & d(0) & "]"))
            Using cn As New SqlConnection(central)
                cn.Open()
                ' The central table is created only when object_id finds nothing; an existing
                ' table is left as it is. FECHA maps to datetime, NUMERO to float and anything
                ' else to nvarchar(500), with every column nullable.
                Using cmd As New SqlCommand(String.Format("if object_id(@t) is null create table [{0}] ({1})", BookName,
                        String.Join(", ", Defs.Select(Function(d) String.Format("[{0}] {1} null", d(0), If(d(1) = "FECHA", "datetime", If(d(1) = "NUMERO", "float", "nvarchar(500)")))))), cn)
                    cmd.Parameters.AddWithValue("@t", BookName)
                    cmd.ExecuteNonQuery()
                End Using
                For Each row As DataRow In pending.Rows
                    ' One parameterised insert per row, with parameters @p0 to @p13 numbered by
                    ' their Defs index.
                    Using cmd As New SqlCommand(String.Format("insert into [{0}] ({1}) values ({2})", BookName, columns, String.Join(", ", Defs.Select(Function(d, i) "@p" & i))), cn)
                        For i As Integer = 0 To Defs.Length - 1
                            ' Central rows always get ProcessStatus 1. Every other value is read
                            ' from the local row by its Defs name, so the local table must have a
                            ' column for each entry.
                            cmd.Parameters.AddWithValue("@p" & i, If(Defs(i)(0) = "ProcessStatus", CObj(1), row(Defs(i)(0))))
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            ' This second pass runs only after every central insert has run, and marks each row
            ' sent by its NUM_DOC.
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                For Each row As DataRow In pending.Rows
                    Using cmd As New SqlCommand(String.Format("update {0} set ProcessStatus = 1 where NUM_DOC = @id", table), cn)
                        cmd.Parameters.AddWithValue("@id", row("NUM_DOC"))
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            ' The count of rows read at the start, which is also the number inserted centrally and
            ' then marked.
            Return pending.Rows.Count
        End Function

        ''' <summary>
        ''' The names and types must mirror Defs: FECHA maps to Fecha, TEXTO to _Char and NUMERO to
        ''' _Number.
        ''' </summary>
        Private Shared Function Values(ByVal info As CLS_FoliosConsumidos_Info) As List(Of CLS_FieldValues)
            Return New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("FechaConsumo", info.FechaConsumo, ModEnums.FieldType.Fecha), New CLS_FieldValues("NombreUsuario", info.NombreUsuario, ModEnums.FieldType._Char),
                New CLS_FieldValues("License", info.License, ModEnums.FieldType._Char), New CLS_FieldValues("ProjectId", info.ProjectId, ModEnums.FieldType._Number),
                New CLS_FieldValues("SatelliteName", info.SatelliteName, ModEnums.FieldType._Char), New CLS_FieldValues("SatelliteVersion", info.SatelliteVersion, ModEnums.FieldType._Char),
                New CLS_FieldValues("OperationType", info.OperationType, ModEnums.FieldType._Char), New CLS_FieldValues("OperationInfo", info.OperationInfo, ModEnums.FieldType._Char),
                New CLS_FieldValues("PacCode", info.PacCode, ModEnums.FieldType._Char), New CLS_FieldValues("RFC", info.RFC, ModEnums.FieldType._Char),
                New CLS_FieldValues("RazonSocial", info.RazonSocial, ModEnums.FieldType._Char), New CLS_FieldValues("UUID", info.UUID, ModEnums.FieldType._Char),
                New CLS_FieldValues("GUID", info.GUID, ModEnums.FieldType._Char), New CLS_FieldValues("ProcessStatus", info.ProcessStatus, ModEnums.FieldType._Number)}
        End Function
    End Class
End Namespace
