' Reads an Excel workbook the user picks and saves its first data row as an operation. The button
' handler clears the path, fills it through OpenFileDialog, and loads the workbook's first table
' with CLS_Excel. It shows that table in the grid and maps fixed columns of row 0 into a receptor
' and up to seven detail lines. CLS_OperacionBAL.Save then receives the result. The bEnableEvents
' flag is held off for the whole run and restored in Finally.
Imports LORVAVEX.MINETRA.Satelites.Facturak
Namespace Global.LORVAVEX.MINETRA.Satelites.Dalvatix
Public Class xFEC640010

    Private Sub ExcelFileNameRepositoryItemButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ExcelFileNameRepositoryItemButtonEdit.ButtonClick
        ' Clicks that arrive while the flag is off are ignored, so the handler cannot re-enter
        ' itself during the dialog or the save.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The path is cleared first, so a cancelled dialog leaves it empty and nothing is
                ' read.
                Me.ExcelFileNameBarEditItem.EditValue = Nothing
                OpenFileDialog(Me.ExcelFileNameBarEditItem)
                If String.IsNullOrEmpty(CStr(Me.ExcelFileNameBarEditItem.EditValue)) Then Return
                Dim myds As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelData(CStr(Me.ExcelFileNameBarEditItem.EditValue))
                If myds IsNot Nothing Then
                    If myds.Tables.Count > 0 Then
                        Dim mytable As DataTable = myds.Tables(0)
                        Me.FileToIImporGridControl.DataSource = mytable

                        Dim info = New CLS_OperacionInfo()
                        ' A sheet with no rows throws here, and the Catch shows the message.
                        Dim name = mytable.Rows(0)(34).ToString.Trim

                        Dim usocfdi = mytable.Rows(0)(20).ToString.Trim
                        Dim folio = mytable.Rows(0)(10).ToString.Trim
                        Dim fecha = mytable.Rows(0)(11).ToString.Trim
                        Dim ivarate = mytable.Rows(0)(11).ToString.Trim
                        Dim ivatasa = mytable.Rows(0)(2).ToString.Trim
                        With info
                            .Receptor.Rfc = mytable.Rows(0)(0).ToString.Trim
                            .Receptor.NombreComercial = mytable.Rows(0)(34).ToString.Trim

                        End With

                        ' There are seven detail slots in fixed column bands. For A = 2, quantity
                        ' comes from column 5, description from column 14 and unit value from
                        ' column 27.
                        For A = 0 To 6
                            Dim AM As New CLS_OperacionDetalleInfo

                            With AM
                                ' DBNull is taken as 0, while non-numeric text makes CDec throw.
                                .Cantidad = CDec(IIf(IsDBNull(mytable.Rows(0)(3 + A)), 0, mytable.Rows(0)(3 + A)))
                                .ValorUnitario = CDec(IIf(IsDBNull(mytable.Rows(0)(25 + A)), 0, mytable.Rows(0)(25 + A)))
                                .Descripcion = mytable.Rows(0)(12 + A).ToString.Trim

                            End With
                            ' A slot with zero quantity and no description is dropped.
                            If AM.Cantidad <> 0 OrElse AM.Descripcion <> "" Then
                                info.Detalle.Add(AM)
                            End If
                        Next
                        Dim nresult = New CLS_OperacionBAL().Save(info)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show($"ExcelFileNameRepositoryItemButtonEdit_ButtonClick: {ex.Message}")
            Finally
                ' Finally runs even after the early Return, so the cursor and flag are always
                ' reset.
                SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sender is typed Object, so EditValue is resolved at run time and the passed item must expose
    ''' it.
    ''' </summary>
    Private Sub OpenFileDialog(Sender As Object)
        Try
            Using fileDialog As New System.Windows.Forms.OpenFileDialog()
                With fileDialog
                    .Filter = "*.xls|*.xls"
                    .Title = "Seleccione un archivo de excel"
                    ' The dialog result is not checked: on cancel FileName stays empty and
                    ' EditValue is left unchanged.
                    .ShowDialog()
                    If Not String.IsNullOrEmpty(.FileName) Then
                        Sender.EditValue = .FileName
                    End If
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"OpenFileDialog: {ex.Message}")
        End Try
    End Sub

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

End Class
End Namespace
