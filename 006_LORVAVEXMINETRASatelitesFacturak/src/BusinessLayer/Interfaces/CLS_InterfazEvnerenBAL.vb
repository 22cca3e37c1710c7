' Fetches received invoices for a date range from CLS_InterfazEvnerenDAO and writes a table of
' them as a pipe-delimited text file, one line per row with no header. Each line opens with a pipe
' and ends every field with one: type, company, document date as dd.MM.yyyy, reference, total,
' currency, tax rate, tax amount, order number, emisor RFC, supplier key and emisor name. Option
' Strict Off is what lets the date parts be read from the untyped row value at run time.
Option Strict Off
Option Explicit On

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InterfazContpaqBAL
Imports System.Text
Imports System.IO

Namespace BusinessLayer.Interfaces
    Public Class CLS_InterfazEvnerenBAL

        Private _EvnerenDAO As CLS_InterfazEvnerenDAO
        ''' <summary>
        ''' Each call replaces the field with a new DAO, so nothing is shared between calls.
        ''' </summary>
        Function GetComprobantesReceived(ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime) As DataTable
            _EvnerenDAO = New CLS_InterfazEvnerenDAO
            Return _EvnerenDAO.GetComprobantesReceived(FechaInicial, FechaFinal)
        End Function

        ''' <summary>
        ''' With no As clause this returns Object, here the already closed StreamWriter.
        ''' </summary>
        Function CreateInterfazSapReport(Data As DataTable, fileName As String)
            Dim oFile As StreamWriter = Nothing
            Try
                oFile = New StreamWriter(fileName)

                ' The sort is set on the caller's table view and stays there after the call; the
                ' three columns must exist or the assignment throws.
                Data.DefaultView.Sort = "Sociedad,FechaDocumento,EmisorRFC"
                For Each oRow As DataRowView In Data.DefaultView
                    Dim sLine As StringBuilder = New StringBuilder()
                    Dim sData, sImpuesto, sFecha, sOrden As StringBuilder

                    sData = New StringBuilder()
                    sImpuesto = New StringBuilder()
                    sFecha = New StringBuilder()
                    sOrden = New StringBuilder


                    Dim RfcParsed As RfcParts = MOD_Funciones.ParseRfcString(oRow("EmisorRFC").ToString().Trim)

                    Dim invoiceDate As Date = CDate(oRow("FechaDocumento"))

                    sLine.Append("|")

                    'Tipo documento
                    sLine.Append(oRow("Tipo").ToString())
                    sLine.Append("|")
                    'Sociedad 
                    sLine.Append(oRow("Sociedad").ToString())
                    sLine.Append("|")

                    'Fecha doc
                    sFecha.Append(oRow("FechaDocumento").Day.ToString().PadLeft(2, "0"c))
                    sFecha.Append(".")
                    sFecha.Append(oRow("FechaDocumento").Month.ToString().PadLeft(2, "0"c))
                    sFecha.Append(".")
                    sFecha.Append(oRow("FechaDocumento").Year.ToString().PadLeft(4, "0"c))
                    sFecha.Append("|")

                    'llenar impuesto string, se necesita en seccion fija contable SAP
                    'Referencia
                    sImpuesto.Append("|")
                    sImpuesto.Append(oRow("Referencia").ToString())
                    sImpuesto.Append("|")
                    'Total
                    sImpuesto.Append(Format(oRow("Total"), "#######0.00"))
                    sImpuesto.Append("|")

                    'Moneda
                    sImpuesto.Append(oRow("Moneda").ToString())
                    sImpuesto.Append("|")

                    'Tasa Impuesto
                    sImpuesto.Append(Format(oRow("ImpuestoTasa"), "#######0"))
                    sImpuesto.Append("|")

                    'Impuesto ImportE
                    sImpuesto.Append(Format(oRow("ImpuestoImporte"), "#######0.00"))
                    sImpuesto.Append("|")



                    'No de Orden Evneren/Sap
                    sImpuesto.Append(oRow("NoDeOrden").ToString())
                    sImpuesto.Append("|")

                    'AQUI DESPUES VAN LOS DATOS DEL PROVEEDOR
                    'Rfc Emisor
                    sImpuesto.Append(oRow("EmisorRFC").ToString())
                    sImpuesto.Append("|")

                    'Clave de Proveedor
                    sImpuesto.Append(oRow("ClaveProveedor").ToString())
                    sImpuesto.Append("|")

                    'Nombre emisor
                    sImpuesto.Append(oRow("EmisorName").ToString())
                    sImpuesto.Append("|")

                    ' The date part ends with a pipe and the tax part starts with one, so two
                    ' pipes meet between the date and Referencia.
                    Dim data3 As String = sLine.ToString() + sFecha.ToString() + sImpuesto.ToString()

                    oFile.WriteLine(data3)

                Next

                oFile.Close()

                Return oFile
            Catch ex As Exception
                If oFile IsNot Nothing Then oFile.Close()
                Throw ex
            End Try
        End Function
    End Class
End Namespace
