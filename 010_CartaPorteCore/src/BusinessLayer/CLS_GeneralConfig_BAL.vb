' Describes, reads and saves the general settings of the Carta Porte module, kept as the
' lowest-numbered record of an eBook book. GetBookStructure declares the seven header fields that
' the other two methods read and write. GetGeneralConfig copies that record's columns into the
' entity, and Save writes the same seven fields back. ConnectionString comes from the global
' configuration when one exists and must otherwise be set before either data method is called.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' The Carta Porte module's general settings: book CP_GralConfig, first record (Facturak's CLS_GeneralConfigDAO
    ''' reads the same book to override its own settings when it runs as the Carta Porte interface).
    ''' </summary>
    Public Class CLS_GeneralConfig_BAL
        ''' <summary>
        ''' Also the name passed to CLS_MAESTRA to find the header table.
        ''' </summary>
        Public Const BookName As String = "CP_GralConfig"
        Public Const TemplateVersion As String = "1.0.0.0"
        Public Property ConnectionString As String

        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Fields As New CLS_Template_Field_Collection
            ' Each entry holds the column constant, the book field type and the caption, in
            ' display order.
            For Each f In {({CLS_GeneralConfig_Info.FieldName.EnProduccion, "SINO", "En producción"}), ({CLS_GeneralConfig_Info.FieldName.NoDecimalesCFD, "NUMERO", "Decimales del CFDI"}),
                           ({CLS_GeneralConfig_Info.FieldName.PSECFDI, "NUMERO", "PAC"}), ({CLS_GeneralConfig_Info.FieldName.MostrarFhaGenerarCFD, "SINO", "Pedir fecha al generar"}),
                           ({CLS_GeneralConfig_Info.FieldName.RegimenFiscal, "CLAVE", "Régimen fiscal"}), ({CLS_GeneralConfig_Info.FieldName.EnviarAFacturak, "SINO", "Enviar a Facturak"}),
                           ({CLS_GeneralConfig_Info.FieldName.FacturakProjectId, "NUMERO", "Proyecto Facturak"})}
                ' Every field has length 10 and they stack vertically: the fourth field sits at
                ' Coord_Y 5 + 3 * 21 = 68 with TabIndex 12.
                Fields.Add(New CLS_Template_Fields With {.FieldName = f(0), .FieldType = f(1), .Description = f(2), .SectionType = "E"c, .Length = 10,
                           .Coord_X = 5, .Coord_Y = 5 + Fields.Count * 21, .TabIndex = Fields.Count * 4, .Width = 112})
            Next
            ' No detail table is named, because the book has header fields only.
            Dim bookInfo As New CLS_BookInfo With {.Name = BookName, .Description = "Configuración general de Carta Porte", .HeaderTableName = BookName}
            Return New CLS_BookStructure(AssemblyName, bookInfo, String.Format("Book {0}", BookName), New CLS_Template With {.Version = TemplateVersion, .Description = BookName, .Fields = Fields})
        End Function

        ''' <summary>The first record of the book; an entity with its defaults when the book holds none.</summary>
        Public Function GetGeneralConfig() As CLS_GeneralConfig_Info
            Try
                Dim result As New CLS_GeneralConfig_Info
                ' The physical table name is looked up from the book registry instead of being
                ' taken as the book name.
                Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                ' A book with no registered header table stops the read here, with a message
                ' naming the book.
                If String.IsNullOrWhiteSpace(table) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                ' Records with NUM_DOC above 0 are sorted ascending, so with records 3 and 7
                ' present, record 3 is read.
                Dim dt As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where NUM_DOC > 0 order by NUM_DOC;", table), ConnectionString)
                ' With no record, the entity is returned as newly constructed, with its default
                ' values.
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return result
                Dim r As DataRow = dt.Rows(0)
                With result
                    ' Id is read without a null check; each other column keeps the entity's
                    ' default when it is null.
                    .Id = CInt(r(CLS_GeneralConfig_Info.FieldName.Id))
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.EnProduccion)) Then .EnProduccion = CBool(r(CLS_GeneralConfig_Info.FieldName.EnProduccion))
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.NoDecimalesCFD)) Then .NoDecimalesCFD = CInt(r(CLS_GeneralConfig_Info.FieldName.NoDecimalesCFD))
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.PSECFDI)) Then .PSECFDI = CInt(r(CLS_GeneralConfig_Info.FieldName.PSECFDI))
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.MostrarFhaGenerarCFD)) Then .MostrarFhaGenerarCFD = CBool(r(CLS_GeneralConfig_Info.FieldName.MostrarFhaGenerarCFD))
                    ' Leading and trailing spaces are removed from the stored regime key.
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.RegimenFiscal)) Then .RegimenFiscal = CStr(r(CLS_GeneralConfig_Info.FieldName.RegimenFiscal)).Trim()
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.EnviarAFacturak)) Then .EnviarAFacturak = CBool(r(CLS_GeneralConfig_Info.FieldName.EnviarAFacturak))
                    If Not IsDBNull(r(CLS_GeneralConfig_Info.FieldName.FacturakProjectId)) Then .FacturakProjectId = CInt(r(CLS_GeneralConfig_Info.FieldName.FacturakProjectId))
                End With
                Return result
            Catch ex As Exception
                ' Adds the method name to the message and keeps the original exception as the
                ' inner one.
                Throw New Exception(String.Format("GetGeneralConfig: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>Id 0 inserts and returns the new Id; any other Id updates that record and returns it.</summary>
        Public Function Save(ByVal Info As CLS_GeneralConfig_Info) As Integer
            ' All values are saved as text, so Booleans go through CStr and become True or False.
            Dim header As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.EnProduccion, CStr(Info.EnProduccion), ModEnums.FieldType.SiNo),
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.NoDecimalesCFD, CStr(Info.NoDecimalesCFD), ModEnums.FieldType.Numero),
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.PSECFDI, CStr(CInt(Info.PSECFDI)), ModEnums.FieldType.Numero),
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.MostrarFhaGenerarCFD, CStr(Info.MostrarFhaGenerarCFD), ModEnums.FieldType.SiNo),
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.RegimenFiscal, Info.RegimenFiscal, ModEnums.FieldType.Clave),
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.EnviarAFacturak, CStr(Info.EnviarAFacturak), ModEnums.FieldType.SiNo),
                New CLS_FieldValues(CLS_GeneralConfig_Info.FieldName.FacturakProjectId, CStr(Info.FacturakProjectId), ModEnums.FieldType.Numero)}
            ' The insert's result is returned as the new record's Id.
            If Info.Id = 0 Then Return Functions.InsertinBook(BookName, header, Nothing, ConnectionString)
            ' The update's result is not checked, so the existing Id is returned whatever the
            ' update reports, unlike the book classes' Save, which returns 0 when no row changed.
            Functions.UpdateinBook(BookName, header, Nothing, Info.Id, ConnectionString)
            Return Info.Id
        End Function
    End Class
End Namespace
