Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.CommonLibrary
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak

#Region "Imports to XML"
Imports System.Xml
Imports System.XML.XPath
#End Region

#Region "Imports to Crystal Reports"
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
#End Region

#Region "Ticket 40730"
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.Facturak.CLS_GeneralConfig
#End Region


Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

#Region "Properties"

    Public Property IsReciboNet() As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(ByVal value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property

#End Region

    Private Sub xFEC540110_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 04/11/2021: Aquí solo colocamos el código de inicialización que no requiera la carga de datos ya que
        ' puede genear un constante refresh de la grid del tipo doble startup al desplazarse abajo de la forma
        ' 12/02/2013: Cuando se vuelve a entrar a la pantalla, no hay necesidad de inicializar todo de nuevo
        ' por lo que se agregó la variable bStart como control.
        If Me.bStart Then
            ' Cleared first, so reopening the form skips all of this setup and keeps the grid,
            ' filters and layout from the first load.
            Me.bStart = False

            'La carga inicial de los parametros de la forma sin problema se registra en duplicidad desde el inicializador de clases
            'y que el usuario no lo note.
            If Me.bEnableEvents Then
                ' Events stay off during setup so that setting the year, month and layout does not
                ' trigger grid refreshes; the Finally block turns them back on even if a step
                ' fails.
                Me.bEnableEvents = False ' 04/11/2021 
                Me.Cursor = Cursors.WaitCursor

                Me.FormNameBarStaticItem.Caption = Me.Name

                Try

                    Me.InvoicesGridView.ShowFindPanel()

                    'Instanciamos la clase Checkmarks Marks para el manejo de ListOfCheckedRows
                    Me.TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.InvoicesGridView)

                    '1.- Cargamos la configuración del Parametro Global Facturak
                    If MOD_General.gGeneralConfig Is Nothing Then
                        ' The configuration is shared through MOD_General, so it is loaded once
                        ' and reused by every form; the PDF button visibility below reads it.
                        Dim objConfigEBook As New CLS_GeneralConfigBAL
                        MOD_General.gGeneralConfig = objConfigEBook.LoadGeneralConfiguracion
                    End If

                    Me.LoadUserPermissions()

                    'Verifica si ya se actualizaron las tablas con el Update 4.3.4
                    Call VerifyExtraColumnsAndModulesConfiguration()

                    'Verifica si ya se actualizaron las tablas con el Update 5.1.0
                    Call VerifyExtraColumnsOfOperation()

                    'Verifica si ya se actualizaron las tablas con el Update 5.1.10
                    Call SetCxcColumns()

                    ' These set the default period to the current year and month. The month name
                    ' is taken from a Spanish culture so that it matches the combo's month items.
                    Me.YearSpinEdit.Value = Now.Year
                    Me.MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

                    Dim Index As Int32

                    Index = Convert.ToInt32(Me.InvoicesGridView.Columns.Count)

                    ' Every column gets a "Contains" auto-filter before the saved layout is
                    ' restored.
                    For Column As Integer = 0 To Index - 1
                        Me.InvoicesGridView.Columns(Column).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                    Next

                    Me.InvoiceFunctions = New CLS_Invoices
                    ' This instance is also used in FormClosing to save the same layout, so it
                    ' must be created before the form closes.
                    Me.InvoiceFunctions.RestoreDevexpressLayout(Me, Me.InvoicesGridView)

                    ' The title is chosen only here, on the first load, so IsReciboNet has to be
                    ' set before the form is shown. Changing it later does not change the title.
                    Me.Text = CStr(IIf(Me.m_IsReciboNet, "Recibos Emitidos", "Facturas Emitidas"))

                    Dim objSubSet As New CLS_SubSet
                    Dim objSubsetInfo As CLS_SubsetInfo
                    objSubsetInfo = objSubSet.GetSubSetConfiguration("SubSet-GarberexFoliosEmitidos")

                    ' The search-by-folio button is shown only when this subset configuration
                    ' exists; otherwise it keeps its designer visibility.
                    If Not IsNothing(objSubsetInfo) Then
                        Me.BuscarXFolioBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    End If

                    ' The PDF viewer is offered only when PDFs are stored in the database.
                    Me.VerPDFFileBarButtonItem.Visibility = IIf(MOD_General.gGeneralConfig.SavePDFInDB, DevExpress.XtraBars.BarItemVisibility.Always, DevExpress.XtraBars.BarItemVisibility.Never)

                Catch ex As Exception
                    ' Any failure ends setup at that step, and the later steps are skipped. The
                    ' message is prefixed with the handler name.
                    MessageBox.Show(String.Format("xFEC540110_Load: {0}", ex.Message))
                Finally
                    ' This runs on success and on error: it clears the status text, turns events
                    ' back on and restores the cursor.
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True ' 04/11/2021 

                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub xFEC540010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The layout is saved on every close, whatever way the form is closed, once Load has
        ' created InvoiceFunctions.
        If Me.InvoiceFunctions IsNot Nothing Then Me.InvoiceFunctions.SaveDevexpressLayout(Me, Me.InvoicesGridView)
    End Sub


#Region "Color row if isCancelled=True"

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles InvoicesGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        ' Negative handles are group or other non-data rows, which have no cell value to test.
        If e.RowHandle >= 0 Then
            'Cambiar color de fondo cuando el valor de la columna sea verdadero
            Dim bIsCancelled As Boolean = View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled"))

            If bIsCancelled Then
                ' Cancelled rows are painted with two colours, Salmon and SeaShell. Rows that are
                ' not cancelled keep the default appearance.
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    ''' <summary>
    ''' Payment rows follow the same rule as invoices, but they read the "IsCancelled" field.
    ''' </summary>
    Private Sub PagosGridView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles PagosGridView.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = sender
        If e.RowHandle >= 0 Then
            'Cambiar color de fondo cuando el valor de la columna sea verdadero
            Dim bIsCancelled As Boolean = View.GetRowCellValue(e.RowHandle, View.Columns("IsCancelled"))

            If bIsCancelled Then
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

#End Region

    Public Property ViewSeries As String

    Public Property FieldOperation As String

End Class
