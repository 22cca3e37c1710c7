' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_Bitacora: writes entries to
' the framework's log, the table dbBitacora of the system database.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
    Public Class CLS_Bitacora
        Private Const TableName As String = "dbBitacora"
        Public Property ConnectionString As String = ""

        Public Function PushBitacora(userId As Integer, type As CLS_BitacoraInfo.eType, message As String) As Integer
            Return EntityRows.Save(TableName, New CLS_BitacoraInfo With {.UserId = userId, .Type = type, .Message = If(message, ""), .LogDate = Now.ToString("s")}, ConnectionString)
        End Function
    End Class
End Namespace
