' Registers six toolbar buttons for the Ventas program's BaseCFDI section under one integrator
' configuration, each one launching eFacturas.exe with its own command word. Each button goes
' through the same cycle on the single CLS_Button instance. A probe carrying the four key fields
' is built and looked up with FindBy, and the first match is kept if there is one. Every property
' is then filled in and the button is Saved, and when an icon file exists it is uploaded against
' the id Save returned. The blocks share cls_button, newBtn, existent, IconImagePath and newId,
' and each block replaces newBtn with a fresh object before building its probe.
Imports LORVAVEX.MINETRA.BaseDeDatos.DAL
Imports LORVAVEX.MINETRA.CoreFoundation.Arguments
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Documents
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA.EntityObjects
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports System.Data.OleDb
Namespace BusinessLayer.Complementos
Partial Public Class CLS_RecepcionPagosBAL


#Region "Traducagundez"

#End Region

    ''' <summary>
    ''' IntegradorId is written to IdConfiguracion on every button and is part of every lookup
    ''' probe. Zero or a negative id skips all reads and writes. The buttons are processed in a
    ''' fixed order: cancel, stamp, send, update email, linear export, SAT status.
    ''' </summary>
    Public Function AddBotonesVisualesToSubset2(ByVal IntegradorId As Integer) As Boolean
        ' Reused by each button that carries an icon and reassigned by GetResourceIcon_Path before
        ' each of those uses, so a path from an earlier button is never applied to a later one.
        Dim IconImagePath As String = ""
        Dim newId As Integer = 0
        If IntegradorId > 0 Then
            Dim cls_button As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim newBtn As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            Dim existent As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo) = cls_button.FindBy(newBtn)

            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With newBtn
                .IdConfiguracion = IntegradorId
                ' Enum ToString yields the member name, so ProgramName holds the text "Ventas" and
                ' ProgramSectionName below holds "BaseCFDI"; all six buttons use these same two
                ' strings.
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                .Prompt = Proc_Cancelar
            End With
            ' The probe holds only the configuration id, program, section and prompt. When FindBy
            ' returns records for it, the first one replaces newBtn, so the properties below are
            ' written onto that record's object.
            existent = cls_button.FindBy(newBtn)
            If Not (existent Is Nothing) AndAlso (existent.Count > 0) Then
                newBtn = existent(0)
            End If
            ' Count is never negative, so this branch runs whether or not a match was found. A
            ' found button has all the properties below rewritten and is saved again, and an
            ' unmatched one is filled in on the new object and saved.
            If existent Is Nothing OrElse Not (existent.Count < 0) Then
                With newBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                    .Prompt = Proc_Cancelar
                    ' MinetraOptionType and OptionTypeId are 0 on all six buttons. Only Prompt,
                    ' Description, ExeParameters, Order, the icon, and UpdateAfterExecution on the
                    ' email-update button differ between them.
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción se cancelará el Pago."
                    .ExeFullPath = "eFacturas.exe"
                    ' The ampersand tokens are stored as written. The third word is the part that
                    ' changes from button to button, here CANCELARPAGO.
                    .ExeParameters = "&USR &PASS CANCELARPAGO &NUM_DOC &FECHAALTA"
                    .OptionTypeId = 0
                    .Order = 6
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento
                    .Enabled = True
                End With
                ' If the returned path is empty or the file does not exist, IconPath is left
                ' untouched, so a button found by FindBy keeps whatever icon path it already had.
                IconImagePath = GetResourceIcon_Path("BtnCancelRet")
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    newBtn.IconPath = IconImagePath
                End If
                ' IconPath is assigned before this call so the saved record carries it. The
                ' Integer that Save returns is the id passed to the icon upload, which is why the
                ' upload has to come after Save.
                newId = cls_button.Save(newBtn)
                ' The upload is guarded by the same empty-and-exists test as the IconPath
                ' assignment, and it passes the current user's initials from gUsuario.
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    cls_button.UploadIconImageFile(newId, IconImagePath, gUsuario.Iniciales)
                End If
            End If
            Dim moduleName As String = My.Application.Info.Title

            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With newBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                .Prompt = Proc_TimbrarPago
            End With
            existent = cls_button.FindBy(newBtn)
            If Not (existent Is Nothing) AndAlso (existent.Count > 0) Then
                newBtn = existent(0)
            End If
            ' Same lookup-then-rewrite cycle as the cancel button, keyed on Proc_TimbrarPago. This
            ' button also gets Order 6 and uses the BtnTimbrado icon.
            If existent Is Nothing OrElse Not (existent.Count < 0) Then
                With newBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                    .Prompt = Proc_TimbrarPago
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción se envia al Correo Electronico."
                    .ExeFullPath = "eFacturas.exe"
                    ' TIMBRARPAGOS is the command word, with the same document-number and date
                    ' tokens as the cancel button.
                    .ExeParameters = "&USR &PASS TIMBRARPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = 0
                    .Order = 6
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento
                    .Enabled = True
                End With
                IconImagePath = GetResourceIcon_Path("BtnTimbrado")
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    newBtn.IconPath = IconImagePath
                End If
                newId = cls_button.Save(newBtn)
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    cls_button.UploadIconImageFile(newId, IconImagePath, gUsuario.Iniciales)
                End If
            End If

            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With newBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                .Prompt = Proc_Enviar
            End With
            existent = cls_button.FindBy(newBtn)
            If Not (existent Is Nothing) AndAlso (existent.Count > 0) Then
                newBtn = existent(0)
            End If
            ' Same cycle keyed on Proc_Enviar. This is the only button with Order 5; the others
            ' use 6, 7 or 8.
            If existent Is Nothing OrElse Not (existent.Count < 0) Then
                With newBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                    .Prompt = Proc_Enviar
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción se envia al Correo Electronico."
                    .ExeFullPath = "eFacturas.exe"
                    .ExeParameters = "&USR &PASS ENVIARPAGOS &NUM_DOC &FECHAALTA"
                    .OptionTypeId = 0
                    .Order = 5
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento
                    .Enabled = True
                End With
                ' Uses the BtnEnvio icon, applied and uploaded under the same existence test as
                ' the buttons above.
                IconImagePath = GetResourceIcon_Path("BtnEnvio")
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    newBtn.IconPath = IconImagePath
                End If
                newId = cls_button.Save(newBtn)
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    cls_button.UploadIconImageFile(newId, IconImagePath, gUsuario.Iniciales)
                End If
            End If

            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With newBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                .Prompt = Proc_UpdateEmail
            End With
            existent = cls_button.FindBy(newBtn)
            If Not (existent Is Nothing) AndAlso (existent.Count > 0) Then
                newBtn = existent(0)
            End If
            ' Same cycle keyed on Proc_UpdateEmail. This block and the linear-export block never
            ' call GetResourceIcon_Path or UploadIconImageFile.
            If existent Is Nothing OrElse Not (existent.Count < 0) Then
                With newBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                    .Prompt = Proc_UpdateEmail
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción se actualiza al Correo Electronico."
                    .ExeFullPath = "eFacturas.exe"
                    ' Carries &RFC instead of the &NUM_DOC and &FECHAALTA tokens that the payment
                    ' buttons pass.
                    .ExeParameters = "&USR &PASS UPDATEEMAIL &RFC"
                    .OptionTypeId = 0
                    .Order = 6
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento
                    ' UpdateAfterExecution is set only on this button. The other five never assign
                    ' it, so they keep the value loaded by FindBy or the new object's default.
                    .UpdateAfterExecution = True
                    .Enabled = True
                End With
                ' No icon is set here, so the saved IconPath is whatever a found record already
                ' had, or the new object's default. newId is assigned but not used afterwards in
                ' this block.
                newId = cls_button.Save(newBtn)
            End If


            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With newBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                .Prompt = Proc_ExportLineal
            End With
            existent = cls_button.FindBy(newBtn)
            If Not (existent Is Nothing) AndAlso (existent.Count > 0) Then
                newBtn = existent(0)
            End If
            ' Same cycle keyed on Proc_ExportLineal, with Order 7.
            If existent Is Nothing OrElse Not (existent.Count < 0) Then
                With newBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                    .Prompt = Proc_ExportLineal
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción se exporta a excel de forma lineal."
                    .ExeFullPath = "eFacturas.exe"
                    ' Only the date token is passed, with no document number, unlike the payment
                    ' buttons.
                    .ExeParameters = "&USR &PASS EXPORTLINEAL &FECHAALTA"
                    .OptionTypeId = 0
                    .Order = 7
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento
                    .Enabled = True
                End With
                ' As with the email-update button, no icon is looked up or uploaded for this one.
                newId = cls_button.Save(newBtn)
            End If

            newBtn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo
            With newBtn
                .IdConfiguracion = IntegradorId
                .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                .Prompt = Proc_ValidarEstatusSAT
            End With
            existent = cls_button.FindBy(newBtn)
            If Not (existent Is Nothing) AndAlso (existent.Count > 0) Then
                newBtn = existent(0)
            End If
            ' Same cycle keyed on Proc_ValidarEstatusSAT. Its Order of 8 is the highest of the
            ' six.
            If existent Is Nothing OrElse Not (existent.Count < 0) Then
                With newBtn
                    .IdConfiguracion = IntegradorId
                    .ProgramName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eProgramName.Ventas.ToString
                    .ProgramSectionName = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eSectionProgramName.BaseCFDI.ToString
                    .Prompt = Proc_ValidarEstatusSAT
                    .MinetraOptionType = 0
                    .Description = "Mediante esta opción se verifica el estatus del Pago ante el SAT y de ser necesario se actualiza en el sistema."
                    .ExeFullPath = "eFacturas.exe"
                    ' VALIDARESTATUSPAGOSAT is the command word, with the same document-number and
                    ' date tokens as the cancel, stamp and send buttons.
                    .ExeParameters = "&USR &PASS VALIDARESTATUSPAGOSAT &NUM_DOC &FECHAALTA"
                    .OptionTypeId = 0
                    .Order = 8
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Procedimiento
                    .Enabled = True
                End With
                ' Uses the BtnCancelarVSAT icon, with the same existence test before both the
                ' IconPath assignment and the upload.
                IconImagePath = GetResourceIcon_Path("BtnCancelarVSAT")
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    newBtn.IconPath = IconImagePath
                End If
                newId = cls_button.Save(newBtn)
                If Not String.IsNullOrEmpty(IconImagePath) AndAlso System.IO.File.Exists(IconImagePath) Then
                    cls_button.UploadIconImageFile(newId, IconImagePath, gUsuario.Iniciales)
                End If
            End If


        End If

        ' Save results and newId are not consulted. The result is True for any positive id that
        ' reaches this line, and False for zero or negative ids, in which case nothing was read or
        ' written.
        Return IntegradorId > 0
    End Function

End Class
End Namespace
