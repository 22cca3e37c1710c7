' Links an operation record to its issued voucher by writing the voucher's id and book id into the
' operation's row, using the book id and row id carried on the operation object. The caller learns
' whether the update took effect from the returned value.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Data.Odbc
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Vialaser
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.SysCfg.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eAuth.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


#Region " Consts. "

    Private Const m_BookNamePrefix As String = "eFact_Doc"


#End Region 'Consts.

#Region " Metodos Generador "

    Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
        Try
            Dim lBookName As String = String.Format("{0}{1}", m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd.ToString())
            lBookName = String.Format("{0}{1}{2}", lBookName, OperacionInfo.FechaFactura.ToString("yy"), OperacionInfo.FechaFactura.ToString("MM"))
            ' The target book comes from the operation itself, so BookId must already be set on
            ' OperacionInfo.
            Dim lBookId As Integer = OperacionInfo.BookId
            Dim lValues As New List(Of CLS_FieldValues)
            With OperacionInfo
                ' Both values are passed as strings but tagged as integer fields for the data
                ' layer.
                lValues.Add(New CLS_FieldValues("ComprobanteID", CStr(.CfdId), ModEnums.FieldType.psINTEGERFIELD))
                lValues.Add(New CLS_FieldValues("ComprobanteBookID", CStr(.CfdBookId), ModEnums.FieldType.psINTEGERFIELD))
            End With
            ' Returns the operation's Id when UpdateinBook reports at least one affected row, and
            ' 0 otherwise. For example, Id 57 with 1 row updated returns 57.
            Return CInt(IIf(Functions.UpdateinBook(lBookId, lValues, Nothing, CLng(OperacionInfo.Id), Me.ConnectionString) > 0, OperacionInfo.Id, 0))
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region ' Metodos Generador

End Class 'CLS_OperacionDAO
