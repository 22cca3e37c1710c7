' Splits one stored operation into a user-chosen number of parts, each saved as a new operation
' with a single detail line. The OperationInfo property must be set before the form loads, because
' Load reads it to fill the labels. Load also builds the grid table and runs the split once. The
' calculate button then rebuilds the rows as even shares of the subtotal, tip and other charges,
' and the user may edit them. Save checks that the rows still add up to the labels, saves one
' operation per row and then deletes the original.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.eFacturas
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.eFacturas
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataAccessObjects.eFacturas
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class xFEC500215
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Holds the split rows. Calculate fills it, the grid shows it and lets the user edit it, and
    ''' Save reads it back, so the grid's edits are what gets saved.
    ''' </summary>
    Public dt As DataTable
    ''' <summary>
    ''' Set only in Load, where it caps the part count. The calculate handler works out its own
    ''' local copy the same way.
    ''' </summary>
    Dim letra As String
    Private m_OperationInfo As CLS_OperacionInfo
    Public Property OperationInfo As CLS_OperacionInfo
        Get
            Return m_OperationInfo
        End Get
        Set(value As CLS_OperacionInfo)
            m_OperationInfo = value
        End Set
    End Property
    Private Sub xFEC500215_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Falls back to NumeroOrden when NumeroControl is blank or only spaces. The result is the
        ' base label that every part's name is built from.
        ConsumoLabelControl.Text = If(String.IsNullOrEmpty(m_OperationInfo.NumeroControl.Trim), m_OperationInfo.NumeroOrden, m_OperationInfo.NumeroControl)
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

        GridView1.Columns(0).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        GridView1.Columns(0).DisplayFormat.FormatString = "{0:c0}"
        ' The first column only counts rows, so its footer shows how many parts there are. The
        ' other three footers show sums that the user can compare with the labels.
        GridView1.Columns(0).Summary.Add(DevExpress.Data.SummaryItemType.Count)

        GridView1.Columns(1).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        GridView1.Columns(1).DisplayFormat.FormatString = "{0:c4}"
        GridView1.Columns(1).Summary.Add(DevExpress.Data.SummaryItemType.Sum)

        GridView1.Columns(2).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        GridView1.Columns(2).DisplayFormat.FormatString = "{0:c4}"
        GridView1.Columns(2).Summary.Add(DevExpress.Data.SummaryItemType.Sum)

        GridView1.Columns(3).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        GridView1.Columns(3).DisplayFormat.FormatString = "{0:c4}"
        GridView1.Columns(3).Summary.Add(DevExpress.Data.SummaryItemType.Sum)

        ' A numeric label such as "1234" starts its parts at "A". A label such as "C55" starts at
        ' its own first letter, "C".
        letra = CType(IIf(IsNumeric(ConsumoLabelControl.Text), "A", ConsumoLabelControl.Text.Substring(0, 1)), String)

        ' Caps the part count so that the last letter is at most "Z". Starting from "A" the cap is
        ' 26, and from "C" it is 24.
        CType(TotFacturasBarEditItem.Edit, DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit).MaxValue = (Asc("Z") + 1 - Asc(letra))

        ' Runs the split once on load, so the grid opens already filled with the spin editor's
        ' current count.
        alcularBarButtonItem_ItemClick(sender, Nothing)
    End Sub
    Private Sub alcularBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles alcularBarButtonItem.ItemClick
        ' Each share is the label value divided by the part count. With a subtotal of 300 and 3
        ' parts, each row gets 100.
        Dim monto As Double = Val(SubtotalLabelControl.Text) / TotFacturasBarEditItem.EditValue
        Dim otros As Double = Val(OtrosLabelControl.Text) / TotFacturasBarEditItem.EditValue
        Dim propinas As Double = Val(PropinaLabelControl.Text) / TotFacturasBarEditItem.EditValue
        Dim letra As String = CType(IIf(IsNumeric(ConsumoLabelControl.Text), "A", ConsumoLabelControl.Text.Substring(0, 1)), String)

        dt.Clear()
        For i As Integer = 1 To TotFacturasBarEditItem.EditValue
            Dim dr As DataRow = dt.NewRow()
            ' The letter moves forward one step per row. A label that starts with a digit is kept
            ' whole, so "1234" gives "A1234", "B1234". Otherwise the first letter is swapped, so
            ' "C55" gives "C55", "D55".
            dr("Consumo") = Chr(Asc(letra) - 1 + i).ToString.ToUpper & IIf(IsNumeric(ConsumoLabelControl.Text.Substring(0, 1)), ConsumoLabelControl.Text, ConsumoLabelControl.Text.Substring(1))
            dr("subtotal") = monto
            dr("propina") = propinas
            dr("otroscargos") = otros
            dt.Rows.Add(dr)
        Next
        GridControl1.DataSource = dt

    End Sub
    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Dim acumlado As Double = 0
        Dim acumladoPropina As Double = 0
        Dim acumladoOtros As Double = 0
        For Each dr As DataRow In dt.Rows
            acumlado += Val(dr("SubTotal"))
            acumladoPropina += Val(dr("Propina"))
            acumladoOtros += Val(dr("OtrosCargos"))
        Next
        ' Each total is compared to 4 decimals with the matching label, so edited rows must still
        ' add up to the original amounts. On the first mismatch the handler stops and nothing is
        ' saved.
        If Math.Round(acumlado, 4) <> Math.Round(Val(SubtotalLabelControl.Text), 4) Then
            MessageBox.Show("La suma del SubTotal es diferente.")
            Exit Sub
        End If
        If Math.Round(acumladoPropina, 4) <> Math.Round(Val(PropinaLabelControl.Text), 4) Then
            MessageBox.Show("La suma de Propinas es diferente.")
            Exit Sub
        End If
        If Math.Round(acumladoOtros, 4) <> Math.Round(Val(OtrosLabelControl.Text), 4) Then
            MessageBox.Show("La suma de Otros Cargos es diferente.")
            Exit Sub
        End If
        Dim bookId As Integer = m_OperationInfo.BookId
        Dim OperationId As Integer = m_OperationInfo.Id
        Dim bll As New BusinessLayer.CLS_OperacionBAL


        For Each dr As DataRow In dt.Rows
            ' Each part is a new operation read afresh from the original, which stays as it was.
            Dim nfc As CLS_OperacionInfo = bll.GetOperacion(m_OperationInfo.Serie, OperationId)
            nfc.Serie = m_OperationInfo.Serie
            ' Clearing Id and the detail lines turns the reloaded copy into a fresh single-line
            ' operation for this row.
            nfc.Id = 0
            nfc.Detalle.Clear()
            Dim det As New CLS_OperacionDetalleInfo
            det.Cantidad = 1
            ' A blank Observaciones9 marks the part as food consumption ("ALI"). Any other value
            ' marks it as lodging ("HAB"), and the description suffix follows the same choice.
            det.Codigo = If(String.IsNullOrEmpty(nfc.Observaciones9), "ALI", "HAB")
            det.Identificacion = If(String.IsNullOrEmpty(nfc.Observaciones9), "ALI", "HAB")
            det.Unidades = "NO IDENTIFICADO"
            det.Descripcion = dr("consumo") & If(String.IsNullOrEmpty(nfc.Observaciones9), " - CONSUMO", " - HOSPEDAJE")
            det.ValorUnitario = Math.Round(Val(dr("subtotal")) / (1 + (m_OperationInfo.TasaIva / 100)), 4)
            det.Importe = Math.Round(Val(dr("subtotal")) / (1 + (m_OperationInfo.TasaIva / 100)), 4)
            ' Keeps the part name without its letter, while Observaciones10 keeps the letter
            ' alone.
            det.ExtraNumerico10 = dr("consumo").ToString.Substring(1)
            det.ExtraNumerico2 = Math.Round(Val(dr("propina")), 4)
            det.ExtraNumerico3 = m_OperationInfo.ISHImporte
            det.ExtraNumerico4 = m_OperationInfo.IvaRetenido
            det.Observaciones8 = dr("consumo")
            det.Observaciones10 = dr("consumo").ToString.Substring(0, 1)
            det.IvaPorciento = m_OperationInfo.TasaIva
            det.IVARetImporte = det.Importe * (m_OperationInfo.TasaIva / 100)
            Dim productoSATInfo As New CLS_ProductoBAL
            Dim ProductBll As New DefaultBooks.CLS_ProductInfo
            ProductBll.Code = det.Codigo
            Dim listaprodsat As List(Of DefaultBooks.CLS_ProductInfo) = (CType(productoSATInfo, LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL)).FindBy(ProductBll)
            ' Only the first product found for the code supplies the SAT keys. If the lookup
            ' returns Nothing, the keys are left unset.
            If Not IsNothing(listaprodsat) Then
                det.ClaveProdServ = listaprodsat(0).ClaveProdServ
                det.ClaveUnidad = listaprodsat(0).ClaveUnidad
            End If
            nfc.Detalle.Add(det)
            nfc.NumeroControl = det.Observaciones8
            nfc.NumeroOrden = det.Observaciones8
            ' The ISH amount is cleared on the new header, but the original amount is still copied
            ' onto the detail line in ExtraNumerico3.
            nfc.ISHImporte = Nothing

            nfc.TotalIva = det.Importe * (m_OperationInfo.TasaIva / 100)
            nfc.ExtraNumerico1 = Math.Round(Val(dr("propina")), 4)
            nfc.ExtraNumerico3 = Math.Round(Val(dr("otroscargos")), 4)
            nfc.TotalImporte = det.Importe + nfc.TotalIva
            nfc.Subtotal = det.Importe
            Dim m_sucursal As New CLS_SurcursalInfo
            Dim factory As New CLS_SucursalDAO
            factory.ConnectionString = CONFIG.SystemConnectionString

            ' Every part is given the branch with id 1, whatever branch the original operation
            ' had.
            m_sucursal = factory.GetSucursal(1)
            nfc.Sucursal = m_sucursal
            bll.Save(nfc.Serie, nfc)
        Next
        ' The original is deleted only after every part has been saved. If the loop stops early,
        ' the delete is never reached and the original stays.
        bll.Delete(bookId, OperationId)
        Me.Close()
    End Sub
End Class
