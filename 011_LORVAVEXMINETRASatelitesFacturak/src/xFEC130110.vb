' A Windows Forms dialog that imports a fixed-width text file of expenses as a new operation. The
' browse button fills the path box and previews the file in the memo. Import re-reads the file
' from the path box, turns each nonzero amount line into a detail line, appends a profit line from
' the markup factor, and saves under the series named by Serie. The load, browse and import
' handlers clear bEnableEvents while they run and restore it and the cursor in Finally.
Imports System.IO
Imports LORVAVEX.MINETRA.WinForms.Common

Imports LORVAVEX.MINETRA.WinForms

Public Class xFEC130110
#Region " Propiedades "

    ''' <summary>
    ''' Holds the id returned by the save in ImportSimpleButton_Click; it stays 0 until a save
    ''' succeeds.
    ''' </summary>
    Private m_OperationId As Int32

    Public Property OperationId() As Int32
        Get
            Return m_OperationId
        End Get
        Set(ByVal value As Int32)
            m_OperationId = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to GetSeriesBySerie on import, so the caller must set it before the user imports.
    ''' </summary>
    Private m_Serie As String

    Public Property Serie() As String
        Get
            Return m_Serie
        End Get
        Set(ByVal value As String)
            m_Serie = value
        End Set
    End Property

#End Region


#Region " Eventos "

    Private Sub xFEC130110_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart makes the load body run only once, even if Load fires again.
        If Me.bStart = True Then
            Me.bStart = False
            If Me.bEnableEvents = True Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name
                Try
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC130110_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Metodos"

#End Region

    Private Sub ExpensesFileButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ExpensesFileButtonEdit.ButtonClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim sFile As String = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Seleccione el archivo de gastos a importar.", "Archivos de texto (*.txt)|*.txt", "txt", False).ToString

                ' An empty result leaves the path box and preview unchanged.
                If Not String.IsNullOrEmpty(sFile) Then
                    ExpensesFileButtonEdit.Text = sFile
                    If File.Exists(sFile) Then
                        ' The memo is only a preview; import reads the file again from the path in
                        ' the edit box.
                        FileContentMemoEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.ReadTextFile(sFile)
                    Else
                        MessageBox.Show("El archivo especificado no existe.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExpensesFileButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CancelSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelSimpleButton.Click
        Me.Close()
    End Sub

    Private Sub ImportSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportSimpleButton.Click
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim sFile As String = ExpensesFileButtonEdit.Text.Trim
                ' The markup must be positive. Exit Sub still runs the Finally block, so the event
                ' flag and cursor are restored.
                If (UtilityFactorSpinEdit.EditValue <= 0) Then
                    MessageBox.Show("No ha especificado el Markup.")
                    Exit Sub
                End If
                ' An empty or missing path makes import do nothing, with no message.
                If Not String.IsNullOrEmpty(sFile) AndAlso File.Exists(sFile) Then
                    Using sr As New StreamReader(sFile)
                        Dim Linea As String = ""
                        Dim oOperation As New CLS_OperacionInfo
                        Dim iTotalFound As Short = 0
                        Dim bStop As Boolean = False
                        Dim dAmount As Decimal = 0

                        ' Reading ends at end of file or right after the second line whose amount
                        ' column is fifteen dashes. That dashed line is not numeric, so it adds no
                        ' detail.
                        While bStop = False AndAlso sr.EndOfStream = False
                            Linea = sr.ReadLine()
                            ' Columns are fixed: description is characters 1 to 49, amount is
                            ' characters 50 to 64, with "$" removed. Mid returns an empty string
                            ' when a line is shorter than 50 characters, so such lines add
                            ' nothing.
                            Dim sDescription = Mid(Linea, 1, 49).Replace("$", "").Trim
                            Dim sAmount = Mid(Linea, 50, 15).Replace("$", "").Trim
                            If Not String.IsNullOrEmpty(sAmount) AndAlso String.Compare(sAmount, "---------------", True) = 0 Then
                                iTotalFound += 1
                            End If
                            If Not iTotalFound < 2 Then
                                bStop = True
                            End If
                            ' Non-numeric and zero amounts are skipped. Negative amounts are kept
                            ' and lower the total.
                            If Not String.IsNullOrEmpty(sAmount) AndAlso IsNumeric(sAmount) AndAlso CDbl(sAmount) <> 0 Then
                                Dim oDetail As New CLS_OperacionDetalleInfo
                                With oDetail
                                    .Cantidad = 1
                                    .Descripcion = sDescription
                                    ' With a quantity of 1, the unit value equals the amount. The
                                    ' string is converted implicitly when assigned.
                                    .Importe = sAmount
                                    .Unidades = "EXP"
                                    .ValorUnitario = sAmount
                                End With
                                oOperation.Detalle.Add(oDetail)
                                ' The running total of the imported expenses is the base for the
                                ' profit line.
                                dAmount += CDbl(sAmount)
                            End If
                        End While
                        ' Se agrega el profit 
                        Dim oProfit As New CLS_OperacionDetalleInfo
                        With oProfit
                            .Cantidad = 1
                            .Descripcion = "Profit"
                            ' Profit is the expense total times the markup, for example 1000 ×
                            ' 0.15 = 150.
                            .Importe = dAmount * UtilityFactorSpinEdit.EditValue
                            .Unidades = "EXP"
                            .ValorUnitario = .Importe
                        End With
                        oOperation.Detalle.Add(oProfit)
                        Dim oSerieBal As New BusinessLayer.CLS_SerieBAL
                        Dim oSerieInfo As CLS_SerieInfo = oSerieBal.GetSeriesBySerie(Serie)
                        oOperation.Serie = oSerieInfo
                        Dim oTipoComprobante As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL
                        ' The document type comes from the series' OperationType, so the series
                        ' lookup must happen first.
                        Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo = oTipoComprobante.GetTipoComprobante(oSerieInfo.OperationType)
                        oOperation.TipoComprobante = oTipoComprobanteInfo
                        Dim oOperationBal As CLS_OperacionBAL = New CLS_OperacionBAL
                        ' A result above zero counts as success and closes the dialog with OK.
                        ' Otherwise the dialog stays open with OperationId at the returned value.
                        m_OperationId = oOperationBal.Save(oSerieInfo, oOperation)
                        If OperationId > 0 Then
                            Me.DialogResult = System.Windows.Forms.DialogResult.OK
                        Else
                            MessageBox.Show("No fue posible guardar la prefactura. Favor de verificar los datos o consulte a su proveedor de servicios de facturación electrónica.")
                        End If
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

End Class
