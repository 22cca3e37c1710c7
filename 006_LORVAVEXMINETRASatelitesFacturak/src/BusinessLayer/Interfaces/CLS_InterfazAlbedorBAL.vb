' Turns each row of an invoice DataTable into one comma-separated line of a text file, with no
' header row; a StreamWriter opened on the given path replaces any existing file. Columns go in a
' fixed order: emisor RFC and name, UUID, invoice date-time, folio series and number, subtotal, a
' fixed discount, IVA, withheld IVA, withheld ISR, total, receptor RFC and name. Rows are read
' through the table's DefaultView, so any sort or filter the caller set on that view decides which
' rows appear and in what order.
Option Strict On
Option Explicit On

Imports System.Text
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfazContpaqBAL

Namespace BusinessLayer.Interfaces
    Public Class CLS_InterfazAlbedorBAL


        ''' <summary>
        ''' Needs the columns EmisorRFC, ReceptorRFC, InvoiceDate, EmisorName, UUID, FolioSeries,
        ''' FolioNumber, SubTotal, IVA, IvaRetenido, IsrRetenido, Total and ReceptorName; a missing
        ''' one raises an exception and ends the file.
        ''' </summary>
        Public Function CreateInterfazFileReport(ByVal Data As DataTable, ByVal fileName As String) As Object
            Dim oFile As StreamWriter = Nothing
            Try
                oFile = New StreamWriter(fileName)
                For Each oRow As DataRowView In Data.DefaultView
                    Dim sLine As StringBuilder = New StringBuilder()
                    Dim sData, sFolio As StringBuilder

                    sData = New StringBuilder()
                    sFolio = New StringBuilder()
                    Dim sAlmacen, sDescripcion, sTitulo, oNum As StringBuilder

                    sAlmacen = New StringBuilder()
                    sDescripcion = New StringBuilder()
                    sTitulo = New StringBuilder()
                    oNum = New StringBuilder()

                    Dim RfcParsed As RfcParts = MOD_Funciones.ParseRfcString(oRow("EmisorRFC").ToString().Trim)
                    Dim RfcReceptorParsed As RfcParts = MOD_Funciones.ParseRfcString(oRow("ReceptorRFC").ToString().Trim)


                    ' CDate needs a value convertible to Date, so a DBNull InvoiceDate throws and
                    ' stops the whole export.
                    Dim invoiceDate As Date = CDate(oRow("InvoiceDate"))

                    'Rfc Emisor
                    sLine.Append(oRow("EmisorRFC").ToString().Replace(",", " "))
                    ' Text values such as the one just appended have their commas turned into
                    ' spaces, so a value can never spill into the next column; the numeric columns
                    ' below are written as-is.
                    sLine.Append(",")
                    'Nombre emisor
                    sLine.Append(oRow("EmisorName").ToString().Replace(",", " "))
                    sLine.Append(",")
                    'UUID
                    sLine.Append(oRow("UUID").ToString().Replace(",", " "))
                    sLine.Append(",")
                    'invoicedatetime
                    sLine.Append(invoiceDate.ToString("yyyy-MM-dd HH:mm:sss"))
                    sLine.Append(",")
                    'folio serie
                    sLine.Append(IIf(IsDBNull(oRow("FolioSeries")), " ", oRow("FolioSeries").ToString().Replace(",", " ")))
                    sLine.Append(",")
                    'folio number
                    sLine.Append(IIf(IsDBNull(oRow("FolioNumber")), " ", oRow("FolioNumber").ToString().Replace(",", " ")))
                    sLine.Append(",")
                    'subtotal
                    sLine.Append(oRow("SubTotal").ToString())
                    sLine.Append(",")
                    'Descuento
                    sLine.Append("0.00")
                    sLine.Append(",")
                    'IVA
                    sLine.Append(oRow("IVA").ToString())
                    sLine.Append(",")
                    'IVA Retenido
                    sLine.Append(oRow("IvaRetenido").ToString())
                    sLine.Append(",")
                    'ISR
                    sLine.Append(oRow("IsrRetenido").ToString())
                    sLine.Append(",")
                    'Total
                    sLine.Append(oRow("Total").ToString())
                    sLine.Append(",")
                    'Rfc Receptor
                    sLine.Append(oRow("ReceptorRFC").ToString().Replace(",", " "))
                    sLine.Append(",")
                    'Razon Social Receptor
                    sLine.Append(oRow("ReceptorName").ToString().Replace(",", " "))
                    ' The last column gets no trailing separator.
                    sLine.Append("")

                    Dim l As String = sLine.ToString()

                    oFile.WriteLine(l)
                Next

                oFile.Close()

                Return oFile
            Catch ex As Exception
                Throw ex
            Finally
                ' Finally closes the writer on the failure path as well; after the Close above, a
                ' second Close on a StreamWriter has no further effect.
                If oFile IsNot Nothing Then oFile.Close()
            End Try


        End Function

    End Class
End Namespace
