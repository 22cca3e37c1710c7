' Reads received invoices for a date range and writes them to a pipe-delimited text file, one line
' per invoice. GetComprobantesReceived builds a new data-access object on each call, stores it in
' _EvnerenDAO and returns that object's table. CreateInterfazSapReport takes such a table, sorts
' it and writes each row. The writer is closed before the method returns or rethrows.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces

Namespace BusinessLayer.Interfaces
Public Class CLS_InterfazEvnerenBAL
    ''' <summary>
    ''' Replaced on every GetComprobantesReceived call, and nothing else in the class reads it.
    ''' </summary>
    Private _EvnerenDAO As CLS_InterfazEvnerenDAO

#Region "Metodos para Facturas Emitidas"

    'Obtener Detalle de Facturas Recibidas
    Public Function GetComprobantesReceived(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        _EvnerenDAO = New CLS_InterfazEvnerenDAO()
        Return _EvnerenDAO.GetComprobantesReceived(FechaInicial, FechaFinal)
    End Function

    ''' <summary>
    ''' Crea Archivo Texto por Sociedad de acuerdo al Datatable por Parametro
    ''' </summary>
    ''' <param name="Data"></param>
    ''' <param name="fileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateInterfazSapReport(ByVal Data As DataTable,
                                       ByVal fileName As String)
        Dim sw As System.IO.StreamWriter = Nothing
        Try
            sw = New System.IO.StreamWriter(fileName)
            Dim bufferA, bufferB, bufferC, bufferD, bufferE As System.Text.StringBuilder
            Dim line As String
            Dim sRfcEmisor As String
            Dim dFechaEmision As Date
            ' Setting Sort on the caller's DefaultView also changes that view for the caller. Rows
            ' come out grouped by Sociedad, then by FechaDocumento, then by EmisorRFC.
            Data.DefaultView.Sort = "Sociedad,FechaDocumento,EmisorRFC" 'Ordenamiento por Sociedad

            For Each row As DataRowView In Data.DefaultView
                bufferA = New System.Text.StringBuilder
                bufferB = New System.Text.StringBuilder
                bufferC = New System.Text.StringBuilder
                bufferD = New System.Text.StringBuilder
                bufferE = New System.Text.StringBuilder
                sRfcEmisor = MOD_Funciones.ParseRfcString(row("EmisorRFC").ToString.Trim)
                'Fecha Emision
                dFechaEmision = CDate(row("FechaDocumento"))
                'Imprimimos los datos del Documento para la Cabecera de Tipo Y Sociedad
                bufferA.Append("|")
                bufferA.Append(row("Tipo").ToString) '|$Tipo    
                bufferA.Append("|")
                bufferA.Append(row("Sociedad").ToString) '|$Sociedad    
                bufferA.Append("|")
                'Imprimimos Fecha del Documento
                bufferB.Append(row("FechaDocumento").Day.ToString.PadLeft(2, "0"))
                bufferB.Append(".")
                bufferB.Append(row("FechaDocumento").Month.ToString.PadLeft(2, "0"))
                bufferB.Append(".")
                bufferB.Append(row("FechaDocumento").Year.ToString.PadLeft(4, "0"))
                ' bufferB ends with a pipe and bufferC starts with one, so an empty field sits
                ' between the date and Referencia.
                bufferB.Append("|")
                'Imprimimos Datos de Factura por Partida
                bufferC.Append("|")
                bufferC.Append(row("Referencia").ToString) '|Referencia
                bufferC.Append("|")
                ' Amounts use a pattern with no group separator and two decimals, so 1234.5
                ' becomes 1234.50. The tax rate pattern has no decimals, so 16 stays 16 and 15.6
                ' rounds to 16.
                bufferC.Append(Format(row("Total"), "#######0.00")) '|Total del Documento
                bufferC.Append("|")
                bufferC.Append(row("Moneda").ToString) '|Moneda
                bufferC.Append("|")
                bufferC.Append(Format(row("ImpuestoTasa"), "#######0")) '|Tasa de Impuesto
                bufferC.Append("|")
                bufferC.Append(Format(row("ImpuestoImporte"), "#######0.00")) '|Importe del Impuesto
                bufferC.Append("|")
                bufferC.Append(row("NoDeOrden").ToString) '|NoDeOrden
                bufferC.Append("|")
                bufferC.Append(row("EmisorRFC").ToString) '|EmisorRFC
                bufferC.Append("|")
                bufferC.Append(row("ClaveProveedor").ToString) '|ClaveProveedoSAP
                bufferC.Append("|")
                bufferC.Append(row("EmisorName").ToString) '|EmisorNombre
                bufferC.Append("|")

                ' Each line reads
                ' |Tipo|Sociedad|date||Referencia|Total|Moneda|rate|tax|NoDeOrden|EmisorRFC|ClaveProveedor|EmisorName|,
                ' with a leading and a trailing pipe.
                line = bufferA.ToString & bufferB.ToString & bufferC.ToString
                'Escribimos en el Archivo
                sw.WriteLine(line)
            Next
            sw.Close()
            Return sw

        Catch ex As Exception
            ' The writer is closed here before the exception is rethrown, so the file handle is
            ' released on failure as well.
            If sw IsNot Nothing Then sw.Close()
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
