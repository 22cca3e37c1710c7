Namespace EntityObjects
''' <summary>
''' Retention periodicity catalogue entry. Fieldname gives the column name for each property.
''' </summary>
Public Class CLS_CFDIPeriodicidadRetencionInfo
    ''' <summary>
    ''' Id del CFDI Periodicidad Retencion
    ''' </summary>
    Public Property Id As Integer

    ''' <summary>
    ''' Clave del CFDI Periodicidad Retencion
    ''' </summary>
    Public Property Clave As String

    ''' <summary>
    ''' Descripcion del CFDI Periodicidad Retencion
    ''' </summary>
    Public Property Descripcion As String

    Public Class Fieldname
        ''' <summary>
        ''' Id is read from the NUM_DOC column, not from a column named Id.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const Clave As String = "Clave"
        Public Const Descripcion As String = "Descripcion"
    End Class
End Class
End Namespace
