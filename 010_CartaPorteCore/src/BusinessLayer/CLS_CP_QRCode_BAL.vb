' Produces the Carta Porte verification QR image of an issued voucher and keeps it in the
' CP_QRCode book, one row per voucher book id and voucher id. At setup, GetBookStructure defines
' the two numeric key fields and AlterTableFieldQRCode adds the QRCode column. At run time,
' BuildAndInsertQRCode reads the voucher's CFDXML, and BuildQRText turns its IdCCP, origin
' departure and stamp date into a query string. BuildQRCode renders that string as BMP bytes, and
' the old row is replaced by an inserted row whose image column is then updated.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
    ''' <summary>
    ''' The Carta Porte verification QR code of an issued voucher (book CP_QRCode), kept while its report is exported:
    ''' the SAT's Carta Porte query address with the complement's IdCCP, the departure date and time of the origin
    ''' and the stamping date, read from the voucher's stored CFDI.
    ''' </summary>
    Public Class CLS_CP_QRCode_BAL
        Public Const BookName As String = "CP_QRCode"
        Public Const TemplateVersion As String = "1.0.0.0"
        Public Const UrlVerificacion As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/verificaccp/default.aspx"
        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Fields As New CLS_Template_Field_Collection
            ' Both key fields are mandatory numbers, placed at Y 0 and Y 20 with tab stops 0 and
            ' 5.
            For Each name In {"ComprobanteBookId", "ComprobanteId"}
                Fields.Add(New CLS_Template_Fields With {.FieldName = name, .Description = name, .FieldType = "NUMERO", .isMandatory = True, .SectionType = "E",
                           .Coord_X = 0, .Coord_Y = Fields.Count * 20, .TabIndex = Fields.Count * 5})
            Next
            Dim book As New CLS_BookInfo With {.Name = BookName, .Description = "QR Code de Carta Porte", .HeaderTableName = BookName}
            Return New CLS_BookStructure(AssemblyName, book, "Book de QRCodes de Carta Porte de los comprobantes.", New CLS_Template With {.Description = BookName, .Fields = Fields, .Version = TemplateVersion})
        End Function

        ''' <summary>Adds the image column that holds the code (the book's template has no image field type); within the setup's
        ''' open transaction (SqlHelper.CHKConnections), where the book was just made, when there is one.</summary>
        Public Shared Sub AlterTableFieldQRCode()
            Dim table As String = New CLS_MAESTRA().GetHeaderTableName(BookName)
            Dim cs = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            ' Item1 of the shared tuple is the connection and Item2 its transaction. Without a
            ' tuple, a private connection is opened with no transaction.
            Dim chk = LORVAVEX.PROCNASA.DataAccess.SqlHelper.GetCHKConnections(cs)
            Dim cn = If(chk IsNot Nothing, chk.Item1, New SqlConnection(cs))
            ' IF NOT EXISTS makes reruns harmless. The table name is bound as @Table for the
            ' catalogue lookup, but it has to be spliced into ALTER TABLE as an identifier.
            Using cmd As New SqlCommand(String.Format("if not exists(select 1 from INFORMATION_SCHEMA.COLUMNS where TABLE_NAME = @Table and COLUMN_NAME = 'QRCode') alter table {0} add QRCode image", table), cn, If(chk Is Nothing, Nothing, chk.Item2))
                cmd.Parameters.AddWithValue("@Table", table)
                If cn.State <> ConnectionState.Open Then cn.Open()
                cmd.ExecuteNonQuery()
            End Using
            ' Only the private connection is disposed; the shared one stays open for the rest of
            ' the setup.
            If chk Is Nothing Then cn.Dispose()
        End Sub

        ''' <summary>The text of the code, from the stored CFDI of a voucher with the Carta Porte complement.</summary>
        Public Shared Function BuildQRText(CFDXML As String) As String
            Dim doc = XDocument.Parse(CFDXML)
            ' Elements are found by local name, so the lookup ignores namespaces and prefixes.
            Dim cartaPorte = doc.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "CartaPorte")
            Dim timbre = doc.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "TimbreFiscalDigital")
            If cartaPorte Is Nothing OrElse cartaPorte.Attribute("IdCCP") Is Nothing Then Throw New Exception("El comprobante no tiene complemento Carta Porte con IdCCP.")
            ' A missing origin stop or stamp leaves its date empty; only a missing IdCCP fails.
            ' Example: IdCCP X, origin departure D and stamp date S give
            ' UrlVerificacion?IdCCP=X&FechaOrig=D&FechaTimb=S, with the values inserted as read.
            Dim origen = cartaPorte.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "Ubicacion" AndAlso CStr(e.Attribute("TipoUbicacion")) = "Origen")
            Return String.Format("{0}?IdCCP={1}&FechaOrig={2}&FechaTimb={3}", UrlVerificacion, CStr(cartaPorte.Attribute("IdCCP")),
                                 If(origen Is Nothing, "", CStr(origen.Attribute("FechaHoraSalidaLlegada"))), If(timbre Is Nothing, "", CStr(timbre.Attribute("FechaTimbrado"))))
        End Function

        Public Function BuildQRCode(CFDXML As String) As Byte()
            Dim encoder As New ThoughtWorks.QRCode.Codec.QRCodeEncoder With {.QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE,
                .QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.Q, .QRCodeVersion = 0, .QRCodeScale = 7}
            ' The text is encoded as UTF-8 bytes in byte mode with error correction Q, and the
            ' bitmap is returned as BMP bytes for the image column.
            Return LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(encoder.Encode(BuildQRText(CFDXML), System.Text.Encoding.UTF8), System.Drawing.Imaging.ImageFormat.Bmp)
        End Function

        ''' <summary>Builds the code of the voucher (its book and id) and stores it, replacing an earlier one.</summary>
        Public Function BuildAndInsertQRCode(ComprobanteBookId As Integer, ComprobanteId As Integer) As Boolean
            Try
                ' Both ids must be positive. The voucher's header table is then resolved from its
                ' book id.
                If ComprobanteBookId <= 0 OrElse ComprobanteId <= 0 Then Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim voucher As New DataTable
                Using da As New SqlDataAdapter(String.Format("select CFDXML from {0} where NUM_DOC = @Id", maestra.GetHeaderTableName(ComprobanteBookId)), ConnectionString)
                    da.SelectCommand.Parameters.AddWithValue("@Id", ComprobanteId)
                    da.Fill(voucher)
                End Using
                If voucher.Rows.Count = 0 Then Throw New Exception(String.Format("No se encontró el comprobante {0} del book {1}.", ComprobanteId, ComprobanteBookId))
                ' Leading question marks are removed so the text starts where XDocument.Parse can
                ' read it. The code is built before the delete, so an unreadable CFDI throws and
                ' the stored code stays.
                Dim code As Byte() = BuildQRCode(voucher.Rows(0)(0).ToString().Trim().TrimStart("?"c))
                ' Deleting before inserting keeps one row per voucher pair. The delete, insert and
                ' update use separate connections with no shared transaction, so a failure after
                ' the delete leaves the voucher without a code until the next run.
                DeleteQRCode(ComprobanteBookId, ComprobanteId)
                Dim id As Integer = Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {
                    New CLS_FieldValues("ComprobanteBookId", ComprobanteBookId, ModEnums.FieldType.Numero), New CLS_FieldValues("ComprobanteId", ComprobanteId, ModEnums.FieldType.Numero)}, Nothing, ConnectionString)
                ' The id that InsertinBook returns is matched against NUM_DOC. The image goes in
                ' through a separate parameterized update, because the book insert carries only
                ' the template fields.
                Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(String.Format("update {0} set QRCode = @QRCode where NUM_DOC = @Id", maestra.GetHeaderTableName(BookName)), cn)
                    cmd.Parameters.AddWithValue("@QRCode", code)
                    cmd.Parameters.AddWithValue("@Id", id)
                    cn.Open()
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_CP_QRCode_BAL.BuildAndInsertQRCode: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns the number of rows removed, which is 0 when the voucher had no code.
        ''' </summary>
        Public Function DeleteQRCode(ComprobanteBookId As Integer, ComprobanteId As Integer) As Integer
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(String.Format("delete from {0} where ComprobanteBookId = @BookId and ComprobanteId = @Id", table), cn)
                cmd.Parameters.AddWithValue("@BookId", ComprobanteBookId)
                cmd.Parameters.AddWithValue("@Id", ComprobanteId)
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
