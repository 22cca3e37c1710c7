' Turns a comma-separated list of parking tickets into a saved invoice operation. The save handler
' first resolves the configured ticket series and its book, which give the header and detail
' tables. It queries those tables for each ticket and stops with a message if any ticket already
' appears on a generated, non-cancelled document. Otherwise it builds the operation, with one
' detail line per non-blank ticket or one generic line for a single entry. It takes IVA out of the
' entered price, totals the operation, saves it and opens xFEC500211 with the result before
' closing.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports ConfigTools = LORVAVEX.MINETRA.WinForms.ConfigTools
Imports AppSettings = LORVAVEX.MINETRA.WinForms.AppSettings
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Admin.Config
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer


Public Class xFEC500214
    Inherits LORVAVEX.MINETRA.WinForms.MinetraBaseXtraForm1
    ''' <summary>
    ''' Supplies the ticket series, the IVA percentage and the account type used by the handler. It
    ''' starts as a new instance, so whatever the caller assigns before the click decides which
    ''' series and rate apply.
    ''' </summary>
    Public RenvovikOnQConfigInfo As New CLS_GalbedexOnQInfo
    Private Sub SimpleButtonGuardar_Click(sender As Object, e As EventArgs) Handles SimpleButtonGuardar.Click

        Dim operationBAL As New CLS_OperacionBAL
        Dim operationInfo As New CLS_OperacionInfo
        Dim operationDetailInfo As New CLS_OperacionDetalleInfo

        '------------- SERIE ---------------
        Dim serieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim SerieInfo As New CLS_SerieInfo
        SerieInfo = serieBAL.GetSeriesBySerie(RenvovikOnQConfigInfo.SerieBoletos)

        '### Crear y Llenar clase Libro
        Dim bookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim bookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        ' The book's header and detail table names are formatted into the duplicate-check query
        ' below.
        bookInfo = bookBAL.GetBook(SerieInfo.BookId)
        '------------- SERIE ---------------


        Dim sql As String
        Dim res As String
        ' Split always returns at least one element, so the Count check below always passes, and
        ' an empty text box yields one empty ticket.
        Dim veces() As String = TextEditDescripcion.Text.Split(",")
        If veces.Count >= 1 Then
            For i = 0 To veces.Count - 1
                ' Table names cannot be parameters, so they are formatted in, while the ticket is
                ' bound as @boleto. It matches either the header's nodeorden or the detail's
                ' extranumericodet10, and ordering by num_doc descending reports the newest
                ' matching document.
                sql = String.Format("SELECT top(1) ENC.folioserie, ENC.folionumber, ENC.nodeorden,DET.extranumericodet10,det.descripcion FROM {0} ENC INNER JOIN {1} DET  ON ENC.CVE_ENC = DET.CVE_ENC WHERE (ENC.NUM_DOC > 0) AND (ENC.IsGenerated = 1) AND (ENC.IsCancelled = 0) and ((ENC.nodeorden = @boleto) or (DET.extranumericodet10 = @boleto)) order by enc.num_doc desc", bookInfo.HeaderTableName, bookInfo.DetailTableName)

                Dim dtFolio As New DataTable
                Using cn As New SqlConnection(CONFIG.SystemConnectionString)
                    Using cmd As New SqlCommand(sql, cn)
                        cmd.Parameters.AddWithValue("@boleto", veces(i))
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(dtFolio)
                        End Using
                    End Using
                End Using

                If Not IsNothing(dtFolio) Then
                    If dtFolio.Rows.Count > 0 Then
                        Windows.Forms.MessageBox.Show($"El boleto {veces(i)} ya esta facturado en el documento {dtFolio.Rows(0)("folioserie")} - {dtFolio.Rows(0)("folionumber")} ")
                        ' Leaving here means nothing is saved when any single ticket is already
                        ' invoiced.
                        Exit Sub
                    End If
                End If
            Next
        End If


        '### Crear y Llenar clase sucursal
        Dim SucursalInfo As New CLS_SurcursalInfo
        Dim sucursalBAL As New BusinessLayer.CLS_SucursalBAL With {
            .ConnectionString = CONFIG.SystemConnectionString
        }
        SucursalInfo = sucursalBAL.GetSucursal(1)

        ' The entered amount includes IVA; for example, 116 with IVA 16 gives 116 / 1.16 = 100
        ' net.
        Dim preuni As Double = Convert.ToDouble(SpinEditValorUnitario.Value) / (1 + (RenvovikOnQConfigInfo.IVA / 100))

        '####### OPERACION
        operationInfo.FechaFactura = Now
        operationInfo.FormaPago = "PAGO EN UNA SOLA EXHIBICIÓN"
        operationInfo.CondicionesPago = "UNA SOLA EXHIBICION"
        operationInfo.MetodoPago = "01"
        operationInfo.Moneda = "MXN"
        operationInfo.Paridad = 1
        operationInfo.TasaIva = RenvovikOnQConfigInfo.IVA
        operationInfo.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta
        operationInfo.FolioSerie = SerieInfo.Serie
        operationInfo.Serie = SerieInfo
        operationInfo.Sucursal = SucursalInfo
        operationInfo.BookId = SerieInfo.BookId

        ' Count includes blank entries, so "A1," takes this group path yet produces only one
        ' detail line.
        If veces.Count > 1 Then
            '--- Importante marcar la factura diferente cuando se facturan varios boletos en ella 
            operationInfo.NumeroOrden = 0


            ' Blank entries are left out of the divisor; for example, a net 100 over "A1,B2,C3"
            ' gives 33.33 per line.
            Dim precioestacionamiento As Double = preuni / Array.FindAll(veces, Function(v) v.Trim <> "").Length

            Dim i As Integer
            Dim fecha As Date = Now
            ' Replaces the 0 set above with "Grupo" followed by a 14-digit timestamp and the
            ' series code, which marks the invoice as covering several tickets.
            operationInfo.NumeroOrden = $"Grupo{fecha.Year.ToString("0000")}{fecha.Month.ToString("00")}{fecha.Day.ToString("00")}{fecha.Hour.ToString("00")}{fecha.Minute.ToString("00")}{fecha.Second.ToString("00")}{SerieInfo.Serie}"
            For i = 0 To veces.Count - 1
                If veces(i).Trim <> "" Then
                    operationDetailInfo = New CLS_OperacionDetalleInfo
                    operationDetailInfo.Cantidad = 1
                    operationDetailInfo.Unidades = "NO IDENTIFICADO"
                    operationDetailInfo.Codigo = "EST"
                    operationDetailInfo.Identificacion = "EST"
                    operationDetailInfo.Descripcion = $"{veces(i)} - ESTACIONAMIENTO"
                    operationDetailInfo.ValorUnitario = precioestacionamiento
                    operationDetailInfo.Importe = operationDetailInfo.ValorUnitario
                    ' Storing the ticket here lets the duplicate query's extranumericodet10
                    ' condition find it on later saves.
                    operationDetailInfo.ExtraNumerico10 = veces(i)
                    operationDetailInfo.Observaciones8 = veces(i)
                    operationInfo.Detalle.Add(operationDetailInfo)
                End If
            Next
        Else
            ' The whole untrimmed text box value becomes the order number.
            operationInfo.NumeroOrden = TextEditDescripcion.Text

            operationDetailInfo.Cantidad = 1
            operationDetailInfo.Unidades = "NO IDENTIFICADO"
            operationDetailInfo.Codigo = "EST"
            operationDetailInfo.Descripcion = "ESTACIONAMIENTO"
            operationDetailInfo.ValorUnitario = preuni
            operationDetailInfo.Importe = operationDetailInfo.ValorUnitario
            operationInfo.Detalle.Add(operationDetailInfo)
        End If


        operationInfo.NumeroControl = operationInfo.NumeroOrden
        ' IVA is applied once on the net subtotal; for example, 100 gives 16 IVA and 116 total.
        operationInfo.Subtotal = operationInfo.Detalle.Sum(Function(d) d.Importe)
        operationInfo.TotalIva = operationInfo.Subtotal * (RenvovikOnQConfigInfo.IVA / 100)
        operationInfo.TotalImporte = operationInfo.Subtotal + operationInfo.TotalIva


        ' The id returned by Save is stored on the operation before it is handed to the next form.
        operationInfo.Id = operationBAL.Save(SerieInfo, operationInfo)

        Dim xfec500211wf As New xFEC500211()
        xfec500211wf.OperationInfo = operationInfo

        xfec500211wf.Origen = "ESTACIONAMIENTO"
        ' ShowDialog is modal, so this form closes only after that dialog returns.
        xfec500211wf.ShowDialog()

        Me.Close()


    End Sub
End Class
