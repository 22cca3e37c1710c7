' Reads and maintains payroll receipt records that live in tables located by book name through
' CLS_MAESTRA or Functions.GetHeaderTableName, by building SQL text and running it through
' SqlHelper. FindBy turns a partly filled CLS_ReciboInfo into a WHERE clause and maps each
' returned row back through GetEntityObject. The report queries join the gMaestra or gMaestraSAT
' table to eEmployee, and the XML lookups turn a table of UUIDs into an IN list. Across these
' tables a row counts as live only while NUM_DOC > 0; ChkIfIsInDB retires rows by negating
' NUM_DOC. Every string value spliced into the SQL passes through EscapeSqlText first.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports System.Text
Namespace Data
''' <summary>
''' Most methods resolve their table names again on every call, so the only state carried between
''' calls is the connection string and the last resolved HeaderTableName.
''' </summary>
Public Class CLS_ReciboDAL
    ''' <summary>
    ''' Book key that is passed to the table-name lookups; ChkIfIsInDB appends "SAT" to it to reach
    ''' the paired SAT book.
    ''' </summary>
    Public Const m_BookName As String = "gRecibos"
    ''' <summary>
    ''' Set by ChkIfIsInDB, ActualizarComprobanteIdXUUID and the two index builders, so after any of
    ''' them it holds the table name that call resolved.
    ''' </summary>
    Private HeaderTableName As String = String.Empty
    ''' <summary>
    ''' Source of the column names used in the WHERE clauses, the index definitions and the
    ''' row-to-entity mapping; columns are read only through these names.
    ''' </summary>
    Private m_fieldName As New CLS_ReciboInfo.FieldNames()
    Private m_ConnectionString As String

    ''' <summary>
    ''' Only a non-empty CONFIG.SystemConnectionString is copied, so if it is empty the property
    ''' stays Nothing until a caller assigns it.
    ''' </summary>
    Public Sub New()
        If (Not (String.IsNullOrEmpty(CONFIG.SystemConnectionString))) Then
            Me.ConnectionString = CONFIG.SystemConnectionString
        End If
    End Sub

