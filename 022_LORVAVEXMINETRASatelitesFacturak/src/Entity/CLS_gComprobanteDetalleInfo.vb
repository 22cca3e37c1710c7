' Represents one detail line of a document identified by its NUM_DOC header key: quantity, unit
' price, amount, product and unit codes, a line discount, one transferred-tax group, one
' withheld-tax group and a customs number. DataBaseFieldName maps each property to its column
' name. FieldNames exposes the same names as overridable read-only properties, so code can fetch
' them through an instance and a derived class can substitute different columns. The object only
' stores values and computes nothing, so any relation between its amounts must be kept by whoever
' fills it.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace Entity


Public Class CLS_gComprobanteDetalleInfo

    ''' <summary>
    ''' Detail row key, mapped to the IdDet column.
    ''' </summary>
    Private m_Id As Int32

    ''' <summary>
    ''' Key of the parent document, mapped to NUM_DOC; nothing here stops several detail objects
    ''' from sharing one value.
    ''' </summary>
    Private m_ComprobanteId As Int32

    ''' <summary>
    ''' Importe, Cantidad and valorUnitario are Double, while the discount and tax fields are
    ''' Decimal; Visual Basic does arithmetic that mixes them in Double, so rounding can differ from
    ''' a pure Decimal result.
    ''' </summary>
    Private m_Importe As Double

    Private m_Cantidad As Double

    Private m_Descripcion As String

    Private m_NoIdentificacion As String

    Private m_Unidad As String

    Private m_valorUnitario As Double

    ''' <summary>
    ''' Clave is stored apart from ClaveProdServ, and its column is ClaveProducto.
    ''' </summary>
    Private m_Clave As String

    Private m_ClaveProdServ As String

    Private m_ClaveUnidad As String

    ''' <summary>
    ''' Line discount, read from the DescuentoConcepto column.
    ''' </summary>
    Private m_DescuentoC As Decimal

    ''' <summary>
    ''' The Tras_ fields form one tax group: a base, a tax code, a factor type, a rate-or-quota and
    ''' an amount. Only one such group fits in a line object.
    ''' </summary>
    Private m_Tras_Base As Decimal

    Private m_Tras_Impuesto As String

    Private m_Tras_TipoFactor As String

    Private m_Tras_TasaoCuota As Decimal

    Private m_Tras_Importe As Decimal

    ''' <summary>
    ''' Tras_Iva and Tras_IEPS are held apart from Tras_Importe, so a line can carry per-tax amounts
    ''' beside the group's single amount; nothing here keeps them consistent, and setting one does
    ''' not update the others.
    ''' </summary>
    Private m_Tras_Iva As Decimal

    Private m_Tras_IEPS As Decimal

    ''' <summary>
    ''' The Ret_ fields mirror the Tras_ group for a second tax group, again with exactly one entry
    ''' per line.
    ''' </summary>
    Private m_Ret_Base As Decimal

    Private m_Ret_Impuesto As String

    Private m_Ret_TipoFactor As String

    Private m_Ret_TasaoCuota As Decimal

    Private m_Ret_Importe As Decimal

    ''' <summary>
    ''' As a String, any leading zeros or separators are kept exactly as assigned.
    ''' </summary>
    Private m_NumeroPedimento As String

    ''' <summary>
    ''' Assigns nothing, so every numeric field starts at 0 and every string at Nothing; a zero
    ''' therefore cannot be told apart from a value that was never loaded.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Column names as constants. Each must match the table exactly, and several differ from their
    ''' property names, e.g. Clave uses ClaveProducto and Tras_Iva uses IvaTraslado.
    ''' </summary>
    Public Class DataBaseFieldName
        
        Public Const Id As String = "IdDet"
        
        ''' <summary>
        ''' ComprobanteId reads the NUM_DOC column, the same name that other entities here use for
        ''' their own Id.
        ''' </summary>
        Public Const ComprobanteId As String = "NUM_DOC"
        
        Public Const Importe As String = "Importe"
        
        Public Const Cantidad As String = "Cantidad"
        
        Public Const Descripcion As String = "Descripcion"
        
        ''' <summary>
        ''' Lower-camel column names such as noIdentificacion, unidad and valorUnitario must keep
        ''' their casing wherever the lookup is case-sensitive.
        ''' </summary>
        Public Const NoIdentificacion As String = "noIdentificacion"
        
        Public Const Unidad As String = "unidad"
        
        Public Const ValorUnitario As String = "valorUnitario"
        
        Public Const Clave As String = "ClaveProducto"
        
        Public Const ClaveProdServ As String = "ClaveProdServ"
        
        Public Const ClaveUnidad As String = "ClaveUnidad"
        
        Public Const DescuentoC As String = "DescuentoConcepto"

        Public Const Tras_Base As String = "TrasladoBase"

        Public Const Tras_Impuesto As String = "TrasladoImpuesto"

        Public Const Tras_TipoFactor As String = "TrasladoTipoFactor"

        Public Const Tras_TasaoCuota As String = "TrasladoTasaoCuota"

        Public Const Tras_Importe As String = "TrasladoImporte"

        ''' <summary>
        ''' The word order is reversed relative to the property name: IvaTraslado here, and
        ''' IEPSTraslado below.
        ''' </summary>
        Public Const Tras_Iva As String = "IvaTraslado"

        Public Const Tras_IEPS As String = "IEPSTraslado"

        Public Const Ret_Base As String = "RetencionBase"

        Public Const Ret_Impuesto As String = "RetencionImpuesto"

        Public Const Ret_TipoFactor As String = "RetencionTipoFactor"

        Public Const Ret_TasaoCuota As String = "RetencionTasaoCuota"

        Public Const Ret_Importe As String = "RetencionImporte"

        Public Const NumeroPedimento As String = "NumeroPedimento"

    End Class


    ''' <summary>
    ''' Instance-level view of the same column names. Because each property is Overridable, a
    ''' subclass can return another column for one field and inherit the rest. Each getter reads
    ''' DataBaseFieldName, so editing a constant updates both views.
    ''' </summary>
    Public Class FieldNames

        ''' <summary>
        ''' [String] is the same System.String type; the brackets only escape the name.
        ''' </summary>
        Public Overridable ReadOnly Property Id() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Id
            End Get
        End Property

        Public Overridable ReadOnly Property ComprobanteId() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.ComprobanteId
            End Get
        End Property

        Public Overridable ReadOnly Property Importe() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Importe
            End Get
        End Property
        
        Public Overridable ReadOnly Property Cantidad() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Cantidad
            End Get
        End Property
        
        Public Overridable ReadOnly Property Descripcion() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Descripcion
            End Get
        End Property

        Public Overridable ReadOnly Property NoIdentificacion() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.NoIdentificacion
            End Get
        End Property

        Public Overridable ReadOnly Property Unidad() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Unidad
            End Get
        End Property

        Public Overridable ReadOnly Property ValorUnitario() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.ValorUnitario
            End Get
        End Property

        Public Overridable ReadOnly Property Clave() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Clave
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveProdServ() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.ClaveProdServ
            End Get
        End Property

        Public Overridable ReadOnly Property ClaveUnidad() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.ClaveUnidad
            End Get
        End Property

        Public Overridable ReadOnly Property DescuentoC() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.DescuentoC
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Base() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_Base
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Impuesto() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_Impuesto
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_TipoFactor() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_TipoFactor
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_TasaoCuota() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_TasaoCuota
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Importe() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_Importe
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_Iva() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_Iva
            End Get
        End Property

        Public Overridable ReadOnly Property Tras_IEPS() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Tras_IEPS
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_Base() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Ret_Base
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_Impuesto() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Ret_Impuesto
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_TipoFactor() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Ret_TipoFactor
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_TasaoCuota() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Ret_TasaoCuota
            End Get
        End Property

        Public Overridable ReadOnly Property Ret_Importe() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.Ret_Importe
            End Get
        End Property

        Public Overridable ReadOnly Property NumeroPedimento() As [String]
            Get
                Return CLS_gComprobanteDetalleInfo.DataBaseFieldName.NumeroPedimento
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Plain pass-through properties follow. None of them validates, trims or converts its value,
    ''' so a caller may store negative amounts or Nothing strings.
    ''' </summary>
    Public Property Id() As Int32
        Get
            Return m_Id
        End Get
        Set(ByVal value As Int32)
            m_Id = value
        End Set
    End Property

    Public Property ComprobanteId() As Int32
        Get
            Return m_ComprobanteId
        End Get
        Set(ByVal value As Int32)
            m_ComprobanteId = value
        End Set
    End Property

    ''' <summary>
    ''' No code here derives the amount from Cantidad and valorUnitario; e.g. Cantidad 2 and
    ''' valorUnitario 10.5 leave Importe at 0 until it is set.
    ''' </summary>
    Public Property Importe() As Double
        Get
            Return m_Importe
        End Get
        Set(ByVal value As Double)
            m_Importe = value
        End Set
    End Property


    Public Property Cantidad() As Double
        Get
            Return m_Cantidad
        End Get
        Set(ByVal value As Double)
            m_Cantidad = value
        End Set
    End Property

    Public Property Descripcion() As String
        Get
            Return m_Descripcion
        End Get
        Set(ByVal value As String)
            m_Descripcion = value
        End Set
    End Property

    Public Property NoIdentificacion() As String
        Get
            Return m_NoIdentificacion
        End Get
        Set(ByVal value As String)
            m_NoIdentificacion = value
        End Set
    End Property

    Public Property Unidad() As String
        Get
            Return m_Unidad
        End Get
        Set(ByVal value As String)
            m_Unidad = value
        End Set
    End Property

    ''' <summary>
    ''' Starts with a lowercase v, unlike the other properties; reflection-based binding by property
    ''' name may need this exact casing.
    ''' </summary>
    Public Property valorUnitario() As Double
        Get
            Return m_valorUnitario
        End Get
        Set(ByVal value As Double)
            m_valorUnitario = value
        End Set
    End Property

    Public Property Clave() As String
        Get
            Return m_Clave
        End Get
        Set(ByVal value As String)
            m_Clave = value
        End Set
    End Property

    Public Property ClaveProdServ() As String
        Get
            Return m_ClaveProdServ
        End Get
        Set(ByVal value As String)
            m_ClaveProdServ = value
        End Set
    End Property

    Public Property ClaveUnidad() As String
        Get
            Return m_ClaveUnidad
        End Get
        Set(ByVal value As String)
            m_ClaveUnidad = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal, unlike the Double amount fields, so assigning it from Importe needs a conversion
    ''' under strict typing.
    ''' </summary>
    Public Property DescuentoC() As Decimal
        Get
            Return m_DescuentoC
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoC = value
        End Set
    End Property

    Public Property Tras_Base() As Decimal
        Get
            Return m_Tras_Base
        End Get
        Set(ByVal value As Decimal)
            m_Tras_Base = value
        End Set
    End Property

    Public Property Tras_Impuesto() As String
        Get
            Return m_Tras_Impuesto
        End Get
        Set(ByVal value As String)
            m_Tras_Impuesto = value
        End Set
    End Property

    Public Property Tras_TipoFactor() As String
        Get
            Return m_Tras_TipoFactor
        End Get
        Set(ByVal value As String)
            m_Tras_TipoFactor = value
        End Set
    End Property

    Public Property Tras_TasaoCuota() As Decimal
        Get
            Return m_Tras_TasaoCuota
        End Get
        Set(ByVal value As Decimal)
            m_Tras_TasaoCuota = value
        End Set
    End Property

    Public Property Tras_Importe() As Decimal
        Get
            Return m_Tras_Importe
        End Get
        Set(ByVal value As Decimal)
            m_Tras_Importe = value
        End Set
    End Property

    Public Property Tras_Iva() As Decimal
        Get
            Return m_Tras_Iva
        End Get
        Set(ByVal value As Decimal)
            m_Tras_Iva = value
        End Set
    End Property

    Public Property Tras_IEPS() As Decimal
        Get
            Return m_Tras_IEPS
        End Get
        Set(ByVal value As Decimal)
            m_Tras_IEPS = value
        End Set
    End Property

    Public Property Ret_Base() As Decimal
        Get
            Return m_Ret_Base
        End Get
        Set(ByVal value As Decimal)
            m_Ret_Base = value
        End Set
    End Property

    Public Property Ret_Impuesto() As String
        Get
            Return m_Ret_Impuesto
        End Get
        Set(ByVal value As String)
            m_Ret_Impuesto = value
        End Set
    End Property

    Public Property Ret_TipoFactor() As String
        Get
            Return m_Ret_TipoFactor
        End Get
        Set(ByVal value As String)
            m_Ret_TipoFactor = value
        End Set
    End Property

    Public Property Ret_TasaoCuota() As Decimal
        Get
            Return m_Ret_TasaoCuota
        End Get
        Set(ByVal value As Decimal)
            m_Ret_TasaoCuota = value
        End Set
    End Property

    Public Property Ret_Importe() As Decimal
        Get
            Return m_Ret_Importe
        End Get
        Set(ByVal value As Decimal)
            m_Ret_Importe = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing unless loaded; its column name matches the property name exactly.
    ''' </summary>
    Public Property NumeroPedimento() As String
        Get
            Return m_NumeroPedimento
        End Get
        Set(ByVal value As String)
            m_NumeroPedimento = value
        End Set
    End Property

End Class


End Namespace
