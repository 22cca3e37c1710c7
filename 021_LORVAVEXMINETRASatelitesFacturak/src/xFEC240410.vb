' Collects series data from the form, checks it, and writes a response file through CLS_SerieBAL.
' The click handler calls FormIsValid first, and only on True parses the text boxes into a
' CLS_SerieInfo whose SerialKey joins every field with dashes. The file name is built from the
' trimmed text, not from the parsed numbers. Both methods catch their own exceptions and show the
' message, so the user sees the error but nothing is raised to the caller.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC240410
    Private Sub SimpleButtonGenerarArchivo_Click(sender As Object, e As EventArgs) Handles SimpleButtonGenerarArchivo.Click
        Try
            If (FormIsValid()) Then
                Dim LF As New CLS_SerieInfo
                Dim separator As Char = "-"c
                With LF
                    ' FormIsValid only checks that the approval fields and ids are not empty, so
                    ' text that isn't a number throws here or at the CInt calls below, and the
                    ' handler's Catch shows that message.
                    .ApprovalYear = CInt(TextEditAnodeAprobacion.Text.Trim())
                    .LastFolio = CLng(TextEditFolioFinal.Text.Trim())
                    .FirstFolio = CLng(TextEditFolioInicial.Text.Trim())
                    .ApprovalNumber = CInt(TextEditNodeAprobacion.Text.Trim())
                    .Rfc = TextEditRFC.Text.Trim()
                    .Serie = TextEditSerie.Text.Trim()
                    ' Numbers are joined as their parsed values, so RFC "R", serie "S", number 5,
                    ' year 9, folios 1 to 100, license 3 and project 4 give "R-S-5-9-1-100-3-4". A
                    ' folio typed as "007" shows up as 7.
                    .SerialKey = .Rfc & separator &
                        .Serie & separator &
                        .ApprovalNumber & separator &
                        .ApprovalYear & separator &
                        .FirstFolio & separator &
                        .LastFolio & separator &
                        TextEditIdLicencia.Text.Trim & separator &
                        TextEditIdProyecto.Text.Trim
                End With

                ' The same inputs give the name "R_S_1_100_response.lf". Because it uses the raw
                ' text, "007" would stay "007" here, unlike in SerialKey.
                If (CLS_SerieBAL.CreateResponseSerieFile($"{TextEditRFC.Text.Trim}_{TextEditSerie.Text.Trim}_{TextEditFolioInicial.Text.Trim}_{TextEditFolioFinal.Text.Trim}_response.lf",
                                          LF,
                                          CInt(TextEditIdLicencia.Text.Trim),
                                          CInt(TextEditIdProyecto.Text.Trim),
                                          "")) > 0 Then
                    ' Success is reported only for a return value above zero; zero or a negative
                    ' value ends silently.
                    MessageBox.Show("Archivo creado correctamente")
                End If
            End If
        Catch ex As Exception
            ' Prefixing the method name shows whether the failure came from parsing here or from
            ' the file call.
            MessageBox.Show($"SimpleButtonGenerarArchivo_Click: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in this order and stop at the first failure, focusing that field. Both folios are
    ''' confirmed non-empty before they are compared, and the first folio must not be above the
    ''' last. If an exception is thrown, the result stays False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Dim result = False
        Try
            If (String.IsNullOrEmpty(TextEditRFC.Text.Trim())) Then
                MessageBox.Show("Falta el RFC.")
                TextEditRFC.Focus()
                result = False
            ElseIf (String.IsNullOrEmpty(TextEditNodeAprobacion.Text.Trim())) Then
                MessageBox.Show("Falta el número de aprobación.")
                TextEditNodeAprobacion.Focus()
                result = False
            ElseIf (String.IsNullOrEmpty(TextEditAnodeAprobacion.Text.Trim())) Then
                MessageBox.Show("Falta el año de aprobación.")
                TextEditAnodeAprobacion.Focus()
                result = False
            ElseIf (String.IsNullOrEmpty(TextEditFolioInicial.Text.Trim())) Then
                MessageBox.Show("Falta el folio inicial.")
                TextEditFolioInicial.Focus()
                result = False
            ElseIf (String.IsNullOrEmpty(TextEditFolioFinal.Text.Trim())) Then
                MessageBox.Show("Falta el folio final.")
                TextEditFolioFinal.Focus()
                result = False
            ElseIf (Convert.ToInt64(TextEditFolioInicial.Text.Trim()) > Convert.ToInt64(TextEditFolioFinal.Text.Trim())) Then
                MessageBox.Show("El folio inicial no puede ser mayor al folio final.")
                TextEditFolioInicial.Focus()
                result = False
            ElseIf (String.IsNullOrEmpty(TextEditIdLicencia.Text.Trim())) Then
                MessageBox.Show("Falta el id de la licencia.")
                TextEditIdLicencia.Focus()
                result = False
            ElseIf (String.IsNullOrEmpty(TextEditIdProyecto.Text.Trim())) Then
                MessageBox.Show("Falta el id del proyecto.")
                TextEditIdProyecto.Focus()
                result = False
            Else
                result = True
            End If
        Catch ex As Exception
            MessageBox.Show($"FormIsValid: {ex.Message}")
        End Try
        Return result
    End Function
End Class
