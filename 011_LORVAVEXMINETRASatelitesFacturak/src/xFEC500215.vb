' Splits one stored operation into several equal parts, lets the user pick how many and review
' them in a grid, then saves each part as its own operation and deletes the original. On load the
' form copies the original's key, subtotal, tip and other charges into labels. It then builds the
' shared DataTable and fills it through the calculate handler, which reruns whenever the user
' asks. The save handler checks that the rows still add up to the labels, writes one operation per
' row, then deletes the original. OperationInfo must be set before the form loads.
Imports LORVAVEX.MINETRA.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.eBOOK.EntityObjects.DefaultBooks
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks


Public Class xFEC500215
    Inherits eBookGeneralRibbonForm
    ''' <summary>
    ''' Rows built by the calculate handler and read back by the save handler; each row is one part
    ''' of the split.
    ''' </summary>
    Public dt As DataTable
    ''' <summary>
    ''' Starting letter for part keys, used here only to cap the part count.
    ''' </summary>
    Dim letra As String
    Private m_OperationInfo As CLS_OperacionInfo
    Public Property OperationInfo() As CLS_OperacionInfo
        Get
            Return m_OperationInfo
        End Get
        Set(ByVal value As CLS_OperacionInfo)
            m_OperationInfo = value
        End Set
    End Property
    ''' <summary>
    ''' Reads m_OperationInfo without a null check, so OperationInfo has to be assigned before the
    ''' form is shown.
    ''' </summary>
    Private Sub xFEC500215_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Falls back to NumeroOrden when NumeroControl is blank or only spaces.
        ConsumoLabelControl.Text = If(String.IsNullOrEmpty(m_OperationInfo.NumeroControl.Trim()), m_OperationInfo.NumeroOrden, m_OperationInfo.NumeroControl)
        SubtotalLabelControl.Text = m_OperationInfo.TotalImporte
        OtrosLabelControl.Text = m_OperationInfo.ExtraNumerico3
        PropinaLabelControl.Text = m_OperationInfo.ExtraNumerico1
        dt = New DataTable
        dt.Columns.Add("Consumo")
        dt.Columns.Add("SubTotal")
        dt.Columns.Add("Propina")
        dt.Columns.Add("OtrosCargos")
        GridControl1.DataSource = dt

        GridView1.OptionsView.ShowGroupPanel = False
        GridView1.OptionsView.ShowFooter = True
        ' Column order follows the Columns.Add calls above: key, subtotal, tip, other charges. The
        ' key column gets a row count in the footer and the money columns get totals, so the user
        ' can compare the parts with the labels.
        With GridView1.Columns
            .Item(0).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            .Item(0).DisplayFormat.FormatString = "{0:c0}"
            .Item(0).Summary.Add(DevExpress.Data.SummaryItemType.Count)
            .Item(1).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            .Item(1).DisplayFormat.FormatString = "{0:c4}"
            .Item(1).Summary.Add(DevExpress.Data.SummaryItemType.Sum)
            .Item(2).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            .Item(2).DisplayFormat.FormatString = "{0:c4}"
            .Item(2).Summary.Add(DevExpress.Data.SummaryItemType.Sum)
            .Item(3).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            .Item(3).DisplayFormat.FormatString = "{0:c4}"
            .Item(3).Summary.Add(DevExpress.Data.SummaryItemType.Sum)
        End With

        ' An all-digit key starts at "A"; otherwise the key's first character is the starting
        ' letter.
        letra = IIf(IsNumeric(ConsumoLabelControl.Text), "A", ConsumoLabelControl.Text.Substring(0, 1))
        ' Caps the count so the last part's letter is at most "Z" (code 90): from "A" (65) the
        ' maximum is 91 - 65 = 26, and from "C" it is 24.
        DirectCast(TotFacturasBarEditItem.Edit, DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit).MaxValue = CInt(91 - (Asc(letra)))
        ' Fills the grid once on load with the spin edit's current count.
        alcularBarButtonItem_ItemClick(sender, Nothing)
    End Sub

    Private Sub alcularBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles alcularBarButtonItem.ItemClick
        ' Each amount is split evenly by the chosen count, e.g. a subtotal of 300 over 3 parts
        ' gives 100 per row.
        Dim subTotal, propina, otroscargos As Double
        subTotal = Val(SubtotalLabelControl.Text) / TotFacturasBarEditItem.EditValue
        otroscargos = Val(OtrosLabelControl.Text) / TotFacturasBarEditItem.EditValue
        propina = Val(PropinaLabelControl.Text) / TotFacturasBarEditItem.EditValue
        ' This local shadows the field but is computed the same way.
        Dim letra As String = IIf(IsNumeric(ConsumoLabelControl.Text), "A", ConsumoLabelControl.Text.Substring(0, 1))
        dt.Clear()
        Dim i As Integer
        For i = 1 To TotFacturasBarEditItem.EditValue
            Dim dr2 As DataRow
            dr2 = dt.NewRow()
            ' The key is the part letter followed by the original number: "1234" split in 3 gives
            ' A1234, B1234, C1234, while "B500" split in 2 drops its own letter and gives B500,
            ' C500.
            dr2("Consumo") = Chr(Asc(letra) - 1 + i).ToString.ToUpper & IIf(IsNumeric(ConsumoLabelControl.Text.Substring(0, 1)), ConsumoLabelControl.Text, ConsumoLabelControl.Text.Substring(1))
            dr2("subtotal") = subTotal
            dr2("propina") = propina
            dr2("otroscargos") = otroscargos
            dt.Rows.Add(dr2)
        Next i
        GridControl1.DataSource = dt
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Dim subTotal, propina, otroscargos As Double
        subTotal = 0 : propina = 0 : otroscargos = 0
        For Each dr As DataRow In dt.Rows
            subTotal = subTotal + Val(dr("SubTotal"))
            propina = propina + Val(dr("Propina"))
            otroscargos = otroscargos + Val(dr("OtrosCargos"))
        Next
        ' Compared at four decimals so that even shares such as 100 / 3 still match the original
        ' total; any mismatch stops the save before anything is written.
        If Math.Round(subTotal, 4) <> Math.Round(Val(SubtotalLabelControl.Text), 4) Then
            MessageBox.Show("La suma del SubTotal es diferente.")
            Exit Sub
        End If
        If Math.Round(propina, 4) <> Math.Round(Val(PropinaLabelControl.Text), 4) Then
            MessageBox.Show("La suma de Propinas es diferente.")
            Exit Sub
        End If
        If Math.Round(otroscargos, 4) <> Math.Round(Val(OtrosLabelControl.Text), 4) Then
            MessageBox.Show("La suma de Otros Cargos es diferente.")
            Exit Sub
        End If
        Dim bookId As Integer = m_OperationInfo.BookId
        Dim operId As Integer = m_OperationInfo.Id
        Dim lOperacion As CLS_OperacionInfo
        Dim lDetaOperacion As CLS_OperacionDetalleInfo
        Dim lbal As New CLS_OperacionBAL

        For Each dr As DataRow In dt.Rows
            ' Each part is a new operation read afresh from the original, which stays as it was.
            lOperacion = lbal.GetOperacion(m_OperationInfo.Serie, operId)
            lOperacion.Serie = m_OperationInfo.Serie
            ' The id is reset to 0 and the copied detail lines are dropped, so each part holds a
            ' single line built below.
            lOperacion.Id = 0
            lOperacion.Detalle.Clear()
            lDetaOperacion = New CLS_OperacionDetalleInfo
            lDetaOperacion.Cantidad = 1
            ' A blank Observaciones9 marks a consumption part ("ALI"); otherwise it is a lodging
            ' part ("HAB"), and the description suffix follows the same test.
            lDetaOperacion.Codigo = If(String.IsNullOrEmpty(lOperacion.Observaciones9), "ALI", "HAB")
            lDetaOperacion.Identificacion = If(String.IsNullOrEmpty(lOperacion.Observaciones9), "ALI", "HAB")
            lDetaOperacion.Unidades = "NO IDENTIFICADO"
            lDetaOperacion.Descripcion = dr("consumo") & If(String.IsNullOrEmpty(lOperacion.Observaciones9), " - CONSUMO", " - HOSPEDAJE")
            ' Tax is taken out of the share: with a share of 116 and TasaIva 16, 116 / 1.16 gives
            ' 100.
            lDetaOperacion.ValorUnitario = Math.Round(Val(dr("subtotal")) / (1 + (m_OperationInfo.TasaIva / 100)), 4)
            lDetaOperacion.Importe = Math.Round(Val(dr("subtotal")) / (1 + (m_OperationInfo.TasaIva / 100)), 4)
            ' Numeric tail of the key after its letter, so "A1234" stores 1234; a tail that is not
            ' a number throws here.
            lDetaOperacion.ExtraNumerico10 = CDec(dr("consumo").ToString.Substring(1))
            lDetaOperacion.ExtraNumerico2 = Math.Round(Val(dr("propina")), 4)
            lDetaOperacion.ExtraNumerico3 = m_OperationInfo.ISHImporte
            lDetaOperacion.ExtraNumerico4 = m_OperationInfo.IvaRetenido
            lDetaOperacion.Observaciones8 = dr("consumo")
            lDetaOperacion.Observaciones10 = dr("consumo").ToString.Substring(0, 1)
            lDetaOperacion.IvaPorciento = m_OperationInfo.TasaIva
            ' IVARetImporte here and TotalIva below are both Importe times the rate, which is 16
            ' in the example.
            lDetaOperacion.IVARetImporte = lDetaOperacion.Importe * (m_OperationInfo.TasaIva / 100)

            Dim pr As CLS_ProductoBAL = New CLS_ProductoBAL
            Dim pro As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks.CLS_ProductInfo
            pro.Code = lDetaOperacion.Codigo
            ' Catalog codes are copied from the first match, but only when FindBy returns a list.
            Dim lprodct = pr.FindBy(pro)
            If Not IsNothing(lprodct) Then
                lDetaOperacion.ClaveProdServ = lprodct.Item(0).ClaveProdServ
                lDetaOperacion.ClaveUnidad = lprodct.Item(0).ClaveUnidad
            End If
            lOperacion.Detalle.Add(lDetaOperacion)

            lOperacion.NumeroControl = lDetaOperacion.Observaciones8
            lOperacion.NumeroOrden = lDetaOperacion.Observaciones8
            lOperacion.ISHImporte = 0
            lOperacion.TotalIva = lDetaOperacion.Importe * (m_OperationInfo.TasaIva / 100)
            lOperacion.ExtraNumerico1 = Math.Round(Val(dr("propina")), 4)
            lOperacion.ExtraNumerico3 = Math.Round(Val(dr("otroscargos")), 4)

            ' The total is net plus tax, which gives 116 again in the example.
            lOperacion.TotalImporte = lDetaOperacion.Importe + lOperacion.TotalIva
            lOperacion.Subtotal = lDetaOperacion.Importe
            Dim sucursal As New CLS_SurcursalInfo
            Dim sucursalDAO As New CLS_SucursalDAO With {
            .ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
            }
            ' Branch 1 is loaded afresh for every part.
            sucursal = sucursalDAO.GetSucursal(1)
            lOperacion.Sucursal = sucursal
            Dim operacion As Integer = lbal.Save(lOperacion.Serie, lOperacion)
        Next
        ' The original is deleted only after every part is saved; an exception in the loop skips
        ' this line and leaves the original in place, although parts already saved remain.
        lbal.Delete(bookId, operId)
        Me.Close()
    End Sub
End Class
