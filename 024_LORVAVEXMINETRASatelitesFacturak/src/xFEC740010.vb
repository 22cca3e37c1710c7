''' <summary>
''' Picker of PerformHELP: the maintenance routine to run, returned in SelectedFunction with OK.
''' </summary>
Public Class xFEC740010
    Inherits Form

    Private ReadOnly FunctionsListBox As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly AcceptButtonCtl As New Button With {.Text = "Aceptar", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public ReadOnly Property SelectedFunction As String
        Get
            ' Returns "" instead of Nothing when no item is selected, so a caller must also check
            ' for "" after OK.
            Return If(FunctionsListBox.SelectedItem Is Nothing, "", FunctionsListBox.SelectedItem.ToString)
        End Get
    End Property

    Public Sub New()
        Name = "xFEC740010"
        Text = "Ayuda"
        ' The items are plain strings, and the caller receives the text exactly as listed,
        ' including "(Nothing)".
        FunctionsListBox.Items.AddRange(New Object() {"ExecuteFacturakChk", "PerformResignCFDsClick(Nothing)", "RestartFacturakProject", "CleanQRCodes"})
        Controls.Add(FunctionsListBox)
        Controls.Add(AcceptButtonCtl)
        ' Enter triggers Aceptar, and its DialogResult OK closes a form shown with ShowDialog.
        AcceptButton = AcceptButtonCtl
    End Sub
End Class
