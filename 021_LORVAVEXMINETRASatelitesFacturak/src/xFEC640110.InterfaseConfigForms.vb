' Opens configuration editors from a ribbon form. Three command methods follow one sequence: check
' the book structure supplied by an interface business class, look up that book's id by name, take
' the document id from the same business class, and show one editor form modally on that document.
' Any exception in that sequence ends in a message box naming the method. A combo-box handler
' decides when the button that opens a separate form is usable.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Presentation.eBOOK

Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Comandos"
Private Sub PerformDradaLinConfigForm()
    Try
        Dim oInterfazDradaLinBal = New CLS_InterfazDradaLinBAL
        Dim oCLS_Book = New CLS_Book()
        Dim bValidating As Boolean
        ' The book structure is verified before GetId runs, so the id lookup sees the verified
        ' structure. The bValidating flag is not read afterwards.
        oCLS_Book.VerifyBookStruct(CLS_InterfazDradaLinBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)
        ' Using disposes the editor once ShowDialog returns, because a form shown modally is not
        ' disposed when it closes.
        Using oForm = New WinForms.eBook.xEBC110014()
            oForm.BookId = oCLS_Book.GetId("InterfazDradaLinCfg")
            oForm.DocumentNumber = oInterfazDradaLinBal.GetDocumentId()
            ' Each editor is pinned to one document, whose book id and document number come from
            ' the lookups above.
            oForm.OnlyOneDocument = True
            oForm.WindowState = FormWindowState.Normal
            oForm.ShowDialog()
        End Using
    Catch ex As Exception
        ' The method name is put before the message because the three commands report errors in
        ' the same format.
        MessageBox.Show(String.Format("PerformDradaLinConfigForm: {0}", ex.Message))
    End Try
End Sub

Private Sub PerformFacturakToFenrero_ConfigForm()

End Sub

Private Sub PerformStoreProcedureConfigForm()
    Try
        Dim oInterfazStoreProcedureBal = New CLS_InterfazStoreProcedureBAL()
        Dim oCLS_Book = New CLS_Book()
        Dim bValidating As Boolean
        oCLS_Book.VerifyBookStruct(CLS_InterfazStoreProcedureBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)
        Using oForm = New WinForms.eBook.xEBC110014()
            oForm.BookId = oCLS_Book.GetId("InterfazStoreProcCfg")
            oForm.DocumentNumber = oInterfazStoreProcedureBal.GetDocumentId()
            oForm.OnlyOneDocument = True
            oForm.WindowState = FormWindowState.Normal
            oForm.ShowDialog()
        End Using
    Catch ex As Exception
        MessageBox.Show(String.Format("PerformStoreProcedureConfigForm: {0}", ex.Message))
    End Try
End Sub

'Conexion Servidor
Private Sub PerformMsDynamicsGPConnectionConfigForm()
    Try
        Dim oInterfazMsDynamicsGPBAL = New CLS_InterfazMsDynamicsGPBAL()
        Dim oCLS_Book = New CLS_Book()
        Dim bValidating As Boolean
        oCLS_Book.VerifyBookStruct(CLS_InterfazMsDynamicsGPBAL.GetBookStructure(My.Resources.AssemblyName), bValidating)
        Using oForm = New WinForms.eBook.xEBC110014()
            ' This book name contains a space and is passed to GetId exactly as written.
            oForm.BookId = oCLS_Book.GetId("Conexion Servidor")
            oForm.DocumentNumber = oInterfazMsDynamicsGPBAL.GetDocumentId()
            oForm.OnlyOneDocument = True
            oForm.WindowState = FormWindowState.Normal
            oForm.ShowDialog()
        End Using
    Catch ex As Exception
        MessageBox.Show(String.Format("PerformMsDynamicsGPConnectionConfigForm: {0}", ex.Message))
    End Try
End Sub

#End Region
#Region "Handles"
Private Sub InterfaseTypeComboBoxEdit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
InterfaseTypeComboBoxEdit.SelectedIndexChanged
    ' Only index 3 enables the button; any other selection, including -1 when nothing is selected,
    ' disables it.
    If InterfaseTypeComboBoxEdit.SelectedIndex = 3 Then
        ConfigMultiEButton.Enabled = True
    Else
        ConfigMultiEButton.Enabled = False
    End If
End Sub

Private Sub ConfigMultiEButton_Click(sender As Object, e As EventArgs) Handles ConfigMultiEButton.Click
    ' Each click creates a new form and shows it modelessly, so the handler returns at once and
    ' repeated clicks can open several instances.
    Dim MultiEdocsForm = New Forms.xFEC140010()
    MultiEdocsForm.Show()
End Sub
#End Region

End Class
