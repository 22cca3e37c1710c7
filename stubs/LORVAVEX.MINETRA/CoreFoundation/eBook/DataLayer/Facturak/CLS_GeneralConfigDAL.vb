' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL: reads
' the invoicing module's general settings, the first document of the book eFact_GralConfig, into CLS_GeneralConfigInfo.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak
    Public Class CLS_GeneralConfigDAL
        Public Const BookName As String = "eFact_GralConfig"
        Public Property ConnectionString As String = ""

        ' Columns stored under another name than the setting they hold.
        Private Shared ReadOnly Renamed As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"FhaGenerarCFD", "MostrarFhaGenerarCFD"}, {"AgenciasAuto", "ModoAgenciasAuto"}}

        ''' <summary>The transaction the settings are written under (none: each statement runs on its own).</summary>
        Public Function getTransaction() As Object
            Return Nothing
        End Function

        ''' <summary>The stored settings; defaults when the book or its document is missing.</summary>
        Public Function GetGeneralConfiguracion() As CLS_GeneralConfigInfo
            Dim info As New CLS_GeneralConfigInfo
            Dim book = New BusinessLayer.CLS_Book(ConnectionString).GetBook(BookName)
            If book Is Nothing OrElse Not TableExists(book.HeaderTableName, ConnectionString) Then Return info
            Dim t = Table(String.Format("select top 1 * from {0} where NUM_DOC > 0 order by NUM_DOC", book.HeaderTableName), ConnectionString)
            If t.Rows.Count = 0 Then Return info
            Dim row = t.Rows(0)
            info.Id = CInt(row("NUM_DOC"))
            For Each c As DataColumn In t.Columns
                Dim name = If(Renamed.ContainsKey(c.ColumnName), Renamed(c.ColumnName), c.ColumnName)
                Dim p = GetType(CLS_GeneralConfigInfo).GetProperty(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                If p Is Nothing OrElse Not p.CanWrite OrElse p.Name = "Id" OrElse IsDBNull(row(c)) Then Continue For
                Try
                    Dim v = row(c)
                    If p.PropertyType.IsEnum Then
                        p.SetValue(info, [Enum].ToObject(p.PropertyType, CInt(v)))
                    ElseIf p.PropertyType Is GetType(Boolean) Then
                        p.SetValue(info, CBool(If(TypeOf v Is String, If(CStr(v).Trim() = "1", True, CBool(v)), v)))
                    Else
                        p.SetValue(info, Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(v, p.PropertyType))
                    End If
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                    ' A value that does not fit the setting leaves its default.
                End Try
            Next
            Return info
        End Function
    End Class
End Namespace
