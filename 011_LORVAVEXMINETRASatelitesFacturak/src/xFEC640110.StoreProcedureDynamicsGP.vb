' Opens a modal eBook editor for one of two configuration records: the stored-procedure interface
' settings or the server connection. Each routine passes its business-layer class's book
' structure, built from the assembly name resource, to VerifyBookStruct. It then looks up the book
' id by a fixed name, takes the document id from the business layer and shows a single-document
' editor. Any exception ends in a message box.
Partial Public Class xFEC640110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Event Procedures "

    Private Sub PerformStoreProcedureConfigForm()
        Try
            Dim _busLayer As New BusinessLayer.Interfaces.CLS_InterfazStoreProcedureBAL
            Dim _book As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim _successful As Boolean
            _book.VerifyBookStruct(BusinessLayer.Interfaces.CLS_InterfazStoreProcedureBAL.GetBookStructure(My.Resources.AssemblyName), _successful)

            Using _form As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With _form
                    .BookId = _book.GetId("InterfazStoreProcCfg")
                    .DocumentNumber = _busLayer.GetDocumentId

                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    ' ShowDialog blocks until the user closes the editor, and the Using block then
                    ' disposes the form.
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            ' Prefixing the routine name tells the user which of the two editors failed, whether
            ' in verification, lookup or display; nothing is rethrown.
            MessageBox.Show(String.Format("PerformStoreProcedureConfigForm: {0}", ex.Message))
        End Try
    End Sub

    Private Sub PerformMsDynamicsGPConnectionConfigForm()
        Try

            Dim _busLayer As New BusinessLayer.Interfaces.CLS_InterfazMsDynamicsGPBAL
            Dim _book As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim _successful As Boolean
            _book.VerifyBookStruct(BusinessLayer.Interfaces.CLS_InterfazMsDynamicsGPBAL.GetBookStructure(My.Resources.AssemblyName), _successful)

            Using _form As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                With _form
                    .BookId = _book.GetId("Conexion Servidor")
                    .DocumentNumber = _busLayer.GetDocumentId

                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    ' Same modal flow as the stored-procedure editor, but the book is found by its
                    ' own name and the document id comes from its own business layer.
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("PerformMsDynamicsGPConnectionConfigForm: {0}", ex.Message))
        End Try
    End Sub

    Private Sub xFEC640110_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#End Region

End Class
