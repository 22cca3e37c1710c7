' Keeps the log book. GetBookStructure and AltergBitacora set up its table,
' GetOrCreateBitacoraSubset gives a read-only view of it, and Save writes one entry through the
' book engine's insert or update. PushBitacora is the shared one-call form: it fills an entry for
' the current user with both dates set to now and hands it to a fresh instance's Save.
' AltergBitacora checks for the table itself. The subset needs the book registered, otherwise it
' comes back as Nothing.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports FN = LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_BitacoraInfo.DataBaseFieldName

Namespace Business
    ''' <summary>
    ''' Zalrevik log (book gBitacora): one row per event on an imported CFDI (import, send to Zalrevik,
    ''' cancellation, downloads, grouping changes), with the file, its XML, the gMaestra row and the user.
    ''' </summary>
    Public Class CLS_BitacoraBAL
        Public Const BookName As String = "gBitacora"
        Public Const SubsetCode As String = "gBitacora-Default"

        Public Property ConnectionString As String = If(LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, "")

        ''' <summary>
        ''' Each entry holds field name, engine type and description, and the array order fixes each
        ''' field's tab index and vertical position in the template.
        ''' </summary>
        Private Shared ReadOnly Defs As String()() = {
            ({FN.FechaImportacion, "FECHA", "Fecha de importación"}), ({FN.FileName, "TEXTO", "Archivo"}), ({FN.FullFileName, "TEXTO", "Ruta del archivo"}),
            ({FN.XML, "TEXTO", "XML"}), ({FN.Message, "TEXTO", "Mensaje"}), ({FN.IdgMaestra, "NUMERO", "Comprobante (gMaestra)"}), ({FN.Origen, "TEXTO", "Origen"}),
            ({FN.Usuario, "TEXTO", "Usuario"}), ({FN.Evento, "TEXTO", "Evento"}), ({FN.FechaDeEvento, "FECHA", "Fecha del evento"}), ({FN.SolicitudId, "NUMERO", "Solicitud"})}

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim book As New CLS_BookInfo With {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login,
                .Name = BookName, .HeaderTableName = BookName, .IsForModule = True, .Description = "Bitácora de Zalrevik"}
            Dim fields As New CLS_Template_Field_Collection
            For i As Integer = 0 To Defs.Length - 1
                ' Text fields are 500 long and the rest 50, and every field is read only. For
                ' example, the eleventh field, SolicitudId at i = 10, sits at Y = 5 + 25 × 10 =
                ' 255.
                fields.Add(New CLS_Template_Fields With {.FieldName = Defs(i)(0), .FieldType = Defs(i)(1), .Description = Defs(i)(2), .Documentation = Defs(i)(2),
                    .Length = If(Defs(i)(1) = "TEXTO", 500, 50), .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + 25 * i, .TabIndex = i, .Read_Only = True})
            Next
            Return New CLS_BookStructure(AssemblyName, book, book.Description, New CLS_Template With {.Description = BookName, .Fields = fields, .Version = "1.0.0.0"})
        End Function

        ''' <summary>Widens the columns that take whole documents and messages (XML, Message, FullFileName) to nvarchar(max).</summary>
        Public Sub AltergBitacora()
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            ' No table name means the book isn't created yet, so there is nothing to alter.
            If String.IsNullOrEmpty(table) Then Return
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                For Each column In {FN.XML, FN.Message, FN.FullFileName}
                    ' INFORMATION_SCHEMA reports (max) as a length of -1. A count of 0 therefore
                    ' means the column is already nvarchar(max) or doesn't exist, and it is
                    ' skipped, so a second run alters nothing.
                    Using cmd As New SqlCommand("select count(*) from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @t and COLUMN_NAME = @c and CHARACTER_MAXIMUM_LENGTH <> -1", cn)
                        cmd.Parameters.AddWithValue("@t", table)
                        cmd.Parameters.AddWithValue("@c", column)
                        If CInt(cmd.ExecuteScalar()) = 0 Then Continue For
                    End Using
                    ' DDL can't take table or column names as parameters, so they are formatted in
                    ' between brackets. The column stays nullable.
                    Using cmd As New SqlCommand(String.Format("alter table [{0}] alter column [{1}] nvarchar(max) null", table, column), cn)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>The subset that shows the log (read only); created once, then found by its code.</summary>
        Public Function GetOrCreateBitacoraSubset(ByVal FilterId As Integer) As CLS_SubsetInfo
            Dim subsetBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            ' The subset is looked up by its fixed code first, so repeated calls return the saved
            ' one, and FilterId only counts when the subset is first created.
            Dim subset = subsetBAL.GetSubSetConfiguration(SubsetCode)
            If subset IsNot Nothing Then Return subset
            Dim bookId As Integer = (New CLS_Book).GetId(BookName)
            ' A book not yet registered gives an Id of 0 or less, and no subset is made.
            If bookId <= 0 Then Return Nothing
            subset = New CLS_SubsetInfo With {.Code = SubsetCode, .Title = "Bitácora", .SourceId = bookId, .SourceType = CLS_SubsetInfo.eSubSetSourceType.eLibro,
                .ReadOnly = True, .DisplayExcelButton = True, .DisplayPreviewButton = True, .FilterId = FilterId}
            ' The Id returned by Save is put on the object, so the caller gets the stored subset
            ' with its key.
            subset.Id = subsetBAL.Save(subset)
            Return subset
        End Function

        ''' <summary>Stores the entry (new when its Id is 0); returns its Id.</summary>
        Public Function Save(ByVal Info As CLS_BitacoraInfo) As Integer
            Dim fields As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(FN.FechaImportacion, If(Info.FechaImportacion = Nothing, Now, Info.FechaImportacion), ModEnums.FieldType.Fecha),
                New CLS_FieldValues(FN.FileName, Info.FileName, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.FullFileName, Info.FullFileName, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.XML, Info.XML, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.Message, Info.Message, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.IdgMaestra, Info.IdgMaestra, ModEnums.FieldType._Number),
                New CLS_FieldValues(FN.Origen, Info.Origen, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.Usuario, Info.Usuario, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.Evento, Info.Evento, ModEnums.FieldType._Char),
                New CLS_FieldValues(FN.FechaDeEvento, If(Info.FechaDeEvento = Nothing, Now, Info.FechaDeEvento), ModEnums.FieldType.Fecha),
                New CLS_FieldValues(FN.SolicitudId, Info.SolicitudId, ModEnums.FieldType._Number)}
            ' An Id of 0 or less inserts and puts the new Id on Info, so saving the same object a
            ' second time updates it.
            If Info.Id > 0 Then
                Functions.UpdateinBook(BookName, fields, Nothing, Info.Id, ConnectionString)
            Else
                Info.Id = Functions.InsertinBook(BookName, fields, Nothing, ConnectionString)
            End If
            Return Info.Id
        End Function

        ''' <summary>Logs an event of the current user, now.</summary>
        Public Shared Function PushBitacora(ByVal Evento As String, ByVal FileName As String, ByVal XML As String, ByVal IdgMaestra As Integer,
                                            ByVal Message As String, ByVal Origen As String, ByVal FullFileName As String) As Integer
            ' With no logged-in user, the entry is written with an empty Usuario instead of
            ' failing. SolicitudId is not set here and stays 0.
            Dim user = LORVAVEX.PROCNASA.GLOBAL.gUsuario
            Return New CLS_BitacoraBAL().Save(New CLS_BitacoraInfo With {.Evento = Evento, .FileName = FileName, .XML = XML, .IdgMaestra = IdgMaestra,
                .Message = Message, .Origen = Origen, .FullFileName = FullFileName, .Usuario = If(user IsNot Nothing, user.Login, ""), .FechaDeEvento = Now, .FechaImportacion = Now})
        End Function
    End Class
End Namespace
