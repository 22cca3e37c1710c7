''' <summary>
''' Declares a class with no members, so it holds no state and does no work.
''' </summary>
Public Class CLS_AddendaMabeDAO

End Class
