' Groups string constants naming the tables and fields of a document's XML data. XMLTableNames
' lists five table names, and the Receptor, Domicilio, Encabezado and Cuerpo tables each get a
' nested class of field names. Impuesto has a table name but no field class here. FieldName holds
' further names that belong to none of these tables. The strings often differ from the constant
' names in spelling or case, so callers should use the constants rather than retype the
' identifiers.
Namespace EntityObjects.Interfaces
Public Class CLS_XMLQRInfo

    Public Class XMLTableNames
        Public Const ReceptorTable As String = "Receptor"
        Public Const DomicilioTable As String = "Domicilio"
        Public Const EncabezadoTable As String = "Encabezado"
        Public Const CuerpoTable As String = "Cuerpo"
        Public Const ImpuestoTable As String = "Impuesto"
    End Class

    ''' <summary>
    ''' Case is mixed within this table: RFC and IdExterno are capitalised, while Nombre is the
    ''' lowercase "nombre".
    ''' </summary>
    Public Class ReceptorFieldName
        Public Const RFC As String = "RFC"
        Public Const Nombre As String = "nombre"
        Public Const IdExterno As String = "IdExterno"
    End Class

    ''' <summary>
    ''' Every value here is camel case starting in lowercase, for example CodigoPostal is
    ''' "codigoPostal".
    ''' </summary>
    Public Class DomicilioFieldName
        Public Const Calle As String = "calle"
        Public Const NoExterior As String = "noExterior"
        Public Const Colonia As String = "colonia"
        Public Const Localidad As String = "localidad"
        Public Const Municipio As String = "municipio"
        Public Const Estado As String = "estado"
        Public Const Pais As String = "pais"
        Public Const CodigoPostal As String = "codigoPostal"
    End Class

    ''' <summary>
    ''' Several values differ from their constant names: IVA is "Iva", and the two local-tax totals
    ''' are "TotaldeRetencionesImpLoc" and "TotaldeTrasladosImpLoc".
    ''' </summary>
    Public Class EncabezadoFieldName
        Public Const TextoLibre1 As String = "TextoLibre1"
        Public Const TextoLibre2 As String = "TextoLibre2"
        Public Const TextoLibre3 As String = "TextoLibre3"
        Public Const NombreCompleto As String = "NombreCompleto"
        Public Const TipoDocumento As String = "TipoDocumento"
        Public Const SubTotal As String = "SubTotal"
        Public Const Total As String = "Total"
        Public Const SubTotalExentoIVA As String = "SubTotalExentoIVA"
        Public Const IVA As String = "Iva"
        Public Const TotalImpuestoLocalesRetenidos As String = "TotaldeRetencionesImpLoc"
        Public Const TotalImpuestoLocalesTraslados As String = "TotaldeTrasladosImpLoc"
        Public Const IVAPCT As String = "IVAPCT"
        Public Const FolioReferencia As String = "FolioReferencia"
        Public Const Moneda As String = "Moneda"
    End Class

    Public Class CuerpoFieldName
        Public Const Concepto As String = "Concepto"
        Public Const Cantidad As String = "Cantidad"
        Public Const PUnitario As String = "PUnitario"
        Public Const Importe As String = "Importe"
    End Class

    ''' <summary>
    ''' Sucursal maps to "SucursalId", and IVAPorciento is a separate name from
    ''' EncabezadoFieldName.IVAPCT.
    ''' </summary>
    Public Class FieldName
        Public Const CondicionesPago As String = "CondicionesPago"
        Public Const MetodoPago As String = "MetodoPago"
        Public Const FormaPago As String = "FormaPago"
        Public Const Serie As String = "Serie"
        Public Const ISHPorciento As String = "ISHPorciento"
        Public Const Paridad As String = "Paridad"
        Public Const Sucursal As String = "SucursalId"
        Public Const IVAPorciento As String = "IVAPorciento"

    End Class

End Class
End Namespace
