' Lets the user edit one Boolean validation setting that is kept in an XML file in the working
' directory. On load, LoadValidationRules builds a ValidationRules object and FillControls copies
' it into the check box. On save, ReadControls copies the check box back into the same object,
' SaveValidationRules writes it, and the form closes. Both the load and the save method are
' shared, so they can be called without an instance of the form.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.IO
Imports System.Environment
Imports System.Windows
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Public Class xFEC1150010

#Region "Constantes"

    ''' <summary>
    ''' Used as the XML file name without its extension, and passed twice to EntityXml.
    ''' </summary>
    Public Const ConfigFileName As String = "ValidacionesInternas"
    ''' <summary>
    ''' Passed as the last EntityXml argument by both load and save, so the two must stay the same.
    ''' </summary>
    Public Const ConfigRulesName As String = "ValConfig"

#End Region

#Region "Declaraciones"

    ''' <summary>
    ''' Set in Load; FillControls and ReadControls both dereference it.
    ''' </summary>
    Dim Validations As ValidationRules

#End Region

#Region "Inicializador"

    Private Sub xFEC1150010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.FormNameBarStaticItem.Caption = Me.Name
            ' Must run before FillControls, which reads this object.
            Me.Validations = xFEC1150010.LoadValidationRules
            Me.FillControls()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC1150010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#Region "Eventos"

    Private Sub GuardarBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        ' The flag blocks a second save while one is running; Finally restores it even when saving
        ' throws.
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.ReadControls()
                xFEC1150010.SaveValidationRules(Me.Validations)
                MessageBox.Show("Configuración guardada correctamente.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Reached only after a successful save, so a failure leaves the form open with its
                ' edits.
                Me.Close()
            Catch ex As Exception
                MessageBox.Show(String.Format("xFEC1150010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub CheckEdit1_MouseEnter(sender As Object, e As EventArgs) Handles CheckEdit1.MouseEnter
        ' Cleared first because the three paragraphs below are appended with +=.
        Me.RuleDescriptionMemoEdit.Text = String.Empty
        Me.RuleDescriptionMemoEdit.Text += "Si el documento PDF pertenece a un proveedor configurado como MM se deberá buscar dentro del PDF un valor numérico de 10 dígitos que inicie con el numero 8 o 4. (ej. 4523000065). Sino se encuentra este valor dentro del PDF el documento se determina como Invalido."
        Me.RuleDescriptionMemoEdit.Text += vbNewLine + vbNewLine
        Me.RuleDescriptionMemoEdit.Text += "Si el documento PDF pertenece a un proveedor configurado como FI se deberá buscar dentro del PDF el valor correspondiente a la razón social de la Empresa receptora. Sino se encuentra el nombre de la razón social de la Empresa dentro del PDF el documento se determina Invalido."
        Me.RuleDescriptionMemoEdit.Text += vbNewLine + vbNewLine
        Me.RuleDescriptionMemoEdit.Text += "Si el documento PDF no cumple con la validación de proveedores con OC (MM) y no cumple con la validación de proveedores sin OC (FI), en el correo de respuesta al proveedor (rechazo) se deberá indicar que el motivo de rechazo es por no cumplir con el proceso de CxC (información incompleta)."
    End Sub

#End Region

#Region "Metodos"
    Sub FillControls()
        Try
            Me.CheckEdit1.Checked = Me.Validations.UseRulePdfNH
        Catch ex As Exception
            Throw New Exception(String.Format("FillControls: {0}", ex.Message))
        End Try
    End Sub

    Sub ReadControls()
        Try
            Me.Validations.UseRulePdfNH = Me.CheckEdit1.Checked
        Catch ex As Exception
            Throw New Exception(String.Format("ReadControls: {0}", ex.Message))
        End Try
    End Sub

    Public Shared Function LoadValidationRules() As ValidationRules
        Try
            Dim res As New ValidationRules
            ' CurrentDirectory is the process working directory, so which file is found depends on
            ' where the program was started.
            Dim filename As String = Path.Combine(CurrentDirectory, String.Format("{0}.xml", ConfigFileName))
            ' With no file, res keeps its defaults, so UseRulePdfNH comes back False.
            If File.Exists(filename) Then
                Dim config As New CLS_EntityObject.EntityXml(ConfigFileName, Nothing, ConfigFileName, ConfigRulesName)
                config.Load(res)
            End If
            Return res
        Catch ex As Exception
            Throw New Exception(String.Format("LoadValidationRules: {0}", ex.Message))
        End Try
    End Function

    Public Shared Sub SaveValidationRules(validations As ValidationRules)
        Try
            Dim config As New CLS_EntityObject.EntityXml(ConfigFileName, Nothing, ConfigFileName, ConfigRulesName)
            config.Save(validations)
        Catch ex As Exception
            Throw New Exception(String.Format("SaveValidationRules: {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region "Nested classes"

    ''' <summary>
    ''' Holds the only persisted setting; a new instance has UseRulePdfNH False.
    ''' </summary>
    Public Class ValidationRules
        Public Property UseRulePdfNH As Boolean
    End Class

#End Region

End Class
