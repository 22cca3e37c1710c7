' Exposes payroll receipt queries that forward their arguments to m_ReciboDAL and rewrap any
' failure as a new Exception whose message is prefixed with a method name. It also keeps a SplitFn
' table function in the database. VerifyDefaultFunctions first asks VerifyIfStoredExist whether
' SplitFn exists, then builds and runs an ALTER or CREATE script for it.
Imports System.Text
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' Month arrives here as a string, while the ByFechaPago variants take an integer month;
    ''' GetCancelled defaults to True and is passed through unchanged.
    ''' </summary>
    Public Function GetRecibosNominas(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominas(Anio, Mes, GetCancelled)
        Catch ex As Exception
            ' Only the original message text is kept; no inner exception is passed, so the
            ' original type and stack trace are lost to callers.
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    Public Function GetRecibosNominasByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasByFechaPago(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Mes comes last and defaults to an empty string, so callers can filter by employee number and
    ''' RFC alone; the DAL receives GetCancelled before Mes.
    ''' </summary>
    Public Function GetRecibosNominasByNumEmpleadoAndRFC(Anio As Integer, NumEmpleado As String, RFC As String, Optional GetCancelled As Boolean = True, Optional Mes As String = "") As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasByNumEmpleadoAndRFC(Anio, NumEmpleado, RFC, GetCancelled, Mes)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominasByNumEmpleadoAndRFC: {0}", ex.Message))
        End Try
    End Function


    Public Function GetRecibosNominasSAT(Anio As Integer, Mes As String, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasSAT(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    Public Function GetRecibosNominasSATByFechaPago(Anio As Integer, Mes As Integer, Optional GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasSATByFechaPago(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception(String.Format("GetRecibosNominas: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' The UUIDs table is handed over whole; the DAL defines which columns it reads.
    ''' </summary>
    Public Function GetXMLgMaestra(UUIDs As DataTable) As DataTable
        Try
            Return m_ReciboDAL.GetXMLgMaestra(UUIDs)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXMLgMaestra: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXMLgMaestraForKiosko(UUIDs As DataTable) As DataTable
        Try
            Return m_ReciboDAL.GetXMLgMaestraForKiosko(UUIDs)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXMLgMaestraForKiosko: {0}", ex.Message))
        End Try
    End Function

    Public Function GetXMLgMaestraSAT(UUIDs As DataTable) As DataTable
        Try
            Return m_ReciboDAL.GetXMLgMaestraSAT(UUIDs)
        Catch ex As Exception
            Throw New Exception(String.Format("GetXMLgMaestraSAT: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Verifica si existe un stored procedure o una función en la base de datos
    ''' </summary>
    ''' <param name="StoredName">Nombre de la función o el stored a verificar</param>
    ''' <returns>Regresa True si el stored o la función existe</returns>
    Private Function VerifyIfStoredExist(StoredName As String) As Boolean
        Try
            Dim SQL As New StringBuilder
            ' Single quotes are doubled so the name stays one literal, e.g. O'X becomes 'O''X'.
            ' The lookup matches a sysobjects row by name only, of any object type.
            SQL.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & Replace(StoredName, "'", "''") & "') BEGIN")
            SQL.AppendLine("SELECT 1")
            SQL.AppendLine("END")
            SQL.AppendLine("ELSE BEGIN")
            SQL.AppendLine("SELECT 0")
            SQL.AppendLine("END")

            ' The batch selects 1 or 0, which CBool turns into True or False.
            Return CBool(SqlHelper.ExecuteScalar(SQL.ToString(), m_ConnectionString))
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Sub VerifyDefaultFunctions()
        Dim SQL As New StringBuilder

        ' Checking first lets the same script use ALTER on an existing SplitFn and CREATE
        ' otherwise, so it can run repeatedly.
        If VerifyIfStoredExist("SplitFn") Then
            SQL.AppendLine("ALTER FUNCTION SplitFn(@String varchar(MAX), @Delimiter char(1))")
        Else
            SQL.AppendLine("CREATE FUNCTION SplitFn(@String varchar(MAX), @Delimiter char(1))")
        End If

        SQL.AppendLine("returns @TempTable TABLE (Item varchar(100))")
        SQL.AppendLine("as")
        SQL.AppendLine("begin")
        SQL.AppendLine("    declare @idx int")
        SQL.AppendLine("    declare @slice varchar(MAX)")
        SQL.AppendLine("    select @idx = 1")
        ' Null or empty input returns an empty table.
        SQL.AppendLine("        if len(@String)<1 or @String is null return")
        SQL.AppendLine("    while @idx!= 0 ")
        SQL.AppendLine("    begin")
        ' Trace of 'a,,b' with ',': idx=2 inserts 'a' and leaves ',b'; idx=1 gives an empty slice,
        ' skipped, leaving 'b'; idx=0 inserts 'b' and the loop ends. Empty segments are dropped.
        SQL.AppendLine("        set @idx = charindex(@Delimiter,@String)")
        SQL.AppendLine("        if @idx!=0")
        SQL.AppendLine("            set @slice = left(@String,@idx - 1) ")
        SQL.AppendLine("        else")
        SQL.AppendLine("            set @slice = @String")
        SQL.AppendLine("        if(len(@slice)>0)")
        SQL.AppendLine("            insert into @TempTable(Item) values(@slice)")
        ' Drops the item and its delimiter; when idx is 0 the string is unchanged, but the while
        ' test then stops the loop.
        SQL.AppendLine("        set @String = right(@String,len(@String) - @idx)")
        SQL.AppendLine("        if len(@String) = 0 break")
        SQL.AppendLine("    end")
        SQL.AppendLine("    return")
        SQL.AppendLine("end")

        ' The whole script runs as one batch, and CREATE or ALTER FUNCTION is its first statement.
        SqlHelper.ExecuteNonQuery(SQL.ToString(), ConnectionString)
    End Sub
End Class
End Namespace
