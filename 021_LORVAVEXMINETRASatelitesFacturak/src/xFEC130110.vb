' Imports a plain-text expense report as a new prefactura operation. The file button picks a file
' and previews its text. The import button parses fixed-width lines into detail rows, appends a
' Profit row from the markup factor and saves the operation under the series in Serie. The caller
' must set Serie before importing and reads OperationId after the form returns OK. Every handler
' clears the shared bEnableEvents flag while it works and restores it in Finally, so a repeated or
' nested event during the work is ignored.
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC130110
    Inherits WinForms.MinetraGeneralXtraForm

#Region "Propiedades"
    ''' <summary>
    ''' Holds the id returned by the save and keeps its earlier value unless an import reaches the
    ''' save.
    ''' </summary>
    Private m_OperationId As Integer
    Public Property OperationId() As Integer
        Get
            Return m_OperationId
        End Get
        Set(ByVal value As Integer)
            m_OperationId = value
        End Set
    End Property

    ''' <summary>
    ''' Series code looked up during import; it must be set before the import button is used.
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

#Region "Métodos del Formulario"

    Private Sub xFEC130110_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' bStart limits this setup to the first Load only.
        If bStart = True Then
            bStart = False
            If bEnableEvents = True Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor

                Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name

                ' The empty Try still lets Finally reset the status message, the events flag and
                ' the cursor.
                Try
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ExpensesFileButtonEdit_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ExpensesFileButtonEdit.ButtonClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' The chosen path goes into the button edit, and the import handler later reads
                ' the file from that text.
                Dim strFile As String = WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Seleccione el archivo de gastos a importar.", "Archivos de texto (*.txt)|*.txt", "txt", False).ToString
                If String.IsNullOrEmpty(strFile) = False Then
                    ExpensesFileButtonEdit.Text = strFile

                    ' The memo is only a preview: import reads the file again from the path, not
                    ' from this memo's text.
                    If IO.File.Exists(strFile) = True Then
                        'abrimos el archivo y lo cargamos al memo
                        FileContentMemoEdit.Text = CLS_FileAccess.ReadTextFile(strFile)
                    Else
                        MessageBox.Show("El archivo especificado no existe.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExpensesFileButtonEdit_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub CancelSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelSimpleButton.Click
        Me.Close()
    End Sub

    Private Sub ImportSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportSimpleButton.Click
        If bEnableEvents = True Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim strFileToImport As String = ExpensesFileButtonEdit.Text.Trim
                ' A markup of zero or less stops before the file is touched; Exit Sub inside Try
                ' still runs Finally, so the flag and cursor are restored.
                If UtilityFactorSpinEdit.EditValue <= 0 Then
                    MessageBox.Show("No ha especificado el Markup.")
                    Exit Sub
                End If
                ' When the path is empty or the file is missing, nothing is saved and no message
                ' appears.
                If String.IsNullOrEmpty(strFileToImport) = False Then
                    If IO.File.Exists(strFileToImport) = True Then
                        'lectura de archivo
                        Using objFileReader As New IO.StreamReader(strFileToImport)
                            Dim expenseInfo As CLS_OperacionInfo
                            Dim expenseDetailInfo As CLS_OperacionDetalleInfo
                            Dim stopReading As Boolean = False
                            Dim totalLines As Short = 0
                            Dim subtotal As Decimal = 0
                            expenseInfo = New CLS_OperacionInfo

                            'recorremos el archivo hasta que lleguemos al final o hasta la segunda línea que solo contenga guiones. En esta segunda aparición de los guiones se acaba la lectura del archivo
                            Do Until stopReading = True OrElse objFileReader.EndOfStream = True
                                Dim strLine As String = objFileReader.ReadLine
                                ' Characters 1–49 hold the description and 50–64 the amount, with
                                ' dollar signs stripped; Mid returns an empty string for lines
                                ' shorter than 50 characters, so such lines add no row.
                                Dim description As String = Mid(strLine, 1, 49).Replace("$", "").Trim
                                Dim amount As String = Mid(strLine, 50, 15).Replace("$", "").Trim
                                If String.IsNullOrEmpty(amount) = False Then
                                    ' An amount field of exactly 15 dashes marks a separator line.
                                    ' Reading stops after the second one, so lines between the
                                    ' first and second separators are still imported.
                                    If String.Compare(amount, "---------------", True) = 0 Then
                                        totalLines += 1
                                    End If
                                End If

                                If totalLines >= 2 Then
                                    stopReading = True
                                End If

                                If String.IsNullOrEmpty(amount) = False Then
                                    If IsNumeric(amount) = True Then
                                        ' Only numeric, nonzero amounts become rows, each with
                                        ' quantity 1 and unit value equal to the amount; for
                                        ' example "$125.50" becomes a 125.50 row and adds 125.50
                                        ' to subtotal.
                                        If CDbl(amount) <> 0 Then
                                            expenseDetailInfo = New CLS_OperacionDetalleInfo
                                            expenseDetailInfo.Cantidad = 1
                                            expenseDetailInfo.Descripcion = description
                                            expenseDetailInfo.Importe = amount
                                            expenseDetailInfo.Unidades = "EXP"
                                            expenseDetailInfo.ValorUnitario = amount
                                            expenseInfo.Detalle.Add(expenseDetailInfo)
                                            subtotal += amount
                                        End If
                                    End If
                                End If
                            Loop
                            expenseDetailInfo = New CLS_OperacionDetalleInfo
                            expenseDetailInfo.Cantidad = 1
                            expenseDetailInfo.Descripcion = "Profit"
                            ' Profit is the subtotal times the markup factor, e.g. 125.50 × 0.2 =
                            ' 25.10. This row is added even when no expense rows were found,
                            ' giving a Profit of 0.
                            expenseDetailInfo.Importe = subtotal * UtilityFactorSpinEdit.EditValue
                            expenseDetailInfo.Unidades = "EXP"
                            expenseDetailInfo.ValorUnitario = expenseDetailInfo.Importe
                            expenseInfo.Detalle.Add(expenseDetailInfo)

                            ' If the lookup returns Nothing, reading OperationType raises an
                            ' exception that the Catch below reports.
                            Dim serieObject As CLS_SerieInfo = (New CLS_SerieBAL).GetSeriesBySerie(Serie)
                            expenseInfo.Serie = serieObject

                            Dim tipocomprobanteObject As CLS_TipoComprobanteInfo = (New CLS_TipoComprobanteBAL).GetTipoComprobante(serieObject.OperationType)
                            expenseInfo.TipoComprobante = tipocomprobanteObject

                            Dim operationBusinessObject As New CLS_OperacionBAL
                            ' The save result is stored in the field that OperationId returns; a
                            ' value of zero or less is treated as a failed save.
                            m_OperationId = operationBusinessObject.Save(serieObject, expenseInfo)

                            If OperationId > 0 Then
                                ' Setting DialogResult closes the form when it is shown modally,
                                ' letting the caller read OperationId.
                                DialogResult = Windows.Forms.DialogResult.OK
                            Else
                                MessageBox.Show("No fue posible guardar la prefactura. Favor de verificar los datos o consulte a su proveedor de servicios de facturación electrónica.")
                            End If
                        End Using

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

End Class
