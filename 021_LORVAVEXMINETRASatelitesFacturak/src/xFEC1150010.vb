' A form for editing one stored validation switch. On load it reads the settings from the XML file
' named by ConfigFileName, in section ConfigRulesName, and copies the flag into CheckEdit1. On
' save it copies the checkbox back and writes the file before closing. The Validations field is
' the state these steps share, so LoadValidationRules must run before FillControls or ReadControls
' touch it. Hovering over the checkbox only shows a fixed explanatory text.
Option Strict Off
Option Explicit On

Imports LORVAVEX.EVRERA.BusinessLayer

Public Class xFEC1150010
    Public Const ConfigFileName As String = "ValidacionesInternas"
    Public Const ConfigRulesName As String = "ValConfig"

    Public Class ValidationRules
        Public Property UseRulePdfNH As Boolean
    End Class

    ''' <summary>
    ''' Set in the Load handler. If loading throws, it stays Nothing, and a later save then fails
    ''' inside ReadControls and is reported by the save handler's message box.
    ''' </summary>
    Private Validations As ValidationRules

    Private Sub xFEC1150010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name

            ' Loading must come before FillControls, which reads Validations.UseRulePdfNH.
            Validations = LoadValidationRules()
            FillControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC1150010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        ' bEnableEvents works as a re-entry guard. It is cleared during the save and restored in
        ' Finally, so a second click while saving does nothing and a failed save does not leave
        ' the button disabled.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                ' The checkbox is copied into Validations first so the saved file matches what the
                ' user sees. The form closes only if both steps succeed.
                ReadControls()
                SaveValidationRules(Validations)
                MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Catch ex As Exception
                MessageBox.Show(String.Format("xFEC1150010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Sub CheckEdit1_MouseEnter(sender As Object, e As EventArgs) Handles CheckEdit1.MouseEnter
        ' Clearing first keeps repeated hovers from appending the description again.
        RuleDescriptionMemoEdit.Text = String.Empty
        RuleDescriptionMemoEdit.Text += "Si el documento PDF pertenece a un proveedor configurado como MM se deberá buscar dentro del PDF un valor numérico de 10 dígitos que inicie con el numero 8 o 4. (ej. 4523000065). Sino se encuentra este valor dentro del PDF el documento se determina como Invalido."
        ' Chr(13) + Chr(10) is a CRLF, and two in a row leave a blank line between paragraphs.
        RuleDescriptionMemoEdit.Text += Chr(13) + Chr(10)
        RuleDescriptionMemoEdit.Text += Chr(13) + Chr(10)
        RuleDescriptionMemoEdit.Text += "Si el documento PDF pertenece a un proveedor configurado como FI se deberá buscar dentro del PDF el valor correspondiente a la razón social de la Empresa receptora. Sino se encuentra el nombre de la razón social de la Empresa dentro del PDF el documento se determina Invalido."
        RuleDescriptionMemoEdit.Text += Chr(13) + Chr(10)
        RuleDescriptionMemoEdit.Text += Chr(13) + Chr(10)
        RuleDescriptionMemoEdit.Text += "Si el documento PDF no cumple con la validación de proveedores con OC (MM) y no cumple con la validación de proveedores sin OC (FI), en el correo de respuesta al proveedor (rechazo) se deberá indicar que el motivo de rechazo es por no cumplir con el proceso de CxC (información incompleta)."
    End Sub
    Sub FillControls()
        Dim procName As String = "FillControls"
        Try
            CheckEdit1.Checked = Validations.UseRulePdfNH
        Catch ex As Exception
            ' Rethrowing with the procedure name as a prefix lets the caller's message show which
            ' step failed.
            Throw New Exception(String.Format("{0}: {1}", procName, ex.Message))
        End Try
    End Sub
    Sub ReadControls()
        Dim procName As String = "ReadControls"
        Try
            Validations.UseRulePdfNH = CheckEdit1.Checked
        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}", procName, ex.Message))
        End Try
    End Sub
    Shared Function LoadValidationRules() As ValidationRules
        Dim procName As String = "LoadValidationRules"
        Try
            Dim ruleInfo As New ValidationRules
            ' If no such file exists in the current working directory, the defaults are returned
            ' unchanged, so UseRulePdfNH is False.
            If IO.File.Exists(IO.Path.Combine(Environment.CurrentDirectory, String.Format("{0}.xml", ConfigFileName))) Then
                Dim xd As New CLS_EntityObject.EntityXml(ConfigFileName, Nothing, ConfigFileName, ConfigRulesName)
                xd.Load(ruleInfo)
            End If
            Return ruleInfo
        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}", procName, ex.Message))
        End Try
    End Function
    Shared Sub SaveValidationRules(ByVal validations As ValidationRules)
        Dim procName As String = "SaveValidationRules"
        Try
            ' Unlike loading, saving does not first check whether the file exists.
            Dim xd As New CLS_EntityObject.EntityXml(ConfigFileName, Nothing, ConfigFileName, ConfigRulesName)
            xd.Save(validations)
        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}", procName, ex.Message))
        End Try
    End Sub
End Class
