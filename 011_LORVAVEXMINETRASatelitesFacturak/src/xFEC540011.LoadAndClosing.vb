' Sets up the issued-invoices/receipts grid form when it loads and saves its grid layout when it
' closes. Load runs its setup once, guarded by bStart and bEnableEvents. It fills in missing
' general configuration, permissions, columns, the period selectors, filters and ribbon
' visibility. It also creates InvoiceFunctions, which restores the grid layout on load and is
' reused on closing to save it.
Imports LORVAVEX.MINETRA.Satelites.eFacturas.CFDLib
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Partial Public Class xFEC540011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager


    ''' <summary>
    ''' Read during Load to choose the window title, so it must be set before the form loads.
    ''' </summary>
    Public Property IsReciboNet() As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

    Public Property ViewSeries As String

    Public Property FieldOperation As String


    Private Sub xFEC540011_Load(sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' bStart is cleared right away, so the setup runs only on the first Load.
        If (Not Me.bStart) Then Exit Sub

        Me.bStart = False

        If (Not bEnableEvents) Then Exit Sub

        ' Turning bEnableEvents off keeps other handlers quiet while controls are filled; Finally
        ' turns it back on even after an error.
        bEnableEvents = False

        Cursor = System.Windows.Forms.Cursors.WaitCursor

        FormNameBarStaticItem.Caption = Me.Name

        Try
            Me.InvoicesGridView.ShowFindPanel()


            Me.TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(Me.InvoicesGridView)


            ' The shared configuration is loaded only if nothing has loaded it yet; the PDF-viewer
            ' visibility near the end reads it.
            If gGeneralConfig Is Nothing Then
                Dim bal As CLS_GeneralConfigBAL = New CLS_GeneralConfigBAL()
                gGeneralConfig = bal.LoadGeneralConfiguracion()
            End If

            LoadUserPermissions()    'Cargar permisos de accesos a ciertas acciones
            VerifyExtraColumnsAndModulesConfiguration()

            VerifyExtraColumnsOfOperation()
            SetCxcColumns()


            ' Cargar Años y Meses
            ConfigurationLookUpEdit()
            ' The period defaults to today. For example, in March the month text becomes the name
            ' of month 3 in Spanish, "Marzo".
            YearSpinEdit.Value = Now.Year
            MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

            ''Habilita el Autofiltro para todas las columnas
            Dim ColumnCount As Integer = Convert.ToInt32(Me.InvoicesGridView.Columns.Count)
            ' Every grid column gets the Contains auto-filter condition, so typed filter text
            ' matches anywhere in the cell.
            For index = 0 To ColumnCount - 1
                Me.InvoicesGridView.Columns(index).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
            Next

            InvoiceFunctions = New CLS_Invoices

            InvoiceFunctions.RestoreDevexpressLayout(Me, Me.InvoicesGridView)

            Me.Text = IIf(m_IsReciboNet, "Recibos Emitidos", "Facturas Emitidas")


            'Se valida que el cliente utilice los folios SAT o no
            Dim subSetBAL As New CLS_SubSet
            Dim subSetInfo As CLS_SubsetInfo

            subSetInfo = subSetBAL.GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")
            ' When no such subset configuration exists, the folio-search button keeps its existing
            ' visibility.
            If (Not IsNothing(subSetInfo)) Then
                BuscarXFolioBarButtonItem.Visibility = BarItemVisibility.Always
            End If

            'Mostrar o no el visor de PDF de acuerdo a la configuracion del tipo de comprobante
            VerPDFFileBarButtonItem.Visibility = IIf(gGeneralConfig.SavePDFInDB, BarItemVisibility.Always, BarItemVisibility.Never)

        Catch ex As Exception
            ' Any setup error is only shown in a message box, so the form stays open with whatever
            ' setup finished before the error.
            MessageBox.Show($"xFEC540011_Load: {ex.Message}")
        Finally
            Me.SetProgramMessage("")
            bEnableEvents = True
            Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub xFEC540010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' InvoiceFunctions is Nothing if Load failed before creating it, so saving the layout is
        ' skipped then.
        If InvoiceFunctions IsNot Nothing Then InvoiceFunctions.SaveDevexpressLayout(Me, Me.InvoicesGridView)
    End Sub

End Class
