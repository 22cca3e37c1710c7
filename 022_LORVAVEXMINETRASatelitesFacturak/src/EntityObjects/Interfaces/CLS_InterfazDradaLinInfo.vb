' Lists setting keys that mostly match their constant names, except Sucursal, whose key is
' SucursalId.
Namespace EntityObjects.Interfaces


Public Class CLS_InterfazDradaLinInfo

    ''' <summary>
    ''' All entries except StoreProcedure also appear in CLS_XMLAlleTixExInfo.FieldName.
    ''' </summary>
    Public Class FieldName
        Public Const CondicionesPago = "CondicionesPago"
        Public Const MetodoPago = "MetodoPago"
        Public Const FormaPago = "FormaPago"
        Public Const Serie = "Serie"
        Public Const ISHPorciento = "ISHPorciento"
        Public Const Paridad = "Paridad"
        Public Const Sucursal = "SucursalId"
        Public Const StoreProcedure = "StoreProcedure"
    End Class

End Class
End Namespace
