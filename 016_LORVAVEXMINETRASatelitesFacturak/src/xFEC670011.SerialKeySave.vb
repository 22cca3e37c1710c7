' Partial class of a ribbon configuration form that commits its editors into GeneralConfigInfo,
' validates them and saves them, and that can also install a satellite serial key. The save
' handler first calls EndCurrentEdit to move editor values into GeneralConfigInfo, then calls
' FormIsValid. For CFDI 3.3 or 4.0 it runs either a first-time switch (company data check,
' satellite status check, accounting wizard) or an optional SAT catalog download. It then persists
' the configuration and runs follow-up updates. Every event handler shares the bEnableEvents flag
' as a reentrancy guard: it is cleared on entry and restored in Finally. The cursor and program
' message are reset the same way.
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.EntityObjects.Importacion
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Importacion
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Partial Public Class xFEC670011
  Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Properties"

  ''' <summary>
  ''' Shared between InstallSerialKey, the save handler and the xCNC250010 dialog. Each of the two
  ''' methods replaces it with a fresh instance and calls LicenseServiceProxy.LicenseServiceActive
  ''' on it before use.
  ''' </summary>
  Public Property LicenseServiceProxy As CLS_LicenseServiceProxy

#End Region

#Region "Methods"

  ''' <summary>
  ''' Returns True once a project is resolved and the dialog is closed with OK, even when the key
  ''' did not validate; in that case nothing is registered. Returns False on cancel, when no project
  ''' is found, or on any exception. Its Finally sets bEnableEvents to True whatever value the flag
  ''' had on entry.
  ''' </summary>
  Private Function InstallSerialKey() As Boolean
    Try
      LicenseServiceProxy = New CLS_LicenseServiceProxy()
      LicenseServiceProxy.LicenseServiceActive()

      Dim sProject As New CLS_Project
      ' The project is looked up in the local system first; the license service is asked only when
      ' that lookup returns Nothing.
      Me.Project = sProject.GetProjectFromSys(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
      If IsNothing(Me.Project) Then Me.Project = LicenseServiceProxy.GetProject(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
      If Not IsNothing(Me.Project) Then

        Dim serialKey As String = ""
        Using f As New xCNC250010()
          f.LicenseServiceProxy = Me.LicenseServiceProxy
          f.Text = $"Instalación de {"Facturak"}"
          With f
            .InstructionsLabelControl.Text = "¿Especifique como quiere instalar este programa predefinido?"
            .ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "Facturak"
            .ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "http://www.invoicing-product.example/"
            .LimitarDemo = True
            ' Returning from inside the Using still disposes the dialog and runs the outer
            ' Finally.
            If .ShowDialog(Me.FindForm()) = Windows.Forms.DialogResult.OK Then
              ' OK with an invalid key leaves serialKey empty, so the registration block below is
              ' skipped but the method still returns True.
              If .ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                serialKey = .SerialKey
              End If
            Else
              Return False
            End If
          End With
        End Using

        Me.SetProgramMessage("Registramos localmente la licencia...")

        If Not String.IsNullOrEmpty(serialKey) Then
          ' Normally already set at the top of the method; re-created here only if something
          ' cleared it in between.
          If IsNothing(Me.LicenseServiceProxy) Then
            Me.LicenseServiceProxy = New CLS_LicenseServiceProxy()
            Me.LicenseServiceProxy.LicenseServiceActive()
          End If

          ' The key is recorded twice: against the project id through the license service, and
          ' locally through CLS_SatelliteBAL.
          Me.LicenseServiceProxy.RegisterSatelliteSerialKey(Me.Project.Id, "Facturak", serialKey)

          Dim bs As New CLS_SatelliteBAL()
          bs.RegisterSatelliteSerialKey("Facturak", serialKey)
        End If
        Return True
      Else
        MessageBox.Show("No ha especificado el proyecto al cual desea instalarle los programas predefinidos.")
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message)
    Finally
      SetProgramMessage("")
      Cursor = Cursors.Default
      bEnableEvents = True
    End Try

    ' Reached only after an exception or when no project could be resolved.
    Return False

  End Function

#End Region

#Region "Events Action"

  ''' <summary>
  ''' Save handler. Any Exit Sub before cbal.Save leaves the configuration unsaved, but Finally
  ''' still resets the message, guard and cursor. After a successful save the form closes with
  ''' DialogResult.OK.
  ''' </summary>
  Private Sub SaveBarLargeButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
    If bEnableEvents Then
      bEnableEvents = False
      Cursor = Cursors.WaitCursor
      XtraTabControl.SelectedTabPage = XtraTabPageModulos
      Try
        ' EndCurrentEdit catches its own exceptions, so FormIsValid still runs when committing
        ' stopped partway.
        EndCurrentEdit()
        If FormIsValid() Then
          Dim mensaje As String = ""


          Dim cfdi33Master As New CLS_CFDIMaster
          ' Versions other than 3.3 and 4.0 skip straight to saving the configuration.
          If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Or
             (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then

            Dim beb As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' The header table name of this book decides the path. When it is empty, the
            ' first-time switch runs: company data check, satellite status and wizard. When it is
            ' present, only the catalog download is offered.
            Dim bi As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = beb.GetBook("CFDIClaveProdServ")
            Dim book As String
            If Not IsNothing(bi) Then
              book = bi.HeaderTableName
            Else
              book = ""
            End If

            If String.IsNullOrEmpty(book) Then

              Dim CliBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
              Dim NEmp As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
              NEmp = CliBAL.GetCompaniaInfo

              ' Without company data, the handler shows a version-specific message and exits
              ' before anything is saved.
              If IsNothing(NEmp) Then

                If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then
                  MessageBox.Show("Para cambiar a la versión CFDI 3.3 primero debe configurar los datos de la empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                  MessageBox.Show("Para cambiar a la versión CFDI 4.0 primero debe configurar los datos de la empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Exit Sub
              Else
                Dim idProjectSinf As Integer
                Try
                  ' Empty or non-numeric text becomes 0. For example, "12" gives 12, while "" or
                  ' "abc" gives 0.
                  idProjectSinf = CInt(SINFIdTextEdit.Text)
                Catch ex As Exception
                  idProjectSinf = 0
                End Try

                If Not IsRecibonet Then
                  ' Skipped entirely in IsRecibonet mode. Any non-Nothing state ends the handler
                  ' at the Exit Sub below. This includes states other than the three listed, which
                  ' show no message.
                  Dim Estado = GetSatelliteAlert(idProjectSinf, "Sinf")
                  If Not IsNothing(Estado) Then

                    XtraTabControl.SelectedTabPage = XtraTabPageGeneral

                    Select Case Estado
                      Case "NO_INSTALADO"

                        If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then
                          MessageBox.Show("Para cambiar a la versión CFDI 3.3 es necesario tener instalado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                          MessageBox.Show("Para cambiar a la versión CFDI 4.0 es necesario tener instalado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If


                      Case "NO_ACTIVADO"

                        If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then
                          MessageBox.Show("Para cambiar a la versión CFDI 3.3 es necesario tener activado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                        If (GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                          MessageBox.Show("Para cambiar a la versión CFDI 4.0 es necesario tener activado Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If


                      Case "SIN_CONEXION"

                        MessageBox.Show("No fue posible la conexión con el proyecto de Sinf", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End Select

                    ' Only the exact text "0" opens the xCNC100014 project form. Blank text also
                    ' parsed to 0 above, but it takes the Else branch, which refocuses the id
                    ' editor.
                    If SINFIdTextEdit.Text = "0" AndAlso Not IsRecibonet Then

                      LicenseServiceProxy = New CLS_LicenseServiceProxy()
                      LicenseServiceProxy.LicenseServiceActive()
                      Dim sProject As New CLS_Project
                      Me.Project = sProject.GetProjectFromSys(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)
                      If IsNothing(Me.Project) Then Me.Project = LicenseServiceProxy.GetProject(LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode)

                      Using ShowForm As New xCNC100014()
                        ShowForm.Project = Project
                        ShowForm.ShowDialog()
                      End Using

                    Else

                      XtraTabControl.SelectedTabPage = XtraTabPageModulos
                      SINFIdTextEdit.Focus()
                      SINFIdTextEdit.SelectAll()


                    End If

                    Exit Sub
                  End If

                End If

                XtraTabControl.SelectedTabPage = XtraTabPageGeneral

                ' The wizard gets the connection string for the parsed id. In IsRecibonet mode it
                ' is told not to assign accounts and gets its own project code.
                Using frmAsistente As New xFEC114010
                  frmAsistente.CxCConnectionString = GetProjectConnectionString(idProjectSinf)

                  If IsRecibonet = True Then
                    frmAsistente.AsignarCuentas = False
                    frmAsistente.ProjectCode = "ReciboNET"
                  End If

                  frmAsistente.ShowDialog()

                  ' A completed wizard forces automatic receivables accounting on in both the
                  ' checkbox and GeneralConfigInfo, and locks the checkbox. An incomplete wizard
                  ' exits without saving.
                  If frmAsistente.Completado = True Then
                    CxCContabilizaAutomaticaCheckEdit.Checked = True
                    CxCContabilizaAutomaticaCheckEdit.Enabled = False
                    GeneralConfigInfo.CxCContabilizaAutomatica = True
                  Else
                    MessageBox.Show("No se ha completado correctamente el asistente de cambio de versión", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                  End If
                End Using

              End If

            Else

              ' This branch runs when the catalog book already exists, so switching only offers a
              ' catalog refresh.
              If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                If MessageBox.Show("Versión CFDI 3.3 ¿Desea actualizar los catálogos del SAT ahora?",
                              "Descarga catálogos de SAT",
                              MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                  SetProgramMessage("Actualizando Catálogos del SAT ...")

                  ' Only the 3.3 download appends a line to mensaje, which is shown in the final
                  ' confirmation. The 4.0 migration below adds nothing to it.
                  cfdi33Master.DescargarCatalogosCfdi33(Me)
                  mensaje = $"{mensaje}{vbNewLine}CFDI 3.3. Los catálogos del SAT fueron Descargados y Actualizados Correctamente."

                End If
              End If

              If GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                If MessageBox.Show("Está cambiando a versión CFDI 4.0, ¿Desea descargar los catálogos del SAT ahora?",
                              "Descarga catálogos de SAT",
                              MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                  Dim cfdi40Master As New CLS_CFDIMaster40
                  ' Runs only when the user answers Yes. Declining still lets the configuration be
                  ' saved as version 4.0.
                  cfdi40Master.MigrateToCFDI40(Me)

                End If
              End If

            End If
          End If

          Dim cbal As New CLS_GeneralConfigBAL
          ' Persisting happens only after every version check above has passed without an Exit
          ' Sub.
          cbal.Save(GeneralConfigInfo)

          Dim CfBal As New CLS_Configurar_Formulario_BAL
          Dim ComBal As New BusinessLayer.CLS_ComprobanteBAL
          Dim sIsFacturaAnticipada As String = ""

          Try
            ' Any failure reading the setting leaves the string empty, so the report step below is
            ' skipped.
            sIsFacturaAnticipada = CfBal.MetodoBusquedaActual("XFEC630016")
          Catch ex As Exception
          End Try

          If Not String.IsNullOrEmpty(sIsFacturaAnticipada) Then

            ' CDbl throws on non-numeric text. The outer Catch then skips the folio and book
            ' updates below, even though the configuration is already saved. Values other than 0
            ' or 1 call nothing.
            If CDbl(sIsFacturaAnticipada) = 0 Then
              ComBal.GetReporteFacRec(0)
            End If

            If CDbl(sIsFacturaAnticipada) = 1 Then
              ComBal.GetReporteFacRec(1)
            End If

          End If

          Dim folBal As New BusinessLayer.CLS_FoliosControlBAL
          ' Runs after the configuration is saved, on every successful path through the handler.
          folBal.SetFoliosControl()

          Dim importacionCfdi As New CLS_CFDIMaster
          ' Runs after saving. An exception here is reported by the outer Catch, and the success
          ' message and close below are skipped.
          importacionCfdi.ActualizarBookClientesCfdi333()
          importacionCfdi.ActualizarBookProductosCfdi333()

          ' The log entry is written only when the production flag differs from
          ' EnProduccionInicial. A failure to write it is ignored and does not stop the save.
          If Not EnProduccionInicial = GeneralConfigInfo.CFDIEnProduccion Then

            ' IIf returns Object, so the chosen text is converted to String on assignment.
            Dim strDescripcion As String = IIf(GeneralConfigInfo.CFDIEnProduccion, "productivo", "no productivo")

            Dim ObjBAL As New CLS_Bitacora
            Try
              ObjBAL.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Catalogos, String.Format("Se cambia estatus de producción a {0}", strDescripcion))
            Catch ex As Exception

            End Try

          End If

          ' mensaje is either empty or starts with a line break, so it sits on its own line after
          ' the confirmation text.
          MessageBox.Show(String.Format("Configuración guardada correctamente.{0}", mensaje), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
          Me.DialogResult = Windows.Forms.DialogResult.OK
          Me.Close()


        End If

      Catch ex As Exception
        MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        bEnableEvents = True
        Cursor = Cursors.Default
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Index 1 matches a case with an empty body. Index 0 and any index above 4 match no case, so the
  ''' button does nothing for them.
  ''' </summary>
  Private Sub SimpleButtonConfig_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonConfig.Click
    If bEnableEvents Then
      bEnableEvents = False
      Cursor = Cursors.WaitCursor
      Try
        Select Case ImportProcessComboBoxEdit.SelectedIndex
          Case 2 : PerformGalbedexOnQConfigForm()
          Case 1
          Case 3 : PerformMicrosPOSConfigForm()
          Case 4 : PerformNavisionConfigForm()
        End Select
      Catch ex As Exception
        MessageBox.Show(String.Format("ImportProcessConfigSimpleButton_Click: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        bEnableEvents = True
        Cursor = Cursors.Default
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Indexes 3, 5 and 6 share the generic configuration form; index 2 opens the registration form
  ''' instead. These are the same four indexes for which PSECFDIComboBoxEdit_SelectedIndexChanged
  ''' enables this button.
  ''' </summary>
  Private Sub SimpleButtonConfigPAC_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButtonConfigPAC.Click
    If bEnableEvents Then
      bEnableEvents = False
      Cursor = Cursors.WaitCursor
      Try
        Select Case PSECFDIComboBoxEdit.SelectedIndex
          Case 3 : PerformPacConfigForm()
          Case 2 : PerformPacEcodexRegisterForm()  'Ecodex
          Case 5 : PerformPacConfigForm()
          Case 6
            PerformPacConfigForm()
        End Select
      Catch ex As Exception
        MessageBox.Show(String.Format("SimpleButtonConfigPAC_Click: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        bEnableEvents = True
        Cursor = Cursors.Default
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Handles two directory editors, so the result is written through the late-bound sender rather
  ''' than a named control. A cancelled or empty selection leaves the current text unchanged.
  ''' </summary>
  Private Sub ImportedDirectoryButtonEdit_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportedDirectoryButtonEdit.ButtonClick, ImportInputDirectoryButtonEdit.ButtonClick
    If bEnableEvents Then
      bEnableEvents = False
      Cursor = Cursors.WaitCursor
      Try
        Dim sDirectory = CLS_Directory.SelectPath()
        If Not String.IsNullOrEmpty(sDirectory) Then
          sender.Text = sDirectory
        End If
      Catch ex As Exception
        MessageBox.Show(String.Format("ImportedDirectoryButtonEdit_ButtonClick: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        bEnableEvents = True
        Cursor = Cursors.Default
      End Try
    End If
  End Sub

  Private Sub PSECFDIComboBoxEdit_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PSECFDIComboBoxEdit.SelectedIndexChanged
    ' Enables the button for exactly the indexes that SimpleButtonConfigPAC_Click acts on (2, 3,
    ' 5, 6).
    If PSECFDIComboBoxEdit.SelectedIndex = 3 Or PSECFDIComboBoxEdit.SelectedIndex = 2 Or PSECFDIComboBoxEdit.SelectedIndex = 6 Or PSECFDIComboBoxEdit.SelectedIndex = 5 Then
      SimpleButtonConfigPAC.Enabled = True
    Else
      SimpleButtonConfigPAC.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Only writes the chosen project's Id into the editor. GeneralConfigInfo gets the value later,
  ''' when EndCurrentEdit commits this binding.
  ''' </summary>
  Private Sub ProjectIdButtonEdit1_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ProjectIdButtonEdit1.ButtonClick
    If bEnableEvents Then
      bEnableEvents = False
      Try
        Cursor = Cursors.WaitCursor
        Using frm As New xCNC120011()
          With frm
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
              If Not IsNothing(.ProjectInfo) Then
                ProjectIdButtonEdit1.EditValue = .ProjectInfo.Id
              End If
            End If
          End With
        End Using
      Catch ex As Exception
        MessageBox.Show(String.Format("ProjectIdButtonEdit1_ButtonClick: {0}", ex.Message))
      Finally
        SetProgramMessage("")
        Cursor = Cursors.Default
        bEnableEvents = True
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Uses two ways to move values into GeneralConfigInfo. Combo indexes and check states are copied
  ''' directly, while data-bound editors are committed through their BindingManagerBase. A direct
  ''' DataBindings("...") lookup returns Nothing when the control has no such binding, and the
  ''' following call then throws.
  ''' </summary>
  Private Sub EndCurrentEdit()
    Try

      ' The combo index is stored as the version value, so the combo item order must match the
      ' CFDVersion enum order. The save handler reads this value right after this method returns.
      GeneralConfigInfo.CFDVersion = CFDVersionComboBoxEdit.SelectedIndex
      GeneralConfigInfo.ImportProcessPrefacturas = ImportProcessComboBoxEdit.SelectedIndex
      ModoAgenciaAutoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

      GeneralConfigInfo.PSECFDI = PSECFDIComboBoxEdit.SelectedIndex
      GeneralConfigInfo.PSECFDIconsultas = PSECFDIConsultasComboBoxEdit.SelectedIndex
      EnProduccionCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

      ImportInputDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
      ImportedDirectoryButtonEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
      OldDaysAllowedForImportSpinEdit.DataBindings("Value").BindingManagerBase.EndCurrentEdit()
      AllowImportUnauthorizedCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
      ImportCFDIdentityCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

      If Now.Year >= CInt(2012) Then
        RegimenFiscalTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
      End If

      ValidateXMLCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
      CxCContabilizaAutomaticaCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
      GuardarPDFCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()

      FieldsOperationTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
      SerieNCAnticipoTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
      FacturasFijasLookUpEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

      ' Goes through the helper, which tolerates a missing binding, unlike the direct DataBindings
      ' calls around it.
      Me.EndControlCurrentEdit(Me.HideExchangeRateCheckEdit, "Checked")

      ProjectIdButtonEdit1.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
      Send2ZalrevikCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
      SINFIdTextEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()

      GeneralConfigInfo.IsAutoSendAcuse = ChkIsAutoSendAcuse.Checked

      GeneralConfigInfo.SeEnviaAlGenerar = chkEnviarAlGenerar.Checked
      GeneralConfigInfo.SeImprimeAlGenerar = chkImprimirAlGenerar.Checked

      GeneralConfigInfo.ConservaNombreOriginal = ConservarNombreCheckEdit.Checked
      GeneralConfigInfo.SeEnviaCC = SeEnviaCCCheckEdit.Checked


      GeneralConfigInfo.AppendTaxAlways = AppendTaxAlwaysCheckEdit.Checked


      GeneralConfigInfo.CierreDiarioActivo = CierresDiariosCheckEdit.Checked
      ' An empty or non-numeric id leaves the stored value as it was. A failure anywhere in
      ' this Try skips the remaining assignments, shows the error and returns normally.
      Dim idProyectoHistorial As Integer
      If Integer.TryParse(IdProyectoHistrorialButtonEdit.Text, idProyectoHistorial) Then
        GeneralConfigInfo.IdProjectHistorial = idProyectoHistorial
      End If
      ' Besides committing values, this changes the UI: turning daily closings off disables the
      ' history project editor.
      If CierresDiariosCheckEdit.Checked = False Then
        IdProyectoHistrorialButtonEdit.Enabled = False
      End If


      ' Like the other combo fields, this stores the selected index, so the item order defines the
      ' stored values.
      GeneralConfigInfo.ValInterna = ValInternaTextEdit.SelectedIndex

      Me.EndControlCurrentEdit(Me.ValidarSoloEnSATCheckEdit, "Checked")
      Me.EndControlCurrentEdit(Me.CuentaPagoDefaultLookUpEdit, "EditValue")



      ListaImportTextEdit.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
      ' The index is cast straight to the enum, so the combo items must stay in enum order; an
      ' index of -1 becomes an undefined enum value.
      GeneralConfigInfo.FeedBackProcess = CType(ComboRetroalimentacion.SelectedIndex, CLS_GeneralConfigInfo.eFeedBackProcessValNet)

      ' The series is taken from the combo's text, not its index, unlike the neighbouring combo
      ' fields.
      GeneralConfigInfo.SeriePAGDefault = SeriesPAGComboBoxEdit.Text
      GeneralConfigInfo.TipoPagoClientes = TipoPagoComboBoxEdit.SelectedIndex
      GeneralConfigInfo.CorreosPago = CorreosPagoTextEdit.Text

    Catch ex As Exception
      MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
    End Try
  End Sub


  ''' <summary>
  ''' Returns without doing anything when the control is Nothing, the property name is empty, the
  ''' control has no bindings, the named binding is absent, or the binding has no manager. Callers
  ''' can therefore use it for optional bindings.
  ''' </summary>
  Private Sub EndControlCurrentEdit(Control As Windows.Forms.Control, PropertyName As String)
    ' Proceso que termina el cambio en el Control cuando el Control no es visible o no fue cargado aún
    ' y su origen de datos está asignado mediante un DataBinding a algún objeto como sucede en la mayoria
    ' de las formas donde se persiste la información 
    If Not IsNothing(Control) Then
      If Not String.IsNullOrEmpty(PropertyName) Then
        If Control.DataBindings.Count > 0 Then
          Dim Binding As Windows.Forms.Binding = Control.DataBindings(PropertyName)
          If Not IsNothing(Binding) Then
            If Not IsNothing(Binding.BindingManagerBase) Then
              Binding.BindingManagerBase.EndCurrentEdit()
            End If
          End If
        End If
      End If
    End If
  End Sub

#End Region

End Class
