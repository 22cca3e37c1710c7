' Groups a document number with its list of identification guides, each carrying a number,
' description and weight, and supplies the column names for header and detail rows. Cloning copies
' the header and clones each guide into a new list, so the copy's guides can be edited without
' touching the original's.
Namespace EntityObjects
Public Class CLS_CartaPorteGuiaIdentificacion_Info
    Implements ICloneable

    Public Property Id As Integer 'HDR_NumDoc
    Public Property GuiasIdentificacion As List(Of CLS_GuiaIdentificacion_Info)

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"

        Public Class Details
            Public Const Id As String = "idDet"
            Public Const NumeroGuiaIdentificacion As String = "NumeroGuiaIdentificacion"
            Public Const Descripcion As String = "Descripcion"
            Public Const Peso As String = "Peso"
        End Class
    End Class

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim l_Instance As CLS_CartaPorteGuiaIdentificacion_Info = CType(Me.MemberwiseClone(), CLS_CartaPorteGuiaIdentificacion_Info)

        ' A Nothing list stays Nothing in the copy rather than becoming an empty list.
        If Not l_Instance.GuiasIdentificacion Is Nothing Then
            l_Instance.GuiasIdentificacion = (From x In l_Instance.GuiasIdentificacion Select CType(x.Clone(), CLS_GuiaIdentificacion_Info)).ToList()
        End If
        Return l_Instance
    End Function

    Public Class CLS_GuiaIdentificacion_Info
        Implements ICloneable

        Public Property Id As Integer 'idDet
        Public Property NumeroGuiaIdentificacion As String 'NumeroGuiaIdentificacion
        Public Property Descripcion As String 'Descripcion
        Public Property Peso As Decimal 'Peso

        Public Function Clone() As Object Implements ICloneable.Clone
            ' A member-wise copy is enough because every property is an Integer, String or
            ' Decimal, and strings are immutable.
            Return Me.MemberwiseClone()
        End Function

    End Class
End Class
End Namespace
