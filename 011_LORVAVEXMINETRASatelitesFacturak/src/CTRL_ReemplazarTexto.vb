' A reusable editor control runs a find-and-replace over the long descriptions of the detail rows
' of each document checked in a grid selection. The replace button validates both text boxes, then
' loads each selected document by its "num_doc" value and rewrites matching descriptions. It saves
' only documents that changed, then raises Acept and sets itSaveInfo. Cancel clears the boxes and
' raises Cancel. GridChekMarkSelection must be assigned before replacing.
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib
Imports System.Drawing.Printing
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Framework.Arquitectura
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK


Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors
Imports System.Text.RegularExpressions

Public Class CTRL_ReemplazarTexto
    ''' <summary>
    ''' Becomes True only after every selected document is processed without an exception; nothing
    ''' here resets it.
    ''' </summary>
    Public itSaveInfo As Boolean = False

    Public Property GridChekMarkSelection As LORVAVEX.MINETRA.WinForms.Common.GridBandedCheckMarksSelection


    Public Event Acept(ByRef sender As Object, ByVal e As EventArgs)
    Public Event Cancel(ByRef sender As Object, ByVal e As EventArgs)
    Private Sub ReplaceSimpleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReplaceSimpleButton.Click

        Try
            Me.Cursor = Cursors.WaitCursor
            If ConfigurationisValid() Then

                Dim lg As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                ' One document object is reused for the whole loop; SetNumDocto repoints it at
                ' each selected row's document.
                Dim lDM As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(lg.GetBook("eFact_FacturasFijas"))

                Me.SplashScreenManager1.ShowWaitForm()
                ' With zero selected rows the loop is skipped, yet Acept is still raised.
                For i = 0 To Me.GridChekMarkSelection.SelectedCount - 1
                    Me.SplashScreenManager1.SetWaitFormCaption(String.Format("Reemplazando el texto {0} de {1}", i + 1, Me.GridChekMarkSelection.SelectedCount))
                    Me.SplashScreenManager1.SetWaitFormDescription("Reemplazando texto...")

                    lDM.SetNumDocto(CInt(GridChekMarkSelection.GetSelectedRow(i)("num_doc")))

                    Dim currenText As String = String.Empty
                    Dim newText As String = String.Empty

                    ' Matching ignores case; the rest of each description keeps its casing, while
                    ' the replacement keeps the case it was typed in. Every detail row is checked.
                    Dim changed As Boolean = False
                    ' Escaping makes the search literal: "1.5" matches only "1.5", not "125".
                    Dim pattern As String = Regex.Escape(Me.Search4TextEdit.Text)
                    For Each row As System.Data.DataRow In lDM.dtDet.Rows
                        currenText = row("DescripcionLarga").ToString
                        If Regex.IsMatch(currenText, pattern, RegexOptions.IgnoreCase) Then
                            ' Returning the text from an evaluator inserts it verbatim, so "$1" in
                            ' the replacement is not treated as a group reference.
                            newText = Regex.Replace(currenText, pattern, Function(m As Match) Me.Change2TextEdit.Text, RegexOptions.IgnoreCase)
                            row("DescripcionLarga") = newText
                            changed = True
                        End If
                    Next
                    If changed Then
                        lDM.Save()
                    End If

                Next

                ' On an exception neither this nor itSaveInfo runs, though documents saved earlier
                ' in the loop remain saved.
                RaiseEvent Acept(sender, e)
                itSaveInfo = True
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace)
        Finally
            Me.Cursor = Cursors.Default
            ' The guard matters when validation fails, because the wait form was never shown.
            If Me.SplashScreenManager1.IsSplashFormVisible Then
                Me.SplashScreenManager1.CloseWaitForm()
            End If
        End Try
    End Sub


    Private Sub CancelSimpleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelSimpleButton.Click
        Me.CleanControls()
        RaiseEvent Cancel(sender, e)
    End Sub

    Public Function ConfigurationisValid() As Boolean

        ' Whitespace-only text passes, because only null or empty is rejected.
        If (Not String.IsNullOrEmpty(Me.Search4TextEdit.Text)) AndAlso _
            (Not String.IsNullOrEmpty(Me.Change2TextEdit.Text)) Then
            Return True
        Else
            MessageBox.Show("Debe establecer una parabra a buscar y por cual reemplazar")
            Return False
        End If

    End Function

    Public Sub CleanControls()

        Me.Search4TextEdit.Text = String.Empty
        Me.Change2TextEdit.Text = String.Empty

    End Sub

End Class
