' Rebuilds a layout table of received invoices for a date range and returns its rows.
' GetLayoutFromReceived first asks CLS_MAESTRA for the physical names of the supplier,
' received-invoice and layout tables. It then builds one SQL batch: truncate the layout table,
' insert-select invoice rows left-joined to suppliers by RFC, copy CVE_ENC into NUM_DOC, and
' select the layout columns. The batch runs through the inherited ExecuteDatatable. Because the
' layout table is emptied at the start of every call, it only ever holds the rows of the latest
' call.
Imports System
Imports System.Data
Imports System.Text

Imports LORVAVEX.MINETRA.CrossCutting.DataLayer
Imports LORVAVEX.MINETRA.CrossCutting

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
''' <summary>
''' Uses ConnectionString and ExecuteDatatable from CLS_BaseDataObject, so the connection string
''' must be set before GetLayoutFromReceived is called.
''' </summary>
Public Class CLS_LorratoDAO
    Inherits CLS_BaseDataObject

    Sub New()

    End Sub

#Region "layout"

    ''' <summary>
    ''' FechaInicial and FechaFinal form an inclusive range of whole days, because their time parts
    ''' are dropped both in formatting and in SQL; the returned table holds the rows of the batch's
    ''' final select.
    ''' </summary>
    Public Function GetLayoutFromReceived(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As System.Data.DataTable
        Try
            ' The lookup gets this object's connection string, so table names are resolved against
            ' the same database the batch runs on.
            Dim mastDAO = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            ' Logical names are mapped to physical table names, and only the resolved names are
            ' put into the SQL text.
            Dim strProveedores = mastDAO.GetHeaderTableName("eSupplier")
            Dim strFacturasRecibidas = mastDAO.GetHeaderTableName("eFact_ReceivedCFD")
            Dim strLayoutETS = mastDAO.GetHeaderTableName("MkLayoutRecibidas_02")

            Dim mdStringBuilder As New Text.StringBuilder
            '*******************************************************
            'EMPIEZA PROCESSO DE GENERACION
            '*******************************************************

            mdStringBuilder.AppendFormat("truncate table {0} ", strLayoutETS)
            ' The blank lines only separate statements; the whole text is sent as one batch, and
            ' the truncate has to run before the insert.
            mdStringBuilder.AppendLine()
            mdStringBuilder.AppendLine()
            ' The insert matches columns to the select expressions below by position, not by their
            ' aliases, so all 45 entries must stay in the same order in both lists.
            mdStringBuilder.AppendFormat("insert {0}(" &
                             "[CVE_BLOQ]" &
                             ",[NUM_DOC]" &
                             ",[FHA_ALTA]" &
                             ",[USUARIO]" &
                             ",[Mes]" &
                             ",[Anio]" &
                             ",[Carpeta]" &
                             ",[Area]" &
                             ",[NoProveedor]" &
                             ",[RazonSocial]" &
                             ",[RFC]" &
                             ",[Referencia]" &
                             ",[TipoCompra]" &
                             ",[LiquidacionFactura]" &
                             ",[Divisa]" &
                             ",[FechaEmision]" &
                             ",[FechaRecepcion]" &
                             ",[Concepto]" &
                             ",[ReferenciaFiscal]" &
                             ",[Importe]" &
                             ",[MetodoPago]" &
                             ",[FechaVencimiento]" &
                             ",[CuentaBancaria]" &
                             ",[CuentaMayor1]" &
                             ",[CuentaAuxiliar1]" &
                             ",[Importe1]" &
                             ",[CuentaMayor2]" &
                             ",[CuentaAuxiliar2]" &
                             ",[Importe2]" &
                             ",[CuentaMayor3]" &
                             ",[CuentaAuxiliar3]" &
                             ",[Importe3]" &
                             ",[Operacion]" &
                             ",[Naturaleza1]" &
                             ",[Base1]" &
                             ",[Tipo1]" &
                             ",[Cuota1]" &
                             ",[Naturaleza2]" &
                             ",[Base2]" &
                             ",[Tipo2]" &
                             ",[Cuota2]" &
                             ",[Naturaleza3]" &
                             ",[Base3]" &
                             ",[Tipo3]" &
                             ",[Cuota3]) ", strLayoutETS)
            mdStringBuilder.AppendLine()

            ' CVE_BLOQ and NUM_DOC start at 0; NUM_DOC is overwritten by the update further down.
            mdStringBuilder.AppendFormat("select {0}", 0) 'CVE_BLOQ
            mdStringBuilder.Append(",0") 'NUM_DOC
            mdStringBuilder.Append(",getdate()") 'FHA_ALTA
            mdStringBuilder.Append(",'NASAi'") 'USUARIO
            ' Month and year come from the invoice date, not from the reception date.
            mdStringBuilder.Append(",month(e.InvoiceDate) as mesContable")  'Mes
            mdStringBuilder.Append(",year(e.InvoiceDate) as anioContable")  'Anio
            mdStringBuilder.Append(",85 as carpeta")  'Carpeta
            mdStringBuilder.Append(",'' as area")  'Area
            ' The left join keeps invoices with no matching supplier; isnull turns the missing
            ' supplier key into an empty string, while RazonSocial and RFC are always taken from
            ' the invoice itself.
            mdStringBuilder.Append(",isnull(p.ClaveProveedor,'') as NoProveedro")  'NoProveedor
            mdStringBuilder.Append(",e.EmisorName as RazonSocial")  'RazonSocial
            mdStringBuilder.Append(",e.EmisorRFC as RFC")  'RFC
            ' Each part is wrapped in isnull, because under SQL Server's default a NULL operand
            ' makes the whole concatenation NULL. Series 'A' with number '123' gives 'A123', and a
            ' NULL series gives '123'.
            mdStringBuilder.Append(",isnull(e.FolioSeries,'') + ISNULL(e.FolioNumber,'') as Referencia") 'Referencia 
            mdStringBuilder.Append(",'A' as TipoCompra")  'TipoCompra
            ' e.Total feeds both LiquidacionFactura and Importe.
            mdStringBuilder.Append(",e.Total as Liquid_Fra") 'LiquidacionFactura
            mdStringBuilder.Append(",e.Moneda as Divisa") 'Divisa
            ' CONVERT style 120 produces 'yyyy-mm-dd hh:mi:ss', and LEFT(...,10) keeps only the
            ' date text.
            mdStringBuilder.Append(",LEFT(CONVERT(nvarchar(50),e.InvoiceDate,120),10) as FechaFactura") 'FechaEmision
            mdStringBuilder.Append(",LEFT(CONVERT(nvarchar(50),e.FHA_ALTA,120),10) as FechaRecepcion") 'FechaRecepcion
            mdStringBuilder.Append(",isnull(e.FolioSeries,'') + ISNULL(e.FolioNumber,'') as Concepto") 'Concepto
            mdStringBuilder.Append(",e.UUID as ReferenciaFiscal") 'ReferenciaFiscal
            mdStringBuilder.Append(",e.Total as Total") 'Importe
            mdStringBuilder.Append(",'F-TRANSFERENCIA' as MetodoPago") 'MetodoPago
            ' The due date is always the invoice date plus 5 days, written in the same
            ' 10-character text form.
            mdStringBuilder.Append(",LEFT(CONVERT(nvarchar(50),DATEADD(dd,5,e.InvoiceDate),120),10) as FechaVencimiento") 'FechaVencimiento
            mdStringBuilder.Append(",isnull(p.CtaDestSAT,'') as CuentaBanco") 'CuentaBancaria
            ' The accounting slots 1 to 3 and the second and third tax slots are filled with empty
            ' strings.
            mdStringBuilder.Append(",'' as CuentaMayor1") 'CuentaMayor1
            mdStringBuilder.Append(",'' as CuentaAuxiliar1") 'CuentaAuxiliar1
            mdStringBuilder.Append(",'' as Importe1") 'Importe1
            mdStringBuilder.Append(",'' as CuentaMayor2") 'CuentaMayor2
            mdStringBuilder.Append(",'' as CuentaAuxiliar2") 'CuentaAuxiliar2
            mdStringBuilder.Append(",'' as Importe2") 'Importe2
            mdStringBuilder.Append(",'' as CuentaMayor3") 'CuentaMayor3
            mdStringBuilder.Append(",'' as CuentaAuxiliar3") 'CuentaAuxiliar3
            mdStringBuilder.Append(",'' as Importe3") 'Importe3
            mdStringBuilder.Append(",'COMPRAS EN GENERAL' as Operacion") 'Operacion
            mdStringBuilder.Append(",'DEDUCIBLE' as Naturaleza1") 'Naturaleza1
            ' The base is net of discount: SubTotal 1000 and Descuento 100 give Base1 900. Cuota1
            ' is the stored IVA, not a value recomputed from Tipo1.
            mdStringBuilder.Append(",e.SubTotal-e.Descuento as Base1") 'Base1
            mdStringBuilder.Append(",e.TasaIVA as Tipo1") 'Tipo1
            mdStringBuilder.Append(",e.IVA as Cuota1") 'Cuota1
            mdStringBuilder.Append(",'' as Naturaleza2") 'Naturaleza2
            mdStringBuilder.Append(",'' as Base2") 'Base2
            mdStringBuilder.Append(",'' as Tipo2") 'Tipo2
            mdStringBuilder.Append(",'' as Cuota2") 'Cuota2
            mdStringBuilder.Append(",'' as Naturaleza3") 'Naturaleza3
            mdStringBuilder.Append(",'' as Base3") 'Base3
            mdStringBuilder.Append(",'' as Tipo3") 'Tipo3
            mdStringBuilder.Append(",'' as Cuota3") 'Cuota3
            mdStringBuilder.AppendLine()
            ' The join is on RFC, so an invoice whose RFC matches several supplier rows produces
            ' one layout row per match.
            mdStringBuilder.AppendFormat("from {0} e left join {1} p on e.EmisorRFC = p.RFC ", strFacturasRecibidas, strProveedores)
            mdStringBuilder.AppendLine()

            ' DATEADD(dd,0,DATEDIFF(dd,0,x)) moves both sides to midnight, so an invoice at 23:59
            ' on the final day is still inside the range; rows with NUM_DOC 0 or less are left
            ' out.
            mdStringBuilder.AppendFormat("where(e.NUM_DOC > 0) and DATEADD(dd,0,DATEDIFF(dd,0,InvoiceDate)) between DATEADD(dd,0,DATEDIFF(dd,0,'{0}')) and DATEADD(dd,0,DATEDIFF(dd,0,'{1}'))", FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
            mdStringBuilder.AppendLine()
            mdStringBuilder.AppendLine()
            ' CVE_ENC is not in the insert list, so NUM_DOC receives whatever value the table
            ' itself gives that column on insert.
            mdStringBuilder.AppendFormat("update {0} set NUM_DOC=CVE_ENC ", strLayoutETS)
            mdStringBuilder.AppendLine()
            mdStringBuilder.AppendLine()
            ' This is the only statement in the batch that returns rows; FHA_ALTA and USUARIO are
            ' written to the table but not returned.
            mdStringBuilder.AppendFormat("select [CVE_BLOQ],[NUM_DOC],[Mes],[Anio],[Carpeta],[Area],[NoProveedor],[RazonSocial],[RFC],[Referencia],[TipoCompra],[LiquidacionFactura],[Divisa],[FechaEmision],[FechaRecepcion],[Concepto],[ReferenciaFiscal],[Importe],[MetodoPago],[FechaVencimiento],[CuentaBancaria],[CuentaMayor1],[CuentaAuxiliar1],[Importe1],[CuentaMayor2],[CuentaAuxiliar2],[Importe2],[CuentaMayor3],[CuentaAuxiliar3],[Importe3],[Operacion],[Naturaleza1],[Base1],[Tipo1],[Cuota1],[Naturaleza2],[Base2],[Tipo2],[Cuota2],[Naturaleza3],[Base3],[Tipo3],[Cuota3] from {0}", strLayoutETS)
            Dim strSQL As String = mdStringBuilder.ToString()
            ' The batch is passed with both extra arguments set to Nothing.
            Return ExecuteDatatable(strSQL, Nothing, Nothing)
        Catch ex As Exception
            ' The error is rethrown with the method name in front; only the message is kept, not
            ' the original exception.
            Throw New Exception(String.Format("GetLayoutFromReceived: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace
