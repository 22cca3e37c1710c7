' Holds one right-of-way catalog entry: a key, the right-of-way value, its from and to points, who
' grants or receives it, the concessionaire and validity dates, with FieldName giving the field
' name for each property.
Imports CartaPorteCore.CFDI_33

Namespace EntityObjects.Catalogos
    Public Class CLS_DerechosDePaso_Info
        Public Property Id As Integer
        Public Property Clave As String
        ''' <summary>
        ''' Unlike the sibling catalog entries there is no Descripcion; DerechoPaso carries the
        ''' descriptive text.
        ''' </summary>
        Public Property DerechoPaso As String
        ''' <summary>
        ''' Entre and Hasta are plain strings, so no ordering or range between them is enforced
        ''' here.
        ''' </summary>
        Public Property Entre As String
        Public Property Hasta As String
        Public Property OtorgaRecibe As String
        Public Property Concesionario As String
        Public Property InicioVigencia As Date
        Public Property FinVigencia As Date


#Region "Nombre de campos"
        ''' <summary>
        ''' Id pairs with NUM_DOC; OtorgaRecibe pairs with OTORGA_RECIBE, splitting the name at its
        ''' capital letter.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave = "CLAVE"
            Public Const DerechoPaso As String = "DERECHO_PASO"
            Public Const Entre As String = "ENTRE"
            Public Const Hasta As String = "HASTA"
            Public Const OtorgaRecibe As String = "OTORGA_RECIBE"
            Public Const Concesionario As String = "CONCESIONARIO"
            Public Const InicioVigencia As String = "INICIO_VIGENCIA"
            Public Const FinVigencia As String = "FIN_VIGENCIA"
        End Class
#End Region

    End Class
End Namespace
