' Reads the payment-form and payment-method catalogs, each kept in its own eBOOK book. For each, a
' CLS_MAESTRA given the inherited ConnectionString resolves the header table from a prefix. Both
' methods return every row with num_doc > 0 as a DataTable.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_CatalogosDAO
    Inherits CLS_BaseDataObject
    Public Const m_BookNamePrefixFormaPago As String = "eFact_FormaPago"
    Public Const m_BookNamePrefixMetodoPago As String = "eFact_MetodoPago"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function GetFormasPagoTable() As DataTable
        Try
            Dim Sql As String
            Dim MaestraDB As New CLS_MAESTRA
            MaestraDB.ConnectionString = Me.ConnectionString
            Dim HeaderTableName As String = MaestraDB.GetHeaderTableName(m_BookNamePrefixFormaPago)

            Sql = String.Format("select * from {0} where (num_doc>0)", HeaderTableName)

            ' Runs through the unqualified ExecuteDatatable with both extra arguments Nothing.
            ' CLS_AlmacenDAO instead uses SqlHelper with an explicit connection string.
            Return ExecuteDatatable(Sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function

    Public Function GetMetodosPagoTable() As DataTable
        Try
            Dim Sql As String
            Dim MaestraDB As New CLS_MAESTRA
            MaestraDB.ConnectionString = Me.ConnectionString
            ' Same pattern as GetFormasPagoTable; only the book prefix differs.
            Dim HeaderTableName As String = MaestraDB.GetHeaderTableName(m_BookNamePrefixMetodoPago)

            Sql = String.Format("select * from {0} where (num_doc>0)", HeaderTableName)

            Return ExecuteDatatable(Sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function


End Class
