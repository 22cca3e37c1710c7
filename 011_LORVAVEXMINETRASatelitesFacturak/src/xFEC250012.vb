' When the form loads, it reads the configured series and asks for the report data source of the
' first one. It lists every column of the "CFD" and "Book_Header" tables in the list box as
' bracketed "[Table.Column]" field tokens. Double-clicking an entry copies the selected value to
' the clipboard.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC250012

    ''' <summary>
    ''' Reads and writes the caption of the bar static item directly, so the property holds no state
    ''' of its own.
    ''' </summary>
    Public Property FormName() As String
        Get
            Return Me.FormNameBarStaticItem.Caption
        End Get
        Set(ByVal value As String)
            Me.FormNameBarStaticItem.Caption = value
        End Set
    End Property

    Private Sub xFEC250012_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fieldList As String
        Try
            Dim serieBAL = New CLS_SerieBAL()
            Dim series = serieBAL.GetSeries()

            If (series IsNot Nothing AndAlso series.Count > 0) Then
                Dim comprobanteBal As New CLS_ComprobanteBAL
                Dim comprobanteInfo As New CLS_ComprobanteInfo

                ' Only the first series is used, together with a newly constructed, unfilled
                ' comprobante info object.
                Dim dsReder = comprobanteBal.GetReportDataSource(comprobanteInfo, series(0))

                If (dsReder IsNot Nothing AndAlso dsReder.Tables.Count > 0) Then
                    Dim reportDataTable = dsReder.Tables("CFD")
                    For Each item As DataColumn In reportDataTable.Columns
                        ' For example, a column named Folio in the CFD table becomes
                        ' "[CFD.Folio]".
                        fieldList = String.Format("[{0}.{1}]", reportDataTable.TableName, item.ColumnName)
                        ListBoxControlCampos.Items.Add(fieldList)
                    Next

                    reportDataTable = dsReder.Tables("Book_Header")
                    For Each item As DataColumn In reportDataTable.Columns
                        fieldList = String.Format("[{0}.{1}]", "Book_Header", item.ColumnName)
                        ListBoxControlCampos.Items.Add(fieldList)
                    Next
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("No existe ninguna serie configurada.", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception

            ' Any exception ends the listing, but items already added stay in the list box.
            MessageBox.Show("GetFieldsList" & ex.Message)
        End Try
    End Sub

    Private Sub ListBoxControlCampos_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxControlCampos.DoubleClick
        ' Nothing is copied when no value is selected.
        If ListBoxControlCampos.SelectedValue IsNot Nothing Then
            Clipboard.SetText(ListBoxControlCampos.SelectedValue.ToString)
        End If
    End Sub
End Class
