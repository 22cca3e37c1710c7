' Builds and runs one SQL batch that refills a layout table with received invoices from a date
' range, then returns the refilled rows. The supplier, received-invoice and layout table names
' come from CLS_MAESTRA, which uses this object's connection string, and are written straight into
' the SQL text. The batch runs four steps in order. It empties the layout table, inserts one row
' per invoice left-joined to its supplier by RFC, copies CVE_ENC into NUM_DOC, and ends with a
' select. ExecuteDatatable returns the result of that select.
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.Funciones

Namespace DataLayer
Public Class CLS_LorratoDAO
	Inherits CLS_BaseDataObject
	Public Sub New()
	End Sub
	''' <summary>
	''' Returns the layout rows for invoices whose invoice date, with the time ignored, lies in the
	''' inclusive FechaInicial to FechaFinal range. Any error is rethrown as a new Exception that
	''' carries only the method name and the original message.
	''' </summary>
	Public Function GetLayoutFromReceived(
	ByVal FechaInicial As DateTime,
	ByVal FechaFinal As DateTime
  ) As DataTable
		Try
			Dim maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
			Dim TablaProveedor As String
			TablaProveedor = maestra.GetHeaderTableName("eSupplier")
			Dim TablaRecibidas As String
			TablaRecibidas = maestra.GetHeaderTableName("eFact_ReceivedCFD")

			Dim LayoutTable As String
			LayoutTable = maestra.GetHeaderTableName("MkLayoutRecibidas_02")

			Dim sql As String
			Dim sb As New StringBuilder
			' The layout table is emptied first, so the final select returns only the rows this
			' call inserted.
			sb.AppendFormat("truncate table {0} ", LayoutTable)
			sb.AppendLine()
			sb.AppendLine()

			sb.AppendFormat("insert {0}([CVE_BLOQ],[NUM_DOC],[FHA_ALTA],[USUARIO],[Mes],[Anio],[Carpeta],[Area],[NoProveedor],[RazonSocial],[RFC],[Referencia],[TipoCompra],[LiquidacionFactura],[Divisa],[FechaEmision],[FechaRecepcion],[Concepto],[ReferenciaFiscal],[Importe],[MetodoPago],[FechaVencimiento],[CuentaBancaria],[CuentaMayor1],[CuentaAuxiliar1],[Importe1],[CuentaMayor2],[CuentaAuxiliar2],[Importe2],[CuentaMayor3],[CuentaAuxiliar3],[Importe3],[Operacion],[Naturaleza1],[Base1],[Tipo1],[Cuota1],[Naturaleza2],[Base2],[Tipo2],[Cuota2],[Naturaleza3],[Base3],[Tipo3],[Cuota3]) ", LayoutTable)
			sb.AppendLine()
			' The select columns map to the insert list by position, not by alias, so aliases such
			' as NoProveedro have no effect. Any new column must go at the same position in both
			' lists.
			sb.AppendFormat("select {0}", 0) 'CVE_BLOQ'
			sb.Append(",0") 'NUM_DOC'
			sb.Append(",getdate()") 'FHA_ALTA'
			sb.Append(",'NASAi'") 'USUARIO'
			sb.Append(",month(e.InvoiceDate) as mesContable")
			sb.Append(",year(e.InvoiceDate) as anioContable")

			sb.Append(",85 as carpeta")
			sb.Append(",'' as area")
			sb.Append(",isnull(p.ClaveProveedor,'') as NoProveedro")
			sb.Append(",e.EmisorName as RazonSocial")
			sb.Append(",e.EmisorRFC as RFC")
			' Series and number are joined, with nulls treated as empty: series A and number 123
			' give A123, and a null series gives just 123.
			sb.Append(",isnull(e.FolioSeries,'') + ISNULL(e.FolioNumber,'') as Referencia")

			sb.Append(",'A' as TipoCompra")
			sb.Append(",e.Total as Liquid_Fra")
			sb.Append(",e.Moneda as Divisa")
			sb.Append(",LEFT(CONVERT(nvarchar(50),e.InvoiceDate,120),10) as FechaFactura")
			sb.Append(",LEFT(CONVERT(nvarchar(50),e.FHA_ALTA,120),10) as FechaRecepcion")
			sb.Append(",isnull(e.FolioSeries,'') + ISNULL(e.FolioNumber,'') as Concepto")
			sb.Append(",e.UUID as ReferenciaFiscal")
			sb.Append(",e.Total as Total")
			sb.Append(",'F-TRANSFERENCIA' as MetodoPago")
			' The due date is the invoice date plus five days. Style 120 cut to 10 characters
			' yields yyyy-mm-dd text with no time.
			sb.Append(",LEFT(CONVERT(nvarchar(50),DATEADD(dd,5,e.InvoiceDate),120),10) as FechaVencimiento")
			sb.Append(",isnull(p.CtaDestSAT,'') as CuentaBanco")
			sb.Append(",'' as CuentaMayor1")
			sb.Append(",'' as CuentaAuxiliar1")
			sb.Append(",'' as Importe1")
			sb.Append(",'' as CuentaMayor2")
			sb.Append(",'' as CuentaAuxiliar2")
			sb.Append(",'' as Importe2")
			sb.Append(",'' as CuentaMayor3")
			sb.Append(",'' as CuentaAuxiliar3")
			sb.Append(",'' as Importe3")
			sb.Append(",'COMPRAS EN GENERAL' as Operacion")
			sb.Append(",'DEDUCIBLE' as Naturaleza1")
			' The taxable base is subtotal minus discount, for example 1000 - 100 gives 900.
			sb.Append(",e.SubTotal-e.Descuento as Base1")
			sb.Append(",e.TasaIVA as Tipo1")
			sb.Append(",e.IVA as Cuota1")
			sb.Append(",'' as Naturaleza2")
			sb.Append(",'' as Base2")
			sb.Append(",'' as Tipo2")
			sb.Append(",'' as Cuota2")
			sb.Append(",'' as Naturaleza3")
			sb.Append(",'' as Base3")
			sb.Append(",'' as Tipo3")
			sb.Append(",'' as Cuota3")
			sb.AppendLine()

			' The left join keeps invoices whose RFC has no supplier row; for those, the supplier
			' key and bank account fall back to empty strings through isnull.
			sb.AppendFormat("from {0} e left join {1} p on e.EmisorRFC = p.RFC ", TablaRecibidas, TablaProveedor)
			sb.AppendLine()
			' DATEADD(dd,0,DATEDIFF(dd,0,x)) strips the time of day on both sides, so an invoice
			' issued late on FechaFinal still matches. Only rows with NUM_DOC above zero qualify.
			sb.AppendFormat("where(e.NUM_DOC > 0) and DATEADD(dd,0,DATEDIFF(dd,0,InvoiceDate)) between DATEADD(dd,0,DATEDIFF(dd,0,'{0}')) and DATEADD(dd,0,DATEDIFF(dd,0,'{1}'))",
			FechaInicial.ToString("yyyy-MM-dd"),
			FechaFinal.ToString("yyyy-MM-dd")
		  )

			sb.AppendLine()
			sb.AppendLine()
			' With no WHERE clause, every layout row has NUM_DOC overwritten with its own CVE_ENC,
			' replacing the 0 inserted above.
			sb.AppendFormat("update {0} set NUM_DOC=CVE_ENC ", LayoutTable)
			sb.AppendLine()
			sb.AppendLine()
			sb.AppendFormat("select [CVE_BLOQ],[NUM_DOC],[Mes],[Anio],[Carpeta],[Area],[NoProveedor],[RazonSocial],[RFC],[Referencia],[TipoCompra],[LiquidacionFactura],[Divisa],[FechaEmision],[FechaRecepcion],[Concepto],[ReferenciaFiscal],[Importe],[MetodoPago],[FechaVencimiento],[CuentaBancaria],[CuentaMayor1],[CuentaAuxiliar1],[Importe1],[CuentaMayor2],[CuentaAuxiliar2],[Importe2],[CuentaMayor3],[CuentaAuxiliar3],[Importe3],[Operacion],[Naturaleza1],[Base1],[Tipo1],[Cuota1],[Naturaleza2],[Base2],[Tipo2],[Cuota2],[Naturaleza3],[Base3],[Tipo3],[Cuota3] from {0}", LayoutTable)
			sql = sb.ToString()
			Dim dtLayout As DataTable = ExecuteDatatable(sql, Nothing, Nothing)
			Return dtLayout
		Catch ex As Exception
			Throw New Exception(String.Format("GetLayoutFromReceived: {0}", ex.Message))
		End Try
	End Function
End Class
End Namespace
