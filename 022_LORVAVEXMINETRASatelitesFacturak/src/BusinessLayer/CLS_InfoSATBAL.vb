Namespace BusinessLayer
    ''' <summary>
    ''' The SAT information of the module. The set-up (CLS_eFacturacion.GetDefaultBookStruct) only
    ''' creates it; it declares no book of its own.
    ''' </summary>
    Public Class CLS_InfoSATBAL
    End Class
End Namespace
