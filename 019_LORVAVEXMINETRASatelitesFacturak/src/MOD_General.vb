' Holds module-wide name constants and the startup checks for the invoicing data. ValidateDataBase
' walks four storage books in a fixed order, creating each one that is absent and otherwise
' checking its fields. The two private validators test for an active, unexpired certificate and
' for at least one configured series. When a check fails, they show a warning box and return
' False.
Imports eFacturasCore.v4._0._4._4
Imports System.Reflection
Imports eFacturasCore
Module MOD_General
    ''' <summary>
    ''' Both constants hold the same text, and changing one does not change the other.
    ''' </summary>
    Public Const SystemName As String = "eFact"
    Public Const ModuleName As String = "eFact"

    Private Function ValidaCertificado(InvoiceDate As DateTime) As Boolean
        Try
            Dim CertificadoDAL As New CLS_CertificadoBAL

            Dim Certificado = CertificadoDAL.GetCertificadoActivo(InvoiceDate)

            If Certificado IsNot Nothing Then

                ' Compares dates only, so a certificate whose ValidTo is today still passes.
                If Certificado.ValidTo.Date >= Now.Date Then

                    ' DateDiff by month counts calendar month boundaries crossed, not elapsed
                    ' days. For example, from 31 January to 1 March gives 2 and triggers the
                    ' warning, although barely a month remains.
                    If DateDiff(DateInterval.Month, Now.Date, Certificado.ValidTo) <= 2 Then

                        MessageBox.Show("Le quedan menos de 2 meses de vigencia a su certificado. Considere solicitar y configurar un nuevo certificado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return True

                    Else
                        Return True
                    End If
                Else
                    MessageBox.Show("Su certificado ha expirado. Favor de configurar nuevo certficado.", "Importnate", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

            Else
                MessageBox.Show("No cuenta con ningun certificado activo. Favor de configurar certficado.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

        Catch ex As Exception
            ' After the message the function ends without a Return, so the caller receives False,
            ' the Boolean default.
            MessageBox.Show(ex.Message)
        End Try

    End Function


    Private Function ValidaSeries() As Boolean
        Try
            Dim SerieDAL As New BusinessLayer.CLS_SerieBAL

            Dim Series = SerieDAL.GetSeries

            ' Treats both a Nothing result and an empty collection as having no series.
            If Series IsNot Nothing AndAlso Series.Count > 0 Then
                Return True
            Else
                MessageBox.Show("No cuenta con SERIE/FOLIOS configurados. Configure nueva serie y folios.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function

    Public Sub ValidateDataBase()
        ' All steps run in order under one Try, so a failure on an earlier book stops the later
        ' books from being created or checked.
        Try
            Dim TipoComprobanteDAL As New CLS_TipoComprobanteBAL

            If Not TipoComprobanteDAL.CheckIfBookExists Then
                TipoComprobanteDAL.CreateBook()
            Else
                TipoComprobanteDAL.CheckFields()
            End If

            Dim ComprobanteDAL As New BusinessLayer.CLS_ComprobanteBAL

            If Not ComprobanteDAL.CheckIfBookExists() Then
                ComprobanteDAL.CreateComprobanteBook()
            Else
                ' Here CheckFields is called on the class itself rather than on the instance
                ' created above.
                BusinessLayer.CLS_ComprobanteBAL.CheckFields()
            End If

            Dim CertificadoDAL As New CLS_CertificadoBAL

            If Not CertificadoDAL.CheckIfBookExists() Then
                CertificadoDAL.CreateBook()
            Else
                CertificadoDAL.CheckFields()
            End If

            Dim MailTemplateDal As New BusinessLayer.CLS_MailTemplateBAL

            If Not MailTemplateDal.CheckIfBookExists() Then
                MailTemplateDal.CreateBook()
            Else
                MailTemplateDal.CheckFields()
            End If

        Catch ex As Exception
            MessageBox.Show("ValidateDataBase" + ex.Message)
        End Try

    End Sub


End Module
