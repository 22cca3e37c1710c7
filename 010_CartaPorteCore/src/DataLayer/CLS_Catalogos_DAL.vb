' Reads catalog ("book") records from SQL Server for lookups and existence checks. Each public
' method first asks CLS_MAESTRA for the book's header table name and stops with an error if none
' is found. It then builds a query that keeps only rows with NUM_DOC > 0 and runs it through
' SqlHelper on the instance's ConnectionString. Two postal-code books are checked together as one.
' Any failure is thrown again as a new exception whose message starts with the method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer

  Public Class CLS_Catalogos_DAL

#Region " Variables "

    ''' <summary>
    ''' Filled from the global configuration when the class is built; otherwise it stays Nothing
    ''' until a caller sets it. A new CLS_MAESTRA instance on every call receives this same value.
    ''' </summary>
    Public Property ConnectionString As String

#End Region

#Region " Constructor "

    Public Sub New()
      ' If the global configuration is missing or its connection string is empty, nothing is
      ' assigned here.
      If LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
        ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
      End If
    End Sub

#End Region

#Region " TablasHelp "

    ''' <summary>
    ''' Returns at most one header row of the book, for example so a caller can look at the column
    ''' layout.
    ''' </summary>
    Public Function GetBookDataTable(ByVal BookName As String) As DataTable
      Try
        'Get the header tablename from the database
        Dim headerTableName As String = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
        If String.IsNullOrWhiteSpace(headerTableName) Then Throw New Exception(String.Format("No se ha cargado el nombre de la tabla encabezado del book <{0}>", BookName))
        'Get one record
        Dim DT As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top 1 * from {0} where NUM_DOC > 0;", headerTableName), Me.ConnectionString)
        ' When there is no row, the method returns Nothing rather than an empty table, so callers
        ' must check for Nothing.
        If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then : Return DT
        Else : Return Nothing
        End If
      Catch ex As Exception
        ' Only the original message is kept, for example "GetBookDataTable: No se ha cargado ...".
        Throw New Exception(String.Format("GetBookDataTable: {0}", ex.Message))
      End Try
    End Function

    Public Function GetSimpleHelpTable(ByVal bookname As String, ByVal fields As String()) As DataTable
      ' Passing Nothing as the filter means no extra condition is added.
      Return GetSimpleHelpTable(bookname, fields, Nothing)
    End Function

    Public Function GetSimpleHelpTable(ByVal bookname As String, ByVal fields As String(), filter As String) As DataTable
      Dim headertablename As String
      Dim result As DataTable

      Try
        headertablename = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(bookname)
        If String.IsNullOrWhiteSpace(headertablename) Then Throw New Exception(String.Format("No se encontró el book: {0}", bookname))

        Dim sfilter As String = ""
        ' The filter is wrapped in parentheses so that an OR inside it cannot widen the NUM_DOC>0
        ' condition.
        If Not String.IsNullOrWhiteSpace(filter) Then sfilter = String.Format(" and ({0})", filter)

        Dim strquery As New System.Text.StringBuilder
        ' For example, fields {"Clave","Descripcion"} and the filter "Activo=1" give "select
        ' Clave,Descripcion from T where NUM_DOC>0 and (Activo=1);".
        strquery.AppendFormat("select {1} from {0} where NUM_DOC>0{2};", headertablename, Join(fields, ","), sfilter)

        result = SqlHelper.ExecuteDatatable(strquery.ToString, Me.ConnectionString)
        ' The table is named after the book, not after the physical header table.
        result.TableName = bookname

        Return result

      Catch ex As Exception
        Throw New Exception(String.Format("GetSimpleHelpTable: {0}", ex.Message))
      End Try
    End Function

    Public Function ValueExists(bookname As String, fieldname As String, value As String) As Boolean
      Dim headertablename As String
      Dim result As Object

      Try
        headertablename = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(bookname)
        If String.IsNullOrWhiteSpace(headertablename) Then Throw New Exception(String.Format("No se encontró el book: {0}", bookname))

        Dim strquery As New System.Text.StringBuilder
        ' Closing brackets in the field name and quotes in the value are doubled so they stay
        ' inside their delimiters. For example, the field a]b and the value O'Neil become [a]]b] =
        ' 'O''Neil'. A Nothing field or value becomes an empty string.
        strquery.AppendFormat("select top 1 NUM_DOC from {0} where NUM_DOC > 0 and [{1}] = '{2}';", headertablename, If(fieldname, String.Empty).Replace("]", "]]"), If(value, String.Empty).Replace("'", "''"))

        result = SqlHelper.ExecuteScalar(strquery.ToString, Me.ConnectionString)
        ' The IsNumeric check runs before CType, so a DBNull or non-numeric result gives False
        ' instead of a cast error.
        If result IsNot Nothing AndAlso IsNumeric(result) AndAlso CType(result, Integer) > 0 Then Return True

        Return False

      Catch ex As Exception
        Throw New Exception(String.Format("ValueExists: {0}", ex.Message))
      End Try
    End Function

    Public Function ValueExists(bookname As String, filter As String) As Boolean
      Dim headertablename As String
      Dim result As Object

      Try
        ' Either postal-code book name sends the check to both postal-code tables, so a match in
        ' either one counts.
        If bookname = "CFDICodigoPostal" OrElse bookname = "CFDICodigoPostal2" Then : Return ValueExistsCodigoPostal(filter)
        End If

        headertablename = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(bookname)
        If String.IsNullOrWhiteSpace(headertablename) Then Throw New Exception(String.Format("No se encontró el book: {0}", bookname))

        Dim sfilter As String = ""
        If Not String.IsNullOrWhiteSpace(filter) Then sfilter = String.Format(" and ({0})", filter)

        Dim strquery As New System.Text.StringBuilder
        strquery.AppendFormat("select top 1 NUM_DOC from {0} where NUM_DOC > 0{1};", headertablename, sfilter)

        result = SqlHelper.ExecuteScalar(strquery.ToString, Me.ConnectionString)
        If result IsNot Nothing AndAlso IsNumeric(result) AndAlso CType(result, Integer) > 0 Then Return True

        Return False

      Catch ex As Exception
        Throw New Exception(String.Format("ValueExists: {0}", ex.Message))
      End Try
    End Function

    ''' <summary>
    ''' Both header table names must resolve before any query runs. The same filter is applied to
    ''' each table.
    ''' </summary>
    Private Function ValueExistsCodigoPostal(filter As String) As Boolean
      Dim headertablename As String
      Dim headertablename2 As String
      Dim result As Object

      Try
        Dim bm As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

        headertablename = bm.GetHeaderTableName("CFDICodigoPostal")
        If String.IsNullOrWhiteSpace(headertablename) Then Throw New Exception("No se encontró el book: CFDICodigoPostal")

        headertablename2 = bm.GetHeaderTableName("CFDICodigoPostal2")
        If String.IsNullOrWhiteSpace(headertablename2) Then Throw New Exception(String.Format("No se encontró el book: {0}", "CFDICodigoPostal2"))

        Dim sfilter As String = ""
        If Not String.IsNullOrWhiteSpace(filter) Then sfilter = String.Format(" and ({0})", filter)

        Dim strquery As New System.Text.StringBuilder
        strquery.AppendLine(String.Format("select top 1 NUM_DOC from {0} where NUM_DOC > 0{1}", headertablename, sfilter))
        ' UNION ALL joins the two single-row queries. Every row either side can return has NUM_DOC
        ' > 0, so whichever row comes back makes the check True.
        strquery.AppendLine("union all")
        strquery.AppendLine(String.Format("select top 1 NUM_DOC from {0} where NUM_DOC > 0{1}", headertablename2, sfilter))

        result = SqlHelper.ExecuteScalar(strquery.ToString, Me.ConnectionString)
        If result IsNot Nothing AndAlso IsNumeric(result) AndAlso CType(result, Integer) > 0 Then Return True

        Return False

      Catch ex As Exception
        Throw New Exception(String.Format("ValueExists: {0}", ex.Message))
      End Try
    End Function

#End Region

  End Class

End Namespace
