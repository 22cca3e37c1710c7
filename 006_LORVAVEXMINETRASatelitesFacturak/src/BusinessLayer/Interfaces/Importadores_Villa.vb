' Declares an exception type that carries only a message, and a class that implements
' IFacturakGenericSQLInterfase so its instances can be used wherever that interface is expected.
Imports System.Xml.Serialization
Imports CFDLib
Imports CFDLibSerializer

Imports MINETRA.CFDICommon
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Namespace BusinessLayer.Interfaces

Public Class XSLTException2 : Inherits Exception
    Public Sub New(ByVal Message As String)
        ' The text is handed to the base Exception and becomes its Message; no inner exception or
        ' extra data is kept.
        MyBase.New(Message)
    End Sub
End Class

End Namespace

Namespace BusinessLayer.Interfaces.Zalrevik
Public Class CLS_InterfaseZalrevikBAL
    Implements IFacturakGenericSQLInterfase
    Public Sub ProcessFacturas() Implements IFacturakGenericSQLInterfase.ProcessFacturas
    End Sub

    Public Sub ProcessFacturasMultiEmpresa() Implements IFacturakGenericSQLInterfase.ProcessFacturasMultiEmpresa

    End Sub
End Class
End Namespace
