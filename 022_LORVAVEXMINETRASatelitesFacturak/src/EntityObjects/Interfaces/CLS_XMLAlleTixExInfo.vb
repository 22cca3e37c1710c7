' Names the tables of a multi-table document and, in one class per table, their columns, plus in
' FieldName the setting keys this interface shares with CLS_InterfazDradaLinInfo. Many constants
' are named differently from the text they hold, so code should refer to the constant rather than
' the literal it seems to stand for.
Namespace EntityObjects.Interfaces
Public Class CLS_XMLAlleTixExInfo

    Public Class XMLTableNames
        Public Const ReceptorTable = "Receptor"
        Public Const DomicilioTable = "Domicilio"
        Public Const EncabezadoTable = "Encabezado"
        ''' <summary>
        ''' CuerpoTable holds Recibo and TransaccionesTable holds ReciboTF, so these constant names
        ''' do not match the table text.
        ''' </summary>
        Public Const CuerpoTable = "Recibo"
        Public Const ImpuestoTable = "Impuesto"
        Public Const TransaccionesTable = "ReciboTF"
    End Class

    Public Class ReceptorFieldName
        Public Const RFC = "RFC"
        ''' <summary>
        ''' Casing is mixed: RFC and IdExterno are capitalised but nombre is not, and most Domicilio
        ''' columns are lower-case too.
        ''' </summary>
        Public Const Nombre = "nombre"
        Public Const IdExterno = "IdExterno"
    End Class


    Public Class DomicilioFieldName
        Public Const Calle = "calle"
        Public Const Colonia = "colonia"
        Public Const Localidad = "localidad"
        Public Const Municipio = "municipio"
        Public Const Ciudad = "ciudad"
        Public Const Estado = "estado"
        Public Const Pais = "pais"
        Public Const CodigoPostal = "codigoPostal"
        Public Const Email = "email"
        Public Const EmailHuesped = "MailHuesped"
        Public Const FolioReferencia = "FolioReferencia"
        ''' <summary>
        ''' TextoLibre1 to 3 hold Cuarto, CheckIn and CheckOut, and EmailHuesped holds MailHuesped.
        ''' </summary>
        Public Const TextoLibre1 = "Cuarto"
        Public Const TextoLibre2 = "CheckIn"
        Public Const TextoLibre3 = "CheckOut"
        Public Const Huesped = "Huesped"
    End Class


    Public Class EncabezadoFieldName
        Public Const SubTotal = "SubTotal"
        Public Const Total = "Total"
        ''' <summary>
        ''' SubTotalExentoIVA reads the column Exento, and IVA reads Iva.
        ''' </summary>
        Public Const SubTotalExentoIVA = "Exento"
        Public Const IVA = "Iva"
        Public Const IVAPCT = "IVAPCT"
        Public Const Moneda = "Moneda"
    End Class

    Public Class CuerpoFieldName
        ''' <summary>
        ''' Concepto holds Descripcion here, while TransaccionFieldName.Concepto holds Concepto.
        ''' </summary>
        Public Const Concepto = "Descripcion"
        Public Const Debito = "Debito"
        Public Const Credito = "Credito"
        Public Const Tarjeta = "Tarjeta"
        Public Const TrxCode = "TrxCode"
        Public Const TrxCodeType = "TrxCodeType"
        Public Const Referencia = "Referencia"
        Public Const NetAmount = "NetAmount"
        Public Const TotalInclusiveTax = "TotalInclusiveTax"
    End Class

    Public Class TransaccionFieldName
        Public Const Codigo = "Codigo"
        Public Const Concepto = "Concepto"
        Public Const Cantidad = "Cantidad"
        ''' <summary>
        ''' PrecioUnitario holds the shortened column name PUnitario.
        ''' </summary>
        Public Const PrecioUnitario = "PUnitario"
        Public Const Importe = "Importe"
        Public Const Grupo = "Grupo"
        Public Const SubGrupo = "SubGrupo"
    End Class

    Public Class FieldName
        Public Const CondicionesPago = "CondicionesPago"
        Public Const MetodoPago = "MetodoPago"
        Public Const FormaPago = "FormaPago"
        Public Const Serie = "Serie"
        Public Const ISHPorciento = "ISHPorciento"
        Public Const Paridad = "Paridad"
        Public Const Sucursal = "SucursalId"

        ''' <summary>
        ''' EsEditable and UnidadMedida are the only entries not shared with
        ''' CLS_InterfazDradaLinInfo.FieldName.
        ''' </summary>
        Public Const EsEditable = "EsEditable"
        Public Const UnidadMedida = "UnidadMedida"

    End Class

End Class
End Namespace
