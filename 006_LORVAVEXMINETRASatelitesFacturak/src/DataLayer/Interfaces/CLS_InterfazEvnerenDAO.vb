' Reads received CFD records registered within a date range, joined to their operation type and
' supplier, and returns them as a DataTable with one row per receipt.
Imports System.Data.SqlClient
Imports System.Text

Namespace DataLayer.Interfaces

    Public Class CLS_InterfazEvnerenDAO
        Inherits CLS_BaseDataObject

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Table names come from CLS_MAESTRA.GetHeaderTableName, and the company's
        ''' DomicilioFical.Referencia appears as a constant Sociedad column on every row. Rows need
        ''' num_doc above zero and FHA_ALTA within the range; both dates are formatted as
        ''' yyyy-MM-dd, and BETWEEN includes both ends. The left joins keep receipts that have no
        ''' matching operation type, which then report Tipo 1, and receipts with no matching
        ''' supplier, which report an empty ClaveProveedor.
        ''' </summary>
        Public Function GetComprobantesReceived(FechaInicial As Date, FechaFinal As Date) As DataTable
            Dim myStrSQL As New StringBuilder
            Dim myDT As New DataTable
            Try
                Dim myBAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim TabName As String = myBAL.GetHeaderTableName("eFact_ReceivedCFD")
                Dim CatTipoOperaciones As String = myBAL.GetHeaderTableName("eFact_OperType")
                Dim CatProveedores As String = myBAL.GetHeaderTableName("eSupplier")
                Dim myCompania = (New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL).GetCompaniaInfo
                myStrSQL.Append("select  isnull(f.CFDType,1) as Tipo")
                myStrSQL.AppendLine(",a.[FHA_ALTA]")
                myStrSQL.AppendLine(",a.[USUARIO]")
                ' Single quotes are doubled so the company text cannot end the SQL literal early.
                myStrSQL.AppendFormat(",'{0}' as Sociedad", Replace(myCompania.DomicilioFical.Referencia, "'", "''"))
                myStrSQL.AppendLine(",a.InvoiceDate as FechaDocumento")
                myStrSQL.AppendLine(",'' as FechaContabilizacion")
                ' Referencia is the series text followed by the folio number converted to text.
                myStrSQL.AppendLine(",isnull(a.FolioSeries,'') + convert(nvarchar(50),isnull(a.FolioNumber,'')) as Referencia")
                myStrSQL.AppendLine(",a.Total")
                myStrSQL.AppendLine(",a.Moneda")
                myStrSQL.AppendLine(",a.TasaIVA as ImpuestoTasa")
                myStrSQL.AppendLine(",a.IVA as ImpuestoImporte")
                myStrSQL.AppendLine(",a.UUID")
                myStrSQL.AppendLine(",a.NoDeOrden ")
                myStrSQL.AppendLine(",a.EmisorRFC ")
                myStrSQL.AppendLine(",a.EmisorName ")
                myStrSQL.AppendLine(",ISNULL(s.ClaveProveedor,'') as ClaveProveedor ")
                myStrSQL.AppendFormat("from {0} a ", TabName)
                myStrSQL.AppendFormat("left join {0} f on a.OperationType = f.NUM_DOC ", CatTipoOperaciones)
                myStrSQL.AppendFormat("left join {0} s on a.EmisorRFC = s.RFC ", CatProveedores)
                myStrSQL.AppendFormat("where (a.num_doc>0) and (a.[FHA_ALTA] between '{0}' and '{1}')", FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
                Dim myQuery As String = myStrSQL.ToString()
                myDT = ExecuteDatatable(myQuery, Nothing, Nothing)
            Catch ex As Exception
                Throw ex
            End Try
            Return myDT
        End Function


    End Class


End Namespace