#Region "Propiedades"

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get

        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' FindBy, ChkIfIsInDB and both index builders read the book through this property rather than
    ''' the constant, so an override changes which table they work on.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property

    ''' <summary>
    ''' Overridable for the same reason as BookName: GetEntityObject and FindBy read every column
    ''' name through this property.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName() As CLS_ReciboInfo.FieldNames
        Get
            Return m_fieldName
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Query by example: each of ComprobanteBookId, ComprobanteId, Id and Folio whose value differs
    ''' from a freshly constructed CLS_ReciboInfo becomes an equality filter. Returns Nothing, not
    ''' an empty list, when the argument is Nothing or no live row matches.
    ''' </summary>
    Public Overridable Function FindBy(ReciboInfo As CLS_ReciboInfo) As List(Of CLS_ReciboInfo)
        Dim ContratoMaestroInfoCol As List(Of CLS_ReciboInfo) = Nothing

        If ReciboInfo IsNot Nothing Then
            'Se obtiene el nombre de la tabla 
            Dim Maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = Maestra.GetHeaderTableName(Me.BookName)

            ' The base filter keeps only rows with a positive NUM_DOC, which excludes rows that
            ' ChkIfIsInDB has negated.
            Dim SqlWhere As String = " where num_doc > 0 "

            ' A new instance supplies the "not set" value for each field. If Id is 42 and every
            ' other field is left as a new instance holds it, the clause becomes " where num_doc >
            ' 0  and <Id column> = 42".
            Dim Oentity As New CLS_ReciboInfo()
            If Oentity.ComprobanteBookId <> ReciboInfo.ComprobanteBookId Then
                SqlWhere = SqlWhere + String.Format(" and {0} = {1}", Me.FieldName.ComprobanteBookId, ReciboInfo.ComprobanteBookId)
            End If

            If Oentity.ComprobanteId <> ReciboInfo.ComprobanteId Then
                SqlWhere = SqlWhere + String.Format(" and {0} = {1}", Me.FieldName.ComprobanteId, ReciboInfo.ComprobanteId)
            End If

            If Oentity.Id <> ReciboInfo.Id Then
                SqlWhere = SqlWhere + String.Format(" and {0} = {1}", Me.FieldName.Id, ReciboInfo.Id)
            End If

            If Oentity.Folio <> ReciboInfo.Folio Then
                ' Folio is the only text filter, so it is the only one quoted and escaped; the
                ' numeric values are formatted in bare.
                SqlWhere = SqlWhere + String.Format(" and {0} = '{1}'", Me.FieldName.Folio, EscapeSqlText(ReciboInfo.Folio))
            End If

            Dim Datos As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} {1}", TableName, SqlWhere), Me.ConnectionString)

            ' An empty result leaves ContratoMaestroInfoCol as Nothing, so callers have to check
            ' for Nothing rather than for Count = 0.
            If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                Dim resultCol As New List(Of CLS_ReciboInfo)
                For Each row As DataRow In Datos.Rows
                    resultCol.Add(GetEntityObject(row))
                Next

                ContratoMaestroInfoCol = resultCol
            End If
        End If

        Return ContratoMaestroInfoCol
    End Function

    ''' <summary>
    ''' Builds one entity from one result row. Numeric, date and flag columns are assigned only when
    ''' they are not DBNull, so a NULL column leaves the property at whatever a new CLS_ReciboInfo
    ''' holds. Text columns go through ToString.Trim, which turns DBNull into "". Any column named
    ''' in FieldNames but absent from the row makes the indexer throw.
    ''' </summary>
    Private Function GetEntityObject(Row As DataRow) As CLS_ReciboInfo
        If Row IsNot Nothing Then
            Dim Recibo As New CLS_ReciboInfo()
            With Recibo
                If Not IsDBNull(Row(FieldName.AccionPrecioAlOtorgarse)) Then .AccionPrecioAlOtorgarse = Row(FieldName.AccionPrecioAlOtorgarse)
                If Not IsDBNull(Row(FieldName.AccionValorMercado)) Then .AccionValorMercado = Row(FieldName.AccionValorMercado)
                If Not IsDBNull(Row(FieldName.Antiguedad)) Then .Antiguedad = Row(FieldName.Antiguedad)
                .Banco = Row(FieldName.Banco).ToString.Trim
                .Calle = Row(FieldName.Calle).ToString.Trim
                .CLABE = Row(FieldName.CLABE).ToString.Trim
                .Clave = Row(FieldName.Clave).ToString.Trim
                .ClaveEntFed = Row(FieldName.ClaveEntFed).ToString.Trim
                .ClaveNomina = Row(FieldName.ClaveNomina).ToString.Trim
                .CodigoPostal = Row(FieldName.CodigoPostal).ToString.Trim
                .Colonia = Row(FieldName.Colonia).ToString.Trim
                If Not IsDBNull(Row(FieldName.CompensacionAnio)) Then .CompensacionAnio = Row(FieldName.CompensacionAnio)
                If Not IsDBNull(Row(FieldName.CompensacionRemanenteSalFav)) Then .CompensacionRemanenteSalFav = Row(FieldName.CompensacionRemanenteSalFav)
                If Not IsDBNull(Row(FieldName.CompensacionSaldoAFavor)) Then .CompensacionSaldoAFavor = Row(FieldName.CompensacionSaldoAFavor)
                If Not IsDBNull(Row(FieldName.ComprobanteBookId)) Then .ComprobanteBookId = Row(FieldName.ComprobanteBookId)
                If Not IsDBNull(Row(FieldName.ComprobanteId)) Then .ComprobanteId = Row(FieldName.ComprobanteId)
                .Concepto = Row(FieldName.Concepto).ToString.Trim
                .ConceptoPago = Row(FieldName.ConceptoPago).ToString.Trim
                .CondicionesDePago = Row(FieldName.CondicionesDePago).ToString.Trim
                .CuentaBancaria = Row(FieldName.CuentaBancaria).ToString.Trim
                .CURP = Row(FieldName.CURP).ToString.Trim
                If Not IsDBNull(Row(FieldName.DeduccionImporte)) Then .DeduccionImporte = Row(FieldName.DeduccionImporte)
                .Departamento = Row(FieldName.Departamento).ToString.Trim
                If Not IsDBNull(Row(FieldName.DescuentoIncapacidad)) Then .DescuentoIncapacidad = Row(FieldName.DescuentoIncapacidad)
                If Not IsDBNull(Row(FieldName.DiasHorasExtra)) Then .DiasHorasExtra = Row(FieldName.DiasHorasExtra)
                If Not IsDBNull(Row(FieldName.DiasIncapacidad)) Then .DiasIncapacidad = Row(FieldName.DiasIncapacidad)
                .Email = Row(FieldName.Email).ToString.Trim
                .EmisorCurp = Row(FieldName.EmisorCurp).ToString.Trim
                .ErrorMessage = Row(FieldName.ErrorMessage).ToString.Trim
                .Estado = Row(FieldName.Estado).ToString.Trim
                If Not IsDBNull(Row(FieldName.FechaFinalPago)) Then .FechaFinalPago = Row(FieldName.FechaFinalPago)
                If Not IsDBNull(Row(FieldName.FechaInicialPago)) Then .FechaInicialPago = Row(FieldName.FechaInicialPago)
                If Not IsDBNull(Row(FieldName.FechaInicioRelLaboral)) Then .FechaInicioRelLaboral = Row(FieldName.FechaInicioRelLaboral)
                If Not IsDBNull(Row(FieldName.FechaPago)) Then .FechaPago = Row(FieldName.FechaPago)
                .Folio = Row(FieldName.Folio).ToString.Trim
                .FormaPago = Row(FieldName.FormaPago).ToString.Trim
                If Not IsDBNull(Row(FieldName.HorasExtra)) Then .HorasExtra = Row(FieldName.HorasExtra)
                If Not IsDBNull(Row(FieldName.Id)) Then .Id = Row(FieldName.Id)
                If Not IsDBNull(Row(FieldName.IdBitacora)) Then .IdBitacora = Row(FieldName.IdBitacora)
                ' IdOperation is tested as text: NULL or a blank value becomes 0, and any other
                ' value is trimmed and assigned through late binding, so the assignment throws if
                ' the text does not convert to the property's type.
                If Row(FieldName.IdOperation).ToString.Trim = String.Empty Then
                    .IdOperation = 0
                Else
                    .IdOperation = Row(FieldName.IdOperation).trim
                End If
                If Not IsDBNull(Row(FieldName.ImporteExento)) Then .ImporteExento = Row(FieldName.ImporteExento)
                If Not IsDBNull(Row(FieldName.ImporteGravado)) Then .ImporteGravado = Row(FieldName.ImporteGravado)
                If Not IsDBNull(Row(FieldName.ImporteMonetario)) Then .ImporteMonetario = Row(FieldName.ImporteMonetario)
                If Not IsDBNull(Row(FieldName.ImportePagadoHorasExtra)) Then .ImportePagadoHorasExtra = Row(FieldName.ImportePagadoHorasExtra)
                If Not IsDBNull(Row(FieldName.IsCanceled)) Then .IsCanceled = Row(FieldName.IsCanceled)
                If Not IsDBNull(Row(FieldName.IsInZalrevik)) Then .IsInZalrevik = Row(FieldName.IsInZalrevik)
                If Not IsDBNull(Row(FieldName.IVAImporte)) Then .IVAImporte = Row(FieldName.IVAImporte)
                If Not IsDBNull(Row(FieldName.JubilacionIngresoAcumulable)) Then .JubilacionIngresoAcumulable = Row(FieldName.JubilacionIngresoAcumulable)
                If Not IsDBNull(Row(FieldName.JubilacionIngresoNoAcumulable)) Then .JubilacionIngresoNoAcumulable = Row(FieldName.JubilacionIngresoNoAcumulable)
                If Not IsDBNull(Row(FieldName.JubilacionMontoDiario)) Then .JubilacionMontoDiario = Row(FieldName.JubilacionMontoDiario)
                If Not IsDBNull(Row(FieldName.JubilacionTotalPacialidad)) Then .JubilacionTotalPacialidad = Row(FieldName.JubilacionTotalPacialidad)
                If Not IsDBNull(Row(FieldName.JubilacionTotalPagado)) Then .JubilacionTotalPagado = Row(FieldName.JubilacionTotalPagado)
                .Localidad = Row(FieldName.Localidad).ToString.Trim
                .MetodoPago = Row(FieldName.MetodoPago).ToString.Trim
                .Moneda = Row(FieldName.Moneda).ToString.Trim
                If Not IsDBNull(Row(FieldName.MontoRecursoPropio)) Then .MontoRecursoPropio = Row(FieldName.MontoRecursoPropio)
                .Municipio = Row(FieldName.Municipio).ToString.Trim
                If Not IsDBNull(Row(FieldName.NoControl).ToString.Trim) Then .NoControl = Row(FieldName.NoControl).ToString.Trim
                .NoExterior = Row(FieldName.NoExterior).ToString.Trim
                .NoInterior = Row(FieldName.NoInterior).ToString.Trim
                If Not IsDBNull(Row(FieldName.NumDiasPagados)) Then .NumDiasPagados = Row(FieldName.NumDiasPagados)
                .NumEmpleado = Row(FieldName.NumEmpleado).ToString.Trim
                .NumSeguridadSocial = Row(FieldName.NumSeguridadSocial).ToString.Trim
                .OrigenRecurso = Row(FieldName.OrigenRecurso).ToString.Trim
                .OtroPagoClave = Row(FieldName.OtroPagoClave).ToString.Trim
                .OtroPagoConcepto = Row(FieldName.OtroPagoConcepto).ToString.Trim
                If Not IsDBNull(Row(FieldName.OtroPagoImporte)) Then .OtroPagoImporte = Row(FieldName.OtroPagoImporte)
                If Not IsDBNull(Row(FieldName.OtroPagoSubsidioCausado)) Then .OtroPagoSubsidioCausado = Row(FieldName.OtroPagoSubsidioCausado)
                .Pais = Row(FieldName.Pais).ToString.Trim
                .PeriodicidadPago = Row(FieldName.PeriodicidadPago).ToString.Trim
                If Not IsDBNull(Row(FieldName.Procesado)) Then .Procesado = Row(FieldName.Procesado)
                .Puesto = Row(FieldName.Puesto).ToString.Trim
                .RazonSocial = Row(FieldName.RazonSocial).ToString.Trim
                .Referencia = Row(FieldName.Referencia).ToString.Trim
                .RegistroPatronal = Row(FieldName.RegistroPatronal).ToString.Trim
                .RFC = Row(FieldName.RFC).ToString.Trim
                .RfcPatronOrigen = Row(FieldName.RfcPatronOrigen).ToString.Trim
                .RiesgoPuesto = Row(FieldName.RiesgoPuesto).ToString.Trim
                If Not IsDBNull(Row(FieldName.SalarioBaseCotApor)) Then .SalarioBaseCotApor = Row(FieldName.SalarioBaseCotApor)
                If Not IsDBNull(Row(FieldName.SalarioDiarioIntegrado)) Then .SalarioDiarioIntegrado = Row(FieldName.SalarioDiarioIntegrado)
                If Not IsDBNull(Row(FieldName.SeparacionIngresoAcumulable)) Then .SeparacionIngresoAcumulable = Row(FieldName.SeparacionIngresoAcumulable)
                If Not IsDBNull(Row(FieldName.SeparacionIngresoNoAcumulable)) Then .SeparacionIngresoNoAcumulable = Row(FieldName.SeparacionIngresoNoAcumulable)
                If Not IsDBNull(Row(FieldName.SeparacionNumAniosServicio)) Then .SeparacionNumAniosServicio = Row(FieldName.SeparacionNumAniosServicio)
                If Not IsDBNull(Row(FieldName.SeparacionTotalPagado)) Then .SeparacionTotalPagado = Row(FieldName.SeparacionTotalPagado)
                If Not IsDBNull(Row(FieldName.SeparacionUltimoSueldoMensOrd)) Then .SeparacionUltimoSueldoMensOrd = Row(FieldName.SeparacionUltimoSueldoMensOrd)
                .Serie = Row(FieldName.Serie).ToString.Trim
                .Series_Folios = Row(FieldName.Series_Folios).ToString.Trim
                .Sindicalizado = Row(FieldName.Sindicalizado).ToString.Trim
                If Not IsDBNull(Row(FieldName.SubPorcentajeTiempo)) Then .SubPorcentajeTiempo = Row(FieldName.SubPorcentajeTiempo)
                .SubRFCLabora = Row(FieldName.SubRFCLabora).ToString.Trim
                If Not IsDBNull(Row(FieldName.Subtotal)) Then .Subtotal = Row(FieldName.Subtotal)
                If Not IsDBNull(Row(FieldName.Sucursal)) Then .Sucursal = Row(FieldName.Sucursal)
                .TipoContrato = Row(FieldName.TipoContrato).ToString.Trim
                If Not IsDBNull(Row(FieldName.TipodeCambio)) Then .TipodeCambio = Row(FieldName.TipodeCambio)
                .TipoHorasExtra = Row(FieldName.TipoHorasExtra).ToString.Trim
                If Not IsDBNull(Row(FieldName.TipoIncapacidad)) Then .TipoIncapacidad = Row(FieldName.TipoIncapacidad)
                .TipoJornada = Row(FieldName.TipoJornada).ToString.Trim
                .TipoMovimiento = Row(FieldName.TipoMovimiento).ToString.Trim
                .TipoNomina = Row(FieldName.TipoNomina).ToString.Trim
                .TipoOtroPago = Row(FieldName.TipoOtroPago).ToString.Trim
                .TipoPercepcion_Deduccion = Row(FieldName.TipoPercepcion_Deduccion).ToString.Trim
                .TipoRegimen = Row(FieldName.TipoRegimen).ToString.Trim
                If Not IsDBNull(Row(FieldName.Total)) Then .Total = Row(FieldName.Total)
                .Version = Row(FieldName.Version).ToString.Trim
            End With

            Return Recibo
        Else
            ' Reached only when FindBy's loop passes a Nothing row, which is the one case this
            ' method does not map.
            Throw New Exception("No recibí el objeto de datos para obtener la información.")
        End If
    End Function

    ''' <summary>
    ''' Retires every live row of the SAT book whose CLAVENOMINASAT equals claveNomina by flipping
    ''' NUM_DOC to its negative, e.g. 15 becomes -15. Because the SAT report queries filter on
    ''' NUM_DOC &gt; 0, those rows then drop out of them, and a repeated call finds nothing positive
    ''' to flip.
    ''' </summary>
    Public Sub ChkIfIsInDB(claveNomina As String)
        Try
            Dim Maestra As New CLS_MAESTRA() With {.ConnectionString = m_ConnectionString}
            ' This is the "gRecibosSAT" book, not the one BookName alone names, and the lookup
            ' uses the instance connection string.
            HeaderTableName = Maestra.GetHeaderTableName(Me.BookName & "SAT")

            ' The COUNT guard makes the UPDATE run only when at least one live row matches. The
            ' UPDATE carries the same WHERE clause, so rows that are already negative are never
            ' flipped back.
            Dim SQL As String = String.Format("IF (SELECT COUNT(NUM_DOC) FROM {0} WHERE CLAVENOMINASAT = '{1}' AND NUM_DOC > 0) > 0 BEGIN" & vbCrLf &
                                              " UPDATE {0} SET NUM_DOC = (NUM_DOC * (-1)) WHERE CLAVENOMINASAT = '{1}' AND NUM_DOC > 0;" & vbCrLf &
                                              "END", HeaderTableName, EscapeSqlText(claveNomina))
            SqlHelper.ExecuteNonQuery(SQL, m_ConnectionString)
        Catch ex As Exception
            ' Any failure comes back as a new Exception whose message carries this method's name
            ' and the original message; the original exception is not attached.
            Throw New Exception(String.Format("ChkIfIsInDB: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Links live receipt rows for a payroll key to the electronic invoice with the given UUID,
    ''' then writes that payroll key onto the gMaestra rows for the same UUID.
    ''' </summary>
    Public Sub ActualizarComprobanteIdXUUID(ClaveNomina As String, uuid As String)
        ' No connection string is set on this CLS_MAESTRA, unlike in FindBy, so these lookups use
        ' whatever it holds by default.
        Dim Maestra As New CLS_MAESTRA()
        Me.HeaderTableName = Maestra.GetHeaderTableName(Me.BookName)
        Dim gMaestraTableName As String = Maestra.GetHeaderTableName("gMaestra")
        Dim FacturaElectronicaTableName As String = Maestra.GetHeaderTableName("gComprobanteENC")
        ' The book id is found from the resolved table name and stored with each receipt, so a
        ' ComprobanteId can be read later together with the book it belongs to.
        Dim FacturaElectronicaBookId As Integer = Maestra.GetBookIdbyTableName(FacturaElectronicaTableName)
        ' Both statements go in one call, joined by a line feed, against
        ' CONFIG.SystemConnectionString rather than this instance's ConnectionString. If no live
        ' invoice has the UUID, the subquery yields NULL and COMPROBANTEID is set to NULL. If
        ' several match, TOP 1 keeps one of them. The second UPDATE has no NUM_DOC filter, so it
        ' also touches retired gMaestra rows.
        SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET {0}.COMPROBANTEBOOKID={2}, {0}.COMPROBANTEID=(SELECT TOP 1 {1}.NUM_DOC FROM {1} WHERE {1}.UUID='{4}' AND {1}.NUM_DOC > 0) WHERE {0}.NUM_DOC > 0 AND {0}.CLAVENOMINA='{3}';", Me.HeaderTableName, FacturaElectronicaTableName, FacturaElectronicaBookId, EscapeSqlText(ClaveNomina), EscapeSqlText(uuid)) & vbLf &
                             String.Format("UPDATE {0} SET ClaveNomina='{1}' WHERE UUID='{2}' ;", gMaestraTableName, EscapeSqlText(ClaveNomina), EscapeSqlText(uuid)), CONFIG.SystemConnectionString)
    End Sub

    ''' <summary>
    ''' Ensures the receipts table has an index on the ComprobanteId column. It returns True once
    ''' the statement has run and throws when the table name cannot be resolved, so False is never
    ''' returned.
    ''' </summary>
    Public Function CreateIdComprobanteIndex() As Boolean
        Dim comprobanteInfo As New CLS_gComprobanteInfo()
        Dim Maestra As New CLS_MAESTRA() With {.ConnectionString = m_ConnectionString}
        ' The table name comes from Functions.GetHeaderTableName, not from the CLS_MAESTRA created
        ' above.
        Me.HeaderTableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName)

        If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
            Dim sbSQlText As New StringBuilder

            ' The existence check is by name against sysindexes, so a second call does nothing.
            ' For a table T the index is named idx_T_IdComprobante.
            sbSQlText.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_IdComprobante')", Me.HeaderTableName))
            sbSQlText.AppendLine(String.Format("create index [idx_{0}_IdComprobante] ON [dbo].[{0}] ([{1}])", Me.HeaderTableName, Me.FieldName.ComprobanteId))

            ' The value 900 is the same third argument that the report queries pass to SqlHelper.
            SqlHelper.ExecuteNonQuery(sbSQlText.ToString(), Me.ConnectionString, 900)

            Return True
        Else
            Throw New Exception(String.Format("No fue posible encontrar la tabla del book [{0}].", Me.BookName))
        End If
    End Function

    ''' <summary>
    ''' Same pattern as CreateIdComprobanteIndex, but the index is on the ClaveNomina column, which
    ''' is the column ActualizarComprobanteIdXUUID filters on.
    ''' </summary>
    Public Function CreateClaveNominaIndex() As Boolean
        Dim Maestra As New CLS_MAESTRA() With {.ConnectionString = m_ConnectionString}
        Me.HeaderTableName = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(Me.BookName)

        If Not String.IsNullOrEmpty(Me.HeaderTableName) Then
            Dim sbSQlText As New StringBuilder

            ' For a table T the index is named idx_T_ClaveNomina. An index with that name anywhere
            ' in sysindexes also skips creation.
            sbSQlText.AppendLine(String.Format("IF NOT EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{0}_ClaveNomina')", Me.HeaderTableName))
            sbSQlText.AppendLine(String.Format("create index [idx_{0}_ClaveNomina] ON [dbo].[{0}] ([{1}])", Me.HeaderTableName, Me.FieldName.ClaveNomina))

            SqlHelper.ExecuteNonQuery(sbSQlText.ToString(), Me.ConnectionString, 900)

            Return True
        Else
            Throw New Exception(String.Format("No fue posible encontrar la tabla del book [{0}].", Me.BookName))
        End If
    End Function

    ''' <summary>
    ''' Lists the live payroll receipts ("Recibos de Nómina" origin) for a year and a text month
    ''' matched exactly against A.Mes. By default cancelled receipts are included. Passing False for
    ''' GetCancelled adds a filter in which a NULL Cancelado counts as not cancelled.
    ''' </summary>
    Public Function GetRecibosNominas(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim Maestra As New CLS_MAESTRA()
            Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestra")
            Dim eEmployeeTableName = Maestra.GetHeaderTableName("eEmployee")

            ' The filter starts with " and", so it is appended straight after "A.NUM_DOC>0" in the
            ' WHERE clause.
            Dim WhereIsCanceled As String = String.Empty
            If Not GetCancelled Then
                WhereIsCanceled = " and isnull(A.Cancelado,0)=0"
            End If

            ' The left outer join keeps receipts with no live employee of the same RFC; for those,
            ' NumEmpleado and Departamento come back NULL. Cancelado is returned as a BIT, with
            ' NULL read as 0.
            Return SqlHelper.ExecuteDatatable(String.Empty &
                                              String.Format("select A.NUM_DOC as [Id],B.NumEmpleado,A.RFCReceptor,A.RazonSocialReceptor,B.Departamento,A.Serie,A.Folio, {0}", vbCrLf) &
                                              String.Format("A.UUID,A.Total,A.FechaFacturacion,A.FechaTimbrado,A.IdPDF,A.TipoNomina,A.PeriodicidadPago,A.FechaPago, {0}", vbCrLf) &
                                              String.Format("CAST(isnull(A.Cancelado,0) AS BIT) as [Cancelado] {0}", vbCrLf) &
                                              String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptor = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf) &
                                              String.Format("where A.NUM_DOC>0{0} and A.Anio = {1} and A.Mes = '{2}' and A.Origen = 'Recibos de Nómina'", WhereIsCanceled, Anio, EscapeSqlText(Mes)), Me.ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same result shape as GetRecibosNominas, but the period is chosen by YEAR and MONTH of
    ''' FechaPago. Mes is therefore a month number, e.g. Anio 2023 with Mes 4 selects payments dated
    ''' in April.
    ''' </summary>
    Public Function GetRecibosNominasByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim Maestra As New CLS_MAESTRA()
            Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestra")
            Dim eEmployeeTableName = Maestra.GetHeaderTableName("eEmployee")

            Dim WhereIsCanceled As String = String.Empty
            If Not GetCancelled Then
                WhereIsCanceled = " and isnull(A.Cancelado,0)=0"
            End If

            Return SqlHelper.ExecuteDatatable(String.Empty &
                                              String.Format("select A.NUM_DOC as [Id],B.NumEmpleado,A.RFCReceptor,A.RazonSocialReceptor,B.Departamento,A.Serie,A.Folio, {0}", vbCrLf) &
                                              String.Format("A.UUID,A.Total,A.FechaFacturacion,A.FechaTimbrado,A.IdPDF,A.TipoNomina,A.PeriodicidadPago,A.FechaPago, {0}", vbCrLf) &
                                              String.Format("CAST(isnull(A.Cancelado,0) AS BIT) as [Cancelado] {0}", vbCrLf) &
                                              String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptor = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf) &
                                              String.Format("where A.NUM_DOC>0{0} and YEAR(A.FechaPago) = {1} AND MONTH(A.FechaPago) = {2} and A.Origen = 'Recibos de Nómina'", WhereIsCanceled, Anio, Mes), Me.ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' One employee's receipts for a year, also returning CVE_BLOQ and Mes. An empty or Nothing Mes
    ''' leaves out the month filter, so the whole year is returned. Because the WHERE clause
    ''' compares NumEmpleado, receipts without a matching live employee row fall out in spite of the
    ''' outer join.
    ''' </summary>
    Public Function GetRecibosNominasByNumEmpleadoAndRFC(Anio As Integer, NumEmpleado As String, RFC As String, Optional GetCancelled As Boolean = True, Optional Mes As String = "") As DataTable
        Try
            Dim Maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestra")
            Dim eEmployeeTableName = Maestra.GetHeaderTableName("eEmployee")

            Dim WhereIsCanceled As String = String.Empty
            Dim WhereMes As String = String.Empty
            If Not GetCancelled Then
                WhereIsCanceled = " and isnull(A.Cancelado,0)=0"
            End If

            ' Mes is optional here and compared as text against A.Mes, as in GetRecibosNominas.
            If Not String.IsNullOrEmpty(Mes) Then
                WhereMes = String.Format(" and A.Mes = '{0}'", EscapeSqlText(Mes))
            End If

            ' NumEmpleado and RFCReceptor appear unqualified in the WHERE clause, so the server
            ' resolves them against the columns of both joined tables.
            Return SqlHelper.ExecuteDatatable(String.Empty &
                                              String.Format("select A.CVE_BLOQ,A.NUM_DOC as [Id],B.NumEmpleado,A.RFCReceptor,A.RazonSocialReceptor,B.Departamento,A.Serie,A.Folio, {0}", vbCrLf) &
                                              String.Format("A.UUID,A.Total,A.FechaFacturacion,A.FechaTimbrado,A.IdPDF,A.TipoNomina,A.PeriodicidadPago,A.FechaPago, {0}", vbCrLf) &
                                              String.Format("CAST(isnull(A.Cancelado,0) AS BIT) as [Cancelado] {0}, A.Mes ", vbCrLf) &
                                              String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptor = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf) &
                                              String.Format("where A.NUM_DOC>0{0} and A.Anio = {1}{2} and A.Origen = 'Recibos de Nómina' and NumEmpleado='{3}' and RFCReceptor='{4}'", WhereIsCanceled, Anio, WhereMes, EscapeSqlText(NumEmpleado), EscapeSqlText(RFC)), Me.ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominasByNumEmpleadoAndRFC: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' SAT counterpart of GetRecibosNominas: it reads the SAT-suffixed columns of gMaestraSAT and
    ''' filters on AnioSAT, MesSAT, OrigenSAT and CanceladoSAT.
    ''' </summary>
    Public Function GetRecibosNominasSAT(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim Maestra As New CLS_MAESTRA()
            Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestraSAT")
            Dim eEmployeeTableName = Maestra.GetHeaderTableName("eEmployee")

            Dim WhereIsCanceled As String = String.Empty
            If Not GetCancelled Then
                WhereIsCanceled = " and isnull(A.CanceladoSAT,0)=0"
            End If

            Dim sSQL As String = String.Empty
            ' Every SAT column is aliased to the name the non-SAT queries return, so callers can
            ' consume either result with the same column names.
            sSQL += String.Format("select A.NUM_DOC as [Id],B.NumEmpleado as NumEmpleado,A.RFCReceptorSAT as RFCReceptor,A.RazonSocialReceptorSAT as RazonSocialReceptor,B.Departamento as Departamento,A.SerieSAT as Serie,A.FolioSAT as Folio, {0}", vbCrLf)
            sSQL += String.Format("A.UUIDSAT as UUID,A.TotalSAT as Total,A.FechaFacturacionSAT as FechaFacturacion,A.FechaTimbradoSAT as FechaTimbrado,A.IdPDFSAT as IdPDF,A.TipoNominaSAT as TipoNomina,A.PeriodicidadPagoSAT as PeriodicidadPago,A.FechaPagoSAT as FechaPago, {0}", vbCrLf)
            sSQL += String.Format("CAST(isnull(A.CanceladoSAT,0) AS BIT) as [Cancelado] {0}", vbCrLf)
            sSQL += String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptorSAT = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf)
            sSQL += String.Format("where A.NUM_DOC>0{0} and A.AnioSAT = {1} and A.MesSAT = '{2}' and A.OrigenSAT = 'Recibos de Nómina'", WhereIsCanceled, Anio, EscapeSqlText(Mes))

            ' The generated SQL text is written to SQLNomina.txt through
            ' CLS_FileAccess.WriteTextFile before it is executed, so a failure in that write stops
            ' the query from running.
            BusinessLayer.CLS_FileAccess.WriteTextFile("SQLNomina.txt", sSQL)

            Return SqlHelper.ExecuteDatatable(sSQL, Me.ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' SAT counterpart of GetRecibosNominasByFechaPago: it filters by YEAR and MONTH of
    ''' FechaPagoSAT and returns the same aliased columns as GetRecibosNominasSAT.
    ''' </summary>
    Public Function GetRecibosNominasSATByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Dim Maestra As New CLS_MAESTRA()
            Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestraSAT")
            Dim eEmployeeTableName = Maestra.GetHeaderTableName("eEmployee")

            Dim WhereIsCanceled As String = String.Empty
            If Not GetCancelled Then
                WhereIsCanceled = " and isnull(A.CanceladoSAT,0)=0"
            End If

            Return SqlHelper.ExecuteDatatable(String.Empty &
                                              String.Format("select A.NUM_DOC as [Id],B.NumEmpleado as NumEmpleado,A.RFCReceptorSAT as RFCReceptor,A.RazonSocialReceptorSAT as RazonSocialReceptor,B.Departamento as Departamento,A.SerieSAT as Serie,A.FolioSAT as Folio, {0}", vbCrLf) &
                                              String.Format("A.UUIDSAT as UUID,A.TotalSAT as Total,A.FechaFacturacionSAT as FechaFacturacion,A.FechaTimbradoSAT as FechaTimbrado,A.IdPDFSAT as IdPDF,A.TipoNominaSAT as TipoNomina,A.PeriodicidadPagoSAT as PeriodicidadPago,A.FechaPagoSAT as FechaPago, {0}", vbCrLf) &
                                              String.Format("CAST(isnull(A.CanceladoSAT,0) AS BIT) as [Cancelado] {0}", vbCrLf) &
                                              String.Format("from {0} as [A] left outer join {1} as [B] on B.NUM_DOC>0 and A.RFCReceptorSAT = B.RFC {2}", gMaestraTableName, eEmployeeTableName, vbCrLf) &
                                              String.Format("where A.NUM_DOC>0{0} and YEAR(A.FechaPagoSAT) = {1} AND MONTH(A.FechaPagoSAT) = {2} and A.OrigenSAT = 'Recibos de Nómina'", WhereIsCanceled, Anio, Mes), Me.ConnectionString, 900)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fetches UUID and XML from gMaestra for the UUIDs in the first column of the given table.
    ''' Returns Nothing when the table is Nothing or empty. Retired rows are not excluded, because
    ''' there is no NUM_DOC filter.
    ''' </summary>
    Public Function GetXMLgMaestra(UUIDs As DataTable) As DataTable
        Try
            If UUIDs IsNot Nothing AndAlso UUIDs.Rows.Count > 0 Then
                Dim uuid As String = String.Empty
                ' Builds a quoted, comma-separated IN list; rows holding A and B give 'A','B'. A
                ' DBNull cell becomes '' through Convert.ToString. Duplicates are kept, and the IN
                ' match ignores them.
                For Each row As DataRow In UUIDs.Rows
                    If String.IsNullOrEmpty(uuid) Then
                        uuid += String.Format("'{0}'", EscapeSqlText(Convert.ToString(row(0))))
                    Else
                        uuid += String.Format(",'{0}'", EscapeSqlText(Convert.ToString(row(0))))
                    End If
                Next

                ' After at least one row the list always contains quotes, so this branch is taken
                ' whenever the input had rows.
                If Not String.IsNullOrEmpty(uuid) Then
                    Dim Maestra As New CLS_MAESTRA()
                    Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestra")
                    Return SqlHelper.ExecuteDatatable(String.Format("select UUID, XML from {0} where UUID in ({1})", gMaestraTableName, uuid), Me.ConnectionString)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetXMLgMaestra: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Identical to GetXMLgMaestra except that the CLS_MAESTRA doing the table lookup is given this
    ''' instance's connection string.
    ''' </summary>
    Public Function GetXMLgMaestraForKiosko(UUIDs As DataTable) As DataTable
        Try
            If UUIDs IsNot Nothing AndAlso UUIDs.Rows.Count > 0 Then
                Dim uuid As String = String.Empty
                For Each row As DataRow In UUIDs.Rows
                    If String.IsNullOrEmpty(uuid) Then
                        uuid += String.Format("'{0}'", EscapeSqlText(Convert.ToString(row(0))))
                    Else
                        uuid += String.Format(",'{0}'", EscapeSqlText(Convert.ToString(row(0))))
                    End If
                Next

                If Not String.IsNullOrEmpty(uuid) Then
                    Dim Maestra As New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                    Dim gMaestraTableName = Maestra.GetHeaderTableName("gMaestra")
                    Return SqlHelper.ExecuteDatatable(String.Format("select UUID, XML from {0} where UUID in ({1})", gMaestraTableName, uuid), Me.ConnectionString)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetXMLgMaestraForKiosko: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same IN-list construction, but it matches against UUIDSAT in gMaestraSAT.
    ''' </summary>
    Public Function GetXMLgMaestraSAT(UUIDs As DataTable) As DataTable
        Try
            If UUIDs IsNot Nothing AndAlso UUIDs.Rows.Count > 0 Then
                Dim uuid As String = String.Empty
                For Each row As DataRow In UUIDs.Rows
                    If String.IsNullOrEmpty(uuid) Then
                        uuid += String.Format("'{0}'", EscapeSqlText(Convert.ToString(row(0))))
                    Else
                        uuid += String.Format(",'{0}'", EscapeSqlText(Convert.ToString(row(0))))
                    End If
                Next

                If Not String.IsNullOrEmpty(uuid) Then
                    Dim Maestra As New CLS_MAESTRA()
                    Dim gMaestraSATTableName = Maestra.GetHeaderTableName("gMaestraSAT")
                    ' XMLSAT and UUIDSAT are aliased to XML and UUID, so the result has the same
                    ' columns as GetXMLgMaestra.
                    Return SqlHelper.ExecuteDatatable(String.Format("select UUIDSAT as [UUID], XMLSAT as [XML] from {0} where UUIDSAT in ({1})", gMaestraSATTableName, uuid), Me.ConnectionString)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetXMLgMaestraSAT: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its '...' literal in the SQL text, e.g.
    ''' O'Neil becomes O''Neil. Nothing is returned unchanged, and String.Format then renders it as
    ''' an empty string.
    ''' </summary>
    Private Shared Function EscapeSqlText(value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Class
End Namespace
