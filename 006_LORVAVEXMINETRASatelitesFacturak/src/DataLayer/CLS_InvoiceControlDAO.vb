' Keeps the table dbInvoiceControl, with one row per Serie, Folio and RFCEmisor, plus a creation
' time and an IsProcessed flag. CreateInvoiceControlTable runs the embedded table script. Insert
' adds a triple with IsProcessed 0 unless that triple already exists, SetAsProcessed sets the flag
' to 1, and Delete removes the row. Insert and SetAsProcessed each have two overloads: one writes
' through a caller-supplied CLS_SqlCommandWithTransaction, the other writes directly on the
' inherited ConnectionString. CreateInvoiceControlTable and Delete use
' CONFIG.SystemConnectionString.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Namespace DataLayer
Public Class CLS_InvoiceControlDAO
    Inherits CLS_BaseDataObject

    Public Const BookName = "dbInvoiceControl"

    ''' <summary>
    ''' Column names used to build every statement below. BookName and the literal table name in the
    ''' Insert existence checks are both dbInvoiceControl, so a change to one needs the same change
    ''' to the other.
    ''' </summary>
    Public Class FieldNames
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const CreationDate As String = "CreationDate"
        Public Const RFCEmisor As String = "RFCEmisor"
        Public Const IsProcessed As String = "IsProcessed"
    End Class

    ''' <summary>
    ''' Returns True once the script has run. Any failure is logged to the console and rethrown with
    ''' the method name as a prefix, so it never returns False.
    ''' </summary>
    Public Shared Function CreateInvoiceControlTable() As Boolean
        Try
            SqlHelper.ExecuteNonQuery(My.Resources.CreateInvoiceControlTable, CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_InvoiceControlDAO.CreateInvoiceControlTable: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns False, writing nothing, when a row with the same three values already exists. The
    ''' existence check runs on ConnectionString rather than on the transaction; only the INSERT
    ''' goes through Transaction. With serie A, folio 10 and RFC X'Y, the values line reads
    ''' Values('A','10',getdate(),'X''Y',0).
    ''' </summary>
    Public Function Insert(ByVal serie As String, ByVal folio As String, ByVal rfcEmisor As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Boolean
        Try
            Dim sqlBuilder As New Text.StringBuilder
            Dim dt As DataTable
            dt = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from dbInvoiceControl where serie = '{0}' and folio = '{1}' and RFCEmisor = '{2}'", Replace(serie, "'", "''"), Replace(folio, "'", "''"), Replace(rfcEmisor, "'", "''")), ConnectionString, 90)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                sqlBuilder.AppendFormat("Insert Into {0}{1}", BookName, vbNewLine)
                sqlBuilder.AppendFormat("({0},{1},{2},{3},{4}){5}", FieldNames.Serie, FieldNames.Folio, FieldNames.CreationDate, FieldNames.RFCEmisor, FieldNames.IsProcessed, vbNewLine)
                sqlBuilder.AppendFormat("Values('{0}','{1}',getdate(),'{2}',0){3}", Replace(serie, "'", "''"), Replace(folio, "'", "''"), Replace(rfcEmisor, "'", "''"), vbNewLine)
                Transaction.ExecuteScalar(sqlBuilder.ToString)
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_InvoiceControlDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Same check and INSERT as the overload above, but the INSERT runs directly on
    ''' ConnectionString rather than inside a caller's transaction.
    ''' </summary>
    Public Function Insert(ByVal serie As String, ByVal folio As String, ByVal rfcEmisor As String) As Boolean
        Try
            Dim sqlBuilder As New Text.StringBuilder
            Dim dt As DataTable
            dt = DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from dbInvoiceControl where serie = '{0}' and folio = '{1}' and RFCEmisor = '{2}'", Replace(serie, "'", "''"), Replace(folio, "'", "''"), Replace(rfcEmisor, "'", "''")), ConnectionString, 90)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                sqlBuilder.AppendFormat("Insert Into {0}{1}", BookName, vbNewLine)
                sqlBuilder.AppendFormat("({0},{1},{2},{3},{4}){5}", FieldNames.Serie, FieldNames.Folio, FieldNames.CreationDate, FieldNames.RFCEmisor, FieldNames.IsProcessed, vbNewLine)
                sqlBuilder.AppendFormat("Values('{0}','{1}',getdate(),'{2}',0){3}", Replace(serie, "'", "''"), Replace(folio, "'", "''"), Replace(rfcEmisor, "'", "''"), vbNewLine)
                SqlHelper.ExecuteScalar(sqlBuilder.ToString, ConnectionString)
            Else
                Return False
            End If
            Return True
        Catch ex As Exception
            Dim msg As String = String.Format("CLS_InvoiceControlDAO.Insert: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Matches the row on all three values and sets IsProcessed to 1. It returns True whether or
    ''' not a row matched, and it has no Try, so errors from Transaction.ExecuteNonQuery reach the
    ''' caller unchanged.
    ''' </summary>
    Public Function SetAsProcessed(ByVal Serie As String, ByVal Folio As String, ByVal RFCEmisor As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Boolean
        Dim sql As New Text.StringBuilder
        sql.AppendLine(String.Format("update {0} set {1} = 1 ", BookName, FieldNames.IsProcessed))
        sql.AppendLine(String.Format("where {0} = '{1}'", FieldNames.RFCEmisor, Funciones.sqlEscape(RFCEmisor)))
        sql.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Serie, Funciones.sqlEscape(Serie)))
        sql.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Folio, Funciones.sqlEscape(Folio)))
        Transaction.ExecuteNonQuery(sql.ToString)
        Return True
    End Function

    ''' <summary>
    ''' Same update as the overload above, run directly on ConnectionString.
    ''' </summary>
    Public Function SetAsProcessed(ByVal Serie As String, ByVal Folio As String, ByVal RFCEmisor As String) As Boolean
        Dim sql As New Text.StringBuilder
        sql.AppendLine(String.Format("update {0} set {1} = 1 ", BookName, FieldNames.IsProcessed))
        sql.AppendLine(String.Format("where {0} = '{1}'", FieldNames.RFCEmisor, Funciones.sqlEscape(RFCEmisor)))
        sql.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Serie, Funciones.sqlEscape(Serie)))
        sql.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Folio, Funciones.sqlEscape(Folio)))
        SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Deletes the row matching all three values, on CONFIG.SystemConnectionString. It returns True
    ''' even when no row matched; any exception is caught and reported only as False.
    ''' </summary>
    Public Function Delete(ByVal Serie As String, ByVal Folio As String, ByVal RFCEmisor As String) As Boolean

        Dim sqlBuilder As New Text.StringBuilder
        sqlBuilder.AppendLine(String.Format("delete from {0}", BookName))
        sqlBuilder.AppendLine(String.Format("where {0} = '{1}'", FieldNames.RFCEmisor, Funciones.sqlEscape(RFCEmisor)))
        sqlBuilder.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Serie, Funciones.sqlEscape(Serie)))
        sqlBuilder.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Folio, Funciones.sqlEscape(Folio)))
        Try
            SqlHelper.ExecuteNonQuery(sqlBuilder.ToString, CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
End Namespace
