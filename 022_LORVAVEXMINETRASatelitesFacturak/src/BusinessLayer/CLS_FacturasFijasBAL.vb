' Manages fixed invoices ("facturas fijas"). On first use it creates their book by reusing the
' template of the first series whose voucher type is income, and ensures a renewal email template
' exists. Reading fixed invoices and generating orders are handed to CLS_FacturasFijasDAL with the
' system connection string. Failures there are rethrown as a plain Exception whose message is
' prefixed with the method name.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace BusinessLayer
    Public Class CLS_FacturasFijasBAL

        Public Const BookName As String = "eFact_FacturasFijas"

        ''' <summary>
        ''' Returns True when the book already exists or was just created and its fields checked.
        ''' Returns False when there are no series, none is an income series, or CreateBook returns
        ''' an id of 0 or less.
        ''' </summary>
        Public Function VerifyFacturasFijas() As Boolean
            Dim Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            If Not Book.ChkifBookExists(BookName) Then

                Dim SerieBAL As New CLS_SerieBAL
                Dim SeriesLst = SerieBAL.GetSeries()
                If SeriesLst IsNot Nothing AndAlso SeriesLst.Count > 0 Then

                    Dim Serie As CLS_SerieInfo = Nothing
                    For Each it In SeriesLst
                        ' Takes the first non-null series whose voucher type resolves to Ingreso,
                        ' building a new type lookup for each series checked until one matches.
                        If it IsNot Nothing AndAlso (New CLS_TipoComprobanteBAL).GetTipoComprobante(it.OperationType).TipoCfd = TypeCFD.Ingreso Then
                            Serie = it

                            Exit For
                        End If
                    Next
                    If Serie IsNot Nothing Then
                        ' The new book copies the template of the book that the chosen series
                        ' belongs to, not a fixed template.
                        Dim hBook = Book.GetBook(Serie.BookId)
                        Dim Tpl As New CoreFoundation.eBook.BusinessLayer.CLS_Template(hBook.TemplateId)

                        Dim BookId = CreateBook(BookName, "Pre-Facturas Fijas", True, Tpl,
                                                False, CONFIG.SystemConnectionString)

                        If BookId > 0 Then
                            Dim OperationDAO As New CLS_OperacionDAO
                            ' Field checking runs only after creation succeeded, against the new
                            ' book's name.
                            OperationDAO.CheckFields(BookName)
                            Return True
                        End If
                    End If

                End If
                Return False
            End If
            Return True
        End Function

        Public Function GetFacturasFijas(Filter As String) As DataTable
            Dim dt As DataTable = Nothing

            Try
                Dim crFilter As String = ""

                Dim TBL = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = CONFIG.SystemConnectionString}
                Dim HeaderTable = TBL.GetHeaderTableName(BookName)

                Dim FacturasFijasDAL As New CLS_FacturasFijasDAL
                ' Filter is passed through unchanged, so its syntax is whatever the data layer
                ' accepts.
                dt = FacturasFijasDAL.GetFacturasFijas(Filter, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetFacturasFijas: {0}", ex.Message))
            End Try

            Return dt
        End Function

        Public Function GeneratePedido(IDFacturaFija As Integer) As System.Int32
            Dim IDPedido As Integer = 0
            Try
                Dim FacturasFijasDAL As New CLS_FacturasFijasDAL
                ' The order id is exactly what the data layer returns; this method adds no
                ' validation of it.
                IDPedido = FacturasFijasDAL.GeneratePedido(IDFacturaFija, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GeneratePedido: {0}", ex.Message))
            End Try
            Return IDPedido
        End Function

        ''' <summary>
        ''' Builds and saves the template only when none named FacturaFijaRenovacion is found, so
        ''' repeated calls neither duplicate nor overwrite a template that was already edited.
        ''' </summary>
        Public Shared Sub VerifyMailTemplates()
            Try
                Dim bal As New CLS_EmailTemplate
                Dim TemplateInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = Nothing
                Dim TemplateName = "FacturaFijaRenovacion"

                TemplateInfo = bal.GetEmailTemplate(TemplateName)

                If TemplateInfo Is Nothing Then
                    Dim ConfigBal As New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration
                    Dim Config As CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo = ConfigBal.GetConfig()

                    Dim CompaniaBal As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                    Dim rec_Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()
                    TemplateInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo()
                    ' Placeholder display name, used only when no company record is returned.
                    Dim strRazonSocial As String = "Agregar Razón Social..."
                    If rec_Compania IsNot Nothing Then strRazonSocial = rec_Compania.RazonSocial

                    With TemplateInfo
                        .Name = TemplateName
                        ' The sender comes from the SMTP login in the client configuration.
                        .EmailSender = Config.SmtpLogin
                        .DisplayName = strRazonSocial
                        .Subject = "Renovación de servicio"

                        Dim sbBody As New StringBuilder
                        sbBody.AppendLine("Texto a reemplazar...")
                        ' These lines are saved as literal tokens in the body and nothing in this
                        ' method replaces them.
                        sbBody.AppendLine("@TablaDeConceptos")
                        sbBody.AppendLine("@BotonesDePreguntas")
                        .Body = sbBody.ToString()
                    End With

                    bal.Save(TemplateInfo)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("VerifyMailTemplates: {0}", ex.Message))
            End Try
        End Sub
    End Class

End Namespace
