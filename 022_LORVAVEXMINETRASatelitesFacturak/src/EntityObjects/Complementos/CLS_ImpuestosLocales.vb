Namespace EntityObjects.Complementos

    ''' <summary>
    ''' Objeto que contiene la información de la entidad tbCFDComplementosImpuestosLocales
    ''' </summary>
    Public Class CLS_ImpuestosLocalesInfo

        ''' <summary>
        ''' Id is stored under the column "Num_Doc", not "Id"; see FieldNames.Id.
        ''' </summary>
        Public Property Id As Integer
        Public Property IdComprobante As Integer
        Public Property IdgMaestra As Integer
        Public Property Version As String
        ''' <summary>
        ''' Both totals are kept as text. This class does no parsing or rounding, and does not check
        ''' them against the sums of the retention and transfer lists.
        ''' </summary>
        Public Property TotaldeRetenciones As String
        Public Property TotaldeTraslados As String
        ''' <summary>
        ''' There is no constructor, so both lists start as Nothing; assign a list before calling
        ''' Add.
        ''' </summary>
        Public Property RetencionesLocales As List(Of CLS_RetencionesLocalesInfo)
        Public Property TrasladoLocales As List(Of CLS_TrasladosLocalesInfo)

        ''' <summary>
        ''' Llaves que apoyan el acceso a los datos.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' Spelled "Num_Doc" here and in the two classes below, while the other complement
            ''' classes use "NUM_DOC".
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const IdComprobante As String = "IdComprobante"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const Version As String = "Version"
            Public Const TotaldeRetenciones As String = "TotaldeRetenciones"
            Public Const TotaldeTraslados As String = "TotaldeTraslados"
        End Class
    End Class

    ''' <summary>
    ''' Objeto que contiene la información de la entidad tbCFDComplementosImpuestosLocalesRetenidos
    ''' </summary>
    Public Class CLS_RetencionesLocalesInfo

        Public Property Id As Integer
        Public Property IdComprobante As Integer
        Public Property IdgMaestra As Integer
        Public Property IdImpuestoLocal As Integer
        ''' <summary>
        ''' Tax name, rate and amount are all strings, so any numeric format is whatever the caller
        ''' puts in.
        ''' </summary>
        Public Property ImpLocRetenido As String
        Public Property TasadeRetencion As String
        Public Property Importe As String

        ''' <summary>
        ''' Llaves que apoyan el acceso a los datos.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const IdComprobante As String = "IdComprobante"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const IdImpuestoLocal As String = "IdImpuestoLocal"
            Public Const ImpLocRetenido As String = "ImpLocRetenido"
            Public Const TasadeRetencion As String = "TasadeRetencion"
            Public Const Importe As String = "Importe"
        End Class
    End Class

    ''' <summary>
    ''' Objeto que contiene la información de la entidad tbCFDComplementosImpuestosLocalesTrasladados
    ''' </summary>
    Public Class CLS_TrasladosLocalesInfo

        Public Property Id As Integer
        Public Property IdComprobante As Integer
        Public Property IdgMaestra As Integer
        Public Property IdImpuestoLocal As Integer
        Public Property ImpLocTrasladado As String
        Public Property TasadeTraslado As String
        Public Property Importe As String

        ''' <summary>
        ''' Llaves que apoyan el acceso a los datos.
        ''' </summary>
        Public Class FieldNames
            Public Const Id As String = "Num_Doc"
            Public Const IdComprobante As String = "IdComprobante"
            Public Const IdgMaestra As String = "IdgMaestra"
            Public Const IdImpuestoLocal As String = "IdImpuestoLocal"
            Public Const ImpLocTrasladado As String = "ImpLocTrasladado"
            Public Const TasadeTraslado As String = "TasadeTraslado"
            Public Const Importe As String = "Importe"
        End Class
    End Class

End Namespace
