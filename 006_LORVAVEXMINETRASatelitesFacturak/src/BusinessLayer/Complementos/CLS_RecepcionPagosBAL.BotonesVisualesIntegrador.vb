' Registers six toolbar buttons for the mass electronic-invoice sending section of the invoicing
' process. Each button runs eFacturas.exe with its own command word: cancel a payment, stamp
' payments, send them by email, update an email, export to Excel in linear form, or check a
' payment's status with the SAT. For each button, AddBotonesVisualesToSubset2 searches the button
' store by integrator id, program, section and prompt. It takes the first match if there is one,
' fills every field and saves it. When an icon resource resolves to an existing file, its path is
' set before saving and the file is uploaded afterwards against the id that Save returns.
Imports System.Windows.Forms
Imports LORVAVEX.Cryptography.BL
Imports LORVAVEX.DATA.DL
Imports System.Data.SqlClient
Imports CrystalDecisions.ReportSource
Imports LORVAVEX.TIMBRADO.CFDi.V40
Imports LORVAVEX.Procesos.Base.BL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports Procnasa.Render.PDF

Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL

#Region "Interface"

    Public Const ProgramName As String = "Polizas"

    ''' <summary>
    ''' Prompt texts for the six buttons. Each one is used as the Prompt in the search criteria and
    ''' again as the Prompt written before saving.
    ''' </summary>
    Private Proc_Enviar As String
    Private Proc_Cancelar As String
    Private Proc_TimbrarPago As String
    Private Proc_UpdateEmail As String
    Private Proc_ExportLineal As String
    Private Proc_ValidarEstatusSAT As String

    ''' <summary>
    ''' Returns True after all six buttons have been processed. Returns False when IntegradorId is
    ''' zero or negative, and in that case nothing is searched or saved. The result does not depend
    ''' on what Save or the icon uploads return.
    ''' </summary>
    Public Function AddBotonesVisualesToSubset2(IntegradorId As Integer) As Boolean
        Dim lblnAdd As Boolean

        ' Shared by all six buttons. lstrIconSaved is only read right after it is assigned, and
        ' the email-update and linear-export buttons never assign or read it.
        Dim lstrIconSaved As String = ""
        Dim lintIdSaved As Integer = 0
        If IntegradorId > 0 Then
            Dim lobjButtonBL As New CLS_Button

            Dim lobjButton As New CLS_ButtonInfo
            Dim lobjButtons As List(Of CLS_ButtonInfo)

            lobjButton = New CLS_ButtonInfo
            lobjButtons = lobjButtonBL.FindBy(lobjButton)

            ' Search criteria for the cancel button: integrator, program, section and prompt
            ' together pick the button to reuse.
            lobjButton = New CLS_ButtonInfo
            With lobjButton
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                .Prompt = Proc_Cancelar
            End With

            lobjButtons = lobjButtonBL.FindBy(lobjButton)
            ' When matches exist, the first one replaces the search object, so the fields below
            ' are written onto that stored button. Otherwise the search object itself is filled
            ' and saved.
            If lobjButtons IsNot Nothing AndAlso lobjButtons.Count > 0 Then
                lobjButton = lobjButtons(0)
            End If

            ' Count is never negative, so this block runs on every call whether or not a match was
            ' found. The Is Nothing test covers a search that returns no list at all.
            If lobjButtons Is Nothing OrElse lobjButtons.Count >= 0 Then
                With lobjButton
                    ' The key fields are assigned again because lobjButton may now be the stored
                    ' match rather than the search object.
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                    .Prompt = Proc_Cancelar
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Nomina
                    .Description = "Mediante esta opción se cancelará el Pago."
                    .ExeFullPath = "eFacturas.exe"
                    ' All six buttons run the same executable after the &USR and &PASS tokens. The
                    ' third token selects the operation, here payment cancellation, followed by
                    ' the document and registration-date tokens.
                    .ExeParameters = "&USR &PASS CANCELARPAGO &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_ButtonInfo.eOptionType.Prompt
                    ' Order 6 is also given to the stamping and email-update buttons. Send (5),
                    ' linear export (7) and SAT validation (8) have positions of their own.
                    .Order = 6
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    .Enabled = True


                    ' The icon is applied only when the lookup returns a non-empty path to an
                    ' existing file. Otherwise a reused match keeps its stored IconPath, and a new
                    ' button gets none.
                    lstrIconSaved = GetResourceIcon_Path("BtnCancelRet")
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButton.IconPath = lstrIconSaved
                    End If

                    ' The upload needs the id returned by Save, so it must follow Save. It is
                    ' recorded with the current user's initials.
                    lintIdSaved = lobjButtonBL.Save(lobjButton)
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButtonBL.UploadIconImageFile(lintIdSaved, lstrIconSaved, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)
                    End If

                End With
            End If

            lobjButton = New CLS_ButtonInfo
            With lobjButton
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                ' Same search-then-save sequence, this time for the payment stamping button.
                .Prompt = Proc_TimbrarPago
            End With

            lobjButtons = lobjButtonBL.FindBy(lobjButton)
            If lobjButtons IsNot Nothing AndAlso lobjButtons.Count > 0 Then
                lobjButton = lobjButtons(0)
            End If

            If lobjButtons Is Nothing OrElse lobjButtons.Count >= 0 Then
                With lobjButton
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                    .Prompt = Proc_TimbrarPago
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Nomina
                    .Description = "Mediante esta opción se envia al Correo Electronico."
                    .ExeFullPath = "eFacturas.exe"
                    ' TIMBRARPAGOS is the command word. It is followed by the same document and
                    ' date tokens as the cancel button.
                    .ExeParameters = "&USR &PASS TIMBRARPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_ButtonInfo.eOptionType.Prompt
                    .Order = 6
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    .Enabled = True


                    ' Uses the BtnTimbrado icon under the same existence check as the other icon
                    ' steps.
                    lstrIconSaved = GetResourceIcon_Path("BtnTimbrado")
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButton.IconPath = lstrIconSaved
                    End If

                    lintIdSaved = lobjButtonBL.Save(lobjButton)
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButtonBL.UploadIconImageFile(lintIdSaved, lstrIconSaved, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)
                    End If

                End With
            End If

            lobjButton = New CLS_ButtonInfo
            With lobjButton
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                ' Search for the send-by-email button, identified by the Proc_Enviar prompt.
                .Prompt = Proc_Enviar
            End With

            lobjButtons = lobjButtonBL.FindBy(lobjButton)
            If lobjButtons IsNot Nothing AndAlso lobjButtons.Count > 0 Then
                lobjButton = lobjButtons(0)
            End If

            If lobjButtons Is Nothing OrElse lobjButtons.Count >= 0 Then
                With lobjButton
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                    .Prompt = Proc_Enviar
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Nomina
                    .Description = "Mediante esta opción se envia al Correo Electronico."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS ENVIARPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_ButtonInfo.eOptionType.Prompt
                    ' Order 5 is the lowest value among the six buttons.
                    .Order = 5
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    .Enabled = True


                    lstrIconSaved = GetResourceIcon_Path("BtnEnvio")
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButton.IconPath = lstrIconSaved
                    End If

                    lintIdSaved = lobjButtonBL.Save(lobjButton)
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButtonBL.UploadIconImageFile(lintIdSaved, lstrIconSaved, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)
                    End If

                End With
            End If

            lobjButton = New CLS_ButtonInfo
            With lobjButton
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                ' Search for the email-update button, identified by the Proc_UpdateEmail prompt.
                .Prompt = Proc_UpdateEmail
            End With
            lobjButtons = lobjButtonBL.FindBy(lobjButton)
            If lobjButtons IsNot Nothing AndAlso lobjButtons.Count > 0 Then
                lobjButton = lobjButtons(0)
            End If
            If lobjButtons Is Nothing OrElse lobjButtons.Count >= 0 Then
                With lobjButton
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                    .Prompt = Proc_UpdateEmail
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Nomina
                    .Description = "Mediante esta opción se actualiza al Correo Electronico."
                    .ExeFullPath = "eFacturas.exe"
                    ' Passes &RFC instead of the document number and registration date.
                    .ExeParameters = "&USR &PASS UPDATEEMAIL &RFC"
                    .OptionTypeId = CLS_ButtonInfo.eOptionType.Prompt
                    .Order = 6
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    ' This is the only button that sets UpdateAfterExecution. The others keep
                    ' whatever value the new or reused object already holds.
                    .UpdateAfterExecution = True
                    .Enabled = True

                    ' Saved with no icon step, so a reused match keeps its stored IconPath and
                    ' nothing is uploaded.
                    lintIdSaved = lobjButtonBL.Save(lobjButton)

                End With
            End If
            lobjButton = New CLS_ButtonInfo
            With lobjButton
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                ' Search for the linear Excel export button, identified by the Proc_ExportLineal
                ' prompt.
                .Prompt = Proc_ExportLineal
            End With

            lobjButtons = lobjButtonBL.FindBy(lobjButton)
            If lobjButtons IsNot Nothing AndAlso lobjButtons.Count > 0 Then
                lobjButton = lobjButtons(0)
            End If

            If lobjButtons Is Nothing OrElse lobjButtons.Count >= 0 Then
                With lobjButton
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                    .Prompt = Proc_ExportLineal
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Nomina
                    .Description = "Mediante esta opción se exporta a excel de forma lineal."
                    .ExeFullPath = "eFacturas.exe"
                    ' Only &FECHAALTA follows the command word; no document number is passed.
                    .ExeParameters = "&USR &PASS EXPORTLINEAL &FECHAALTA"
                    .OptionTypeId = CLS_ButtonInfo.eOptionType.Prompt
                    .Order = 7
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    .Enabled = True

                    ' Saved with no icon step, like the email-update button.
                    lintIdSaved = lobjButtonBL.Save(lobjButton)

                End With
            End If

            lobjButton = New CLS_ButtonInfo
            With lobjButton
                .IdConfiguracion = IntegradorId
                .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                ' Search for the SAT status validation button, identified by the
                ' Proc_ValidarEstatusSAT prompt.
                .Prompt = Proc_ValidarEstatusSAT
            End With

            lobjButtons = lobjButtonBL.FindBy(lobjButton)
            If lobjButtons IsNot Nothing AndAlso lobjButtons.Count > 0 Then
                lobjButton = lobjButtons(0)
            End If

            If lobjButtons Is Nothing OrElse lobjButtons.Count >= 0 Then
                With lobjButton
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CLS_ButtonInfo.eProgramName.Proceso_De_Facturacion.ToString
                    .ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.EnviosFEMasivos.ToString
                    .Prompt = Proc_ValidarEstatusSAT
                    .MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Nomina
                    .Description = "Mediante esta opción se verifica el estatus del Pago ante el SAT y de ser necesario se actualiza en el sistema."
                    .ExeFullPath = "eFacturas.exe"
                    ' VALIDARESTATUSPAGOSAT is followed by the same document and date tokens as
                    ' the cancel, stamp and send buttons.
                    .ExeParameters = "&USR &PASS VALIDARESTATUSPAGOSAT &NUM_DOC &FECHAALTA"
                    .OptionTypeId = CLS_ButtonInfo.eOptionType.Prompt
                    ' Order 8 is the highest value, so this button comes last.
                    .Order = 8
                    .ProcessType = CLS_ButtonInfo.eType.Executable
                    .Enabled = True

                    ' Uses the BtnCancelarVSAT icon and uploads it after saving, as the cancel,
                    ' stamp and send buttons do.
                    lstrIconSaved = GetResourceIcon_Path("BtnCancelarVSAT")
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButton.IconPath = lstrIconSaved
                    End If

                    lintIdSaved = lobjButtonBL.Save(lobjButton)
                    If Not String.IsNullOrEmpty(lstrIconSaved) AndAlso IO.File.Exists(lstrIconSaved) Then
                        lobjButtonBL.UploadIconImageFile(lintIdSaved, lstrIconSaved, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales)
                    End If

                End With
            End If


            ' Set once all six buttons have been saved, whatever ids Save returned.
            lblnAdd = True
        End If
        ' lblnAdd starts as False, so a non-positive IntegradorId returns False.
        Return lblnAdd
    End Function

#End Region

End Class
End Namespace
