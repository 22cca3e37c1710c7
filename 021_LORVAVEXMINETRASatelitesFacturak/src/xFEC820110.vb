' A ribbon form that loads the electronic invoices within a chosen date range into a grid, then
' exports them as an ALBEDOR interface text file or an Excel workbook. SourceDataFrom must be set
' before the form is shown. Load uses it for the window title, and Consultar uses it to pick
' issued or received invoices. Consultar puts a DataView in GridControl1, and both export buttons
' read that grid, so they need a query to have run first. The RowStyle handler highlights
' cancelled rows.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing

Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.UserSkins
Imports DevExpress.BonusSkins
Imports DevExpress.XtraReports
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraEditors.Repository

Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObject.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObject
Imports LORVAVEX.MINETRA.CoreFoundation.Utilities

''' <summary>
''' Interfaz ALBEDOR - Validador
''' </summary>
''' <remarks></remarks>
Public Class xFEC820110
    Inherits eBookGeneralRibbonForm
    Private m_mes As Integer
    Private m_anio As Integer
    Private InvoiceFunctions As CLS_Invoices

    ''' <summary>
    ''' Backing field for SourceDataFrom. Because ValidaNET is 0, a form whose property was never
    ''' set behaves as ValidaNET.
    ''' </summary>
    Private _sourceFile As TypeSource

    Public Property SourceDataFrom As TypeSource
        Get
            Return _sourceFile
        End Get
        Set(value As TypeSource)
            _sourceFile = value
        End Set
    End Property

    Public Enum TypeSource
        Facturak = 1
        ValidaNET = 0
        ReciboNET = 2
    End Enum

    ''' <summary>
    ''' Builds the title from the source. For example, ReciboNET gives "Conector Recibo.NET -
    ''' ALBEDOR". Both date pickers start at the current date and time.
    ''' </summary>
    Private Sub xFEC820010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fSource As String = String.Empty
        FormNameBarStaticItem.Caption = Me.Name
        Select Case Me._sourceFile
            Case TypeSource.Facturak
                fSource = "Facturak"
            Case TypeSource.ValidaNET
                fSource = "Valida.NET"
            Case TypeSource.ReciboNET
                fSource = "Recibo.NET"
        End Select

        Me.Text = String.Format("Conector {0} - ALBEDOR", fSource)
        Me.dtpFechaInicio.EditValue = Date.Now
        Me.dtpFechaFinal.EditValue = Date.Now
        InvoiceFunctions = New CLS_Invoices()
    End Sub

    Private Sub bbtnGenerarArchivo_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnGenerarArchivo.ItemClick
        Try

            ' Only Consultar assigns the grid's DataSource, and it always assigns a DataView, so
            ' Nothing here means no query has been run yet.
            If Not (CType(GridControl1.DataSource, DataView) Is Nothing) Then
                Dim infCompania As CLS_CompaniaInfo
                Dim mBAL As New CLS_CompaniaBAL
                ' The suggested file name is built from the company RFC with spaces trimmed. For
                ' example, RFC " ABC123 " gives "VaNT_ABC123_", and the filter adds the .txt
                ' extension.
                infCompania = mBAL.GetCompaniaInfo()
                ''
                Dim mRfc As String = String.Format("VaNT_{0}_", infCompania.Rfc.Trim)
                ''
                Me.SaveFileDialog1.FileName = mRfc
                Me.SaveFileDialog1.Filter = "Archivo [Interfaz] ALBEDOR (*.txt)|*.txt"
                ''
                If Me.SaveFileDialog1.ShowDialog <> DialogResult.Cancel Then
                    ''''''''
                    mRfc = Me.SaveFileDialog1.FileName
                    ''''''''

                    Dim dt As DataTable = CType(Me.GridControl1.DataSource, DataView).Table

                    ' The DataView's underlying table is passed, not the view, so the
                    ' FechaTimbrado sort on the grid does not set the row order the generator
                    ' receives.
                    Dim albeDor As CLS_InterfazAlbedorBAL = New CLS_InterfazAlbedorBAL()
                    albeDor.CreateInterfazFileReport(dt, mRfc)


                    ' Opens the written file with the shell's default program, but only if the
                    ' generator actually created it at the chosen path.
                    If IO.File.Exists(mRfc) Then Process.Start(mRfc)
                End If
            Else
                MessageBox.Show("Seleccione un mes a consultar.")
            End If
        Catch ex As Exception
            ' Any failure, including in the company lookup or file generation, is only reported
            ' and the form stays open.
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        ' bEnableEvents blocks a second export while one is running. The Finally block resets it
        ' and the cursor, so a failed export does not leave the button dead.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnConsultar_Click(sender As Object, e As EventArgs) Handles bbtnConsultar.Click
        Dim dt As DataTable
        ' These starting values are always replaced by the picker values before use.
        Dim fechaInicio As Date = New Date(2013, 10, 1)
        Dim fechaFinal As Date = New Date(2013, 10, 31)

        Try
            fechaInicio = Me.dtpFechaInicio.DateTime
            fechaFinal = Me.dtpFechaFinal.DateTime

            ' Equal start and end dates are accepted, and only a reversed range is rejected.
            If (fechaFinal < fechaInicio) Then
                MessageBox.Show("La fecha final debe ser mayor/igual a la fecha inicial.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' Facturak and ReciboNET query issued invoices. ValidaNET, and any other value, query
            ' received invoices.
            Select Case Me._sourceFile
                Case TypeSource.Facturak
                    dt = New CLS_ComprobanteBAL().GetComprobantesTable(fechaInicio, fechaFinal, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
                Case TypeSource.ValidaNET
                    dt = New CLS_ComprobanteBAL().GetComprobantesTable(fechaInicio, fechaFinal, CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)
                Case TypeSource.ReciboNET
                    dt = New CLS_ComprobanteBAL().GetComprobantesTable(fechaInicio, fechaFinal, CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas)
                Case Else
                    dt = New CLS_ComprobanteBAL().GetComprobantesTable(fechaInicio, fechaFinal, CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)

            End Select


            Dim dv As New DataView(dt)
            ' The returned table must contain a FechaTimbrado column. Otherwise setting Sort
            ' throws, and the catch below reports it.
            dv.Sort = "FechaTimbrado"
            Me.GridControl1.DataSource = dv

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As RowStyleEventArgs) Handles GridView1.RowStyle
        Dim view As GridView = CType(sender, GridView)

        ' Negative handles belong to group and special rows, which have no data cell. Data rows
        ' whose isCancelled value is true get a salmon-to-seashell background.
        If e.RowHandle >= 0 AndAlso CBool(view.GetRowCellValue(e.RowHandle, view.Columns("isCancelled"))) Then
            e.Appearance.BackColor = Color.Salmon
            e.Appearance.BackColor2 = Color.SeaShell
        End If

    End Sub

    ''' <summary>
    ''' Maps Spanish month names to 1 through 12 without regard to case. For example, "Octubre"
    ''' gives 10, and any unrecognised text gives 0.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Dim intMonth As Integer
        Select Case MesName.ToLower()
            Case "enero"
                intMonth = 1
            Case "febrero"
                intMonth = 2
            Case "marzo"
                intMonth = 3
            Case "abril"
                intMonth = 4
            Case "mayo"
                intMonth = 5
            Case "junio"
                intMonth = 6
            Case "julio"
                intMonth = 7
            Case "agosto"
                intMonth = 8
            Case "septiembre"
                intMonth = 9
            Case "octubre"
                intMonth = 10
            Case "noviembre"
                intMonth = 11
            Case "diciembre"
                intMonth = 12
            Case Else
                intMonth = 0
        End Select

        Return intMonth
    End Function

    ''' <summary>
    ''' Registers a custom-style check editor that shows the Deleted resource image when checked,
    ''' then attaches it to the isCancelled column so cancelled rows display that icon.
    ''' </summary>
    Private Sub CreateImageColumn()
        Dim riCheckEdit As RepositoryItemCheckEdit = TryCast(Me.GridControl1.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
        riCheckEdit.PictureChecked = My.Resources.Deleted
        riCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Custom

        With Me.GridView1.Columns("isCancelled")
            .ColumnEdit = riCheckEdit
            .Caption = .Caption & ""
        End With
    End Sub

End Class
