''' <summary>
''' Builds a series response file from the values typed into the form. Clicking the generate button
''' first runs FormIsValid, which checks the fields in a fixed order and stops at the first problem.
''' On success the handler copies the trimmed texts into a CLS_SerieInfo, builds a dash-joined key
''' and a file name from them, and passes everything to CLS_SerieBAL.CreateResponseSerieFile. Errors
''' in either method are shown in a message box, not rethrown.
''' </summary>
Public Class xFEC240410

#Region "Button Events"

#Region "Generar Archivo"
    Private Sub SimpleButtonGenerarArchivo_Click(sender As Object, e As EventArgs) Handles SimpleButtonGenerarArchivo.Click
        Try

            If FormIsValid() Then
                Dim serieInfo As New CLS_SerieInfo
                Dim separador As Char = "-"

                With serieInfo
                    .ApprovalYear = TextEditAnodeAprobacion.Text.Trim
                    .LastFolio = TextEditFolioFinal.Text.Trim()
                    .FirstFolio = TextEditFolioInicial.Text.Trim
                    .ApprovalNumber = TextEditNodeAprobacion.Text.Trim
                    .Rfc = TextEditRFC.Text.Trim
                    .Serie = TextEditSerie.Text.Trim
                    ' The key joins eight fields with dashes in a fixed order: RFC, series,
                    ' approval number, approval year, first folio, last folio, license id and
                    ' project id. For example, ABC, A, 12, 9, 1, 50, L1 and P1 give
                    ' "ABC-A-12-9-1-50-L1-P1". A dash inside any field would blur where one field
                    ' ends and the next begins.
                    .SerialKey = .Rfc & separador & .Serie & separador & .ApprovalNumber & separador & .ApprovalYear & separador & .FirstFolio & separador & .LastFolio & separador & TextEditIdLicencia.Text.Trim & separador & TextEditIdProyecto.Text.Trim
                End With

                ' With the same values the file name is "ABC_A_1_50_response.lf".
                Dim nombreArchivo As String = String.Format("{0}_{1}_{2}_{3}_response.lf", TextEditRFC.Text.Trim, TextEditSerie.Text.Trim, TextEditFolioInicial.Text.Trim, TextEditFolioFinal.Text.Trim)
                Dim resp As Integer

                resp = LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL.CreateResponseSerieFile(nombreArchivo, serieInfo, TextEditIdLicencia.Text.Trim, TextEditIdProyecto.Text.Trim, "")

                ' A zero or negative result shows no message at all, so the user gets no sign of
                ' failure.
                If resp > 0 Then
                    MessageBox.Show("Archivo creado correctamente")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("SimpleButtonGenerarArchivo_Click: {0}", ex.Message))
        End Try
    End Sub

#End Region

#End Region

#Region "Methods"
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(TextEditRFC.Text.Trim) Then
                MessageBox.Show("Falta el RFC.")
                TextEditRFC.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(TextEditNodeAprobacion.Text.Trim) Then
                MessageBox.Show("Falta el número de aprobación.")
                TextEditNodeAprobacion.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(TextEditAnodeAprobacion.Text.Trim) Then
                MessageBox.Show("Falta el año de aprobación.")
                TextEditAnodeAprobacion.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(TextEditFolioInicial.Text.Trim) Then
                MessageBox.Show("Falta el folio inicial.")
                TextEditFolioInicial.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(TextEditFolioFinal.Text.Trim) Then
                MessageBox.Show("Falta el folio final.")
                TextEditFolioFinal.Focus()
                Return False
            End If

            ' Equal folios are accepted, so a range may hold a single folio. A
            ' non-numeric or out-of-range value makes Convert.ToInt64 throw, and that error ends
            ' up in the catch below.
            If Convert.ToInt64(TextEditFolioInicial.Text.Trim) > Convert.ToInt64(TextEditFolioFinal.Text.Trim) Then
                MessageBox.Show("El folio inicial no puede ser mayor al folio final.")
                TextEditFolioInicial.Focus()
                Return False
            End If

            ' The id fields are checked only after the folio comparison, so a folio error is
            ' reported before a missing id.
            If String.IsNullOrEmpty(TextEditIdLicencia.Text.Trim) Then
                MessageBox.Show("Falta el id de la licencia.")
                TextEditIdLicencia.Focus()
                Return False
            End If

            If String.IsNullOrEmpty(TextEditIdProyecto.Text.Trim) Then
                MessageBox.Show("Falta el id del proyecto.")
                TextEditIdProyecto.Focus()
                Return False
            End If

            Return True
        Catch ex As Exception
            ' After this message the function ends without a Return, so Visual Basic returns the
            ' default False and the click handler does nothing more.
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function
#End Region

End Class
