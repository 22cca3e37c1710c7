' Turns a table of invoice rows into a comma-separated text file, with one line per row and no
' header row. CreateInterfazFileReport walks the table's default view in the order the caller has
' set. It builds each line in a StringBuilder and writes it through a StreamWriter that creates or
' overwrites the target file.
Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazAlbedorBAL

#Region "Metodos Publicos"

    ''' <summary>
    ''' Crea Archivo creeDB.csv de acuerdo al Datatable
    ''' </summary>
    ''' <param name="Data"></param>
    ''' <param name="fileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateInterfazFileReport(ByVal Data As DataTable,
                                             ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            ' The StreamWriter constructor that takes only a path creates the file or replaces an
            ' existing one and writes UTF-8 text. The Finally block closes the writer whether the
            ' loop finishes or throws.
            sw = New System.IO.StreamWriter(fileName)
            Dim bufferA, bufferB, bufferC, bufferD, bufferE As System.Text.StringBuilder
            Dim line As String
            Dim sRfcEmisor, sRfcReceptor As String
            Dim dFechaEmision As Date
            ' Rows are read through DefaultView, so any Sort or RowFilter the caller put on that
            ' view decides which rows are written and in what order.
            For Each row As DataRowView In Data.DefaultView
                bufferA = New System.Text.StringBuilder
                bufferB = New System.Text.StringBuilder
                bufferC = New System.Text.StringBuilder
                bufferD = New System.Text.StringBuilder
                bufferE = New System.Text.StringBuilder
                sRfcEmisor = MOD_Funciones.ParseRfcString(row("EmisorRFC").ToString.Trim)
                sRfcReceptor = MOD_Funciones.ParseRfcString(row("ReceptorRFC").ToString.Trim)
                'Fecha Emision
                dFechaEmision = CDate(row("InvoiceDate"))
                'Imprimimos los datos
                '1.Agrega la Linea Cabecero            
                bufferA.Append(row("EmisorRFC").ToString.Replace(",", " ")) 'RfcEmisor
                bufferA.Append(",")
                ' Text columns have each comma replaced by a space so they stay in one column, for
                ' example a name "A, B" is written as "A  B". Numeric columns are written with
                ' plain ToString and no replacement.
                bufferA.Append(row("EmisorName").ToString.Replace(",", " ")) 'NombreEmisor
                bufferA.Append(",")
                bufferA.Append(row("UUID").ToString.Replace(",", " ")) 'UUID
                bufferA.Append(",")
                ' InvoiceDate was converted with CDate above, so a DBNull or unconvertible value
                ' throws before anything is written for that row. The value is written in
                ' year-month-day order with a 24-hour clock.
                bufferA.Append(dFechaEmision.ToString("yyyy-MM-dd HH:mm:sss")) 'FechaEmision=Date
                bufferA.Append(",")
                ' When FolioSeries or FolioNumber is DBNull, a single space is written in its
                ' place, so the column count stays the same.
                bufferA.Append(IIf(IsDBNull(row("FolioSeries")), " ", row("FolioSeries").ToString.Replace(",", " "))) 'Serie  
                bufferA.Append(",")
                bufferA.Append(IIf(IsDBNull(row("FolioNumber")), " ", row("FolioNumber").ToString.Replace(",", " "))) 'Folio
                bufferA.Append(",")
                bufferA.Append(row("SubTotal").ToString) 'subtotal
                bufferA.Append(",")
                ' The discount column is always the literal 0.00, and no source column feeds it.
                bufferA.Append("0.00") 'DESCUENTO
                bufferA.Append(",")
                bufferA.Append(row("IVA").ToString) 'Iva
                bufferA.Append(",")
                bufferA.Append(row("IvaRetenido").ToString) 'Retenido Iva
                bufferA.Append(",")
                bufferA.Append(row("IsrRetenido").ToString) 'Retenido Isr
                bufferA.Append(",")
                bufferA.Append(row("Total").ToString) 'Total
                bufferA.Append(",")
                bufferA.Append(row("ReceptorRFC").ToString.Replace(",", " ")) 'RfcReceptor
                bufferA.Append(",")
                bufferA.Append(row("ReceptorName").ToString.Replace(",", " ")) 'NombreReceptor
                ' Appending an empty string adds nothing, so the line ends with the receptor name
                ' and carries 14 fields separated by 13 commas.
                bufferA.Append("")
                line = bufferA.ToString
                sw.WriteLine(line)
            Next
            sw.Close()
            Return sw

        Catch ex As Exception
            Throw ex
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Function

#End Region

End Class
End Namespace
