' Builds a tree of payment-complement objects for one operation from several book tables, each
' read with a plain select. GetEntityObject maps a header row and loads its payments. Each payment
' row then loads its related documents and its tax groups, and each tax group loads its
' withholdings and transfers. Every loader resolves its table through
' CLS_MAESTRA.GetHeaderTableName using a book-name field, and filters on num_doc > 0 and
' OperacionId. Each child lookup passes the parent row's NUM_DOC as the OperacionId to match, so
' the levels are linked by document number rather than by the original operation id.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Security
Imports LORVAVEX.MINETRA.CoreFoundation.Security.NetCoreProvider
Imports LORVAVEX.MINETRA.Satelites.CoreLogic
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Documentos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Data
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Documentos


Namespace DataLayer.Complementos
Partial Public Class CLS_RecepcionPagosDAO
    Inherits CLS_BaseDataObject


    'Nombre de los libros

    Private Function GetEntityObject(ByVal row As DataRow) As CLS_RecepcionPagosInfo
        ' Returns Nothing when no row is given; otherwise maps the header columns and triggers the
        ' whole nested load through GetComplementoByOperationId2.
        Dim objRetorno As CLS_RecepcionPagosInfo = Nothing

        If row IsNot Nothing Then
            objRetorno = New CLS_RecepcionPagosInfo
            '    'Informacion Basica
            objRetorno.Id = row("NUM_DOC")
            objRetorno.Version = row("Version").ToString
            objRetorno.Pagos = New List(Of CLS_Pago)
            ' The header's NUM_DOC, not its OperacionId column, is passed as the id to match, so
            ' payments are found by their OperacionId equal to this document number. The empty
            ' list created just above is replaced by the returned list.
            objRetorno.Pagos = GetComplementoByOperationId2(objRetorno.Id)
            objRetorno.OperacionId = row("OperacionId")
            ' IIf evaluates both branches, so the column is read either way; a DBNull value is
            ' replaced by 0.
            objRetorno.OperacionBookId = IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0)
            objRetorno.OperacionGenericId = IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0)

        End If
        Return objRetorno
    End Function


    ''' <summary>
    ''' Always returns a list, never Nothing: it is empty when the table name cannot be resolved or
    ''' no rows match. Any exception from the lookup, the query or the row mapping propagates to the
    ''' caller, so one failure aborts the whole build.
    ''' </summary>
    Public Function GetComplementoByOperationId2(OperationId As Integer) As List(Of CLS_Pago)
        Dim result As New List(Of CLS_Pago)
        Try
            Dim obj As New CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim tableName As String
            ' An empty or Nothing table name skips the query entirely instead of failing.
            tableName = obj.GetHeaderTableName(m_BookName2)
            If Not String.IsNullOrEmpty(tableName) Then
                Dim sqlQuery As String
                ' For table T and id 15 this yields "select * from T where (num_doc > 0) and
                ' (OperacionId=15);". Rows whose num_doc is zero or negative are never returned.
                sqlQuery = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                Dim dt As DataTable
                dt = Me.ExecuteDatatable(sqlQuery, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows()
                        result.Add(GetEntityObject2(row))
                    Next
                End If
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Nullable columns fall back to defaults: text to "", amounts and flags to "0", and the
    ''' exchange rate to "1". The values are assigned as objects and rely on implicit conversion to
    ''' each property's type.
    ''' </summary>
    Private Function GetEntityObject2(ByVal row As DataRow) As CLS_Pago
        Dim objRetorno As CLS_Pago = Nothing


        If row IsNot Nothing Then
            objRetorno = New CLS_Pago
            '    'Informacion Basica
            objRetorno.Id = row("NUM_DOC")
            ' Only CuentaPago is trimmed; the other text columns are copied as stored.
            objRetorno.CuentaPago = IIf(IsDBNull(row("CuentaPago")), "", row("CuentaPago").ToString.Trim)
            objRetorno.FechaPago = IIf(IsDBNull(row("FechaPago")), "", row("FechaPago"))
            objRetorno.FormaDePagoP = IIf(IsDBNull(row("FormaDePagoP")), "", row("FormaDePagoP"))
            objRetorno.MonedaP = IIf(IsDBNull(row("MonedaP")), "", row("MonedaP"))
            ' A missing exchange rate defaults to "1" rather than "0".
            objRetorno.TipoCambioP = IIf(IsDBNull(row("TipoCambioP")), "1", row("TipoCambioP"))
            objRetorno.Monto = IIf(IsDBNull(row("Monto")), "0", row("Monto"))
            objRetorno.NumOperacion = IIf(IsDBNull(row("NumOperacion")), "", row("NumOperacion"))
            objRetorno.RfcEmisorCtaOrd = IIf(IsDBNull(row("RfcEmisorCtaOrd")), "", row("RfcEmisorCtaOrd"))
            objRetorno.NomBancoOrdExt = IIf(IsDBNull(row("NomBancoOrdExt")), "", row("NomBancoOrdExt"))
            objRetorno.CtaOrdenante = IIf(IsDBNull(row("CtaOrdenante")), "", row("CtaOrdenante"))
            objRetorno.RfcEmisorCtaBen = IIf(IsDBNull(row("RfcEmisorCtaBen")), "", row("RfcEmisorCtaBen"))
            objRetorno.CtaBeneficiario = IIf(IsDBNull(row("CtaBeneficiario")), "", row("CtaBeneficiario"))
            objRetorno.TipoCadPago = IIf(IsDBNull(row("TipoCadPago")), "", row("TipoCadPago"))
            objRetorno.CertPago = IIf(IsDBNull(row("CertPago")), "", row("CertPago"))
            objRetorno.CadPago = IIf(IsDBNull(row("CadPago")), "", row("CadPago"))
            objRetorno.SelloPago = IIf(IsDBNull(row("SelloPago")), "", row("SelloPago"))
            objRetorno.Documentos = New List(Of CLS_DoctoRelacionado)
            ' Each payment issues two further queries, for documents and tax groups, keyed by the
            ' payment's NUM_DOC. For example, a header with 2 payments costs 1 + 2×2 = 5 queries
            ' before any tax-group children are loaded.
            objRetorno.Documentos = GetComplementoByOperationId3(objRetorno.Id)
            objRetorno.Impuestos = New List(Of CLS_Impuestos)
            objRetorno.Impuestos = GetComplementoByOperationId4(objRetorno.Id)
            objRetorno.RFC = IIf(IsDBNull(row("RFC")), "", row("RFC"))
            objRetorno.IsGenerated = IIf(IsDBNull(row("IsGenerated")), "0", row("IsGenerated"))
            objRetorno.ComprobanteId = IIf(IsDBNull(row("ComprobanteId")), "0", row("ComprobanteId"))
            objRetorno.ComprobanteBookId = IIf(IsDBNull(row("ComprobanteBookId")), "0", row("ComprobanteBookId"))
            objRetorno.OperacionId = IIf(IsDBNull(row("OperacionId")), "0", row("OperacionId"))
            objRetorno.TotalPropina = IIf(IsDBNull(row("TotalPropina")), "0", row("TotalPropina"))
            objRetorno.GranTotalPago = IIf(IsDBNull(row("GranTotalPago")), "0", row("GranTotalPago"))
            objRetorno.NoDeControl = IIf(IsDBNull(row("NoDeControl")), "", row("NoDeControl"))
        End If
        Return objRetorno
    End Function

    ''' <summary>
    ''' Same lookup pattern as GetComplementoByOperationId2, using the related-document book name
    ''' and GetEntityObject3 for each row.
    ''' </summary>
    Public Function GetComplementoByOperationId3(OperationId As Integer) As List(Of CLS_DoctoRelacionado)
        Dim result As New List(Of CLS_DoctoRelacionado)
        Try
            Dim obj As New CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim tableName As String
            tableName = obj.GetHeaderTableName(m_BookName3)
            If Not String.IsNullOrEmpty(tableName) Then
                Dim sqlQuery As String
                sqlQuery = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                Dim dt As DataTable
                dt = Me.ExecuteDatatable(sqlQuery, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows()
                        result.Add(GetEntityObject3(row))
                    Next
                End If
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a related-document row. Columns read with ToString turn DBNull into "", while
    ''' IdDocumento, NUM_DOC and OperacionId are assigned without a null check. TipoCambioDR and
    ''' NumParcialidad default to "", and the tip and grand-total columns default to "0".
    ''' </summary>
    Private Function GetEntityObject3(ByVal row As DataRow) As CLS_DoctoRelacionado
        Dim objRetorno As CLS_DoctoRelacionado = Nothing


        If row IsNot Nothing Then
            objRetorno = New CLS_DoctoRelacionado
            '    'Informacion Basica
            objRetorno.Id = row("NUM_DOC")
            objRetorno.IdDocumento = row("IdDocumento")
            objRetorno.Serie = row("Serie").ToString
            objRetorno.Folio = row("Folio").ToString
            objRetorno.MonedaDR = row("MonedaDR").ToString
            objRetorno.TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
            objRetorno.MetodoDePagoDR = row("MetodoDePagoDR").ToString
            objRetorno.NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
            objRetorno.ImpSaldoAnt = row("ImpSaldoAnt").ToString
            objRetorno.ImpPagado = row("ImpPagado").ToString
            objRetorno.ImpSaldoInsoluto = row("ImpSaldoInsoluto").ToString
            objRetorno.OperacionId = row("OperacionId")
            objRetorno.PropinaAnt = IIf(Not IsDBNull(row("PropinaAnt")), row("PropinaAnt"), "0")
            objRetorno.PropinaPagada = IIf(Not IsDBNull(row("PropinaPagada")), row("PropinaPagada"), "0")
            objRetorno.PropinaInsoluto = IIf(Not IsDBNull(row("PropinaInsoluto")), row("PropinaInsoluto"), "0")
            objRetorno.GranTotal = IIf(Not IsDBNull(row("GranTotal")), row("GranTotal"), "0")
            ' The indexer returns DBNull rather than Nothing for SQL NULL, so the conditional call
            ' still runs and a null column becomes "".
            objRetorno.ObjetoImpDR = row("ObjetoImpDR")?.ToString()

        End If
        Return objRetorno
    End Function

    ''' <summary>
    ''' Same mapping as GetEntityObject3, except that MetodoDePagoDR and the three Imp* amount
    ''' columns are assigned as raw column values instead of through ToString.
    ''' </summary>
    Private Function GetEntityObj3(ByVal row As DataRow) As CLS_DoctoRelacionado
        Dim objRetorno As CLS_DoctoRelacionado = Nothing


        If row IsNot Nothing Then
            objRetorno = New CLS_DoctoRelacionado
            '    'Informacion Basica
            objRetorno.Id = row("NUM_DOC")
            objRetorno.IdDocumento = row("IdDocumento")
            objRetorno.Serie = row("Serie").ToString
            objRetorno.Folio = row("Folio").ToString
            objRetorno.MonedaDR = row("MonedaDR").ToString
            objRetorno.TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
            objRetorno.MetodoDePagoDR = row("MetodoDePagoDR")
            objRetorno.NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
            objRetorno.ImpSaldoAnt = row("ImpSaldoAnt")
            objRetorno.ImpPagado = row("ImpPagado")
            objRetorno.ImpSaldoInsoluto = row("ImpSaldoInsoluto")
            objRetorno.OperacionId = row("OperacionId")
            objRetorno.PropinaAnt = IIf(Not IsDBNull(row("PropinaAnt")), row("PropinaAnt"), "0")
            objRetorno.PropinaPagada = IIf(Not IsDBNull(row("PropinaPagada")), row("PropinaPagada"), "0")
            objRetorno.PropinaInsoluto = IIf(Not IsDBNull(row("PropinaInsoluto")), row("PropinaInsoluto"), "0")
            objRetorno.GranTotal = IIf(Not IsDBNull(row("GranTotal")), row("GranTotal"), "0")
            objRetorno.ObjetoImpDR = row("ObjetoImpDR")?.ToString()

        End If
        Return objRetorno
    End Function

    ''' <summary>
    ''' Loads the tax groups whose OperacionId equals the given payment NUM_DOC, following the same
    ''' pattern as the other loaders.
    ''' </summary>
    Public Function GetComplementoByOperationId4(OperationId As Integer) As List(Of CLS_Impuestos)
        Dim result As New List(Of CLS_Impuestos)
        Try
            Dim obj As New CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim tableName As String
            tableName = obj.GetHeaderTableName(m_BookName4)
            If Not String.IsNullOrEmpty(tableName) Then
                Dim sqlQuery As String
                sqlQuery = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                Dim dt As DataTable
                dt = Me.ExecuteDatatable(sqlQuery, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows()
                        result.Add(GetEntityObject4(row))
                    Next
                End If
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The two totals are assigned without a DBNull check. The withholding and transfer lists are
    ''' then loaded with this tax group's NUM_DOC as the id to match.
    ''' </summary>
    Private Function GetEntityObject4(ByVal row As DataRow) As CLS_Impuestos
        Dim objRetorno As CLS_Impuestos = Nothing


        If row IsNot Nothing Then
            objRetorno = New CLS_Impuestos
            '    'Informacion Basica
            objRetorno.Id = row("NUM_DOC")
            objRetorno.TotalImpuestosRetenidos = row("TotalImpuestosRetenidos")
            objRetorno.TotalImpuestosTrasladados = row("TotalImpuestosTrasladados")
            objRetorno.Retenciones = New List(Of CLS_Retencion)
            objRetorno.Retenciones = GetComplementoByOperationId5(objRetorno.Id)
            objRetorno.Traslados = New List(Of CLS_Traslado)
            objRetorno.Traslados = GetComplementoByOperationId6(objRetorno.Id)
        End If
        Return objRetorno
    End Function

    ''' <summary>
    ''' Loads the withholdings whose OperacionId equals the given tax-group NUM_DOC, using the
    ''' withholding book name and GetEntityObject5.
    ''' </summary>
    Public Function GetComplementoByOperationId5(OperationId As Integer) As List(Of CLS_Retencion)
        Dim result As New List(Of CLS_Retencion)
        Try
            Dim obj As New CLS_MAESTRA
            obj.ConnectionString = Me.ConnectionString
            Dim tableName As String
            tableName = obj.GetHeaderTableName(m_BookName5)
            If Not String.IsNullOrEmpty(tableName) Then
                Dim sqlQuery As String
                sqlQuery = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                Dim dt As DataTable
                dt = Me.ExecuteDatatable(sqlQuery, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows()
                        result.Add(GetEntityObject5(row))
                    Next
                End If
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Base and TasaOCuota are set only when the column is non-null, converted with
    ''' Convert.ToDecimal. Otherwise they keep whatever value a new CLS_Retencion holds.
    ''' </summary>
    Private Function GetEntityObject5(ByVal row As DataRow) As CLS_Retencion
        Dim objRetorno As CLS_Retencion = Nothing


        If row IsNot Nothing Then
            objRetorno = New CLS_Retencion
            '    'Informacion Basica
            objRetorno.Id = row("NUM_DOC")
            objRetorno.Impuesto = row("Impuesto")
            objRetorno.Importe = row("Importe")
            If Not IsDBNull(row("Base")) Then
                objRetorno.Base = Convert.ToDecimal(row("Base"))
            End If
            ' A DBNull TipoFactor becomes "" through DBNull.ToString.
            objRetorno.TipoFactor = row("TipoFactor")?.ToString()
            If Not IsDBNull(row("TasaOCuota")) Then
                objRetorno.TasaOCuota = Convert.ToDecimal(row("TasaOCuota"))
            End If
        End If
        Return objRetorno
    End Function

End Class
End Namespace
