' A ribbon form that queries invoice records for a date range, shows them in a grid, and turns
' them into a text interface file or an Excel export. SourceDataFrom decides two things: the
' window title built on Load, and whether Consultar asks for issued or received invoices. The
' grid's DataSource is the shared state. Consultar fills it. The file and Excel buttons read it
' afterwards, so a query must run first. RowStyle highlights rows whose isCancelled value is true.
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Public Class xFEC820110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' The numeric values matter because a TypeSource field that is never assigned holds 0, which
    ''' is ValidaNET.
    ''' </summary>
    Enum TypeSource
        ValidaNET = 0
        Facturak = 1
        ReciboNET = 2
    End Enum


#Region "Propiedades"

    ''' <summary>
    ''' Set this before the form loads, since Load reads the backing field once to build the title.
    ''' Consultar reads it on every query.
    ''' </summary>
    Public Property SourceDataFrom As TypeSource
        Get
            Return _sourceFile
        End Get
        Set(value As TypeSource)
            _sourceFile = value
        End Set
    End Property
#End Region

#Region "Miembros"
    Private m_mes As Int32
    Private m_anio As Int32
    Private InvoiceFunctions As CLS_Invoices
    Private _sourceFile As TypeSource
#End Region


    Private Sub xFEC820010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sTitle As String = String.Empty
        Me.FormNameBarStaticItem.Caption = Me.Name

        ' An unassigned source is ValidaNET and gives the title "Conector Valida.NET - ALBEDOR".
        Select Case _sourceFile
            Case TypeSource.Facturak
                sTitle = "Facturak"
            Case TypeSource.ValidaNET
                sTitle = "Valida.NET"
            Case TypeSource.ReciboNET
                sTitle = "Recibo.NET"
        End Select

        Me.Text = String.Format("Conector {0} - ALBEDOR", sTitle)

        dtpFechaInicio.EditValue = Date.Now
        dtpFechaFinal.EditValue = Date.Now
        InvoiceFunctions = New CLS_Invoices
    End Sub


    ''' <summary>
    ''' Builds the interface file from whatever the last query put in the grid.
    ''' </summary>
    Private Sub bbtnGenerarArchivo_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnGenerarArchivo.ItemClick
        Try
            Dim sFileName As String
            Dim dtSource As DataTable
            Dim Machote As DataView = CType(GridControl1.DataSource, DataView)

            ' The cast gives Nothing until Consultar has bound a DataView, so the user is asked to
            ' run a query first.
            If Not Machote Is Nothing Then
                Dim CompanyBAL As New CLS_CompaniaBAL
                Dim CompanyInfo As CLS_CompaniaInfo = CompanyBAL.GetCompaniaInfo()

                ' Suggests a default file name that begins with the company's trimmed RFC.
                sFileName = String.Format("VaNT_{0}_", CompanyInfo.Rfc.Trim)
                SaveFileDialog1.FileName = sFileName
                SaveFileDialog1.Filter = "Archivo [Interfaz] ALBEDOR (*.txt)|*.txt"
                Dim dResult As DialogResult = SaveFileDialog1.ShowDialog()

                ' Any result other than Cancel goes ahead and writes the file to the chosen path.
                If dResult <> Windows.Forms.DialogResult.Cancel Then
                    sFileName = SaveFileDialog1.FileName
                    Machote = CType(GridControl1.DataSource, DataView)
                    ' DataView.Table is the underlying DataTable, so the view's FechaTimbrado sort
                    ' is not part of what is handed to the writer.
                    dtSource = Machote.Table

                    Dim AlbedorBAL As New CLS_InterfazAlbedorBAL
                    AlbedorBAL.CreateInterfazFileReport(dtSource, sFileName)

                    ' The file opens in its associated application only if the writer actually
                    ' produced it.
                    If System.IO.File.Exists(sFileName) Then
                        System.Diagnostics.Process.Start(sFileName)
                    End If
                End If
            Else
                MessageBox.Show("Seleccione un mes a consultar.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
    Private Sub bbtnExportarExcel_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        ' The flag is cleared while exporting, so a second click during the export does nothing.
        ' The Finally block restores it and the cursor even when the export throws.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Try
                    CLS_Excel.ExportAndOpenExcelFile(GridControl1)
                Catch ex As Exception
                    MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
                End Try
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub bbtnConsultar_Click(sender As Object, e As EventArgs) Handles bbtnConsultar.Click
        Dim dFechaInicio As Date = #10/1/2013#
        Dim dFechaFinal As Date = #10/31/2013#

        Try
            ' The picker values always replace the initial literals before they are used.
            dFechaInicio = dtpFechaInicio.DateTime
            dFechaFinal = dtpFechaFinal.DateTime

            ' Equal dates are accepted and query a single day. Only an end date earlier than the
            ' start is rejected.
            If dFechaFinal < dFechaInicio Then
                MessageBox.Show("La fecha final debe ser mayor/igual a la fecha inicial.", _
                                "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            Dim dtInvoices As DataTable
            ' Facturak and ReciboNET ask for issued invoices (Emitido). ValidaNET and any other
            ' value ask for received ones (Recibido).
            Select Case _sourceFile
                Case TypeSource.Facturak
                    Dim BALcfd As New CLS_ComprobanteBAL
                    dtInvoices = BALcfd.GetComprobantesTable(dFechaInicio, dFechaFinal, CLS_ComprobanteInfo.eCFDDirection.Emitido)
                Case TypeSource.ValidaNET
                    Dim BALcfd As New CLS_ComprobanteBAL
                    dtInvoices = BALcfd.GetComprobantesTable(dFechaInicio, dFechaFinal, CLS_ComprobanteInfo.eCFDDirection.Recibido)

                Case TypeSource.ReciboNET
                    Dim BALcfd As New CLS_ComprobanteBAL
                    dtInvoices = BALcfd.GetComprobantesTable(dFechaInicio, dFechaFinal, CLS_ComprobanteInfo.eCFDDirection.Emitido)
                Case Else
                    Dim BALcfd As New CLS_ComprobanteBAL
                    dtInvoices = BALcfd.GetComprobantesTable(dFechaInicio, dFechaFinal, CLS_ComprobanteInfo.eCFDDirection.Recibido)

            End Select
            Dim DataSource As DataView = New DataView(dtInvoices)
            ' Sorting by FechaTimbrado requires the returned table to have that column. Otherwise
            ' the assignment throws and the catch below reports it.
            DataSource.Sort = "FechaTimbrado"
            GridControl1.DataSource = DataSource
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As GridView = CType(sender, GridView)
        ' Only non-negative handles are data rows. Group and special rows have negative handles
        ' and keep the default style.
        If e.RowHandle >= 0 Then
            Dim bFlag As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))

            If bFlag Then
                ' BackColor2 is the second colour of a Salmon-to-SeaShell gradient for cancelled
                ' rows.
                e.Appearance.BackColor = System.Drawing.Color.Salmon
                e.Appearance.BackColor2 = System.Drawing.Color.SeaShell
            End If
        End If
    End Sub
    '' TOOLS
    Private Function GetMesNumber(MesName As String) As Int32
        ' Matching ignores case, so "Marzo" gives 3. Any name outside the twelve Spanish month
        ' names gives 0.
        Dim month As String = MesName.ToLower
        Select Case month
            Case "enero"
                Return 1
            Case "febrero"
                Return 2
            Case "marzo"
                Return 3
            Case "abril"
                Return 4
            Case "mayo"
                Return 5
            Case "junio"
                Return 6
            Case "julio"
                Return 7
            Case "agosto"
                Return 8
            Case "septiembre"
                Return 9
            Case "octubre"
                Return 10
            Case "noviembre"
                Return 11
            Case "diciembre"
                Return 12
            Case Else
                Return 0
        End Select

    End Function
    Private Sub CreateImageColumn()
        ' Adds a check editor to the grid's repository and shows the Deleted image when the value
        ' is checked. The isCancelled column must already exist, or the assignment below fails on
        ' Nothing.
        Dim repositoryItemCheckEdit1 As RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        repositoryItemCheckEdit1.PictureChecked = My.Resources.Deleted
        repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Dim gridColumn As GridColumn = GridView1.Columns("isCancelled")
        gridColumn.ColumnEdit = repositoryItemCheckEdit1

        gridColumn.Caption &= ""
    End Sub

End Class
