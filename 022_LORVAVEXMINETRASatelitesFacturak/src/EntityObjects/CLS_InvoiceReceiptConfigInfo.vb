' Holds the input, processed and error folder paths for one configuration record keyed by Id.
' FieldName maps them to columns, with ProcessedPath giving "ProcessedDirectory" and Id giving
' "NUM_DOC".
Namespace EntityObjects


    Public Class CLS_InvoiceReceiptConfigInfo

#Region " Constants "

        Public Class FieldName

            Public Const Id As String = "NUM_DOC"
            Public Const InputDirectory As String = "InputDirectory"
            Public Const ProcessedPath As String = "ProcessedDirectory"
            Public Const ErrorDirectory As String = "ErrorDirectory"

        End Class

#End Region

        Public Property Id As Integer
        Public Property InputDirectory As String = ""
        Public Property ProcessedDirectory As String = ""
        Public Property ErrorDirectory As String = ""


    End Class

End Namespace
