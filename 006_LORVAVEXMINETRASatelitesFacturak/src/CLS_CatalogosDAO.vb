' Reads two payment catalogs, payment forms and payment methods, as DataTables. Each method
' resolves the physical header table for its book prefix through a CLS_MAESTRA that shares this
' object's connection string. It then selects every row of that table with num_doc greater than
' zero, using the base class's ExecuteDatatable.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects

Public Class CLS_CatalogosDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' These prefixes are book names, not table names. GetHeaderTableName maps each one to the real
    ''' header table at call time.
    ''' </summary>
    Public Const m_BookNamePrefixFormaPago As String = "eFact_FormaPago"
    Public Const m_BookNamePrefixMetodoPago As String = "eFact_MetodoPago"

    Public Function GetFormasPagoTable() As DataTable
        Try
            Dim SQLCmd As String
            Dim m_HeaderTable As String

            m_HeaderTable = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(m_BookNamePrefixFormaPago)
            ' The num_doc>0 filter leaves out rows whose document number is zero or negative.
            SQLCmd = String.Format("select * from {0} where (num_doc>0)", m_HeaderTable)

            Return Me.ExecuteDatatable(SQLCmd, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' This method mirrors GetFormasPagoTable and differs only in the book prefix it resolves.
    ''' </summary>
    Public Function GetMetodosPagoTable() As DataTable
        Try
            Dim SQLCmd As String
            Dim m_HeaderTable As String

            m_HeaderTable = New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(m_BookNamePrefixMetodoPago)
            SQLCmd = String.Format("select * from {0} where (num_doc>0)", m_HeaderTable)

            Return Me.ExecuteDatatable(SQLCmd, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
