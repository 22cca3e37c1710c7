' Runs a grid form of operations. On load it reads the general configuration to choose which
' import buttons to show, then loads permissions, extra columns and data, and restores the saved
' grid layout; closing the form saves that layout again. A GridCheckMarksSelection on GridView1
' holds the checked rows, which the New and Edit toolbar handlers read and clear. Creating an
' operation reloads the grid through InitData, and editing takes either a manual path or a
' pre-invoice path based on the first checked row.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Enumerations
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Exceptions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataAccessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.LogicLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.LogicLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataAccessLayer

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm




    ''' <summary>
    ''' Stores and returns the value exactly as given, with no validation.
    ''' </summary>
    Public Property FieldOperation() As String
        Get
            Return _FieldOperation
        End Get
        Set(ByVal value As String)
            _FieldOperation = value
        End Set
    End Property


    Private Sub xFEC500010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' If no configuration comes back, no import button is switched on, and loading
            ' continues with permissions and data.
            GeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()

            If Not GeneralConfig Is Nothing Then
                ' ImportProcessPrefacturas values 2, 3 and 4 each switch on a different import
                ' button. The checks are separate Ifs, so any other value changes none of them.
                If GeneralConfig.ImportProcessPrefacturas = 2 Then

                    Me.bbtnImportOnQ.Enabled = True
                    Me.bbtnImportOnQ.Visibility = BarItemVisibility.Always


                    Dim configBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                    RenvovikOnQConfigInfo = configBAL.LoadGeneralConfiguracion


                    ' If the OnQ configuration is Nothing, reading it throws, and the catch skips
                    ' all of the remaining load steps.
                    PreFacturasPorUsuario = RenvovikOnQConfigInfo.PreFactPorUser

                    ' The Contains auto-filter is set only when the import mode is 2. With zero
                    ' columns the loop does not run.
                    For i As Integer = 0 To Convert.ToInt32(GridView1.Columns.Count) - 1 Step 1
                        GridView1.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                    Next

                    If PreFacturasPorUsuario Then
                        Me.Text &= " ( por Usuario )      USUARIO: " & LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales
                    End If

                    ' Interface type 4 replaces the OnQ button just shown with the Navision one.
                    ' This gives the same buttons as import mode 4.
                    If RenvovikOnQConfigInfo.TipoInterfaz = 4 Then
                        bbtnImportOnQ.Enabled = False
                        bbtnImportOnQ.Visibility = BarItemVisibility.Never
                        bbtnImportNavision.Enabled = True
                        bbtnImportNavision.Visibility = BarItemVisibility.Always
                    End If

                End If

                If GeneralConfig.ImportProcessPrefacturas = 3 Then

                    Me.bbtnImportMicrosPOS.Enabled = True
                    Me.bbtnImportMicrosPOS.Visibility = BarItemVisibility.Always

                End If

                If GeneralConfig.ImportProcessPrefacturas = 4 Then

                    bbtnImportNavision.Enabled = True
                    bbtnImportNavision.Visibility = BarItemVisibility.Always

                End If

            End If

            ' These run in this order before the check-mark helper is created. An exception in any
            ' of them jumps to the catch and skips the rest of the load.
            Call LoadUserPermissions()
            Call VerifyExtraColumnsOfOperation()
            Call InitData()

            TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)
            TempGridCheckMarksSelection.ClearSelection()
            Me.XtraProgressControl1.Visible = False

            CenterControls()
            Me.sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
            ' Pairs with SaveDevexpressLayout in FormClosing, so column settings persist between
            ' sessions.
            ModGlobal.RestoreDevexpressLayout(Me, GridView1)


            Dim dalConfig As New CLS_SubSet
            ' A button is only shown when its subset configuration exists; nothing here hides it.
            Dim subsetConfig As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubSetInfo = dalConfig.GetSubSetConfiguration("SubSet-Hilton_FGRecepcion")
            If Not IsNothing(subsetConfig) Then
                Me.bbtnPublicoGeneral.Visibility = BarItemVisibility.Always
            End If

            Dim subsetConfigRefacturar As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubSetInfo = dalConfig.GetSubSetConfiguration("SubSet-Refacturar")
            If Not IsNothing(subsetConfigRefacturar) Then
                Me.bbtnReFacturar.Visibility = BarItemVisibility.Always
            End If


        Catch ex As Exception
            ' The handler name is prefixed so the source of the message can be told apart.
            MessageBox.Show(String.Format("xFEC500210_Load: {0}", ex.Message))
        End Try
    End Sub

    Private Sub xFEC500010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ModGlobal.SaveDevexpressLayout(Me, GridView1)
    End Sub

    Private Sub bbtnNuevo_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        ' Only an OK result clears the checks and reloads the data. Any other result leaves the
        ' grid as it was.
        If ModGlobal.PerformMenuNuevaOperacionClick(ViewOperation, ViewSeries) = Windows.Forms.DialogResult.OK Then
            If Me.GridView1.RowCount > 0 Then
                TempGridCheckMarksSelection.ClearSelection()
            End If
            Call InitData()
        End If
    End Sub

    Private Sub bbtnEditar_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick

        ' The relative file name is resolved against the process's current directory. Without that
        ' file, or with no checked row, editing always takes the pre-invoice path.
        If (IO.File.Exists("InterfaseHilton.exe")) AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then

            ' Only the first checked row decides the edit path. With no row checked,
            ' EdicionPrefactura below tells the user so.
            ' A DBNull or empty UsuarioXML counts as a new user.
            Dim usuarioNuevo As Boolean = (CStr(IIf(IsDBNull(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UsuarioXML")), "", TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UsuarioXML"))) = "")

            Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

            ' For example, an empty UsuarioXML with serie "A" goes to EdicionManual, while the
            ' same row with serie "E", or any row with a UsuarioXML, goes to EdicionPrefactura.
            If usuarioNuevo And serie <> "E" Then
                EdicionManual()

            Else
                EdicionPrefactura()
            End If

        Else
            EdicionPrefactura()

        End If

    End Sub

End Class
