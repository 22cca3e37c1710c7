' Payroll receipt queries for the business layer: each public Get method hands its arguments to
' the data-access object m_ReciboDAL and returns its DataTable. On failure it throws a new
' Exception carrying only the original message behind a method-name prefix, so the inner exception
' and its type are lost. Month-based queries take Mes as a string, while the ByFechaPago variants
' take an integer month. VerifyDefaultFunctions calls VerifyIfStoredExist to decide between ALTER
' and CREATE, then installs a SQL Server split function on the database.
Option Strict Off
Option Explicit On

Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports System.Text
Imports SpreadsheetGear


Namespace Business
Partial Public Class CLS_ReciboBAL

    ''' <summary>
    ''' GetCancelled defaults to True, so callers that omit it ask the data layer to include
    ''' cancelled receipts.
    ''' </summary>
    Public Function GetRecibosNominas(ByVal Anio As Integer, ByVal Mes As String, Optional ByVal GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominas(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception($"GetRecibosNominas: {ex.Message}")
        End Try
    End Function

    Public Function GetRecibosNominasByFechaPago(ByVal Anio As Integer, ByVal Mes As Integer, Optional ByVal GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasByFechaPago(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception($"GetRecibosNominas: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Mes is optional and defaults to the empty string; it is forwarded unchanged along with the
    ''' employee number and RFC.
    ''' </summary>
    Public Function GetRecibosNominasByNumEmpleadoAndRFC(ByVal Anio As Integer, NumEmpleado As String, RFC As String, Optional ByVal GetCancelled As Boolean = True, Optional ByVal Mes As String = "") As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasByNumEmpleadoAndRFC(Anio, NumEmpleado, RFC, GetCancelled, Mes)
        Catch ex As Exception
            Throw New Exception($"GetRecibosNominasByNumEmpleadoAndRFC: {ex.Message}")
        End Try
    End Function

    Public Function GetRecibosNominasSAT(ByVal Anio As Integer, ByVal Mes As String, Optional ByVal GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasSAT(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception($"GetRecibosNominas: {ex.Message}")
        End Try
    End Function

    Public Function GetRecibosNominasSATByFechaPago(ByVal Anio As Integer, ByVal Mes As Integer, Optional ByVal GetCancelled As Boolean = True) As DataTable
        Try
            Return m_ReciboDAL.GetRecibosNominasSATByFechaPago(Anio, Mes, GetCancelled)
        Catch ex As Exception
            Throw New Exception($"GetRecibosNominas: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' The UUIDs table is passed straight through, so its column layout must match what the data
    ''' layer expects.
    ''' </summary>
    Public Function GetXMLgMaestra(UUIDs As DataTable) As DataTable
        Try
            Return m_ReciboDAL.GetXMLgMaestra(UUIDs)
        Catch ex As Exception
            Throw New Exception($"GetXMLgMaestra: {ex.Message}")
        End Try
    End Function

    Public Function GetXMLgMaestraForKiosko(UUIDs As DataTable) As DataTable
        Try
            Return m_ReciboDAL.GetXMLgMaestraForKiosko(UUIDs)
        Catch ex As Exception
            Throw New Exception($"GetXMLgMaestraForKiosko: {ex.Message}")
        End Try
    End Function

    Public Function GetXMLgMaestraSAT(UUIDs As DataTable) As DataTable
        Try
            Return m_ReciboDAL.GetXMLgMaestraSAT(UUIDs)
        Catch ex As Exception
            Throw New Exception($"GetXMLgMaestraSAT: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' The check returns True for any object in sysobjects with this name, not only functions.
    ''' </summary>
    Private Function VerifyIfStoredExist(StoredName As String) As Boolean
        Try
            Dim VerificarFN As New System.Text.StringBuilder
            With VerificarFN
                ' Doubling single quotes keeps the name inside the T-SQL string literal even if it
                ' contains a quote.
                .AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & Replace(StoredName, "'", "''") & "') BEGIN")
                .AppendLine("SELECT 1")
                .AppendLine("END")
                .AppendLine("ELSE BEGIN")
                .AppendLine("SELECT 0")
                .AppendLine("END")
            End With
            ' The batch always selects 1 or 0, and CBool turns that scalar into the result: 1
            ' gives True, 0 gives False.
            Return CBool(LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(VerificarFN.ToString(), m_ConnectionString))
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Choosing ALTER when the function already exists lets this run repeatedly without failing on
    ''' a duplicate CREATE.
    ''' </summary>
    Public Sub VerifyDefaultFunctions()
        Dim fns As New System.Text.StringBuilder

        If VerifyIfStoredExist("SplitFn") Then
            fns.AppendLine("ALTER FUNCTION SplitFn(@String varchar(MAX), @Delimiter char(1))")
        Else
            fns.AppendLine("CREATE FUNCTION SplitFn(@String varchar(MAX), @Delimiter char(1))")
        End If
        ' Each split piece is returned as an Item row typed varchar(100).
        fns.AppendLine("returns @TempTable TABLE (Item varchar(100))")
        fns.AppendLine("as")
        fns.AppendLine("begin")
        fns.AppendLine("    declare @idx int")
        fns.AppendLine("    declare @slice varchar(MAX)")
        fns.AppendLine("    select @idx = 1")
        ' A null or empty input returns an empty table without entering the loop.
        fns.AppendLine("        if len(@String)<1 or @String is null return")
        fns.AppendLine("    while @idx!= 0 ")
        fns.AppendLine("    begin")
        ' Example with 'a,,b' and ',': idx=2, 'a' is inserted and the rest is ',b'; idx=1, the
        ' empty slice is skipped and the rest is 'b'; idx=0, 'b' is inserted and the loop ends,
        ' yielding 'a' and 'b'.
        fns.AppendLine("        set @idx = charindex(@Delimiter,@String)")
        fns.AppendLine("        if @idx!=0")
        fns.AppendLine("            set @slice = left(@String,@idx - 1) ")
        fns.AppendLine("        else")
        fns.AppendLine("            set @slice = @String")
        fns.AppendLine("        if(len(@slice)>0)")
        fns.AppendLine("            insert into @TempTable(Item) values(@slice)")
        ' When idx is 0, right() keeps the whole string, but the while test then stops the loop.
        fns.AppendLine("        set @String = right(@String,len(@String) - @idx)")
        fns.AppendLine("        if len(@String) = 0 break")
        fns.AppendLine("    end")
        fns.AppendLine("    return")
        fns.AppendLine("end")

        ' CREATE or ALTER FUNCTION must be the only statement in its batch, which holds because
        ' the whole text is sent as one non-query.
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(fns.ToString(), Me.ConnectionString)
    End Sub

End Class
End Namespace
