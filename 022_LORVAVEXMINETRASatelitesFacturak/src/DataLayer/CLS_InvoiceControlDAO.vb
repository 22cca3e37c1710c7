' Keeps one control row per invoice in the table named by BookName, keyed by serie, folio and
' issuer RFC, with its registration time and whether it has been processed.
' CreateInvoiceControlTable builds the table from an embedded script. Insert registers an invoice
' only when its key is absent, SetAsProcessed sets IsProcessed to 1, and Delete removes the row.
' Insert and SetAsProcessed each have one overload that writes through a caller-supplied
' transaction and one that writes directly through SqlHelper. Every value goes through sqlEscape
' and is quoted as text.
Imports System.Text

Namespace DataLayer

Public Class CLS_InvoiceControlDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' The INSERT, UPDATE and DELETE statements use this name, but the existence check in both
    ''' Insert overloads spells the table name literally, so the two must stay equal.
    ''' </summary>
    Public Const BookName As String = "dbInvoiceControl"

#Region "Generador 20 Sep 2019"

    ''' <summary>
    ''' Column names shared by the statements below. IsProcessed is written as 0 on insert and as 1
    ''' by SetAsProcessed.
    ''' </summary>
    Public Class FieldNames
        Public Const Serie As String = "Serie"
        Public Const Folio As String = "Folio"
        Public Const CreationDate As String = "CreationDate"
        Public Const RFCEmisor As String = "RFCEmisor"
        Public Const IsProcessed As String = "IsProcessed"
    End Class

#End Region

