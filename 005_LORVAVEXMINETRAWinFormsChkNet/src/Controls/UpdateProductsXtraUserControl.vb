' A WinForms user control that loads projects and their products into a master-detail grid on a
' background thread. It marks each product's license state from its expiration date and each
' product's update state by comparing versions with CLS_ProductsProcess.GetProducts. It also rolls
' both results up to the project rows. LoadDataControl hands LoadDataProducts to the callback's
' RunMethod, and the worker reports its steps as GralCallBack events, which LoadData handles. The
' Load handler must run first because it creates the splash and callback that LoadDataControl
' uses. The two tables and dbMinetra are shared between the worker and LoadData, which links them
' only at the FINISHED step.
Imports System.Threading
Imports DevExpress.Data
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace Controls

Public Class UpdateProductsXtraUserControl

#Region "Properties"
    ''' <summary>
    ''' Created in the Load handler and shown or hidden only by the SHOWLOADING and HIDELOADING
    ''' steps in LoadData.
    ''' </summary>
    Private Splash As CTRL_LoadingSplash
    ''' <summary>
    ''' Carries step events from LoadDataProducts to LoadData and exposes the CancellationPending
    ''' flag that the worker checks when an exception occurs.
    ''' </summary>
    Private LoadDataCallback As CLS_BackgroundCallBack

    Private dtProjects As New DataTable("Projects")
    Private dtProducts As New DataTable("Products")
    Private dbMinetra As New DataSet

#End Region

