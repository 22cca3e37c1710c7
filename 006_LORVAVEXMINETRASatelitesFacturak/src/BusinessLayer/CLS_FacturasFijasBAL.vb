' Sets up and reads the fixed-invoice book "eFact_FacturasFijas" and the renewal e-mail template
' it uses. VerifyFacturasFijas creates the book on first use. It copies the template of the book
' behind the first series of type Ingreso, then has the operation DAO check the book's fields.
' GetFacturasFijas and GeneratePedido go through CLS_FacturasFijasDAL on the system connection
' string. VerifyMailTemplates is shared and stands apart, seeding the "FacturaFijaRenovacion"
' template only when none exists. VerifyFacturasFijas has no error handler, so its exceptions
' propagate unwrapped; the other methods rethrow with the method name prefixed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    Public Class CLS_FacturasFijasBAL
        ''' <summary>
        ''' Name under which the book is checked, created and field-checked, and whose header table
        ''' name GetFacturasFijas looks up; being a public constant, other code can refer to the
        ''' same book.
        ''' </summary>
        Public Const BookName As String = "eFact_FacturasFijas"

        ''' <summary>
        ''' Returns True when the book already exists or was just created with a positive id. It
        ''' returns False when there are no series, none maps to Ingreso, or CreateBook returns zero
        ''' or less. bSuccess starts as False, so every branch that doesn't set it yields False.
        ''' </summary>
        Public Function VerifyFacturasFijas() As Boolean
            Dim bSuccess As Boolean
            Dim BL As CLS_Book
            BL = New CLS_Book
            If Not BL.ChkifBookExists(BookName) Then
                Dim booId As Integer
                Dim serieBAL As New CLS_SerieBAL
                Dim series As List(Of CLS_SerieInfo)
                series = serieBAL.GetSeries()
                If Not (series Is Nothing) AndAlso series.Count > 0 Then
                    Dim objSerieSel As CLS_SerieInfo = Nothing
                    ' Picks the first non-null series, in list order, whose operation type maps to
                    ' TipoCfd Ingreso; with series typed [Egreso, Ingreso, Ingreso], the second
                    ' one is chosen and the loop stops.
                    For Each s As CLS_SerieInfo In series
                        If Not (s Is Nothing) Then
                            Dim t = New CLS_TipoComprobanteBAL().GetTipoComprobante(s.OperationType)
                            If t.TipoCfd = TypeCFD.Ingreso Then
                                objSerieSel = s
                                Exit For
                            End If
                        End If
                    Next
                    If objSerieSel IsNot Nothing Then
                        Dim book1 As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                        ' The new book reuses the template of the chosen series' book instead of
                        ' getting one of its own.
                        book1 = BL.GetBook(objSerieSel.BookId)
                        Dim Template As CoreFoundation.eBook.BusinessLayer.CLS_Template
                        Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template(book1.TemplateId)
                        ' Creates the book with the display label "Pre-Facturas Fijas"; only a
                        ' returned id above zero counts as success.
                        booId = MOD_Funciones.CreateBook(BookName, "Pre-Facturas Fijas", True, Template, False, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                        If booId > 0 Then
                            bSuccess = True
                            Dim DAL As CLS_OperacionDAO
                            DAL = New CLS_OperacionDAO
                            ' Fields are checked only right after a successful creation; when the
                            ' book already exists this step is skipped.
                            DAL.CheckFields(BookName)
                        End If
                    Else
                        'no existen series configuradas
                    End If
                Else
                    'no existen series configuradas
                End If
            Else
                bSuccess = True
            End If
            Return bSuccess
        End Function

        ''' <summary>
        ''' Filter goes to the DAL unchanged. Any failure is rethrown as a plain Exception whose
        ''' message is prefixed with "GetFacturasFijas: "; only the message is carried over, not the
        ''' original exception.
        ''' </summary>
        Public Function GetFacturasFijas(ByVal Filter As String) As DataTable
            Dim dtFacts As DataTable = Nothing
            Try
                Dim objMaestraDAL As New CLS_MAESTRA
                With objMaestraDAL
                    .ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                End With
                Dim HeaderTableName As String = objMaestraDAL.GetHeaderTableName(BookName)
                Dim FoliosRenovacionesDAL = New CLS_FacturasFijasDAL
                dtFacts = FoliosRenovacionesDAL.GetFacturasFijas(Filter, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw New Exception($"GetFacturasFijas: {ex.Message}")
            End Try
            Return dtFacts
        End Function
        ''' <summary>
        ''' Always returns the DAL's value for the given id. The initial 0 is never returned by
        ''' itself, because a failure throws instead of falling through.
        ''' </summary>
        Public Function GeneratePedido(ByVal IDFacturaFija As Integer) As Integer
            Dim result As Integer = 0
            Try
                Dim FoliosRenovacionesDAL = New CLS_FacturasFijasDAL
                result = FoliosRenovacionesDAL.GeneratePedido(IDFacturaFija, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw New Exception($"GeneratePedido: {ex.Message}")
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Shared, so it needs no instance. The template is saved only when GetEmailTemplate
        ''' returns Nothing; an existing template, edited or not, is left untouched.
        ''' </summary>
        Public Shared Sub VerifyMailTemplates()
            Try
                Dim dalEmailTemplate As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_EmailTemplate
                Dim emailTemplateName As String = "FacturaFijaRenovacion"
                Dim tpl As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo = dalEmailTemplate.GetEmailTemplate(emailTemplateName)

                If tpl Is Nothing Then
                    ' The sender comes from the SMTP login in the client configuration. The
                    ' display name uses the company's RazonSocial, or a placeholder text when no
                    ' company info is returned.
                    Dim estuderconfig = (New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration).GetConfig
                    Dim finfo = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL).GetCompaniaInfo
                    Dim razonSocial = "Agregar Razón Social..."
                    If Not (finfo Is Nothing) Then
                        razonSocial = finfo.RazonSocial
                    End If

                    ' The body ends up as three lines, each closed by AppendLine: placeholder
                    ' text, then the @TablaDeConceptos and @BotonesDePreguntas tokens, each on its
                    ' own line.
                    tpl = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_EmailTemplateInfo With
                      {
                        .Name = emailTemplateName,
                        .EmailSender = estuderconfig.SmtpLogin,
                        .DisplayName = razonSocial,
                        .Subject = "Renovación de servicio",
                        .Body = New System.Text.StringBuilder() _
                        .AppendLine("Texto a reemplazar...") _
                        .AppendLine("@TablaDeConceptos") _
                        .AppendLine("@BotonesDePreguntas") _
                        .ToString
                      }

                    dalEmailTemplate.Save(tpl)
                End If
            Catch ex As Exception
                Throw New Exception($"VerifyMailTemplates: {ex.Message}")
            End Try
        End Sub
    End Class
End Namespace
