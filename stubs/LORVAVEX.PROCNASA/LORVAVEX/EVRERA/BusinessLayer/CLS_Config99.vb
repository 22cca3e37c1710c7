' Stand-in for the maker's LORVAVEX.EVRERA.BusinessLayer.CLS_Config99: the PROCNASA one under the EVRERA name.
Namespace LORVAVEX.EVRERA.BusinessLayer
    Public Class CLS_Config99
        Inherits PROCNASA.BusinessLayer.CLS_Config99
        Public Sub New()
        End Sub
        Public Sub New(Name As String)
            MyBase.New(Name)
        End Sub
        Public Sub New(Name As String, Path As String)
            MyBase.New(Name, Path)
        End Sub
    End Class
End Namespace