#Region "4.0.0.9_20201228_Implementar_el_envio_automatico_de_los_XML_PDF"

    ''' <summary>
    ''' Declared Shared so it can run before any instance exists. It runs the embedded script on the
    ''' system connection and returns True, or logs the error and rethrows with only the message.
    ''' </summary>
    Public Shared Function CreateInvoiceControlTable() As Boolean
        Try
            Dim sqlScript As String = My.Resources.CreateInvoiceControlTable

            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlScript, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Dim Msj As String = String.Format("CLS_InvoiceControlDAO.CreateInvoiceControlTable: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns True when it inserts a row and False when the serie, folio and RFC key already
    ''' exists. The existence check runs through SqlHelper on ConnectionString with a timeout
    ''' argument of 90, not through Transaction. Only the INSERT joins the transaction, and
    ''' committing it is left to the caller.
    ''' </summary>
    Public Function Insert(serie As String, folio As String, rfcEmisor As String, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Boolean
        Try
            Dim sqlScript As New StringBuilder

            Dim strSql As String = String.Format("select * from dbInvoiceControl where serie = '{0}' and folio = '{1}' and RFCEmisor = '{2}'", PROCNASA.Funciones.sqlEscape(serie), PROCNASA.Funciones.sqlEscape(folio), PROCNASA.Funciones.sqlEscape(rfcEmisor))
            Dim dt As DataTable = Nothing
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString, 90)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                sqlScript.AppendFormat("Insert Into {0}{1}", BookName, vbCrLf)
                sqlScript.AppendFormat("({0},{1},{2},{3},{4}){5}", FieldNames.Serie, FieldNames.Folio, FieldNames.CreationDate, FieldNames.RFCEmisor, FieldNames.IsProcessed, vbCrLf)
                ' CreationDate comes from the database's getdate(), not the application clock, and
                ' every new row starts unprocessed.
                sqlScript.AppendFormat("Values('{0}','{1}',getdate(),'{2}',0){3}", PROCNASA.Funciones.sqlEscape(serie), PROCNASA.Funciones.sqlEscape(folio), PROCNASA.Funciones.sqlEscape(rfcEmisor), vbCrLf)
                Transaction.ExecuteScalar(sqlScript.ToString)
                Return True
            End If
            Return False
        Catch ex As Exception
            Dim Msj As String = String.Format("CLS_InvoiceControlDAO.Insert: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Does the same check-then-insert as the transactional overload, but the INSERT runs at once
    ''' on ConnectionString.
    ''' </summary>
    Public Function Insert(serie As String, folio As String, rfcEmisor As String) As Boolean
        Try
            Dim sqlScript As New StringBuilder

            Dim strSql As String = String.Format("select * from dbInvoiceControl where serie = '{0}' and folio = '{1}' and RFCEmisor = '{2}'", PROCNASA.Funciones.sqlEscape(serie), PROCNASA.Funciones.sqlEscape(folio), PROCNASA.Funciones.sqlEscape(rfcEmisor))
            Dim dt As DataTable = Nothing
            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, ConnectionString, 90)
            If dt Is Nothing OrElse dt.Rows.Count <= 0 Then
                sqlScript.AppendFormat("Insert Into {0}{1}", BookName, vbCrLf)
                sqlScript.AppendFormat("({0},{1},{2},{3},{4}){5}", FieldNames.Serie, FieldNames.Folio, FieldNames.CreationDate, FieldNames.RFCEmisor, FieldNames.IsProcessed, vbCrLf)
                sqlScript.AppendFormat("Values('{0}','{1}',getdate(),'{2}',0){3}", PROCNASA.Funciones.sqlEscape(serie), PROCNASA.Funciones.sqlEscape(folio), PROCNASA.Funciones.sqlEscape(rfcEmisor), vbCrLf)
                PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sqlScript.ToString, ConnectionString)
                Return True
            End If
            Return False
        Catch ex As Exception
            Dim Msj As String = String.Format("CLS_InvoiceControlDAO.Insert: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Marks matching rows as processed inside the caller's transaction. It returns True even when
    ''' nothing matches, and with no Try here, database errors propagate unwrapped.
    ''' </summary>
    Public Function SetAsProcessed(Serie As String, Folio As String, RFCEmisor As String, Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Boolean
        Dim sqlScript As New StringBuilder

        sqlScript.AppendLine(String.Format("update {0} set {1} = 1 ", BookName, FieldNames.IsProcessed))
        sqlScript.AppendLine(String.Format("where {0} = '{1}'", FieldNames.RFCEmisor, PROCNASA.Funciones.sqlEscape(RFCEmisor)))
        sqlScript.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Serie, PROCNASA.Funciones.sqlEscape(Serie)))
        sqlScript.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Folio, PROCNASA.Funciones.sqlEscape(Folio)))
        Transaction.ExecuteNonQuery(sqlScript.ToString)
        Return True
    End Function

    ''' <summary>
    ''' Does the same as the transactional overload, but runs directly on ConnectionString, with the
    ''' same always-True result.
    ''' </summary>
    Public Function SetAsProcessed(Serie As String, Folio As String, RFCEmisor As String) As Boolean
        Dim sqlScript As New StringBuilder

        sqlScript.AppendLine(String.Format("update {0} set {1} = 1 ", BookName, FieldNames.IsProcessed))
        sqlScript.AppendLine(String.Format("where {0} = '{1}'", FieldNames.RFCEmisor, PROCNASA.Funciones.sqlEscape(RFCEmisor)))
        sqlScript.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Serie, PROCNASA.Funciones.sqlEscape(Serie)))
        sqlScript.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Folio, PROCNASA.Funciones.sqlEscape(Folio)))
        PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlScript.ToString, ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Runs on the system connection string, not ConnectionString. Any exception becomes False, and
    ''' a delete that matches nothing still returns True.
    ''' </summary>
    Public Function Delete(Serie As String, Folio As String, RFCEmisor As String) As Boolean
        Dim sqlScript As New StringBuilder

        sqlScript.AppendLine(String.Format("delete from {0}", BookName))
        sqlScript.AppendLine(String.Format("where {0} = '{1}'", FieldNames.RFCEmisor, PROCNASA.Funciones.sqlEscape(RFCEmisor)))
        sqlScript.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Serie, PROCNASA.Funciones.sqlEscape(Serie)))
        sqlScript.AppendLine(String.Format(" and {0} = '{1}'", FieldNames.Folio, PROCNASA.Funciones.sqlEscape(Folio)))
        Try
            Dim i As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlScript.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

End Class


End Namespace
