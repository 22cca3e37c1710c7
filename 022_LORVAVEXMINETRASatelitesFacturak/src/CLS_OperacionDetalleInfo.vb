''' <summary>
''' Holds one detail line of an operation as a mutable bag of values: quantity and unit, codes and
''' descriptions, unit value, a discount pair, several percentage-and-amount tax and retention
''' pairs, exclusion flags, customs and property-account text, ten free-text slots, ten numeric
''' slots and catalogue keys. Every property is a plain get/set over its own private field, with no
''' validation, rounding or derived calculation, so callers must compute the amounts and keep them
''' consistent. The field initializers and the constructor together leave every String field as an
''' empty string and every Decimal at zero, so a fresh instance can be read without null checks.
''' Boolean fields start False. OperacionId ties the line to its parent only by number, and no
''' reference to a parent object is kept.
''' </summary>
Public Class CLS_OperacionDetalleInfo

    ''' <summary>
    ''' Both keys start at 0 and the class never assigns them itself, so any identity a line has
    ''' comes from whoever sets Id and OperacionId.
    ''' </summary>
    Private m_ID As Integer = 0
    Private m_OPERACION_ID As Integer = 0
    ''' <summary>
    ''' Quantity and unit value are stored apart from m_Importe and from every tax amount; changing
    ''' one of them never recomputes the others.
    ''' </summary>
    Private m_Cantidad As Decimal = 0
    Private m_Unidades As String = ""
    Private m_Identification As String = ""
    ''' <summary>
    ''' Declared without an initializer; the constructor sets it to an empty string, so it is never
    ''' Nothing on a new instance.
    ''' </summary>
    Private m_Codigo As String
    Private m_Descripcion As String = ""
    Private m_ValorUnitario As Decimal = 0
    ''' <summary>
    ''' The discount percentage and the discount amount are independent fields; the class keeps no
    ''' rule linking them.
    ''' </summary>
    Private m_DescuentoPorciento As Decimal = 0
    Private m_DescuentoImporte As Decimal = 0
    Private m_IvaPorciento As Decimal = 0
    Private m_IvaImporte As Decimal = 0
    ''' <summary>
    ''' These two have no initializer and the constructor does not touch them, so they rely on the
    ''' Decimal default of 0, which matches the explicitly zeroed fields.
    ''' </summary>
    Private m_IepsPorcentaje As Decimal
    Private m_IepsImporte As Decimal
    ''' <summary>
    ''' A stored total, not a computed one: a caller must assign it after setting quantity, price,
    ''' discount or taxes, or it keeps its old value.
    ''' </summary>
    Private m_Importe As Decimal = 0
    Private m_Observaciones As String = ""
    ''' <summary>
    ''' Neither flag is initialized or set in the constructor, so both start False; the class only
    ''' stores them and never acts on them.
    ''' </summary>
    Private m_ExcluirDelCFD As Boolean
    Private m_ExcluirDeImpresion As Boolean
    Private m_Pedimento As String = ""
    ''' <summary>
    ''' Kept as text, not as a date, so any string, including one that is empty or malformed, is
    ''' accepted without parsing.
    ''' </summary>
    Private m_FhaPedimento As String = ""
    Private m_AduanaPedimento As String = ""
    ''' <summary>
    ''' Declared without an initializer; the constructor assigns an empty string.
    ''' </summary>
    Private m_CuentaPredial As String
    Private m_DescripcionLarga As String = ""
    ''' <summary>
    ''' The nine numbered text slots, like m_Observaciones above, all start empty and carry no
    ''' meaning inside this class.
    ''' </summary>
    Private m_Observaciones2 As String = ""
    Private m_Observaciones3 As String = ""
    Private m_Observaciones4 As String = ""
    Private m_Observaciones5 As String = ""
    Private m_Observaciones6 As String = ""
    Private m_Observaciones7 As String = ""
    Private m_Observaciones8 As String = ""
    Private m_Observaciones9 As String = ""
    Private m_Observaciones10 As String = ""
    ''' <summary>
    ''' Ten general-purpose numeric slots, all starting at 0; nothing here reads them or ties them
    ''' to any other field.
    ''' </summary>
    Private m_ExtraNumerico1 As Decimal = 0
    Private m_ExtraNumerico2 As Decimal = 0
    Private m_ExtraNumerico3 As Decimal = 0
    Private m_ExtraNumerico4 As Decimal = 0
    Private m_ExtraNumerico5 As Decimal = 0
    Private m_ExtraNumerico6 As Decimal = 0
    Private m_ExtraNumerico7 As Decimal = 0
    Private m_ExtraNumerico8 As Decimal = 0
    Private m_ExtraNumerico9 As Decimal = 0
    Private m_ExtraNumerico10 As Decimal = 0
    ''' <summary>
    ''' None of the fields from here to the end of the list has an initializer; the constructor
    ''' gives each one an empty string or 0, except m_GeneraISH.
    ''' </summary>
    Private m_ClaveGrupo As String
    Private m_PrecioPublico As Decimal
    Private m_MargenFarmacia As Decimal
    Private m_Ubicacion As String
    Private m_Obsequio As String
    Private m_Laboratorio As String
    Private m_PrecioOferta As Decimal
    Private m_PrecioDescuento As Decimal
    ''' <summary>
    ''' Each retention is held as an independent percentage and amount pair, so the amount is not
    ''' derived from the percentage and a base.
    ''' </summary>
    Private m_IVARetPorcentaje As Decimal
    Private m_IVARetImporte As Decimal
    Private m_ISRRetPorcentaje As Decimal
    Private m_ISRRetImporte As Decimal
    Private m_IepsRetPorcentaje As Decimal
    Private m_IepsRetImporte As Decimal
    Private m_ClaveProdServ As String
    Private m_ClaveUnidad As String
    Private m_TipoIVATrasladado As String
    Private m_TipoIEPSTrasladado As String
    ''' <summary>
    ''' Stored on its own rather than derived from quantity, unit value or discount, so it can
    ''' disagree with those fields if a caller does not keep it in step.
    ''' </summary>
    Private m_BaseGravada As Decimal
    ''' <summary>
    ''' Not set by the constructor, so it starts at the Boolean default, False.
    ''' </summary>
    Private m_GeneraISH As Boolean
    Private m_ObjetoImp As String

    ''' <summary>
    ''' Setting this percentage leaves IepsRetImporte unchanged; callers must update both.
    ''' </summary>
    Public Property IepsRetPorcentaje() As Decimal
        Get
            Return m_IepsRetPorcentaje
        End Get
        Set(ByVal value As Decimal)
            m_IepsRetPorcentaje = value
        End Set
    End Property

    Public Property IepsRetImporte() As Decimal
        Get
            Return m_IepsRetImporte
        End Get
        Set(ByVal value As Decimal)
            m_IepsRetImporte = value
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
    ''' Backed by m_ID; no check stops a zero, negative or duplicate value.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by m_OPERACION_ID; the value is taken as given, with no check that a parent operation
    ''' with that number exists.
    ''' </summary>
    Public Property OperacionId() As Integer
        Get
            Return m_OPERACION_ID
        End Get
        Set(ByVal value As Integer)
            m_OPERACION_ID = value
        End Set
    End Property

    ''' <summary>
    ''' For example, setting Cantidad to 3 and ValorUnitario to 10 leaves Importe at its prior
    ''' value, such as 0 on a new instance, until a caller assigns 30 or another figure.
    ''' </summary>
    Public Property Cantidad() As Decimal
        Get
            Return m_Cantidad
        End Get
        Set(ByVal value As Decimal)
            m_Cantidad = value
        End Set
    End Property

    Public Property Unidades() As String
        Get
            Return m_Unidades
        End Get
        Set(ByVal value As String)
            m_Unidades = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes m_Identification, whose spelling differs from the property name, so a
    ''' rename must touch both.
    ''' </summary>
    Public Property Identificacion() As String
        Get
            Return m_Identification
        End Get
        Set(ByVal value As String)
            m_Identification = value
        End Set
    End Property

    ''' <summary>
    ''' The setter has no guard, so assigning Nothing undoes the empty-string default that the
    ''' constructor set.
    ''' </summary>
    Public Property Codigo() As String
        Get
            Return m_Codigo
        End Get
        Set(ByVal value As String)
            m_Codigo = value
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

    Public Property ValorUnitario() As Decimal
        Get
            Return m_ValorUnitario
        End Get
        Set(ByVal value As Decimal)
            m_ValorUnitario = value
        End Set
    End Property

    ''' <summary>
    ''' No range check: a negative value or one above 100 is stored unchanged.
    ''' </summary>
    Public Property DescuentoPorciento() As Decimal
        Get
            Return m_DescuentoPorciento
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoPorciento = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; it is not recomputed from DescuentoPorciento, Cantidad or ValorUnitario.
    ''' </summary>
    Public Property DescuentoImporte() As Decimal
        Get
            Return m_DescuentoImporte
        End Get
        Set(ByVal value As Decimal)
            m_DescuentoImporte = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of IvaImporte; changing the percentage does not change the amount.
    ''' </summary>
    Public Property IvaPorciento() As Decimal
        Get
            Return m_IvaPorciento
        End Get
        Set(ByVal value As Decimal)
            m_IvaPorciento = value
        End Set
    End Property

    Public Property IvaImporte() As Decimal
        Get
            Return m_IvaImporte
        End Get
        Set(ByVal value As Decimal)
            m_IvaImporte = value
        End Set
    End Property


    ''' <summary>
    ''' The percentage pairs with IepsImporte only by convention; the two are set separately.
    ''' </summary>
    Public Property IepsPorcentaje() As Decimal
        Get
            Return m_IepsPorcentaje
        End Get
        Set(ByVal value As Decimal)
            m_IepsPorcentaje = value
        End Set
    End Property


    ''' <summary>
    ''' Like the other retention percentages, this is only stored and feeds no calculation here.
    ''' </summary>
    Public Property IVARetPorcentaje() As Decimal
        Get
            Return m_IVARetPorcentaje
        End Get
        Set(ByVal value As Decimal)
            m_IVARetPorcentaje = value
        End Set
    End Property


    Public Property IVARetImporte() As Decimal
        Get
            Return m_IVARetImporte
        End Get
        Set(ByVal value As Decimal)
            m_IVARetImporte = value
        End Set
    End Property

    Public Property ISRRetImporte() As Decimal
        Get
            Return m_ISRRetImporte
        End Get
        Set(ByVal value As Decimal)
            m_ISRRetImporte = value
        End Set
    End Property


    Public Property ISRRetPorcentaje() As Decimal
        Get
            Return m_ISRRetPorcentaje
        End Get
        Set(ByVal value As Decimal)
            m_ISRRetPorcentaje = value
        End Set
    End Property



    ''' <summary>
    ''' Backed by a field with no explicit initializer, so it reads 0 until a caller sets it.
    ''' </summary>
    Public Property IepsImporte() As Decimal
        Get
            Return m_IepsImporte
        End Get
        Set(ByVal value As Decimal)
            m_IepsImporte = value
        End Set
    End Property

    ''' <summary>
    ''' The class never writes this total itself; only this setter changes it.
    ''' </summary>
    Public Property Importe() As Decimal
        Get
            Return m_Importe
        End Get
        Set(ByVal value As Decimal)
            m_Importe = value
        End Set
    End Property

    Public Property Observaciones() As String
        Get
            Return m_Observaciones
        End Get
        Set(ByVal value As String)
            m_Observaciones = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag; whether the line is actually left out depends entirely on the code
    ''' that reads it.
    ''' </summary>
    Public Property ExcluirDelCFD() As Boolean
        Get
            Return m_ExcluirDelCFD
        End Get
        Set(ByVal value As Boolean)
            m_ExcluirDelCFD = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of ExcluirDelCFD; either flag can be True while the other is False.
    ''' </summary>
    Public Property ExcluirDeImpresion() As Boolean
        Get
            Return m_ExcluirDeImpresion
        End Get
        Set(ByVal value As Boolean)
            m_ExcluirDeImpresion = value
        End Set
    End Property

    ''' <summary>
    ''' This and the next two properties are three separate strings with no check that they are
    ''' filled together or agree.
    ''' </summary>
    Public Property Pedimento() As String
        Get
            Return m_Pedimento
        End Get
        Set(ByVal value As String)
            m_Pedimento = value
        End Set
    End Property

    ''' <summary>
    ''' Returns exactly the text that was stored, with no date parsing or formatting.
    ''' </summary>
    Public Property FhaPedimento() As String
        Get
            Return m_FhaPedimento
        End Get
        Set(ByVal value As String)
            m_FhaPedimento = value
        End Set
    End Property

    Public Property AduanaPedimento() As String
        Get
            Return m_AduanaPedimento
        End Get
        Set(ByVal value As String)
            m_AduanaPedimento = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string through the constructor, but the setter accepts Nothing.
    ''' </summary>
    Public Property CuentaPredial() As String
        Get
            Return m_CuentaPredial
        End Get
        Set(ByVal value As String)
            m_CuentaPredial = value
        End Set
    End Property


    ''' <summary>
    ''' Separate from Descripcion; setting one does not copy or truncate into the other.
    ''' </summary>
    Public Property DescripcionLarga() As String
        Get
            Return m_DescripcionLarga
        End Get
        Set(ByVal value As String)
            m_DescripcionLarga = value
        End Set
    End Property

    ''' <summary>
    ''' The numbered observation properties are identical pass-throughs, each over its own field.
    ''' </summary>
    Public Property Observaciones2() As String
        Get
            Return m_Observaciones2
        End Get
        Set(ByVal value As String)
            m_Observaciones2 = value
        End Set
    End Property

    Public Property Observaciones3() As String
        Get
            Return m_Observaciones3
        End Get
        Set(ByVal value As String)
            m_Observaciones3 = value
        End Set
    End Property

    Public Property Observaciones4() As String
        Get
            Return m_Observaciones4
        End Get
        Set(ByVal value As String)
            m_Observaciones4 = value
        End Set
    End Property

    Public Property Observaciones5() As String
        Get
            Return m_Observaciones5
        End Get
        Set(ByVal value As String)
            m_Observaciones5 = value
        End Set
    End Property

    Public Property Observaciones6() As String
        Get
            Return m_Observaciones6
        End Get
        Set(ByVal value As String)
            m_Observaciones6 = value
        End Set
    End Property

    Public Property Observaciones7() As String
        Get
            Return m_Observaciones7
        End Get
        Set(ByVal value As String)
            m_Observaciones7 = value
        End Set
    End Property

    Public Property Observaciones8() As String
        Get
            Return m_Observaciones8
        End Get
        Set(ByVal value As String)
            m_Observaciones8 = value
        End Set
    End Property

    Public Property Observaciones9() As String
        Get
            Return m_Observaciones9
        End Get
        Set(ByVal value As String)
            m_Observaciones9 = value
        End Set
    End Property

    Public Property Observaciones10() As String
        Get
            Return m_Observaciones10
        End Get
        Set(ByVal value As String)
            m_Observaciones10 = value
        End Set
    End Property


    ''' <summary>
    ''' Each numeric slot is a direct pass-through with no rounding, so the scale of the assigned
    ''' Decimal is preserved.
    ''' </summary>
    Public Property ExtraNumerico1() As Decimal
        Get
            Return m_ExtraNumerico1
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico1 = value
        End Set
    End Property

    Public Property ExtraNumerico2() As Decimal
        Get
            Return m_ExtraNumerico2
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico2 = value
        End Set
    End Property

    Public Property ExtraNumerico3() As Decimal
        Get
            Return m_ExtraNumerico3
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico3 = value
        End Set
    End Property

    Public Property ExtraNumerico4() As Decimal
        Get
            Return m_ExtraNumerico4
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico4 = value
        End Set
    End Property

    Public Property ExtraNumerico5() As Decimal
        Get
            Return m_ExtraNumerico5
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico5 = value
        End Set
    End Property

    Public Property ExtraNumerico6() As Decimal
        Get
            Return m_ExtraNumerico6
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico6 = value
        End Set
    End Property

    Public Property ExtraNumerico7() As Decimal
        Get
            Return m_ExtraNumerico7
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico7 = value
        End Set
    End Property

    Public Property ExtraNumerico8() As Decimal
        Get
            Return m_ExtraNumerico8
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico8 = value
        End Set
    End Property

    Public Property ExtraNumerico9() As Decimal
        Get
            Return m_ExtraNumerico9
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico9 = value
        End Set
    End Property

    Public Property ExtraNumerico10() As Decimal
        Get
            Return m_ExtraNumerico10
        End Get
        Set(ByVal value As Decimal)
            m_ExtraNumerico10 = value
        End Set
    End Property


    ''' <summary>
    ''' Free text with no check against any list of allowed values.
    ''' </summary>
    Public Property TipoIVATrasladado() As String
        Get
            Return m_TipoIVATrasladado
        End Get
        Set(ByVal value As String)
            m_TipoIVATrasladado = value
        End Set
    End Property

    Public Property TipoIEPSTrasladado() As String
        Get
            Return m_TipoIEPSTrasladado
        End Get
        Set(ByVal value As String)
            m_TipoIEPSTrasladado = value
        End Set
    End Property

    ''' <summary>
    ''' Callers must set this alongside the tax amounts, because the class links it to nothing.
    ''' </summary>
    Public Property BaseGravada() As Decimal
        Get
            Return m_BaseGravada
        End Get
        Set(ByVal value As Decimal)
            m_BaseGravada = value
        End Set
    End Property


    ''' <summary>
    ''' Starts False because neither a field initializer nor the constructor sets it.
    ''' </summary>
    Public Property GeneraISH() As Boolean
        Get
            Return m_GeneraISH
        End Get
        Set(ByVal value As Boolean)
            m_GeneraISH = value
        End Set
    End Property


    ''' <summary>
    ''' Starts as an empty string through the constructor; any string, or Nothing, is accepted
    ''' afterwards.
    ''' </summary>
    Public Property ObjetoImp() As String
        Get
            Return m_ObjetoImp
        End Get
        Set(ByVal value As String)
            m_ObjetoImp = value
        End Set
    End Property


    ''' <summary>
    ''' Declared without an initializer and given an empty string by the constructor.
    ''' </summary>
    Public Property ClaveGrupo() As String
        Get
            Return m_ClaveGrupo
        End Get
        Set(ByVal value As String)
            m_ClaveGrupo = value
        End Set
    End Property


    ''' <summary>
    ''' This and MargenFarmacia are stored independently, and neither is derived from the other or
    ''' from ValorUnitario.
    ''' </summary>
    Public Property PrecioPublico() As Decimal
        Get
            Return m_PrecioPublico
        End Get
        Set(ByVal value As Decimal)
            m_PrecioPublico = value
        End Set
    End Property


    Public Property MargenFarmacia() As Decimal
        Get
            Return m_MargenFarmacia
        End Get
        Set(ByVal value As Decimal)
            m_MargenFarmacia = value
        End Set
    End Property


    Public Property Ubicacion() As String
        Get
            Return m_Ubicacion
        End Get
        Set(ByVal value As String)
            m_Ubicacion = value
        End Set
    End Property

    ''' <summary>
    ''' Held as text rather than a Boolean, so any string value is accepted.
    ''' </summary>
    Public Property Obsequio() As String
        Get
            Return m_Obsequio
        End Get
        Set(ByVal value As String)
            m_Obsequio = value
        End Set
    End Property


    Public Property Laboratorio() As String
        Get
            Return m_Laboratorio
        End Get
        Set(ByVal value As String)
            m_Laboratorio = value
        End Set
    End Property

    ''' <summary>
    ''' PrecioOferta and PrecioDescuento are not compared with ValorUnitario or PrecioPublico; any
    ''' value is stored.
    ''' </summary>
    Public Property PrecioOferta() As Decimal
        Get
            Return m_PrecioOferta
        End Get
        Set(ByVal value As Decimal)
            m_PrecioOferta = value
        End Set
    End Property

    Public Property PrecioDescuento() As Decimal
        Get
            Return m_PrecioDescuento
        End Get
        Set(ByVal value As Decimal)
            m_PrecioDescuento = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns an empty string or 0 to each field declared without an initializer, except
    ''' m_IepsPorcentaje, m_IepsImporte and the three Boolean flags, which keep their language
    ''' defaults. Fields that already have initializers get those values before this body runs, so
    ''' after construction no String property returns Nothing unless a caller later assigns it.
    ''' </summary>
    Public Sub New()
        m_ClaveGrupo = ""
        m_Codigo = ""
        m_PrecioPublico = 0
        m_MargenFarmacia = 0
        m_Ubicacion = ""
        m_Obsequio = ""
        m_Laboratorio = ""
        m_PrecioOferta = 0
        m_PrecioDescuento = 0
        m_CuentaPredial = ""
        m_IVARetImporte = 0
        m_ClaveProdServ = ""
        m_ClaveUnidad = ""
        m_IVARetPorcentaje = 0
        m_ISRRetImporte = 0
        m_ISRRetPorcentaje = 0
        m_IepsRetImporte = 0
        m_IepsRetPorcentaje = 0
        m_TipoIVATrasladado = ""
        m_TipoIEPSTrasladado = ""
        m_BaseGravada = 0
        m_ObjetoImp = ""
    End Sub

End Class
