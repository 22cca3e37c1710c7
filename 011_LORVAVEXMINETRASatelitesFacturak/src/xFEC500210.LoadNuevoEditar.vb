' Runs a grid-based form. On load, it reads the general configuration to decide which import
' buttons appear. It then applies permissions and extra columns, fills GridView1 through InitData,
' and attaches a check-mark selection helper. The New and Edit handlers share that helper, so the
' load steps must finish before those buttons are used. The grid layout is restored on load and
' saved on closing.
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.EntityObjects
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eFacturas.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

    Public Property FieldOperation As String


    Private Sub xFEC500010_Load(sender As System.Object,
                                e As System.EventArgs) Handles MyBase.Load
        Try
            ' GeneralConfig can be Nothing; in that case every import button keeps its designer
            ' state.
            GeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()
            If Not GeneralConfig Is Nothing Then
                ' The checks for 2, 3 and 4 are separate If blocks, but they test one value, so at
                ' most one of them runs.
                If GeneralConfig.ImportProcessPrefacturas = 2 Then
                    Me.bbtnImportOnQ.Enabled = True
                    Me.bbtnImportOnQ.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    Dim LBAL As New CLS_GalbedexOnQBAL
                    Me.RenvovikOnQConfigInfo = LBAL.LoadGeneralConfiguracion
                    PreFacturasPorUsuario = RenvovikOnQConfigInfo.PreFactPorUser
                    Dim CountCol As Integer = Me.GridView1.Columns.Count
                    ' Only in mode 2 is every grid column's auto-filter switched to Contains
                    ' matching.
                    For i As Integer = 0 To CountCol - 1 Step 1
                        Me.GridView1.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                    Next
                    If PreFacturasPorUsuario Then
                        Me.Text = Me.Text & " ( por Usuario )      USUARIO: " & gUsuario.Iniciales
                    End If
                    ' When TipoInterfaz is 4, the OnQ button is hidden again and the Navision
                    ' button shown instead, which matches the result of mode 4 below.
                    If RenvovikOnQConfigInfo.TipoInterfaz = 4 Then
                        Me.bbtnImportOnQ.Enabled = False
                        Me.bbtnImportOnQ.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        Me.bbtnImportNavision.Enabled = True
                        Me.bbtnImportNavision.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                    End If
                End If
                If GeneralConfig.ImportProcessPrefacturas = 3 Then
                    Me.bbtnImportMicrosPOS.Enabled = True
                    Me.bbtnImportMicrosPOS.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                End If
                If GeneralConfig.ImportProcessPrefacturas = 4 Then
                    Me.bbtnImportNavision.Enabled = True
                    Me.bbtnImportNavision.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                End If


            End If

            ' Permissions and extra columns are set before InitData fills the grid.
            Me.LoadUserPermissions()
            Me.VerifyExtraColumnsOfOperation()

            Me.InitData()
            ' The helper is created after InitData and starts with nothing selected; the New and
            ' Edit handlers depend on it existing.
            Me.TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridView1)
            Me.TempGridCheckMarksSelection.ClearSelection()

            Me.XtraProgressControl1.Visible = False

            CenterControls()
            sbpVersion.Caption = "v" & My.Application.Info.Version.ToString

            ModGlobal.RestoreDevexpressLayout(Me, Me.GridView1)

            Dim TBAL = New CLS_SubSet
            Dim TINFO As CLS_SubsetInfo
            ' The button appears when a configuration for the subset name exists at all; its
            ' contents are not read.
            TINFO = TBAL.GetSubSetConfiguration("SubSet-Garberex_FGRecepcion")
            If Not IsNothing(TINFO) Then
                Me.bbtnPublicoGeneral.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If

            TINFO = TBAL.GetSubSetConfiguration("SubSet-Refacturar")
            If Not IsNothing(TINFO) Then
                Me.bbtnReFacturar.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If


        Catch ex As Exception
            ' An exception skips every remaining step; for example, if InitData throws, the
            ' selection helper is never created.
            MessageBox.Show(String.Format("xFEC500210_Load: {0}", ex.Message))
        End Try
    End Sub
    Private Sub xFEC500010_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ModGlobal.SaveDevexpressLayout(Me, Me.GridView1)
    End Sub
    Private Sub bbtnNuevo_ItemClick(sender As Object,
                                    e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        If ModGlobal.PerformMenuNuevaOperacionClick(Me.ViewOperation, Me.ViewSeries) = Windows.Forms.DialogResult.OK Then
            ' The selection is cleared only when rows exist, and then the grid is reloaded.
            If Me.GridView1.RowCount > 0 Then Me.TempGridCheckMarksSelection.ClearSelection()
            Me.InitData()
        End If
    End Sub

    Private Sub bbtnEditar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        ' The executable is looked up relative to the current directory. If it is missing, or
        ' nothing is checked, pre-invoice editing runs directly.
        If System.IO.File.Exists("InterfaseGarberex.exe") AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
            ' A DBNull UsuarioXML becomes "", so a null value and an empty value are treated
            ' alike.
            Dim UsuarioXML As String = IIf(IsDBNull(CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("UsuarioXML")), "",
                                       CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("UsuarioXML"))
            Dim UsuarioXMLvacio As Boolean = (UsuarioXML = "")
            Dim Serie As String = CType(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie")
            ' Only the first selected row is examined. For example, UsuarioXML "" with serie "A"
            ' leads to EdicionManual, while serie "E" or a non-empty UsuarioXML leads to
            ' EdicionPrefactura.
            If UsuarioXMLvacio And Serie <> "E" Then
                Me.EdicionManual()
            Else
                Me.EdicionPrefactura()
            End If
        Else
            Me.EdicionPrefactura()
        End If
    End Sub

End Class
