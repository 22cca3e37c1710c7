' Plain data holders for catalogue records: each class exposes only String properties and carries
' a nested FieldName class of constants naming the string key for each property. No class contains
' behaviour. Filling, validating and converting the values is left entirely to the code that uses
' them. In every FieldName class but one, each constant's value equals the name of the property it
' stands for. CLS_CFDIMonedaInfo additionally repeats its three names as DB_ constants on the
' outer class.
Namespace EntityObjects

    ''' <summary>Información CLS_CFDIMoneda</summary>
    Public Class CLS_CFDIMonedaInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        ''' <summary>
        ''' Free text. Nothing here limits its length or content, and Nothing is accepted as well as
        ''' an empty string.
        ''' </summary>
        Public Property Descripcion As String

        ''' <summary>
        ''' Kept as String even though the name suggests a count, so any numeric use needs a parse
        ''' by the caller. A blank or non-numeric value passes through this class unchanged.
        ''' </summary>
        Public Property Decimales As String

        ''' <summary>
        ''' Const members are compile-time values, so reading FieldName.Clave never creates an
        ''' instance of either class. Referencing the constant instead of retyping "Clave" keeps
        ''' every user on the same spelling.
        ''' </summary>
        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const Decimales As String = "Decimales"
        End Class

        ''' <summary>The same column names under the names the catalogue DAL reads them by.</summary>
        Public Const DB_CVE_KEY As String = FieldName.Clave, DB_DESC_KEY As String = FieldName.Descripcion, DB_Decimales_Key As String = FieldName.Decimales

    End Class

    ''' <summary>Información CLS_CFDIPais</summary>
    Public Class CLS_CFDIPaisInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' Stored as plain text. This class neither interprets nor applies the format to any postal
        ''' code.
        ''' </summary>
        Public Property FormatoCP As String

        Public Property FormatoIdentidadTributaria As String

        ''' <summary>
        ''' Held as text only. No check is run against FormatoIdentidadTributaria or any other value
        ''' here.
        ''' </summary>
        Public Property ValidacionIdentidadTributaria As String

        Public Property Agrupaciones As String

        ''' <summary>
        ''' The six constants match the six properties one for one and by identical spelling.
        ''' </summary>
        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const FormatoCP As String = "FormatoCP"
            Public Const FormatoIdentidadTributaria As String = "FormatoIdentidadTributaria"
            Public Const ValidacionIdentidadTributaria As String = "ValidacionIdentidadTributaria"
            Public Const Agrupaciones As String = "Agrupaciones"
        End Class

    End Class

    ''' <summary>Información CLS_CFDIRegimenFiscal</summary>
    Public Class CLS_CFDIRegimenFiscalInfo

        ''' <summary>Identificador del registro.</summary> 
        Public Property Id As String

        ''' <summary>Código.</summary> 
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' Fisica and Moral are Strings rather than Booleans. Whatever text the source holds is
        ''' kept as is, so comparisons must match that exact text.
        ''' </summary>
        Public Property Fisica As String

        Public Property Moral As String

        ''' <summary>
        ''' This is the only FieldName class whose constants do not all equal their member names.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' The Id property maps to "NUM_DOC", not "Id". Code that derived key names from
            ''' property names would look up "Id" here and miss the value.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const Fisica As String = "Fisica"
            Public Const Moral As String = "Moral"
        End Class

    End Class

    ''' <summary>Información CLS_CFDITipoComprobante</summary>
    Public Class CLS_CFDITipoComprobanteInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Descripcion As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class
    End Class

    ''' <summary>Información CLS_CFDITipoFactor</summary>
    Public Class CLS_CFDITipoFactorInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        ''' <summary>
        ''' The only catalogue class here with a single property. Its FieldName therefore has just
        ''' the one constant.
        ''' </summary>
        Public Class FieldName

            Public Const Clave As String = "Clave"
        End Class

    End Class

    ''' <summary>Información CLS_CFDITipoRelacion</summary>
    Public Class CLS_CFDITipoRelacionInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Descripcion As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

    End Class

    ''' <summary>Información CLS_CFDIUsoCfdi</summary>
    Public Class CLS_CFDIUsoCfdiInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' Same Fisica/Moral pair and the same key strings as CLS_CFDIRegimenFiscalInfo, but
        ''' without an Id, so a shared helper for both must skip Id for this class.
        ''' </summary>
        Public Property Fisica As String

        Public Property Moral As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const Fisica As String = "Fisica"
            Public Const Moral As String = "Moral"
        End Class

    End Class

    ''' <summary>Información CLS_CFDIClaveProdServ</summary>
    Public Class CLS_CFDIClaveProdServInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' Same name and key string as the property on CLS_CFDICodigoPostalInfo. Both classes
        ''' resolve to "EstimuloFranjaFronteriza".
        ''' </summary>
        Public Property EstimuloFranjaFronteriza As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const EstimuloFranjaFronteriza As String = "EstimuloFranjaFronteriza"
        End Class

    End Class

    ''' <summary>Información CLS_CFDIClaveUnidad</summary>
    Public Class CLS_CFDIClaveUnidadInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        ''' <summary>
        ''' Nombre and Descripcion are separate fields with separate keys. One is not derived from
        ''' the other.
        ''' </summary>
        Public Property Nombre As String

        Public Property Descripcion As String

        Public Property Simbolo As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const Simbolo As String = "Simbolo"
        End Class

    End Class

    ''' <summary>Información CLS_CFDIFormaPago</summary>
    Public Class CLS_CFDIFormaPagoInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Descripcion As String

        ''' <summary>
        ''' Text, not Boolean. Any yes/no reading of it depends on the stored text.
        ''' </summary>
        Public Property Bancarizado As String

        ''' <summary>
        ''' Pattern text only. It is never applied to an account number in this class.
        ''' </summary>
        Public Property PatronCuentaOrdenante As String

        Public Property PatronCuentaBeneficiaria As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const Bancarizado As String = "Bancarizado"
            Public Const PatronCuentaOrdenante As String = "PatronCuentaOrdenante"
            Public Const PatronCuentaBeneficiaria As String = "PatronCuentaBeneficiaria"
        End Class

    End Class

    ''' <summary>Información CLS_CFDINumPedimentoAduana</summary>
    Public Class CLS_CFDINumPedimentoAduanaInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        Public Property Patente As String

        ''' <summary>
        ''' Ejercicio and Cantidad are Strings, so sorting or summing them compares characters
        ''' unless converted first. For example, "9" sorts after "10".
        ''' </summary>
        Public Property Ejercicio As String

        Public Property Cantidad As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const Patente As String = "Patente"
            Public Const Ejercicio As String = "Ejercicio"
            Public Const Cantidad As String = "Cantidad"
        End Class

    End Class

    ''' <summary>Información CLS_CFDIPatenteAduanal</summary>
    Public Class CLS_CFDIPatenteAduanalInfo

        ''' <summary>Código.</summary>
        Public Property Clave As String

        ''' <summary>
        ''' Both validity bounds are Strings with no date parsing. Range checks done directly on
        ''' them are text comparisons, which match date order only if every value uses the same
        ''' zero-padded, year-first layout.
        ''' </summary>
        Public Property InicioVigencia As String

        Public Property FinVigencia As String

        Public Class FieldName

            Public Const Clave As String = "Clave"
            Public Const InicioVigencia As String = "InicioVigencia"
            Public Const FinVigencia As String = "FinVigencia"
        End Class

    End Class

    ''' <summary>Información CLS_CFDICodigoPostal</summary>
    Public Class CLS_CFDICodigoPostalInfo

        ''' <summary>
        ''' Unlike the other catalogue classes, this one has no Clave property. CodigoPostal is its
        ''' first field.
        ''' </summary>
        Public Property CodigoPostal As String

        Public Property Estado As String

        Public Property Municipio As String

        Public Property Localidad As String

        Public Property EstimuloFranjaFronteriza As String

        Public Class FieldName

            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Estado As String = "Estado"
            Public Const Municipio As String = "Municipio"
            Public Const Localidad As String = "Localidad"
            Public Const EstimuloFranjaFronteriza As String = "EstimuloFranjaFronteriza"
        End Class

    End Class

    ''' <summary>Información CLS_CFDICodigoPostal2</summary>
    Public Class CLS_CFDICodigoPostal2Info

        ''' <summary>
        ''' Identical to CLS_CFDICodigoPostalInfo except that EstimuloFranjaFronteriza is absent.
        ''' The four shared keys have the same strings in both, so either class can be filled using
        ''' the same names.
        ''' </summary>
        Public Property CodigoPostal As String

        Public Property Estado As String

        Public Property Municipio As String

        Public Property Localidad As String

        Public Class FieldName

            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Estado As String = "Estado"
            Public Const Municipio As String = "Municipio"
            Public Const Localidad As String = "Localidad"
        End Class

    End Class

    ''' <summary>Infomación CLS_SATBancosInfo</summary>
    Public Class CLS_SATBancosInfo

        ''' <summary>Clave</summary>
        Public Property Clave As String

        ''' <summary>Descripcion</summary>
        Public Property Descripcion As String

        ''' <summary>Razón Social</summary>
        Public Property RazonSocial As String

        ''' <summary>
        ''' Three constants for the three properties, each spelled as its property.
        ''' </summary>
        Public Class FieldName
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const RazonSocial As String = "RazonSocial"
        End Class

    End Class

    ''' <summary>Información CLS_SATEstadosInfo</summary>
    Public Class CLS_SATEstadosInfo

        ''' <summary>Clave</summary>
        Public Property Clave As String

        ''' <summary>Pais</summary>
        Public Property Pais As String

        ''' <summary>Estado</summary>
        Public Property Estado As String

        Public Class FieldName
            Public Const Clave As String = "Clave"
            ''' <summary>
            ''' Pais sits alongside Clave and Estado as a separate key. Nothing here links it to
            ''' CLS_CFDIPaisInfo.
            ''' </summary>
            Public Const Pais As String = "Pais"
            Public Const Estado As String = "Estado"
        End Class

    End Class

    ''' <summary>Información CLS_SATOrigenRecursoInfo</summary>
    Public Class CLS_SATOrigenRecursoInfo

        ''' <summary>Clave</summary>
        Public Property Clave As String

        ''' <summary>Descripcion</summary>
        Public Property Descripcion As String

        ''' <summary>
        ''' Same two keys, with the same values, as CLS_CFDITipoComprobanteInfo and
        ''' CLS_SATPeriodicidadPagoInfo.
        ''' </summary>
        Public Class FieldName
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

    End Class

    ''' <summary>Información CLS_SATPeriodicidadPago</summary>
    Public Class CLS_SATPeriodicidadPagoInfo

        ''' <summary>Clave</summary>
        Public Property Clave As String

        ''' <summary>Descripcion</summary>
        Public Property Descripcion As String

        ''' <summary>
        ''' Clave and Descripcion only. Like every property in this file, values stay untyped text
        ''' until a caller converts them.
        ''' </summary>
        Public Class FieldName
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

    End Class

End Namespace
