' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegratorSubset_BAL (a capture wizard's subsets, dbINTEGRADOR_SUBSET).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_IntegratorSubset_BAL
        Public Property ConnectionString As String = ""
        Private Const SubsetTable As String = "dbINTEGRADOR_SUBSET"

        ''' <summary>The subset of this code in the configuration; Nothing when there is none.</summary>
        Public Function GetSubset(configurationKey As String, subsetKey As String) As CLS_IntegratorSubset_Info
            EntityRows.Ensure(SubsetTable, GetType(CLS_IntegratorSubset_Info), "Id int not null primary key", ConnectionString)
            Return EntityRows.Load(Of CLS_IntegratorSubset_Info)(SubsetTable, "ConfigurationKey = @p0 and SubsetKey = @p1", ConnectionString, configurationKey, subsetKey).FirstOrDefault()
        End Function

        Public Function Save(subset As CLS_IntegratorSubset_Info) As Integer
            Return EntityRows.Save(SubsetTable, subset, ConnectionString)
        End Function
    End Class
End Namespace
