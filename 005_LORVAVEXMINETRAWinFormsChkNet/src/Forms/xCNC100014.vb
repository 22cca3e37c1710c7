' Keeps a project's product table current and shows it in the embedded satellite-download control,
' doing the update work on a background thread. On the first activation it runs a versions-only
' update with no splash. The Update button runs a full table update behind a loading splash. The
' worker reports progress by firing CallBack events whose StepCustom string (SHOWLOADING,
' UPDATEPRODUCTS, ERROR, FINISHED) selects what CallBack_GralCallBack does. The shared
' bEnableEvents flag blocks user actions while work runs, and CallBack and LoadingSplash must be
' created in the first activation before the Update button can use them.
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.Tools
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace Forms
Public Class xCNC100014
    Inherits MINETRA.WinForms.eBookGeneralRibbonForm

    Private GridCheckSelection As GridCheckMarksSelection
    Private CallBack As CLS_BackgroundCallBack
    Private LoadingSplash As CTRL_LoadingSplash
    Private m_Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

    ''' <summary>
    ''' The setter also hands the project to the embedded control, so the form and the control
    ''' always work on the same project.
    ''' </summary>
    Public Property Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Get
            Return m_Project
        End Get
        Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            m_Project = value
            Me.DownloadSatellitesXtraUserControl1.Project = value
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field of its own; the value is stored only in the embedded control.
    ''' </summary>
    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return DownloadSatellitesXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            DownloadSatellitesXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Private Sub xCNC100014_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Setup runs only on an activation where bStart is true. Clearing it stops later
        ' activations from creating a second callback and starting another update.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try
                    Text = My.Resources.AssemblyName
                    FormNameBarStaticItem.Caption = Name
                    UserNameBarStaticItem.Caption = ""
                    ' The handler is attached before the thread starts, so no step the worker
                    ' fires is missed. UpdateBarButtonItem_ItemClick reuses this same instance.
                    CallBack = New CLS_BackgroundCallBack
                    AddHandler CallBack.GralCallBack, AddressOf CallBack_GralCallBack
                    LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Normal, DevExpress.Utils.HorzAlignment.Default)
                    ' UpdateByUser is False here, so no SHOWLOADING step is fired. Only the
                    ' versions update runs, and the user sees output only on an error.
                    CallBack.RunMethod(
                        New System.Threading.Thread(
                        Sub()
                            UpdateProducts(Project, False)
                        End Sub))
                    ' Runs right after the thread starts, without waiting for it, so the title
                    ' shows the project before the update ends.
                    If Project IsNot Nothing Then
                        Text &= String.Format(" - Proyecto Actual: {0}", Project.ConfigurationName)
                    End If
                Catch ex As Exception
                    Dim Mssg = $"CC100011_Activated: {ex.Message}"
                    CLS_EventLog.WriteToEventLog(Mssg, "ChkNet", EventLogEntryType.Error, "Application")
                    MessageBox.Show(Mssg)
                Finally
                    ' Events are re-enabled while the worker may still be running; its ERROR or
                    ' FINISHED step sets the flag again later.
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ProductsBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProductsBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Using Products As New xProducts
                    Products.EstuderMainForm = FindForm()
                    Products.ShowDialog(FindForm)
                    ' Held as Object so SetConfiguracionMenu is late-bound. Any failure, including
                    ' a form without that method, is ignored on purpose.
                    Dim MainForm As Object = FindForm()
                    Try
                        MainForm.SetConfiguracionMenu()
                    Catch ex As Exception
                    End Try
                End Using
            Catch ex As Exception
                MessageBox.Show($"ProductsBarButtonItem_ItemClick: {ex.Message}")
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub UpdateBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles UpdateBarButtonItem.ItemClick
        ' bEnableEvents is not cleared here. The SHOWLOADING step fired by the worker clears it,
        ' and the wait cursor stays until FINISHED resets it.
        If bEnableEvents Then
            Cursor = Cursors.WaitCursor
            Try
                CallBack.RunMethod(
                        New System.Threading.Thread(
                        Sub()
                            UpdateProducts(Project, True)
                        End Sub))
            Catch ex As Exception
                MessageBox.Show($"UpdateBarButtonItem_ItemClick: {ex.Message}")

            End Try
        End If
    End Sub

    Private Sub UpdateProducts(Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, UpdateByUser As Boolean)
        Try
            If UpdateByUser Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                   .StepCustom = "SHOWLOADING",
                                   .MssgGral = "Espere un momento",
                                   .MssgDet = "Buscando actualizaciones de los productos"
                               })
            End If
            If CLS_ProductsProcess.IsConectedToInternet Then
                ' A missing project, an empty license serial or an Id of 0 or less skips the
                ' update and reports the license-data error instead.
                If Project IsNot Nothing AndAlso Not String.IsNullOrEmpty(Project.LicenseSerial) AndAlso
                    Project.Id > 0 Then
                    If UpdateByUser Then
                        ' A user request rebuilds the whole table, while the automatic run only
                        ' updates versions. The grid is reloaded only when the call returns True;
                        ' a False result goes straight to FINISHED.
                        If CLS_ProductsProcess.UpdateTableProducts(Project) Then
                            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                               .StepCustom = "UPDATEPRODUCTS"
                                           })
                        End If
                    Else
                        If CLS_ProductsProcess.UpdateVersionsTableProducts(Project) Then
                            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                               .StepCustom = "UPDATEPRODUCTS"
                                           })
                        End If
                    End If
                Else
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                       .StepCustom = "ERROR",
                                       .MssgGral = "Error al obtener datos de licencia."
                                   })
                End If
            Else
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                   .StepCustom = "ERROR",
                                   .MssgGral = "No se tiene conexion a internet. No se pudieron buscar actualizaciones."
                               })
            End If
        Catch ex As Exception
            ' A user-started run shows the exception text, while the automatic run shows a fixed
            ' message that asks the user to press the Update button.
            If UpdateByUser Then
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                   .StepCustom = "ERROR",
                                   .MssgGral = $"UpdateProducts: {ex.Message}"
                               })
            Else
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                                   .StepCustom = "ERROR",
                                   .MssgGral = "No se pudo buscar actualizaciones. Favor de correr el proceso, presionando el botón Actualizar"
                               })
            End If
        Finally
            ' FINISHED is fired on every path, including after ERROR, so the flag is always
            ' restored and the splash always hidden even when the error step already did it.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {
                               .StepCustom = "FINISHED"
                           })
        End Try
    End Sub

    Private Sub CallBack_GralCallBack(Sender As Object, e As CLS_BackgroundResponse)
        Try
            ' An unrecognized step string matches no case and is ignored.
            Select Case e.Response.StepCustom
                Case "SHOWLOADING"
                    ' Blocks other button handlers for as long as the splash is shown.
                    bEnableEvents = False
                    LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case "UPDATEPRODUCTS"
                    ' Refreshes the embedded control so it shows the rows the worker has just
                    ' written.
                    DownloadSatellitesXtraUserControl1.LoadData()
                Case "ERROR"
                    bEnableEvents = True
                    LoadingSplash.Hide()
                    MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "FINISHED"
                    bEnableEvents = True
                    ' Resets the wait cursor that UpdateBarButtonItem_ItemClick left in place.
                    Cursor = Cursors.Default
                    LoadingSplash.Hide()
            End Select
        Catch ex As Exception
            MessageBox.Show($"Callback_GralCallBack:{ex.Message}")
        End Try
    End Sub

End Class
End Namespace
