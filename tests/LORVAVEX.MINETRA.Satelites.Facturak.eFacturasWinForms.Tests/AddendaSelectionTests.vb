' Drives the addenda picker xFEC620010 directly: it hands it a two-item list, picks the second
' combo entry and clicks OK, and expects that very object back.
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

' Choosing the addenda for a CFD (xFEC620010): the list goes into the combo, OK hands back the chosen one.
Public Class AddendaSelectionTests
    ''' <summary>
    ''' Gets a control from outside the form by reading a non-public instance property of that name.
    ''' </summary>
    Private Shared Function Control(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    <Fact>
    Public Sub OkReturnsTheChosenAddenda()
        Dim soriana As New CLS_AddendaInfo With {.Addenda = "Soriana"}
        Dim heb As New CLS_AddendaInfo With {.Addenda = "HEB"}
        Using screen As New xFEC620010()
            screen.AddendaList = New List(Of CLS_AddendaInfo) From {soriana, heb}
            screen.Show()
            Control(Of ComboBoxEdit)(screen, "AddendaComboBoxEdit").SelectedIndex = 1
            Control(Of SimpleButton)(screen, "OKSimpleButton").PerformClick()
            Assert.Equal(DialogResult.OK, screen.DialogResult)
            Assert.Same(heb, screen.SelectedAddenda)
        End Using
    End Sub
End Class
