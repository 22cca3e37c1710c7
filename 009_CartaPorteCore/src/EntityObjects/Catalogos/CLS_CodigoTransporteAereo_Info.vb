' Holds one air-carrier catalog entry: a code, nationality, airline name, a designator and a
' validity window. FieldName pairs each property with its upper-case name string, with Id paired
' to NUM_DOC.
Namespace EntityObjects.Catalogos
    Public Class CLS_CodigoTransporteAereo_Info
        Public Property Id As Integer
        Public Property Clave As String
        Public Property Nacionalidad As String
        Public Property NombreAerolinea As String
        Public Property DesignadorOACI As String
        Public Property InicioVigencia As DateTime
        Public Property FinVigencia As DateTime

        Public Class FieldName
            Public Const Id = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const Nacionalidad = "NACIONALIDAD"
            Public Const NombreAerolinea = "NOMBRE_AEROLINEA"
            Public Const DesignadorOACI = "DESIGNADOR_OACI"
            Public Const InicioVigencia = "INICIO_VIGENCIA"
            Public Const FinVigencia = "FIN_VIGENCIA"
        End Class

    End Class

End Namespace
