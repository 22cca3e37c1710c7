' Saves a parking invoice for one or more comma-separated ticket numbers typed into the form.
' Before saving, it looks up each ticket in the header and detail tables of the book tied to the
' configured ticket series, and it stops at the first ticket already on an invoice. Otherwise it
' treats the entered price as VAT-inclusive, splits it evenly across the non-blank tickets, saves
' the operation through the business layer, shows it in a modal form and then closes.
#Region " Imports "
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
#End Region

Public Class xFEC500214_33
#Region " Declarations "
    ''' <summary>
    ''' The save handler reads the ticket series, VAT percentage and account type from this object.
    ''' </summary>
    Public RenvovikOnQConfigInfo As New CLS_GalbedexOnQInfo

#End Region
    Private Sub SimpleButtonGuardar_Click(sender As Object, e As EventArgs) Handles SimpleButtonGuardar.Click
        Dim BOL As New BusinessLayer.CLS_OperacionBAL
        Dim OPE As New CLS_OperacionInfo
        Dim DET As New CLS_OperacionDetalleInfo
        Dim SERCON As New BusinessLayer.CLS_SerieBAL
        Dim SERINFcon As New CLS_SerieInfo
        SERINFcon = SERCON.GetSeriesBySerie(RenvovikOnQConfigInfo.SerieBoletos)
        Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book

        ' The series' BookId picks the book, and that book's header and detail table names are the
        ' tables the duplicate check queries.
        Dim bookINF As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = bookBAL.GetBook(SERINFcon.BookId)

        Dim boletos As String()


        boletos = TextEditDescripcion.Text.Split(","c)

        If boletos.Count >= 1 Then
            Dim sql As String

            For j = 0 To boletos.Count - 1
                ' A ticket matches on the header's nodeorden, where a single-ticket invoice stores
                ' the typed text, or on the detail's extranumericodet10, where a group invoice
                ' stores each ticket. Only numbered, generated, non-cancelled documents count,
                ' newest first.
                sql = $"SELECT top(1) ENC.folioserie, ENC.folionumber, ENC.nodeorden,DET.extranumericodet10,det.descripcion FROM {bookINF.HeaderTableName} ENC INNER JOIN {bookINF.DetailTableName} DET  ON ENC.CVE_ENC = DET.CVE_ENC WHERE (ENC.NUM_DOC > 0) AND (ENC.IsGenerated = 1) AND (ENC.IsCancelled = 0) and ((ENC.nodeorden = @boleto) or (DET.extranumericodet10 = @boleto)) order by enc.num_doc desc"
                Dim DT As New DataTable
                Using cn As New SqlConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    Using cmd As New SqlCommand(sql, cn)
                        cmd.Parameters.AddWithValue("@boleto", boletos(j))
                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(DT)
                        End Using
                    End Using
                End Using
                If Not IsNothing(DT) Then
                    If DT.Rows.Count > 0 Then
                        ' The first match ends the handler, so nothing is saved when any one
                        ' ticket is already invoiced.
                        MessageBox.Show($"El boleto {boletos(j)} ya esta facturado en el documento {DT.Rows(0)("folioserie")} - {DT.Rows(0)("folionumber")} ")
                        Return
                    End If
                End If
            Next
        End If

        Dim SUCINF As New CLS_SurcursalInfo
        Dim SUCBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
        SUCBAL.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

        SUCINF = SUCBAL.GetSucursal(1)
        Dim Subtotal As Double
        ' Example: a price of 116 with IVA 16 gives 116 / 1.16 = 100.
        Subtotal = CDbl(SpinEditValorUnitario.Value) / (1 + (RenvovikOnQConfigInfo.IVA / 100))
        OPE.FechaFactura = Now()
        OPE.FormaPago = "01"
        OPE.CondicionesPago = ""
        OPE.MetodoPago = "PUE"
        OPE.UsoCFDI = "G03"

        OPE.Moneda = "MXN"
        OPE.Paridad = 1
        OPE.TasaIva = RenvovikOnQConfigInfo.IVA
        OPE.ExtraNumerico2 = RenvovikOnQConfigInfo.TipoCuenta

        OPE.FolioSerie = SERINFcon.Serie
        OPE.Serie = SERINFcon
        OPE.Sucursal = SUCINF
        OPE.BookId = SERINFcon.BookId

        ' This tests the raw split count, which includes blank entries, so "A," takes the group
        ' path and yields one detail line.
        If boletos.Count > 1 Then
            OPE.NumeroOrden = 0
            Dim val As Double
            ' Only non-blank tickets divide the subtotal. Example: subtotal 100 over "A,B" gives
            ' 50 per line with IVA 8 each, so the totals are 100 and 16.
            val = Subtotal / boletos.Count(Function(b) b.Trim() <> "")
            Dim fecha As DateTime = Now
            ' The group order number is the current time as yyyyMMddHHmmss followed by the series.
            OPE.NumeroOrden = $"Grupo{fecha.Year.ToString("0000")}{fecha.Month.ToString("00")}{fecha.Day.ToString("00")}{fecha.Hour.ToString("00")}{fecha.Minute.ToString("00")}{fecha.Second.ToString("00")}{SERINFcon.Serie}"
            For j = 0 To boletos.Count - 1
                If boletos(j).Trim() <> "" Then
                    DET = New CLS_OperacionDetalleInfo
                    DET.Cantidad = 1
                    DET.Codigo = "EST"
                    DET.Identificacion = "EST"
                    DET.Descripcion = boletos(j) & " - ESTACIONAMIENTO"
                    DET.ValorUnitario = val
                    DET.Importe = DET.ValorUnitario
                    DET.IvaPorciento = RenvovikOnQConfigInfo.IVA
                    DET.IvaImporte = val * (RenvovikOnQConfigInfo.IVA / 100)
                    OPE.TotalIva += DET.IvaImporte
                    OPE.Subtotal += DET.Importe
                    DET.ExtraNumerico10 = boletos(j)
                    DET.Observaciones8 = boletos(j)
                    DET.ClaveProdServ = "78111807"
                    DET.ClaveUnidad = "E48"
                    Dim objbal As New BusinessLayer.CLS_CFDIClaveUnidadBAL
                    Dim nombre As String = objbal.GetNombre(DET.ClaveUnidad)
                    ' If the unit-key catalog returns no name, the unit defaults to "NO APLICA".
                    DET.Unidades = IIf(Not String.IsNullOrEmpty(nombre), nombre, "NO APLICA")
                    OPE.Detalle.Add(DET)
                End If
            Next
        Else
            ' The whole typed text becomes the order number, and the duplicate check later finds
            ' it through nodeorden.
            OPE.NumeroOrden = TextEditDescripcion.Text
            DET.Cantidad = 1
            DET.Unidades = "NO IDENTIFICADO"
            DET.Codigo = "EST"
            DET.Identificacion = "EST"
            DET.Descripcion = "ESTACIONAMIENTO"
            DET.ValorUnitario = Subtotal
            DET.Importe = DET.ValorUnitario
            DET.IvaPorciento = RenvovikOnQConfigInfo.IVA
            DET.IvaImporte = DET.Importe * (RenvovikOnQConfigInfo.IVA / 100)
            OPE.TotalIva += DET.IvaImporte
            OPE.Subtotal += DET.Importe
            DET.ClaveProdServ = "78111807"
            DET.ClaveUnidad = "E48"
            OPE.Detalle.Add(DET)
        End If

        OPE.NumeroControl = OPE.NumeroOrden
        OPE.TotalImporte = OPE.Subtotal + OPE.TotalIva

        ' The id that Save returns is stored on the operation before it is passed to the next
        ' form.
        OPE.Id = BOL.Save(SERINFcon, OPE)


        Dim FECFRM As New xFEC500211_33
        FECFRM.OperationInfo = OPE
        FECFRM.Origen = "ESTACIONAMIENTO"
        ' The dialog is modal, so this form closes only after it returns.
        FECFRM.ShowDialog()
        Me.Close()

    End Sub


End Class
