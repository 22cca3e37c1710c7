Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Text

Namespace Data
    ''' <summary>
    ''' Data access for the gRecibos book. Each method resolves its physical table name from a book
    ''' name at run time, then builds SQL text with that name, so no table name is fixed in the
    ''' queries.
    ''' </summary>
    Public Class CLS_ReciboDAL
        ''' <summary>
        ''' Nombre del cajón que asocia el objeto de datos y su objeto de negocios.
        ''' </summary>
        Public Const m_BookName As String = "gRecibos"

        ''' <summary>
        ''' Overwritten by each method that needs it just before use. It holds whatever table name
        ''' was resolved last.
        ''' </summary>
        Private HeaderTableName As String = String.Empty
        Private m_fieldName As New CLS_ReciboInfo.FieldNames
        Private m_ConnectionString As String

        ''' <summary>
        ''' The connection string is taken from the global configuration only when that value is
        ''' non-empty. Otherwise it stays Nothing until a caller sets ConnectionString.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Several methods pass this value to CLS_MAESTRA and SqlHelper, so set it before calling
        ''' them.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName() As CLS_ReciboInfo.FieldNames
            Get
                Return m_fieldName
            End Get
        End Property

        ''' <summary>
        ''' Doubles single quotes so a value can sit inside a '...' SQL literal; for example a'b
        ''' becomes a''b. This only holds for values placed between quotes. Nothing passes through
        ''' unchanged, and String.Format then writes nothing between the quotes.
        ''' </summary>
        Private Shared Function EscapeSql(ByVal value As String) As String
            If value Is Nothing Then Return value
            Return value.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Filters by each field of the argument that differs from a freshly built CLS_ReciboInfo.
        ''' A field set to its default value can't be used as a filter. If no field differs, every
        ''' live row (num_doc &gt; 0) is returned. Returns Nothing, never an empty list, when the
        ''' argument is Nothing or no row matches.
        ''' </summary>
        Public Overridable Function FindBy(ByVal ReciboInfo As CLS_ReciboInfo) As List(Of CLS_ReciboInfo)
            Dim listEntities As List(Of CLS_ReciboInfo) = Nothing
            If ReciboInfo IsNot Nothing Then
                ''[Nombre de la tabla que congrega los datos (Encabezado).]
                Dim MaestraDalObject As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The header table name comes from the book name, so FindBy reads whichever table
                ' is registered for gRecibos.
                Dim headerTable As String = MaestraDalObject.GetHeaderTableName(BookName)
                ''[Filtro]
                Dim filter As String = " where num_doc > 0 "
                ''[Objeto ReciboInfo vacío.]
                Dim ReciboInfoEmpty As New CLS_ReciboInfo
                ''[Filtro usando parámetros suministrados por el objeto ReciboInfo.]
                If Not ReciboInfoEmpty.ComprobanteBookId = ReciboInfo.ComprobanteBookId Then
                    ' ComprobanteBookId, ComprobanteId and Id are numeric, so they go into the
                    ' filter unquoted. Only Folio is quoted and escaped.
                    filter &= String.Format(" and {0} = {1}", FieldName.ComprobanteBookId, ReciboInfo.ComprobanteBookId)
                End If
                If Not ReciboInfoEmpty.ComprobanteId = ReciboInfo.ComprobanteId Then
                    filter &= String.Format(" and {0} = {1}", FieldName.ComprobanteId, ReciboInfo.ComprobanteId)
                End If
                If Not ReciboInfoEmpty.Id = ReciboInfo.Id Then
                    filter &= String.Format(" and {0} = {1}", FieldName.Id, ReciboInfo.Id)
                End If
                ''[Fólio del documento.]
                If ReciboInfoEmpty.Folio <> ReciboInfo.Folio Then
                    ' Folio is text, so it is escaped and quoted, unlike the numeric filters
                    ' above.
                    filter &= String.Format(" and {0} = '{1}'", FieldName.Folio, EscapeSql(ReciboInfo.Folio))
                End If


                Dim sqlQuery As String
                ' When no filter was added, only the base num_doc > 0 condition applies.
                sqlQuery = String.Format("select * from {0} {1}", headerTable, filter)
                Dim MyDataTable As DataTable = Nothing
                MyDataTable = SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
                ' Each row becomes one entity, in the order the database returns the rows.
                If MyDataTable IsNot Nothing AndAlso MyDataTable.Rows.Count > 0 Then
                    listEntities = New List(Of CLS_ReciboInfo)
                    For Each MyDataRow As DataRow In MyDataTable.Rows
                        listEntities.Add(GetEntityObject(MyDataRow))
                    Next
                    Return listEntities
                Else
                    ' Leaving here returns Nothing, the same result as a Nothing argument.
                    Exit Function
                End If
            End If
            Return listEntities
        End Function

        ''' <summary>
        ''' Builds one receipt from a row that must contain every column named in FieldName; a
        ''' missing column makes Row.Item throw. Nullable columns are copied only when not DBNull,
        ''' so the property keeps its default value. Text columns pass through ToString().Trim(),
        ''' which turns DBNull into an empty string. A Nothing row throws instead of returning
        ''' Nothing.
        ''' </summary>
        Private Function GetEntityObject(ByVal Row As DataRow) As CLS_ReciboInfo
            If Row IsNot Nothing Then
                Dim ReciboInfo As New CLS_ReciboInfo
                With ReciboInfo
                    If Not IsDBNull(Row.Item(FieldName.AccionPrecioAlOtorgarse)) Then
                        .AccionPrecioAlOtorgarse = Row.Item(FieldName.AccionPrecioAlOtorgarse)
                    End If
                    ''[Mercado de valores.]
                    If Not IsDBNull(Row.Item(FieldName.AccionValorMercado)) Then
                        .AccionValorMercado = Row.Item(FieldName.AccionValorMercado)
                    End If
                    ''[Año y meses indicando desde cuándo está trabajando?]
                    If Not IsDBNull(Row.Item(FieldName.Antiguedad)) Then
                        .Antiguedad = Row.Item(FieldName.Antiguedad)
                    End If
                    ''[Etiqueta requerida]
                    ''[Nombre del banco al que se trasladan los recursos.]
                    .Banco = Row.Item(FieldName.Banco).ToString().Trim()
                    ''[Nombre de la calle establecida en la razón social.]
                    .Calle = Row.Item(FieldName.Calle).ToString().Trim()
                    .CLABE = Row.Item(FieldName.CLABE).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Clave de registro de obra o de cualquier documento que soporte la erogación de recurso.]
                    .Clave = Row.Item(FieldName.Clave).ToString().Trim()
                    ''[Clave de la entidad federativa de recepción, la toma del catálogo de estados publicado.]
                    .ClaveEntFed = Row.Item(FieldName.ClaveEntFed).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Número de identificación o control asignado por el patrón, colocar alienada a la derecha sin ceros a la izquierda]
                    .ClaveNomina = Row.Item(FieldName.ClaveNomina).ToString().Trim()
                    .CodigoPostal = Row.Item(FieldName.CodigoPostal).ToString().Trim()
                    .Colonia = Row.Item(FieldName.Colonia).ToString().Trim()
                    ''[En nómina
                    ''Es un entero, no utiliza comas. Si tiene comas solo se utiliza la parte entera eliminando las comas.]
                    If Not IsDBNull(Row.Item(FieldName.CompensacionAnio)) Then
                        .CompensacionAnio = Row.Item(FieldName.CompensacionAnio)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.CompensacionRemanenteSalFav)) Then
                        .CompensacionRemanenteSalFav = Row.Item(FieldName.CompensacionRemanenteSalFav)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.CompensacionSaldoAFavor)) Then
                        .CompensacionSaldoAFavor = Row.Item(FieldName.CompensacionSaldoAFavor)
                    End If
                    ''[Cajón del Libro de Ingresos que se usar para recuperar el contenido del CFDi.]
                    If Not IsDBNull(Row.Item(FieldName.ComprobanteBookId)) Then
                        .ComprobanteBookId = Row.Item(FieldName.ComprobanteBookId)
                    End If
                    ''[Folio Interno de la Factura del Libro de Ingresos.]
                    If Not IsDBNull(Row.Item(FieldName.ComprobanteId)) Then
                        .ComprobanteId = Row.Item(FieldName.ComprobanteId)
                    End If
                    ''[Etiqueta requerida]
                    ''[Describir la cantidad del bien o servicio adquirido.]
                    .Concepto = Row.Item(FieldName.Concepto).ToString().Trim()
                    ''[Es el motivo
                    ''Ejemplos: Contratos, facturas, remisiones, etc ]
                    .ConceptoPago = Row.Item(FieldName.ConceptoPago).ToString().Trim()
                    .CondicionesDePago = Row.Item(FieldName.CondicionesDePago).ToString().Trim()
                    ''[Cuenta bancaria de donde procede la erogación]
                    .CuentaBancaria = Row.Item(FieldName.CuentaBancaria).ToString().Trim()
                    .CURP = Row.Item(FieldName.CURP).ToString().Trim()
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.DeduccionImporte)) Then
                        .DeduccionImporte = Row.Item(FieldName.DeduccionImporte)
                    End If
                    ''[En nómina
                    ''Ejemplos: Administración, Logística, Ventas.]
                    .Departamento = Row.Item(FieldName.Departamento).ToString().Trim()
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 700.00]
                    If Not IsDBNull(Row.Item(FieldName.DescuentoIncapacidad)) Then
                        .DescuentoIncapacidad = Row.Item(FieldName.DescuentoIncapacidad)
                    End If
                    ''[En nómina
                    ''Es un entero, no utiliza comas. Si tiene comas solo se utiliza la parte entera eliminando las comas.]
                    If Not IsDBNull(Row.Item(FieldName.DiasHorasExtra)) Then
                        .DiasHorasExtra = Row.Item(FieldName.DiasHorasExtra)
                    End If
                    ''[En nómina
                    ''Es un decimal con o sin centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 1.00 o 1.75]
                    If Not IsDBNull(Row.Item(FieldName.DiasIncapacidad)) Then
                        .DiasIncapacidad = Row.Item(FieldName.DiasIncapacidad)
                    End If
                    ''[Entidades Públicas:
                    ''Es el correo electronico del proveedor, de lo contrario se anexa el correo institucional.
                    ''Empresas:
                    ''Es el correo electronico personal del empleado, de lo contrario se anexa el correo institucional.]
                    .Email = Row.Item(FieldName.Email).ToString().Trim()
                    ''[Etiqueta Complementaria]
                    .EmisorCurp = Row.Item(FieldName.EmisorCurp).ToString().Trim()
                    ''[Mensaje devuelto por el PAC en caso de presentarse un error al momento del timbrado.]
                    .ErrorMessage = Row.Item(FieldName.ErrorMessage).ToString().Trim()
                    .Estado = Row.Item(FieldName.Estado).ToString().Trim()
                    If Not IsDBNull(Row.Item(FieldName.FechaFinalPago)) Then
                        .FechaFinalPago = Row.Item(FieldName.FechaFinalPago)
                    End If
                    If Not IsDBNull(Row.Item(FieldName.FechaInicialPago)) Then
                        .FechaInicialPago = Row.Item(FieldName.FechaInicialPago)
                    End If
                    ''[En nómina
                    ''Es la fecha desde que la persona inicio su relación laboral]
                    If Not IsDBNull(Row.Item(FieldName.FechaInicioRelLaboral)) Then
                        .FechaInicioRelLaboral = Row.Item(FieldName.FechaInicioRelLaboral)
                    End If
                    ''[En nómina
                    ''Es la fecha en que se paga a los empleados]
                    If Not IsDBNull(Row.Item(FieldName.FechaPago)) Then
                        .FechaPago = Row.Item(FieldName.FechaPago)
                    End If
                    .Folio = Row.Item(FieldName.Folio).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Define la forma de pago, efectuado por el comprador al proveedor.
                    ''¿ Cómo le pagaste al proveedor ?
                    ''Ejemplo: en pago total en una sola exhibición es Pago en una sola exhibición]
                    .FormaPago = Row.Item(FieldName.FormaPago).ToString().Trim()
                    ''[En nómina
                    ''Es un entero, no utiliza comas. Si tiene comas solo se utiliza la parte entera eliminando las comas.]
                    If Not IsDBNull(Row.Item(FieldName.HorasExtra)) Then
                        .HorasExtra = Row.Item(FieldName.HorasExtra)
                    End If
                    ''[Llave primaria del registro dentro de la tabla.]
                    If Not IsDBNull(Row.Item(FieldName.Id)) Then
                        .Id = Row.Item(FieldName.Id)
                    End If
                    ''[Folio interno de la bitacora donde se efectuo el movimiento.]
                    If Not IsDBNull(Row.Item(FieldName.IdBitacora)) Then
                        .IdBitacora = Row.Item(FieldName.IdBitacora)
                    End If
                    ''[Identificador de la operación sobre la entidad.]
                    If Row.Item(FieldName.IdOperation).ToString().Trim() = String.Empty Then
                        .IdOperation = 0
                    Else
                        ' Trim is called through late binding on the raw column value, so this
                        ' branch expects the column to hold text.
                        .IdOperation = Row.Item(FieldName.IdOperation).trim()
                    End If
                    ''[Etiqueta condicionada
                    ''Se utiliza solo:
                    ''Si el concepto no lleva impuestos
                    ''Si el concepto solo lleva Impuestos Locales
                    ''Describir el importe por el que esta exento del pago de impuestos.]
                    If Not IsDBNull(Row.Item(FieldName.ImporteExento)) Then
                        .ImporteExento = Row.Item(FieldName.ImporteExento)
                    End If
                    ''[Etiqueta condicionada
                    ''Describir el importe por el que esta gravado del pago de impuestos.]
                    If Not IsDBNull(Row.Item(FieldName.ImporteGravado)) Then
                        .ImporteGravado = Row.Item(FieldName.ImporteGravado)
                    End If
                    If Not IsDBNull(Row.Item(FieldName.ImporteMonetario)) Then
                        .ImporteMonetario = Row.Item(FieldName.ImporteMonetario)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo700.00]
                    If Not IsDBNull(Row.Item(FieldName.ImportePagadoHorasExtra)) Then
                        .ImportePagadoHorasExtra = Row.Item(FieldName.ImportePagadoHorasExtra)
                    End If
                    If Not IsDBNull(Row.Item(FieldName.IsCanceled)) Then
                        .IsCanceled = Row.Item(FieldName.IsCanceled)
                    End If
                    If Not IsDBNull(Row.Item(FieldName.IsInZalrevik)) Then
                        .IsInZalrevik = Row.Item(FieldName.IsInZalrevik)
                    End If
                    ''[Importe en número sin centavos]
                    If Not IsDBNull(Row.Item(FieldName.IVAImporte)) Then
                        .IVAImporte = Row.Item(FieldName.IVAImporte)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.JubilacionIngresoAcumulable)) Then
                        .JubilacionIngresoAcumulable = Row.Item(FieldName.JubilacionIngresoAcumulable)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.JubilacionIngresoNoAcumulable)) Then
                        .JubilacionIngresoNoAcumulable = Row.Item(FieldName.JubilacionIngresoNoAcumulable)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 700.00]
                    If Not IsDBNull(Row.Item(FieldName.JubilacionMontoDiario)) Then
                        .JubilacionMontoDiario = Row.Item(FieldName.JubilacionMontoDiario)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 77000.00]
                    If Not IsDBNull(Row.Item(FieldName.JubilacionTotalPacialidad)) Then
                        .JubilacionTotalPacialidad = Row.Item(FieldName.JubilacionTotalPacialidad)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 77000.00]
                    If Not IsDBNull(Row.Item(FieldName.JubilacionTotalPagado)) Then
                        .JubilacionTotalPagado = Row.Item(FieldName.JubilacionTotalPagado)
                    End If
                    ''[Poblado - Ciudad - Estado - C.P.]
                    .Localidad = Row.Item(FieldName.Localidad).ToString().Trim()
                    ''[¿ Cómo se van a pagar todos los conceptos del CFDi contenidos en la Factura ?
                    ''Se recomienda utilizar el Catalógo c_MetodoPago del SAT.]
                    .MetodoPago = Row.Item(FieldName.MetodoPago).ToString().Trim()
                    ''[Elegir una moneda deL catalogo c_Moneda del SAT
                    ''Existen dos opciones:
                    ''MXN - Pesos
                    ''XXX - No Aplica ]
                    .Moneda = Row.Item(FieldName.Moneda).ToString().Trim()
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.MontoRecursoPropio)) Then
                        .MontoRecursoPropio = Row.Item(FieldName.MontoRecursoPropio)
                    End If
                    ''[Nombre del Municipio establecido en la razón social.]
                    .Municipio = Row.Item(FieldName.Municipio).ToString().Trim()
                    ''[Número de identificación o control interno asignando al proveedor o empleado según el caso.]
                    If Not IsDBNull(Row.Item(FieldName.NoControl).ToString().Trim()) Then
                        .NoControl = Row.Item(FieldName.NoControl).ToString().Trim()
                    End If
                    .NoExterior = Row.Item(FieldName.NoExterior).ToString().Trim()
                    .NoInterior = Row.Item(FieldName.NoInterior).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Dias de salario pagados
                    ''Es un decimal. Si es un decimal sin centavos, anexar siempre al final los centavos .00]
                    If Not IsDBNull(Row.Item(FieldName.NumDiasPagados)) Then
                        .NumDiasPagados = Row.Item(FieldName.NumDiasPagados)
                    End If
                    .NumEmpleado = Row.Item(FieldName.NumEmpleado).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Número de seguridad social donde están declarados los trabajadores de un patrón.]
                    .NumSeguridadSocial = Row.Item(FieldName.NumSeguridadSocial).ToString().Trim()
                    .OrigenRecurso = Row.Item(FieldName.OrigenRecurso).ToString().Trim()
                    ''[En nómina
                    ''Cuando hay otras deducciones, es un indicador de que se está registrando un activo, es un gasto al patrimonio.]
                    .OtroPagoClave = Row.Item(FieldName.OtroPagoClave).ToString().Trim()
                    ''[En nómina
                    ''Es el nombre concreto de la deducción. Para ser más precisos y explicitos en el concepto de la deducción.]
                    .OtroPagoConcepto = Row.Item(FieldName.OtroPagoConcepto).ToString().Trim()
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 70000.00]
                    If Not IsDBNull(Row.Item(FieldName.OtroPagoImporte)) Then
                        .OtroPagoImporte = Row.Item(FieldName.OtroPagoImporte)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 7000.00]
                    If Not IsDBNull(Row.Item(FieldName.OtroPagoSubsidioCausado)) Then
                        .OtroPagoSubsidioCausado = Row.Item(FieldName.OtroPagoSubsidioCausado)
                    End If
                    ''[Etiqueta requerida]
                    .Pais = Row.Item(FieldName.Pais).ToString().Trim()
                    ''[En nómina
                    ''Se debe especificar si es mensual, semanal, quincenal o diario, eso depende de la forma como se hace erogación del pago hacía los empleados.]
                    .PeriodicidadPago = Row.Item(FieldName.PeriodicidadPago).ToString().Trim()
                    ''[Indicador de registro procesado.]
                    If Not IsDBNull(Row.Item(FieldName.Procesado)) Then
                        .Procesado = Row.Item(FieldName.Procesado)
                    End If
                    ''[En nómina
                    ''Ejemplos: Analista, chofer.]
                    .Puesto = Row.Item(FieldName.Puesto).ToString().Trim()
                    .RazonSocial = Row.Item(FieldName.RazonSocial).ToString().Trim()
                    ''[Interprétalo como la partida presupuestal en la que se debitó el gasto.]
                    .Referencia = Row.Item(FieldName.Referencia).ToString().Trim()
                    .RegistroPatronal = Row.Item(FieldName.RegistroPatronal).ToString().Trim()
                    .RFC = Row.Item(FieldName.RFC).ToString().Trim()
                    .RfcPatronOrigen = Row.Item(FieldName.RfcPatronOrigen).ToString().Trim()
                    .RiesgoPuesto = Row.Item(FieldName.RiesgoPuesto).ToString().Trim()
                    ''[En nómina
                    ''Es lo que se aporta por parte del empleado a lo que corresponde al seguro social y fonacort. Es un porcentaje que oscila entre 12.75 y 14.75% dependiendo del patrón y el monto sobre el que se calcula la aportación.]
                    If Not IsDBNull(Row.Item(FieldName.SalarioBaseCotApor)) Then
                        .SalarioBaseCotApor = Row.Item(FieldName.SalarioBaseCotApor)
                    End If
                    ''[En nómina
                    ''Es el salario diario del empleado manas por antigüedad y los derechos de INFONAVIT.
                    ''Ejemplo, el empleado gana $1000 al día, pero medio día le toca por septimo día y el otro medio lo del INFONAVIT, en este caso $1200.00]
                    If Not IsDBNull(Row.Item(FieldName.SalarioDiarioIntegrado)) Then
                        .SalarioDiarioIntegrado = Row.Item(FieldName.SalarioDiarioIntegrado)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 120000.00]
                    If Not IsDBNull(Row.Item(FieldName.SeparacionIngresoAcumulable)) Then
                        .SeparacionIngresoAcumulable = Row.Item(FieldName.SeparacionIngresoAcumulable)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 1200.00]
                    If Not IsDBNull(Row.Item(FieldName.SeparacionIngresoNoAcumulable)) Then
                        .SeparacionIngresoNoAcumulable = Row.Item(FieldName.SeparacionIngresoNoAcumulable)
                    End If
                    ''[En nómina
                    ''Es un entero, no utiliza comas. Si tiene comas solo se utiliza la parte entera eliminando las comas.]
                    If Not IsDBNull(Row.Item(FieldName.SeparacionNumAniosServicio)) Then
                        .SeparacionNumAniosServicio = Row.Item(FieldName.SeparacionNumAniosServicio)
                    End If
                    ''[En nómina
                    ''Es un decimal con centavos. Si fuese un numero entero, anexar siempre al final los centavos .00
                    ''Ejemplo 330000.00]
                    If Not IsDBNull(Row.Item(FieldName.SeparacionTotalPagado)) Then
                        .SeparacionTotalPagado = Row.Item(FieldName.SeparacionTotalPagado)
                    End If
                    ''[En nómina
                    ''Es un decimal sin centavos. Si fuese un numero sin centavos, anexar siempre al final los centavos .00
                    ''Ejemplo 3000.00]
                    If Not IsDBNull(Row.Item(FieldName.SeparacionUltimoSueldoMensOrd)) Then
                        .SeparacionUltimoSueldoMensOrd = Row.Item(FieldName.SeparacionUltimoSueldoMensOrd)
                    End If
                    ''[Se registra cuando el banco o transferencista resguarda uno o más series por cliente.]
                    .Serie = Row.Item(FieldName.Serie).ToString().Trim()
                    .Series_Folios = Row.Item(FieldName.Series_Folios).ToString().Trim()
                    ''[En nómina
                    ''Una empresa puede o no contar con sindicato.]
                    .Sindicalizado = Row.Item(FieldName.Sindicalizado).ToString().Trim()
                    ''[En nómina
                    ''Si el empleado trabaja menos horas que el resto de los empleados indica en este campo el porcentaje de tiempo que está laborando comparado con el resto de los empleados]
                    If Not IsDBNull(Row.Item(FieldName.SubPorcentajeTiempo)) Then
                        .SubPorcentajeTiempo = Row.Item(FieldName.SubPorcentajeTiempo)
                    End If
                    ''[En nómina
                    ''Si la persona labora en diferentes compañias debe indicar el RFC de la compañia que lo emite en el recibo, si labora una sola solo se pone el RFC de la empresa.]
                    .SubRFCLabora = Row.Item(FieldName.SubRFCLabora).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Es el importe de lo que gano la persona antes de impuestos y derechos.]
                    If Not IsDBNull(Row.Item(FieldName.Subtotal)) Then
                        .Subtotal = Row.Item(FieldName.Subtotal)
                    End If
                    ''[En nómina
                    ''Se debe clasificar al trabajador de acuerdo al departamento al cual pertenece.]
                    If Not IsDBNull(Row.Item(FieldName.Sucursal)) Then
                        .Sucursal = Row.Item(FieldName.Sucursal)
                    End If
                    ''[Etiqueta requerida 
                    ''Catálogo c_TipoContrato: Los tipos de contrato son 10 que abarca más del 80% de las contrataciones.]
                    .TipoContrato = Row.Item(FieldName.TipoContrato).ToString().Trim()
                    ''[Si la moneda es extrangera se debe especificar el diferencial del tipo de cambio.]
                    If Not IsDBNull(Row.Item(FieldName.TipodeCambio)) Then
                        .TipodeCambio = Row.Item(FieldName.TipodeCambio)
                    End If
                    ''[En nómina
                    ''Se debe clasificar las horas extras en dobles y triples]
                    .TipoHorasExtra = Row.Item(FieldName.TipoHorasExtra).ToString().Trim()
                    ''[En nómina
                    ''Se debe clasificar las incapacidades pora Riesgo de trabajo y Enfermedades Generales.]
                    If Not IsDBNull(Row.Item(FieldName.TipoIncapacidad)) Then
                        .TipoIncapacidad = Row.Item(FieldName.TipoIncapacidad)
                    End If
                    ''[En nómina
                    ''Catálogo c_TipoJornada: Se definen 6 tipos de jornade laboral.]
                    .TipoJornada = Row.Item(FieldName.TipoJornada).ToString().Trim()
                    ''[En nómina
                    ''Catálogo c_TipoMovimiento: Las percepciones se pueden clasificar en 23 movimientos salariales.]
                    .TipoMovimiento = Row.Item(FieldName.TipoMovimiento).ToString().Trim()
                    ''[En nómina
                    ''Catálogo c_TipodeNomina: Catalogo de nominas y su tipo, si es ordinaria o extraordinaria.]
                    .TipoNomina = Row.Item(FieldName.TipoNomina).ToString().Trim()
                    ''[En nómina
                    ''Cuando hay otras deducciones, es un indicador de cómo se regulariza la deducción para que tenga un beneficoo fiscal.]
                    .TipoOtroPago = Row.Item(FieldName.TipoOtroPago).ToString().Trim()
                    ''[En nómina
                    ''Cuando hay otras deducciones, es un indicador de cómo se regulariza la deducción para que tenga un beneficoo fiscal.]
                    .TipoPercepcion_Deduccion = Row.Item(FieldName.TipoPercepcion_Deduccion).ToString().Trim()
                    ''[En nómina
                    ''Catálogo c_TipoRegimen: Se debe de identificar al empleado de acuerdo a 9 tipos de regímen fiscal.]
                    .TipoRegimen = Row.Item(FieldName.TipoRegimen).ToString().Trim()
                    ''[Etiqueta requerida]
                    ''[Es el importe total de lo gasto sin centavos. Es el resultado de sumar todos los conceptos debidamente gravados o exentos.]
                    If Not IsDBNull(Row.Item(FieldName.Total)) Then
                        .Total = Row.Item(FieldName.Total)
                    End If
                    ''[Propiedad del registro asignada por el sistema.]
                    .Version = Row.Item(FieldName.Version).ToString().Trim()
                End With
                Return ReciboInfo
            Else
                Throw New Exception("No recibí el objeto de datos para obtener la información.")
            End If
        End Function

        ''' <summary>
        ''' Hides the live rows for this payroll key in the SAT copy by flipping NUM_DOC negative,
        ''' for example 57 becomes -57. Every query in this class keeps only NUM_DOC &gt; 0, so
        ''' these rows drop out of all listings while the original number can still be recovered by
        ''' negating again. The NUM_DOC &gt; 0 condition inside the UPDATE means a second call never
        ''' flips rows back to positive.
        ''' </summary>
        Public Sub ChkIfIsInDB(ByVal claveNomina As String)
            Dim recordsUpdated As Int32 = 0
            Try
                Dim MaestraDalObject As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
                ' The name resolved here is stored in HeaderTableName, replacing any name set by
                ' an earlier call.
                HeaderTableName = MaestraDalObject.GetHeaderTableName(BookName & "SAT")

                ' The table comes from the book name plus "SAT" and the filter is on
                ' CLAVENOMINASAT, so the regular gRecibos table is left untouched. The COUNT guard
                ' runs the UPDATE only when at least one live row matches.
                Dim sqlQuery As String = String.Format("IF (SELECT COUNT(NUM_DOC) FROM {0} WHERE CLAVENOMINASAT = '{1}' AND NUM_DOC > 0) > 0 BEGIN" & vbCrLf &
" UPDATE {0} SET NUM_DOC = (NUM_DOC * (-1)) WHERE CLAVENOMINASAT = '{1}' AND NUM_DOC > 0;" & vbCrLf &
"END", HeaderTableName, EscapeSql(claveNomina))

                recordsUpdated = SqlHelper.ExecuteNonQuery(sqlQuery, m_ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("ChkIfIsInDB: {0}", ex.Message))
            End Try

        End Sub

        ''' <summary>
        ''' Links every live receipt with this payroll key to the invoice stamped with this UUID,
        ''' then writes the payroll key onto the master rows for that UUID. Both statements go in
        ''' one batch.
        ''' </summary>
        Public Sub ActualizarComprobanteIdXUUID(ByVal ClaveNomina As String, uuid As String)
            Dim MaestraTableName As String
            Dim MaestraDalObject As New CLS_MAESTRA
            ' The table names here are resolved without this instance's ConnectionString.
            HeaderTableName = MaestraDalObject.GetHeaderTableName(BookName)
            MaestraTableName = MaestraDalObject.GetHeaderTableName("gMaestra")
            Dim gComprobanteENCTableName As String, gComprobanteENCBookId As Integer
            gComprobanteENCTableName = MaestraDalObject.GetHeaderTableName("gComprobanteENC")
            ' The invoice book id is looked up from its resolved table name, so both lookups must
            ' resolve before the UPDATE text is built.
            gComprobanteENCBookId = MaestraDalObject.GetBookIdbyTableName(gComprobanteENCTableName)
            Dim sqlQuery As String
            ' COMPROBANTEBOOKID always gets the invoice book id, but COMPROBANTEID becomes NULL
            ' when no live invoice has the UUID. TOP 1 picks a single invoice if several live rows
            ' share the UUID. Only receipts with NUM_DOC > 0 are touched.
            sqlQuery = String.Format("UPDATE {0} SET {0}.COMPROBANTEBOOKID={2}, {0}.COMPROBANTEID=(SELECT TOP 1 {1}.NUM_DOC FROM {1} WHERE {1}.UUID='{4}' AND {1}.NUM_DOC > 0) WHERE {0}.NUM_DOC > 0 AND {0}.CLAVENOMINA='{3}';", HeaderTableName, gComprobanteENCTableName, gComprobanteENCBookId, EscapeSql(ClaveNomina), EscapeSql(uuid))
            ' This second statement has no NUM_DOC filter, so it also updates master rows whose
            ' NUM_DOC is zero or negative.
            sqlQuery &= vbLf & String.Format("UPDATE {0} SET ClaveNomina='{1}' WHERE UUID='{2}' ;", MaestraTableName, EscapeSql(ClaveNomina), EscapeSql(uuid))
            Dim recordsAffetcted As Integer = 0
            ' The batch runs against the global system connection string, not this instance's
            ' ConnectionString.
            recordsAffetcted = SqlHelper.ExecuteNonQuery(sqlQuery, [GLOBAL].CONFIG.SystemConnectionString)
        End Sub

        ''' <summary>
        ''' Creates an index on the ComprobanteId column of the gRecibos table, named after the
        ''' table. For a table T the name is idx_T_IdComprobante. The existence check matches by
        ''' name alone, so putting the table name in the index name keeps the check specific to this
        ''' table. Returns True once the statement runs, never False. Throws when the book's table
        ''' can't be resolved.
        ''' </summary>
        Public Function CreateIdComprobanteIndex() As Boolean
            Dim comprobanteEntity As New CLS_gComprobanteInfo
            Dim MaestraDalObject As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
            ' The table name comes from Functions.GetHeaderTableName rather than CLS_MAESTRA, and
            ' an empty result leads to the exception below.
            HeaderTableName = Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim sqlQuery As New StringBuilder
                ' The IF applies only to the CREATE INDEX on the next line, so repeated calls
                ' don't try to create the index again.
                sqlQuery.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_IdComprobante')", HeaderTableName))
                sqlQuery.AppendLine(String.Format("create index [idx_{0}_IdComprobante] ON [dbo].[{0}] ([{1}])", HeaderTableName, FieldName.ComprobanteId))
                SqlHelper.ExecuteNonQuery(sqlQuery.ToString(), ConnectionString, 900)
                Return True
            Else
                Throw New Exception(String.Format("No fue posible encontrar la tabla del book [{0}].", BookName))
            End If
        End Function

        ''' <summary>
        ''' Same pattern as CreateIdComprobanteIndex, on the ClaveNomina column, the column that
        ''' ActualizarComprobanteIdXUUID filters receipts by.
        ''' </summary>
        Public Function CreateClaveNominaIndex() As Boolean
            Dim MaestraDalObject As New CLS_MAESTRA With {.ConnectionString = m_ConnectionString}
            HeaderTableName = Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim sqlQuery As New StringBuilder
                sqlQuery.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_ClaveNomina')", HeaderTableName))
                sqlQuery.AppendLine(String.Format("create index [idx_{0}_ClaveNomina] ON [dbo].[{0}] ([{1}])", HeaderTableName, FieldName.ClaveNomina))
                SqlHelper.ExecuteNonQuery(sqlQuery.ToString(), ConnectionString, 900)
                Return True
            Else
                Throw New Exception(String.Format("No fue posible encontrar la tabla del book [{0}].", BookName))
            End If
        End Function

        ''' <summary>
        ''' Lists payroll receipts by the stored Anio and Mes columns of the master table. Mes is
        ''' compared as quoted text and must match the stored format. Anio is inserted unquoted as a
        ''' number. GetCancelled defaults to True, which includes cancelled receipts. False excludes
        ''' them and counts a NULL Cancelado as not cancelled.
        ''' </summary>
        Public Function GetRecibosNominas(ByVal Anio As Integer, ByVal Mes As String, Optional ByVal GetCancelled As Boolean = True) As DataTable
            Try
                ''source table
                Dim dalMaestra As New CLS_MAESTRA
                Dim gMaestraTableName = dalMaestra.GetHeaderTableName("gMaestra")
                Dim eEmployeeTableName = dalMaestra.GetHeaderTableName("eEmployee")
                ' Empty unless cancelled receipts are excluded, so the WHERE clause below reads
                ' the same in both cases.
                Dim str As String = String.Empty
                If GetCancelled = False Then
                    str = " and isnull(A.Cancelado,0)=0"
                End If
                Dim strQuery As String = String.Empty
                strQuery &= String.Format("select A.NUM_DOC as [Id],B.NumEmpleado,A.RFCReceptor,A.RazonSocialReceptor,B.Departamento,A.Serie,A.Folio, {0}", vbCrLf)
                strQuery &= String.Format("A.UUID,A.Total,A.FechaFacturacion,A.FechaTimbrado,A.IdPDF,A.TipoNomina,A.PeriodicidadPago,A.FechaPago, {0}", vbCrLf)
                ' Cancelado is cast to BIT with NULL read as 0, so callers always get a boolean,
                ' never NULL.
                strQuery &= String.Format("CAST(isnull(A.Cancelado,0) AS BIT) as [Cancelado] {0}", vbCrLf)
                ' The LEFT JOIN keeps receipts whose RFC has no live employee; those rows get NULL
                ' NumEmpleado and Departamento. If several live employee rows share an RFC, the
                ' receipt appears once per employee.
                strQuery &= String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptor = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf)
                ' Origen must equal this exact literal, including the accent, or the receipt is
                ' not listed.
                strQuery &= String.Format("where A.NUM_DOC>0{0} and A.Anio = {1} and A.Mes = '{2}' and A.Origen = 'Recibos de Nómina'", str, Anio, EscapeSql(Mes))
                Return SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 900)
            Catch ex As Exception
                Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Same columns and join as GetRecibosNominas, but the period comes from YEAR and MONTH of
        ''' FechaPago. Mes is a month number from 1 to 12. Receipts with a NULL FechaPago never
        ''' match.
        ''' </summary>
        Public Function GetRecibosNominasByFechaPago(ByVal Anio As Integer, ByVal Mes As Integer, Optional ByVal GetCancelled As Boolean = True) As DataTable
            Try
                ''source table
                Dim dalMaestra As New CLS_MAESTRA
                Dim gMaestraTableName = dalMaestra.GetHeaderTableName("gMaestra")
                Dim eEmployeeTableName = dalMaestra.GetHeaderTableName("eEmployee")
                Dim str As String = String.Empty
                If GetCancelled = False Then
                    str = " and isnull(A.Cancelado,0)=0"
                End If
                Dim strQuery As String = String.Empty
                strQuery &= String.Format("select A.NUM_DOC as [Id],B.NumEmpleado,A.RFCReceptor,A.RazonSocialReceptor,B.Departamento,A.Serie,A.Folio, {0}", vbCrLf)
                strQuery &= String.Format("A.UUID,A.Total,A.FechaFacturacion,A.FechaTimbrado,A.IdPDF,A.TipoNomina,A.PeriodicidadPago,A.FechaPago, {0}", vbCrLf)
                strQuery &= String.Format("CAST(isnull(A.Cancelado,0) AS BIT) as [Cancelado] {0}", vbCrLf)
                strQuery &= String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptor = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf)
                ' Anio and Mes are integers and go into the text unquoted.
                strQuery &= String.Format("where A.NUM_DOC>0{0} and YEAR(A.FechaPago) = {1} AND MONTH(A.FechaPago) = {2} and A.Origen = 'Recibos de Nómina'", str, Anio, Mes)
                Return SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 900)
            Catch ex As Exception
                Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' NumEmpleado is compared on the employee side of the LEFT JOIN. Receipts with no matching
        ''' live employee have NULL there, so they are never returned, and the join acts as an inner
        ''' join. An empty or Nothing Mes returns all months of the year. CVE_BLOQ and Mes are
        ''' returned in addition to the columns the other listings return.
        ''' </summary>
        Public Function GetRecibosNominasByNumEmpleadoAndRFC(ByVal Anio As Integer, ByVal NumEmpleado As String, ByVal RFC As String, Optional ByVal GetCancelled As Boolean = True, Optional ByVal Mes As String = "") As DataTable
            Try
                ''source table
                Dim proxy As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim maestraTableName = proxy.GetHeaderTableName("gMaestra")
                Dim eEmployeeTableName = proxy.GetHeaderTableName("eEmployee")
                Dim str As String = String.Empty
                Dim str2 As String = String.Empty
                If GetCancelled = False Then
                    str = " and isnull(A.Cancelado,0)=0"
                End If
                If Not String.IsNullOrEmpty(Mes) Then
                    ' Mes is compared as text against the stored value, so its format must match
                    ' exactly; '1' does not match '01'.
                    str2 = String.Format(" and A.Mes = '{0}'", EscapeSql(Mes))
                End If
                Dim strQuery As String = String.Empty
                strQuery &= String.Format("select A.CVE_BLOQ,A.NUM_DOC as [Id],B.NumEmpleado,A.RFCReceptor,A.RazonSocialReceptor,B.Departamento,A.Serie,A.Folio, {0}", vbCrLf)
                strQuery &= String.Format("A.UUID,A.Total,A.FechaFacturacion,A.FechaTimbrado,A.IdPDF,A.TipoNomina,A.PeriodicidadPago,A.FechaPago, {0}", vbCrLf)
                strQuery &= String.Format("CAST(isnull(A.Cancelado,0) AS BIT) as [Cancelado] {0}, A.Mes ", vbCrLf)
                strQuery &= String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptor = B.RFC {2}", maestraTableName, eEmployeeTableName, vbCrLf)
                ' NumEmpleado and RFCReceptor are matched exactly as given, with escaping but no
                ' trimming.
                strQuery &= String.Format("where A.NUM_DOC>0{0} and A.Anio = {1}{2} and A.Origen = 'Recibos de Nómina' and NumEmpleado='{3}' and RFCReceptor='{4}'", str, Anio, str2, EscapeSql(NumEmpleado), EscapeSql(RFC))
                Return SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 900)
            Catch ex As Exception
                Throw New Exception(String.Format("GetRecibosNominasByNumEmpleadoAndRFC: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Same listing as GetRecibosNominas, read from the SAT copy. Each SAT column is aliased to
        ''' the regular column name, so callers can read both results with the same code.
        ''' Cancellation is taken from CanceladoSAT.
        ''' </summary>
        Public Function GetRecibosNominasSAT(ByVal Anio As Integer, ByVal Mes As String, Optional ByVal GetCancelled As Boolean = True) As DataTable
            Try
                Dim proxy As New CLS_MAESTRA
                Dim maestraSATTableName = proxy.GetHeaderTableName("gMaestraSAT")
                Dim eEmployeeTableName = proxy.GetHeaderTableName("eEmployee")
                Dim str As String = String.Empty
                If GetCancelled = False Then
                    str = " and isnull(A.CanceladoSAT,0)=0"
                End If
                Dim strQuery As String = String.Empty
                ' The employee join uses RFCReceptorSAT. Employee columns still come from the
                ' single eEmployee table shared with the regular listings.
                strQuery &= String.Format("select A.NUM_DOC as [Id],B.NumEmpleado as NumEmpleado,A.RFCReceptorSAT as RFCReceptor,A.RazonSocialReceptorSAT as RazonSocialReceptor,B.Departamento as Departamento,A.SerieSAT as Serie,A.FolioSAT as Folio, {0}", vbCrLf)
                strQuery &= String.Format("A.UUIDSAT as UUID,A.TotalSAT as Total,A.FechaFacturacionSAT as FechaFacturacion,A.FechaTimbradoSAT as FechaTimbrado,A.IdPDFSAT as IdPDF,A.TipoNominaSAT as TipoNomina,A.PeriodicidadPagoSAT as PeriodicidadPago,A.FechaPagoSAT as FechaPago, {0}", vbCrLf)
                strQuery &= String.Format("CAST(isnull(A.CanceladoSAT,0) AS BIT) as [Cancelado] {0}", vbCrLf)
                strQuery &= String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptorSAT = B.RFC {2}", maestraSATTableName, eEmployeeTableName, vbCrLf)
                ' MesSAT is compared as text, just as Mes is in GetRecibosNominas.
                strQuery &= String.Format("where A.NUM_DOC>0{0} and A.AnioSAT = {1} and A.MesSAT = '{2}' and A.OrigenSAT = 'Recibos de Nómina'", str, Anio, EscapeSql(Mes))
                ' The query text is written to SQLNomina.txt before it runs.
                CLS_FileAccess.WriteTextFile("SQLNomina.txt", strQuery)
                Return SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 900)
            Catch ex As Exception
                Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' SAT counterpart of GetRecibosNominasByFechaPago. The period comes from FechaPagoSAT, so
        ''' rows with a NULL FechaPagoSAT never match.
        ''' </summary>
        Public Function GetRecibosNominasSATByFechaPago(ByVal Anio As Integer, ByVal Mes As Integer, Optional ByVal GetCancelled As Boolean = True) As DataTable
            Try
                Dim proxy As New CLS_MAESTRA
                Dim maestraSATTableName = proxy.GetHeaderTableName("gMaestraSAT")
                Dim eEmployeeTableName = proxy.GetHeaderTableName("eEmployee")
                Dim str As String = String.Empty
                If GetCancelled = False Then
                    str = " and isnull(A.CanceladoSAT,0)=0"
                End If
                Dim strQuery As String = String.Empty
                strQuery &= String.Format("select A.NUM_DOC as [Id],B.NumEmpleado as NumEmpleado,A.RFCReceptorSAT as RFCReceptor,A.RazonSocialReceptorSAT as RazonSocialReceptor,B.Departamento as Departamento,A.SerieSAT as Serie,A.FolioSAT as Folio, {0}", vbCrLf)
                strQuery &= String.Format("A.UUIDSAT as UUID,A.TotalSAT as Total,A.FechaFacturacionSAT as FechaFacturacion,A.FechaTimbradoSAT as FechaTimbrado,A.IdPDFSAT as IdPDF,A.TipoNominaSAT as TipoNomina,A.PeriodicidadPagoSAT as PeriodicidadPago,A.FechaPagoSAT as FechaPago, {0}", vbCrLf)
                strQuery &= String.Format("CAST(isnull(A.CanceladoSAT,0) AS BIT) as [Cancelado] {0}", vbCrLf)
                strQuery &= String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptorSAT = B.RFC {2}", maestraSATTableName, eEmployeeTableName, vbCrLf)
                ' YEAR and MONTH are applied to FechaPagoSAT, the SAT copy's payment date.
                strQuery &= String.Format("where A.NUM_DOC>0{0} and YEAR(A.FechaPagoSAT) = {1} AND MONTH(A.FechaPagoSAT) = {2} and A.OrigenSAT = 'Recibos de Nómina'", str, Anio, Mes)
                Return SqlHelper.ExecuteDatatable(strQuery, ConnectionString, 900)
            Catch ex As Exception
                Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Fetches the stamped XML for the UUIDs held in the first column of each row, joined into
        ''' one IN list; for example rows x and y give 'x','y'. Returns Nothing for a Nothing or
        ''' empty table. UUIDs not found are simply absent from the result. A UUID repeated in the
        ''' input still yields only its stored rows.
        ''' </summary>
        Public Function GetXMLgMaestra(ByVal UUIDs As DataTable) As DataTable
            Try
                If UUIDs IsNot Nothing AndAlso UUIDs.Rows.Count > 0 Then
                    Dim sqlQuery As String, UUIDList As String = String.Empty

                    ' Only column 0 of each row is read; any other columns in the input table are
                    ' ignored.
                    For Each Row As DataRow In UUIDs.Rows
                        If String.IsNullOrEmpty(UUIDList) Then
                            UUIDList &= String.Format("'{0}'", EscapeSql(Row.Item(0).ToString()))
                        Else
                            UUIDList &= String.Format(",'{0}'", EscapeSql(Row.Item(0).ToString()))
                        End If
                    Next

                    If String.IsNullOrEmpty(UUIDList) Then Return Nothing
                    ' This table lookup gets no connection string from this instance, unlike
                    ' GetXMLgMaestraForKiosko.
                    Dim gMaestraTableName As String = (New CLS_MAESTRA).GetHeaderTableName("gMaestra")
                    ' Rows come back in no guaranteed order, so match them to the request by the
                    ' UUID column.
                    sqlQuery = String.Format("select UUID, XML from {0} where UUID in ({1})", gMaestraTableName, UUIDList)
                    Return SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetXMLgMaestra: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same as GetXMLgMaestra, except that the master table name is resolved through this
        ''' instance's ConnectionString.
        ''' </summary>
        Public Function GetXMLgMaestraForKiosko(ByVal UUIDs As DataTable) As DataTable
            Try
                If UUIDs IsNot Nothing AndAlso UUIDs.Rows.Count > 0 Then
                    Dim sqlQuery As String, UUIDList As String = String.Empty

                    For Each Row As DataRow In UUIDs.Rows
                        If String.IsNullOrEmpty(UUIDList) Then
                            UUIDList &= String.Format("'{0}'", EscapeSql(Row.Item(0).ToString()))
                        Else
                            UUIDList &= String.Format(",'{0}'", EscapeSql(Row.Item(0).ToString()))
                        End If
                    Next

                    If String.IsNullOrEmpty(UUIDList) Then Return Nothing
                    Dim proxy As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim gMaestraTableName As String = proxy.GetHeaderTableName("gMaestra")
                    sqlQuery = String.Format("select UUID, XML from {0} where UUID in ({1})", gMaestraTableName, UUIDList)
                    Return SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetXMLgMaestraForKiosko: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' SAT counterpart of GetXMLgMaestra. UUIDSAT and XMLSAT are aliased to UUID and XML, so
        ''' callers read the same column names from either copy.
        ''' </summary>
        Public Function GetXMLgMaestraSAT(ByVal UUIDs As DataTable) As DataTable
            Try
                If UUIDs IsNot Nothing AndAlso UUIDs.Rows.Count > 0 Then
                    Dim sqlQuery As String, UUIDList As String = String.Empty

                    For Each Row As DataRow In UUIDs.Rows
                        If String.IsNullOrEmpty(UUIDList) Then
                            UUIDList &= String.Format("'{0}'", EscapeSql(Row.Item(0).ToString()))
                        Else
                            UUIDList &= String.Format(",'{0}'", EscapeSql(Row.Item(0).ToString()))
                        End If
                    Next

                    If String.IsNullOrEmpty(UUIDList) Then Return Nothing
                    ' The SAT table name is resolved without this instance's connection string.
                    Dim gMaestraTableName As String = (New CLS_MAESTRA).GetHeaderTableName("gMaestraSAT")
                    sqlQuery = String.Format("select UUIDSAT as [UUID], XMLSAT as [XML] from {0} where UUIDSAT in ({1})", gMaestraTableName, UUIDList)
                    Return SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetXMLgMaestraSAT: {0}", ex.Message))
            End Try
        End Function

    End Class

End Namespace
