' Defines the AyudasGenerales book, a three-field catalogue of Clave, Nombre and Clasificacion,
' and seeds it with six fixed rows in three classifications. GetBookStructure gives the book
' engine the template. VerifyDefault runs against the created book: it reads the header table the
' registry names for it and inserts only the default pairs not yet present, so repeated calls add
' nothing already there. VerifyDefault uses the connection string set at construction or by the
' caller.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Book AyudasGenerales: the small fixed value lists of the capture, one Clasificacion each (the filter helps of
    ''' CLS_CartaPorteUbicacion_BAL and CLS_ComplementoCartaPorte_BAL pick them by Clasificacion and show Clave).
    ''' </summary>
    Public Class CLS_AyudasGenerales_BAL
        Public Const BookName As String = "AyudasGenerales"
        Public Const TemplateVersion As String = "1.0.0.0"
        Public Property ConnectionString As String

        ''' <summary>Clasificacion, Clave, Nombre of the rows VerifyDefault keeps in the book.</summary>
        Private Shared ReadOnly Defaults As String()() = {
            ({"ALTURA_CABOTAJE", "Altura", "Altura"}), ({"ALTURA_CABOTAJE", "Cabotaje", "Cabotaje"}),
            ({"TIPO_UBICACION", "Origen", "Origen"}), ({"TIPO_UBICACION", "Destino", "Destino"}),
            ({"ENTRADA_SALIDA", "Entrada", "Entrada"}), ({"ENTRADA_SALIDA", "Salida", "Salida"})}

        ''' <summary>
        ''' ConnectionString comes from the global configuration when that is loaded; otherwise the
        ''' caller must set it before VerifyDefault.
        ''' </summary>
        Public Sub New()
            If LORVAVEX.PROCNASA.GLOBAL.CONFIG IsNot Nothing Then ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Fields As New CLS_Template_Field_Collection
            ' Field order sets the layout. Only the first field, Clave, gets the CLAVE key type,
            ' and Fields.Count before each Add places Clave at Y 5/tab 0, Nombre at Y 26/tab 4 and
            ' Clasificacion at Y 47/tab 8.
            For Each name In {CLS_AyudasGenerales_Info.FieldNames.Clave, CLS_AyudasGenerales_Info.FieldNames.Nombre, CLS_AyudasGenerales_Info.FieldNames.Clasificacion}
                Fields.Add(New CLS_Template_Fields With {.FieldName = name, .Description = name, .FieldType = If(Fields.Count = 0, "CLAVE", "TEXTO"), .Length = 100,
                           .SectionType = "E"c, .Coord_X = 5, .Coord_Y = 5 + Fields.Count * 21, .TabIndex = Fields.Count * 4, .Width = 112})
            Next
            Dim bookInfo As New CLS_BookInfo With {.Name = BookName, .Description = "Ayudas generales de Carta Porte", .HeaderTableName = BookName}
            Return New CLS_BookStructure(AssemblyName, bookInfo, String.Format("Book {0}", BookName), New CLS_Template With {.Version = TemplateVersion, .Description = BookName, .Fields = Fields})
        End Function

        ''' <summary>Adds the default rows the book lacks (same Clasificacion and Clave).</summary>
        Public Sub VerifyDefault()
            Try
                Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
                If String.IsNullOrWhiteSpace(table) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
                ' Existing pairs are read once, counting only rows with NUM_DOC above 0. Rows the
                ' loop inserts are not added to this table, so each Clasificacion/Clave pair must
                ' appear only once in Defaults.
                Dim existing As DataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select Clasificacion, Clave from {0} where NUM_DOC > 0;", table), ConnectionString)
                For Each d In Defaults
                    ' Example: if an existing row holds TIPO_UBICACION/Origen, that default is
                    ' skipped, and only a missing pair such as TIPO_UBICACION/Destino is inserted.
                    If existing.Select(String.Format("Clasificacion = '{0}' and Clave = '{1}'", d(0), d(1))).Length > 0 Then Continue For
                    Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {
                        New CLS_FieldValues(CLS_AyudasGenerales_Info.FieldNames.Clave, d(1), ModEnums.FieldType.Clave),
                        New CLS_FieldValues(CLS_AyudasGenerales_Info.FieldNames.Nombre, d(2), ModEnums.FieldType.Texto),
                        New CLS_FieldValues(CLS_AyudasGenerales_Info.FieldNames.Clasificacion, d(0), ModEnums.FieldType.Texto)}, Nothing, ConnectionString)
                Next
            Catch ex As Exception
                ' The message gains the method name, and the original exception stays as
                ' InnerException.
                Throw New Exception(String.Format("VerifyDefault: {0}", ex.Message), ex)
            End Try
        End Sub
    End Class
End Namespace
