' Defines three small catalogue entry classes, each keyed by a string Clave with a Descripcion,
' and CLS_SATTipoPercepcionInfo also carries an AgrupadorSAT string. Each class nests a FieldName
' class, singular unlike FieldNames in the other entity files, and its constants equal the
' property names exactly. None of the classes has a constructor, method or validation, so every
' property is Nothing until it is set.
Namespace EntityObjects
    Public Class CLS_SATTipoPercepcionInfo


#Region "Miembros"

#End Region
#Region "Propiedades"
        Public Property Clave As String
        Public Property Descripcion As String
        Public Property AgrupadorSAT As String
        Public Class FieldName
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const AgrupadorSAT As String = "AgrupadorSAT"
        End Class
#End Region
#Region "Constructores"

#End Region
#Region "Métodos"

#End Region
#Region "Operaciones XML"

#End Region
    End Class

    Public Class CLS_SATTipoRegimenInfo


#Region "Miembros"
#End Region
#Region "Propiedades"
        Public Property Clave As String
        Public Property Descripcion As String
        Public Class FieldName
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class
#End Region
#Region "Constructores"

#End Region
#Region "Métodos"

#End Region
#Region "Operaciones XML"

#End Region
    End Class

    Public Class CLS_SATRiesgoPuestoInfo


#Region "Miembros"

#End Region
#Region "Propiedades"
        Public Property Clave As String
        Public Property Descripcion As String
        Public Class FieldName
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class
#End Region
#Region "Constructores"

#End Region
#Region "Métodos"

#End Region
#Region "Operaciones XML"

#End Region
    End Class
End Namespace