#Region "Events"

    Private Sub UpdateProductsXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The splash is built over this control, so it covers the grid while data loads.
            Splash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.None, DevExpress.Utils.HorzAlignment.Center)

            LoadDataCallback = New CLS_BackgroundCallBack
            ' Every step fired by LoadDataProducts (SHOWLOADING, FINISHED, ERROR, CANCELLED,
            ' HIDELOADING) arrives in LoadData through this handler.
            AddHandler LoadDataCallback.GralCallBack, AddressOf LoadData
            ' These tables sit in dbMinetra only until LoadDataProducts clears the set and
            ' replaces them.
            dtProjects.Columns.Add("ProjectStatus", GetType(Integer))
            dtProducts.Columns.Add("ProductStatus", GetType(Integer))
            dbMinetra.Tables.Add(dtProjects)
            dbMinetra.Tables.Add(dtProducts)

            ' The license columns and the product status columns get image combo editors, so the
            ' integer status codes written later are shown as items instead of raw numbers.
            Me.ProductsLicenseGridColumn.ColumnEdit = Funciones.GetStatusLicenseRepositoryItemImageComboBox(True, True)
            Me.ProductStatusLicenseGridColumn.ColumnEdit = Funciones.GetStatusLicenseRepositoryItemImageComboBox(True, False)
            Me.ProjectStatusGridColumn.ColumnEdit = Funciones.GetStatusProductRepositoryItemImageComboBox(True, True)
            Me.ProductStatusGridColumn.ColumnEdit = Funciones.GetStatusProductRepositoryItemImageComboBox(True, False)
        Catch ex As Exception
            MessageBox.Show($"UpdateProductsXtraUserControl_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
#End Region

#Region "Methods"

    Public Sub LoadDataControl()
        ' The thread is created unstarted, and RunMethod receives it; the lambda passes the same
        ' callback that LoadData listens to.
        Dim fThread As New Thread(Sub() LoadDataProducts(LoadDataCallback))
        LoadDataCallback.RunMethod(fThread)
    End Sub

    Private Sub LoadData(sender As Object, e As CLS_BackgroundResponse)
        Try
            ' These step strings must match exactly the ones fired in LoadDataProducts; an unknown
            ' step is ignored.
            Select Case e.Response.StepCustom
                Case "ERROR"
                    MessageBox.Show($"LoadData: {e.Response.MssgError}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case "CANCELLED"
                    MessageBox.Show("El proceso fue cancelado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "SHOWLOADING"
                    Splash.Show("Espere por favor", "Cargando información de proyectos...")
                Case "HIDELOADING"
                    Splash.Hide()
                Case "FINISHED"
                    ' The relation is added here, after the worker has rebuilt the set, and
                    ' LoadDataProducts clears it on the next load, so the name "Productos" is not
                    ' duplicated. False skips constraints, so a product whose PROJECT_ID matches
                    ' no project does not throw.
                    dbMinetra.Relations.Add("Productos", dtProjects.Columns("PROJECTID"), dtProducts.Columns("PROJECT_ID"), False)
                    ProjectsGridControl.DataSource = dtProjects
            End Select

        Catch ex As Exception
            MessageBox.Show($"LoadData: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub LoadDataProducts(ByVal CallBack As CLS_BackgroundCallBack)
        Try
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
            Dim bllProject As New CLS_Project
            ' Relations are cleared before the tables because both tables are replaced by fresh
            ' ones and the FINISHED step adds the relation again.
            dbMinetra.Relations.Clear()
            dbMinetra.Tables.Clear()

            ' If GetProjects returned Nothing after its own message, setting TableName throws, and
            ' the catch below reports it as ERROR.
            dtProjects = GetProjects()
            dtProjects.TableName = "Projects"
            ' Missing status columns are added so the writes by field name further down always
            ' find a column.
            If Not dtProjects.Columns.Contains("ProjectStatus") Then dtProjects.Columns.Add("ProjectStatus", GetType(Integer))
            If Not dtProjects.Columns.Contains(Me.ProductsLicenseGridColumn.FieldName) Then dtProjects.Columns.Add(Me.ProductsLicenseGridColumn.FieldName, GetType(Integer))

            dtProducts = GetProducts()
            dtProducts.TableName = "Products"
            If Not dtProducts.Columns.Contains("ProductStatus") Then dtProducts.Columns.Add("ProductStatus", GetType(Integer))
            If Not dtProducts.Columns.Contains(Me.ProductStatusLicenseGridColumn.FieldName) Then dtProducts.Columns.Add(Me.ProductStatusLicenseGridColumn.FieldName, GetType(Integer))

            dbMinetra.Tables.Add(dtProjects)
            dbMinetra.Tables.Add(dtProducts)

            If Not dtProducts Is Nothing And dtProducts.Rows.Count > 0 Then
                Dim indexRowProduct As Integer = 0
                For indexRowProduct = 0 To dtProducts.Rows.Count - 1
                    ' For example, a date 30 days ahead is under now+90 but not past, giving 2;
                    ' yesterday gives 3; 120 days ahead gives 1.
                    Dim expirationDate As Date = dtProducts.Rows(indexRowProduct)(Me.ProductExpirationGridColumn.FieldName)
                    If expirationDate < DateTime.Now.AddDays(90) Then
                        If expirationDate < DateTime.Now Then
                            dtProducts.Rows(indexRowProduct)(Me.ProductStatusLicenseGridColumn.FieldName) = 3
                        Else
                            dtProducts.Rows(indexRowProduct)(Me.ProductStatusLicenseGridColumn.FieldName) = 2
                        End If
                    Else
                        dtProducts.Rows(indexRowProduct)(Me.ProductStatusLicenseGridColumn.FieldName) = 1
                    End If
                Next
            End If

            For Each dataRowproject As DataRow In dtProjects.Rows
                Dim projectInfo As CLS_ProjectInfo = bllProject.GetEntityObject(dataRowproject)
                ' The project id is quoted inside the filter expression, so PROJECT_ID is compared
                ' as text.
                Dim dataRowProducts = dtProducts.Select($"PROJECT_ID = '{projectInfo.Id}'")
                If Not dataRowProducts Is Nothing And dataRowProducts.Length > 0 Then
                    ' Roll-up: any product with 3 sets 3 and stops the scan; otherwise any 1 gives
                    ' 1; if all are 2, the value stays 0. For example, {2,1,2} gives 1, {1,3}
                    ' gives 3 and {2,2} gives 0.
                    Dim statusLicense As Integer = 0
                    For Each rowItem In dataRowProducts
                        If rowItem(Me.ProductStatusLicenseGridColumn.FieldName) = 3 Then
                            statusLicense = 3
                            Exit For
                        ElseIf rowItem(Me.ProductStatusLicenseGridColumn.FieldName) = 1 Then
                            statusLicense = 1
                        End If
                    Next
                    ' BeginEdit and EndEdit wrap the single assignment, so the row's change is
                    ' committed at EndEdit.
                    dataRowproject.BeginEdit()
                    dataRowproject(Me.ProductsLicenseGridColumn.FieldName) = statusLicense
                    dataRowproject.EndEdit()
                End If
            Next

            ' Update status is computed after license status; both work on the same dtProducts
            ' rows, and its own errors are shown without stopping the load.
            GetProductsUpdated()

            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
        Catch ex As System.Exception
            ' An exception counts as a cancellation only when cancellation was already requested
            ' at the moment it was caught.
            If CallBack.CancellationPending Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
            Else
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgError = $"LoadDataProducts: {ex.Message}"})
            End If
        Finally
            ' Finally fires HIDELOADING after FINISHED, ERROR or CANCELLED, so the splash is
            ' hidden on every path.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub

    Public Sub OpenAssistantUpdate()
        If Not (Me.dtProjects Is Nothing) AndAlso (Me.dtProjects.Rows.Count > 0) Then
            ' The selected values are view row handles, which can include group rows when the grid
            ' is grouped.
            Dim selectedRows = Me.ProjectsGridView.GetSelectedRows()
            If Not (selectedRows Is Nothing) AndAlso (selectedRows.Length > 0) Then
                Dim selectedRowIndexes As List(Of Integer) = New List(Of Integer)()
                ' filter grouped rows 
                For Each rowIndex As Integer In selectedRows
                    ' GetDataSourceRowIndex maps each view handle to its index in dtProjects,
                    ' whatever the grid's sorting or grouping.
                    If Not Me.ProjectsGridView.IsGroupRow(rowIndex) Then selectedRowIndexes.Add(Me.ProjectsGridView.GetDataSourceRowIndex(rowIndex))
                Next
                Dim itemsCount As Integer = selectedRowIndexes.Count
            End If
        End If
    End Sub


#End Region

#Region "Private methods"
    Private Function GetProjects() As DataTable
        Try
            ' Projects are fetched for the license serial held in the global configuration.
            Return New CLS_Project().GetProjectsTable([GLOBAL].CONFIG.LicenseSerial)
        Catch ex As Exception
            MessageBox.Show($"GetProjects: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End Try
    End Function

    Private Function GetProducts()
        Try
            Return New CLS_ProductoSatelliteBAL().GetProductosTable
        Catch ex As Exception
            MessageBox.Show($"GetProducts: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End Try
    End Function

    Private Sub GetProductsUpdated()
        Dim bllProject As New CLS_Project

        Try
            If Not (Me.dtProjects Is Nothing) AndAlso (Me.dtProjects.Rows.Count > 0) Then
                For Each drProject As DataRow In dtProjects.Rows
                    Dim projectInfo As CLS_ProjectInfo = bllProject.GetEntityObject(drProject)
                    If Not (projectInfo Is Nothing) Then
                        ' The products returned here are the reference list used to compare the
                        ' names and versions of this project's rows.
                        Dim lstProductsUpdated = CLS_ProductsProcess.GetProducts(projectInfo)
                        Dim productsRows = Me.dtProducts.Select($"PROJECT_ID = '{projectInfo.Id}'")
                        If Not (productsRows Is Nothing) AndAlso (productsRows.Length > 0) Then
                            For Each drProduct As DataRow In productsRows
                                ' Products are matched by name, ignoring case.
                                Dim productUpdated = lstProductsUpdated.Find(Function(x) x.Name.Equals(drProduct(ProductNameGridColumn.FieldName).ToString(), StringComparison.OrdinalIgnoreCase))
                                ' A product is 2 only when the name is found and the versions are
                                ' equal; for example, a row with version 1.2 against a found 1.3,
                                ' or a name absent from the list, gives 4.
                                If productUpdated IsNot Nothing AndAlso productUpdated.Version = drProduct(ProductVersionGridColumn.FieldName) Then
                                    drProduct(ProductStatusGridColumn.FieldName) = 2
                                Else
                                    drProduct(ProductStatusGridColumn.FieldName) = 4
                                End If
                            Next

                            Dim hasErrorInProducts As Boolean = False
                            For Each rowProduct In productsRows
                                ' DBNull values are skipped so the comparison with 4 does not run
                                ' on an empty cell.
                                If Not IsDBNull(rowProduct.Item(Me.ProductStatusGridColumn.FieldName)) Then
                                    If rowProduct.Item(Me.ProductStatusGridColumn.FieldName) = 4 Then
                                        hasErrorInProducts = True
                                    End If
                                End If
                            Next
                            ' A project is 4 if any of its products is 4, otherwise 2; projects
                            ' without product rows keep their previous value.
                            drProject.Item(Me.ProjectStatusGridColumn.FieldName) = CType(If(hasErrorInProducts, 4, 2), Funciones.StatusProduct)
                        End If
                    End If

                Next
            End If
        Catch ex As Exception
            ' A failure is shown here and swallowed, so LoadDataProducts still reaches FINISHED
            ' with whatever statuses were set.
            MessageBox.Show($"GetProductsUpdated: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

#End Region

End Class
End Namespace
