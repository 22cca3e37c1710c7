' Reads and writes the rows that link master documents to named groups. They live in a book whose
' physical table is looked up by name on every call through CLS_MAESTRA.GetHeaderTableName. Each
' method resolves that table first and returns Nothing, False or 0 when the name comes back empty;
' otherwise it builds SQL text and runs it through SqlHelper. Rows are soft-deleted by negating
' NUM_DOC, so every read filters on NUM_DOC > 0 and every delete negates NUM_DOC. Failures surface
' as a plain Exception carrying only the original message.
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Namespace Data

Public Class CLS_GruposComprobantesDAL

    Public Const m_BookName As String = "gGruposComprobantes"
    ''' <summary>
    ''' Each method overwrites this with the table resolved for BookName, so it holds nothing useful
    ''' between calls; an empty value makes the method skip its SQL.
    ''' </summary>
    Private HeaderTableName As String = String.Empty

    ''' <summary>
    ''' Held as Object and cast back in FieldName. Its members supply the column names used both
    ''' inside the SQL text and as DataRow indexers in GetEntityObjects.
    ''' </summary>
    Private m_fieldName As Object = New CLS_GruposComprobantesInfo.FieldNames
    Private m_ConnectionString As String

    ''' <summary>
    ''' Constructor de la clase
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' When the configured string is blank the property stays Nothing, so callers must assign
        ' ConnectionString before any method that relies on m_ConnectionString; the overloads
        ' taking conn do not depend on it.
        If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG.SystemConnectionString) Then ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
    End Sub

#Region " Propiedades Públicas "

    ''' <summary>
    ''' Backs every method without a conn argument, both for the CLS_MAESTRA table lookup and for
    ''' the SqlHelper call that follows.
    ''' </summary>
    Public Property ConnectionString As String
        Set(value As String)
            m_ConnectionString = value
        End Set
        Get
            Return m_ConnectionString
        End Get
    End Property

    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName() As CLS_GruposComprobantesInfo.FieldNames
        Get
            Return CType(m_fieldName, CLS_GruposComprobantesInfo.FieldNames)
        End Get
    End Property

#End Region

#Region " Procedimientos Públicos "

    ''' <summary>
    ''' Returns True when at least one live row links the given UUID to the given group, and False
    ''' when none does or the table is unresolved. The UUID has its single quotes doubled before
    ''' embedding, so AB'C becomes 'AB''C'; GroupNameId goes in unquoted as an integer.
    ''' </summary>
    Public Function ExistInGroup(ByVal UUID As String, ByVal GroupNameId As Integer) As Boolean
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                }

            HeaderTableName = _Mgr.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(HeaderTableName) Then

                ' {3} and {4} are the column names and {1} and {2} their values, so the text reads
                ' like "... AND UUID = 'X' AND GruposNombreId = 5" with whatever names FieldName
                ' supplies.
                Dim strSQL As String = String.Format("SELECT NUM_DOC FROM {0} WHERE NUM_DOC > 0 AND {3} = '{1}' AND {4} = {2}",
                                              HeaderTableName,
                                               Replace(UUID, "'", "''"),
                                               GroupNameId,
                                                FieldName.UUID,
                                                FieldName.GruposNombreId)

                ' ExecuteScalar yields the first column of the first row; with no match the result
                ' is Nothing, CStr keeps it empty and the method falls to False.
                Dim MgrId As String = CStr(SqlHelper.ExecuteScalar(strSQL, ConnectionString))

                If Not String.IsNullOrEmpty(MgrId) Then
                    Return True
                End If

                Return False

            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        ' Reached only when the table name did not resolve, since both outcomes of the query
        ' return inside the If.
        Return False
    End Function
    ''' <summary>
    ''' Lists the group ids that have two or more live rows, in the order the server returns them. A
    ''' NULL group id in the result is skipped, so the list can come back empty even though rows
    ''' were read.
    ''' </summary>
    Public Function GetDistinctGroup() As List(Of Integer)
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                }
            HeaderTableName = _Mgr.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then

                Dim strSQL As New Text.StringBuilder
                With strSQL
                    .AppendLine(String.Format("SELECT {0}", FieldName.GruposNombreId))
                    .AppendLine("FROM " & HeaderTableName & "")
                    .AppendLine("WHERE NUM_DOC > 0")
                    .AppendLine(String.Format("GROUP BY {0}", FieldName.GruposNombreId))
                    ' Counts only the live rows of the group, because soft-deleted ones are
                    ' filtered out. Group 5 with rows 10 and -11 therefore does not qualify.
                    .AppendLine("HAVING count(*) > 1")
                End With

                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)

                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then

                    Dim ListGroupNameId As New List(Of Integer)

                    For Each Row As DataRow In Dt.Rows
                        If Not IsDBNull(Row(0)) Then
                            ListGroupNameId.Add(CInt(Row(0)))
                        End If
                    Next

                    Return ListGroupNameId
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        ' Nothing, not an empty list, when the table is unresolved or no group has more than one
        ' live row.
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one result row to an entity and reads only Id, gMaestraId, UUID, GruposNombreId, Mes
    ''' and Año; RFC and Monto, which Insert and Update write, stay at their defaults. Every named
    ''' column must be present in the row, and the callers here pass rows from SELECT *.
    ''' </summary>
    Private Function GetEntityObjects(ByVal Row As DataRow) As CLS_GruposComprobantesInfo
        Try
            Dim _Obj As New CLS_GruposComprobantesInfo
            With _Obj
                ' Each column is tested for DBNull first because CInt and CStr throw on DBNull; a
                ' NULL column leaves the property at its default.
                If Not IsDBNull(Row(FieldName.Id)) Then .Id = CInt(Row(FieldName.Id))
                If Not IsDBNull(Row(FieldName.gMaestraId)) Then .gMaestraId = CInt(Row(FieldName.gMaestraId))
                If Not IsDBNull(Row(FieldName.UUID)) Then .UUID = CStr(Row(FieldName.UUID))
                If Not IsDBNull(Row(FieldName.GruposNombreId)) Then .GruposNombreId = CInt(Row(FieldName.GruposNombreId))
                If Not IsDBNull(Row(FieldName.Mes)) Then .Mes = CStr(Row(FieldName.Mes))
                If Not IsDBNull(Row(FieldName.Año)) Then .Año = CInt(Row(FieldName.Año))
            End With

            Return _Obj
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns one entity per live row for the given year and month, or Nothing when there are none
    ''' or the table is unresolved.
    ''' </summary>
    Public Function GetEntityObjectsByMonthYear(ByVal Anio As Integer, ByVal Mes As String) As List(Of CLS_GruposComprobantesInfo)
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                     .ConnectionString = m_ConnectionString
                     }
            HeaderTableName = _Mgr.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' Año is embedded inside quotes, as in '2024', while Mes has its single quotes
                ' doubled before being quoted.
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND {1} = '{2}' AND {3} = '{4}'", HeaderTableName, FieldName.Año, Anio, FieldName.Mes, Replace(Mes, "'", "''"))
                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)

                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    Dim GrupoComprobantes As New List(Of CLS_GruposComprobantesInfo)
                    For Each Row As DataRow In Dt.Rows
                        GrupoComprobantes.Add(GetEntityObjects(Row))
                    Next
                    Return GrupoComprobantes
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every live row as an entity, or Nothing when the table is unresolved or holds no
    ''' live rows, so callers must check for Nothing rather than an empty list.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_GruposComprobantesInfo)
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                }

            HeaderTableName = _Mgr.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 ", HeaderTableName)

                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)

                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    Dim GrupoComprobantes As New List(Of CLS_GruposComprobantesInfo)

                    For Each Row As DataRow In Dt.Rows
                        GrupoComprobantes.Add(GetEntityObjects(Row))
                    Next

                    Return GrupoComprobantes
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Same mapping as GetEntityObjects, limited to the live rows of one group; GroupId is embedded
    ''' unquoted, so 5 gives a filter like "GruposNombreId = 5". Nothing when the group has no live
    ''' rows.
    ''' </summary>
    Public Function GetEntityObjectByGroupId(ByVal GroupId As Integer) As List(Of CLS_GruposComprobantesInfo)
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                }

            HeaderTableName = _Mgr.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim strSQL As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND {1} = {2}", HeaderTableName, FieldName.GruposNombreId, GroupId)

                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)

                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    Dim GrupoComprobantes As New List(Of CLS_GruposComprobantesInfo)

                    For Each Row As DataRow In Dt.Rows
                        GrupoComprobantes.Add(GetEntityObjects(Row))
                    Next

                    Return GrupoComprobantes
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Writes a new row through InsertinBook with seven typed column values and returns that call's
    ''' result; an unresolved table returns 0 without inserting.
    ''' </summary>
    Public Function Insert(ByVal GruposComprobantesInfo As CLS_GruposComprobantesInfo) As Integer
        Try
            ' Exit Function leaves the Integer result at its default, so a Nothing argument
            ' returns 0.
            If GruposComprobantesInfo Is Nothing Then Exit Function

            With GruposComprobantesInfo

                Dim Field As New Generic.List(Of CLS_FieldValues) From {
                    New CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.UUID, .UUID, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.Mes, .Mes, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.Año, CStr(.Año), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.RFC, .RFC, FieldType.CharacterValue),
                     New CLS_FieldValues(FieldName.Monto, CStr(.Monto), FieldType.IntNumericValue)
                }

                Dim _Mgr As New CLS_MAESTRA() With {
                    .ConnectionString = m_ConnectionString
                    }
                ' The lookup only gates the insert: InsertinBook receives BookName, not the
                ' resolved table name.
                HeaderTableName = _Mgr.GetHeaderTableName(BookName)
                If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                    Return InsertinBook(BookName, Field, Nothing, ConnectionString)
                End If

            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Same as the Insert above, but the table lookup and the insert both use conn; the RFC and
    ''' Monto columns are named by literal strings here rather than through FieldName.
    ''' </summary>
    Public Function Insert(ByVal GruposComprobantesInfo As CLS_GruposComprobantesInfo, ByVal conn As String) As Integer
        Try
            If GruposComprobantesInfo Is Nothing Then Exit Function

            With GruposComprobantesInfo

                Dim Field As New Generic.List(Of CLS_FieldValues) From {
                    New CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.UUID, .UUID, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.Mes, .Mes, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.Año, CStr(.Año), FieldType.IntNumericValue),
                    New CLS_FieldValues("RFC", .RFC, FieldType.CharacterValue),
                     New CLS_FieldValues("Monto", CStr(.Monto), FieldType.IntNumericValue)
                }

                Dim _Mgr As New CLS_MAESTRA() With {
                    .ConnectionString = conn
                    }
                ' Uses the imported GetHeaderTableName(book, connection) function, so the
                ' resolution follows conn rather than m_ConnectionString.
                HeaderTableName = GetHeaderTableName(BookName, conn)

                If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                    Return InsertinBook(BookName, Field, Nothing, conn)
                End If
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Rewrites the row keyed by .Id, widened to Long, with the same seven columns Insert writes,
    ''' and returns UpdateinBook's result; a Nothing argument or an unresolved table gives 0.
    ''' </summary>
    Public Function Update(ByVal GruposComprobantesInfo As CLS_GruposComprobantesInfo) As Integer
        Try
            If GruposComprobantesInfo Is Nothing Then Exit Function

            With GruposComprobantesInfo
                Dim Fields As New Generic.List(Of CLS_FieldValues) From {
                    New CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.UUID, .UUID, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.Mes, .Mes, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.Año, CStr(.Año), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.RFC, .RFC, FieldType.CharacterValue),
                     New CLS_FieldValues(FieldName.Monto, CStr(.Monto), FieldType.IntNumericValue)
                }
                Dim _Mgr As New CLS_MAESTRA() With {
                     .ConnectionString = m_ConnectionString
                     }
                HeaderTableName = _Mgr.GetHeaderTableName(BookName)
                If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                    Return UpdateinBook(BookName, Fields, Nothing, CLng(.Id), m_ConnectionString)
                End If
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function
    ''' <summary>
    ''' Update with the lookup and the write both on conn; RFC and Monto are again named by literal
    ''' strings.
    ''' </summary>
    Public Function Update(ByVal GruposComprobantesInfo As CLS_GruposComprobantesInfo, ByVal conn As String) As Integer
        Try
            If GruposComprobantesInfo Is Nothing Then Exit Function

            With GruposComprobantesInfo
                Dim Fields As New Generic.List(Of CLS_FieldValues) From {
                    New CLS_FieldValues(FieldName.gMaestraId, CStr(.gMaestraId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.UUID, .UUID, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.GruposNombreId, CStr(.GruposNombreId), FieldType.IntNumericValue),
                    New CLS_FieldValues(FieldName.Mes, .Mes, FieldType.CharacterValue),
                    New CLS_FieldValues(FieldName.Año, CStr(.Año), FieldType.IntNumericValue),
                    New CLS_FieldValues("RFC", .RFC, FieldType.CharacterValue),
                     New CLS_FieldValues("Monto", CStr(.Monto), FieldType.IntNumericValue)
                }

                Dim _Mgr As New CLS_MAESTRA() With {
                     .ConnectionString = conn
                                                    }
                HeaderTableName = GetHeaderTableName(BookName, conn)

                If Not String.IsNullOrWhiteSpace(HeaderTableName) Then
                    Return UpdateinBook(BookName, Fields, Nothing, CLng(.Id), conn)
                End If
            End With

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function

    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                }

            HeaderTableName = _Mgr.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim strSQL As String = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)

                Return CInt(SqlHelper.ExecuteScalar(strSQL, ConnectionString, 0))
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return 0
    End Function
    Public Function Delete(ByVal gMaestraId As Integer, GroupNameId As Integer) As Integer
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = m_ConnectionString
                }

            HeaderTableName = _Mgr.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' Only live rows (NUM_DOC > 0) are flagged, so repeating the call returns 0. T-SQL
                ' accepts the trailing SELECT without a semicolon. Errors are rethrown; an
                ' unresolved table name and "nothing flagged" both give 0.
                Dim strSQL As String = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC>0 AND {3} = {1} AND {4} = {2} SELECT @@RowCount ",
                                                      HeaderTableName,
                                                    gMaestraId,
                                                    GroupNameId,
                                                    FieldName.gMaestraId,
                                                    FieldName.GruposNombreId)

                Return CInt(SqlHelper.ExecuteScalar(strSQL, ConnectionString, 0))
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The type of the second argument picks the overload: Delete(Integer, Integer) removes one
    ''' invoice from one group, while Delete(Integer, String) flags every live row of the group.
    ''' Errors are rethrown, as in the other overloads.
    ''' </summary>
    Public Function Delete(ByVal GroupNameId As Integer, ByVal conn As String) As Integer
        Try
            Dim _Mgr As New CLS_MAESTRA With {
                .ConnectionString = conn
                }

            HeaderTableName = _Mgr.GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(HeaderTableName) Then
                Dim strSQL As String = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC>0 AND {1} = {2} SELECT @@RowCount ",
                                                      HeaderTableName,
                                                   FieldName.GruposNombreId,
                                                    GroupNameId)

                Return CInt(SqlHelper.ExecuteScalar(strSQL, conn, 0))
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Joins master records to their grouping rows and group names for one month and year, ordered
    ''' by group id. All three books must resolve and at least one row must match, or the result is
    ''' Nothing. The joins are LEFT OUTER, but the WHERE tests on gI columns drop master records
    ''' without a live grouping row.
    ''' </summary>
    Public Function GetGruposInfoDt(ByVal Mes As String, ByVal Año As Integer) As DataTable
        Try
            Dim _Mgr = New CLS_MAESTRA With {
        .ConnectionString = m_ConnectionString
    }

            Dim HeaderNameGrupos As String = _Mgr.GetHeaderTableName(BookName)
            ' The two other books are resolved with the same CLS_MAESTRA instance, so all three
            ' lookups use m_ConnectionString.
            Dim HeaderNameGruposNombre As String = _Mgr.GetHeaderTableName("gGruposNombre")
            Dim HeaderNameMaestra As String = _Mgr.GetHeaderTableName("gMaestra")

            If Not String.IsNullOrEmpty(HeaderNameGrupos) AndAlso Not String.IsNullOrEmpty(HeaderNameGruposNombre) AndAlso Not String.IsNullOrEmpty(HeaderNameMaestra) Then

                Dim strSQL As New System.Text.StringBuilder

                With strSQL
                    ' The display name joins group name, id and description: Nombre "Viajes",
                    ' NUM_DOC 7 and Descripcion "Q1" give "Viajes - #7 - Q1"; ltrim removes the
                    ' left padding that str() puts before the number.
                    .AppendLine("SELECT  gM.Num_Doc as gMaestraID, gN.NUM_DOC as idGrupo, gN.Nombre + ' - #' + ltrim(str(gN.NUM_DOC)) + ' - ' + gN.Descripcion as Nombre,")
                    .AppendLine("gM.Origen, gM.RazonSocialEmisor, gM.RazonSocialReceptor, gM.UUID,")
                    .AppendLine("gM.Total, gM.TipoComprobante, gM.Serie + gM.Folio AS SerieFolio, gI.Mes, gI.Año")
                    .AppendLine(String.Format("FROM         {0} gM LEFT OUTER JOIN", HeaderNameMaestra))
                    .AppendLine(String.Format("{0} gI ON gM.NUM_DOC = gI.gMaestraId LEFT OUTER JOIN", HeaderNameGrupos))
                    .AppendLine(String.Format("{0} gN ON gI.GruposNombreId = gN.NUM_DOC", HeaderNameGruposNombre))
                    ' Mes is quoted with its single quotes doubled; Año is embedded as a bare
                    ' integer.
                    .AppendLine(String.Format("WHERE  gI.MES = '{0}' and gI.Año = {1} and gI.Num_Doc >0 ", Replace(Mes, "'", "''"), Año))
                    .AppendLine(" ORDER BY idGrupo")
                End With

                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)

                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    Return Dt
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the same report as GetGruposInfoDt. Satellite = 1 switches to the books
    ''' gGruposNombreSAT and gMaestraSAT and appends "SAT" to every column name except NUM_DOC; any
    ''' other value gives no suffix. The grouping book stays BookName, yet its gMaestraId,
    ''' GruposNombreId, Mes and Año columns also take the suffix.
    ''' </summary>
    Public Overridable Function GetGruposInfoBySatellite(ByVal Mes As String, ByVal Año As Integer, ByVal Satellite As Integer) As DataTable
        Try
            Dim _Mgr = New CLS_MAESTRA With {
                                                .ConnectionString = ConnectionString
                                                }
            Dim TableName As String = If(Satellite = 1, "SAT", String.Empty)
            Dim HeaderNameGrupos As String = _Mgr.GetHeaderTableName(BookName)
            Dim HeaderNameGruposNombre As String = _Mgr.GetHeaderTableName("gGruposNombre" & TableName)
            Dim HeaderNameMaestra As String = _Mgr.GetHeaderTableName("gMaestra" & TableName)

            If Not String.IsNullOrEmpty(HeaderNameGrupos) AndAlso Not String.IsNullOrEmpty(HeaderNameGruposNombre) AndAlso Not String.IsNullOrEmpty(HeaderNameMaestra) Then
                Dim strSQL As New System.Text.StringBuilder
                With strSQL
                    ' The bracketed aliases drop the suffix again, so gM.TotalSAT comes back as
                    ' [Total] and callers see the same column names for either value of Satellite.
                    .AppendLine(String.Format("SELECT gM.Num_Doc as [gMaestraID], gN.NUM_DOC as [idGrupo], gN.Nombre{0} + ' - #' + ltrim(str(gN.NUM_DOC)) + ' - ' + gN.Descripcion{0} as [Nombre], ", TableName))
                    .AppendLine(String.Format("gM.Origen{0} as [Origen], gM.RazonSocialEmisor{0} as [RazonSocialEmisor], gM.RazonSocialReceptor{0} as [RazonSocialReceptor], gM.UUID{0} as [UUID], ", TableName))
                    .AppendLine(String.Format("gM.Total{0} as [Total], gM.TipoComprobante{0} as [TipoComprobante], gM.Serie{0} + gM.Folio{0} AS [SerieFolio], gI.Mes{0} as [Mes], gI.Año{0} as [Año] ", TableName))
                    .AppendLine(String.Format("FROM {0} gM LEFT OUTER JOIN ", HeaderNameMaestra))
                    .AppendLine(String.Format("{0} gI ON gM.NUM_DOC = gI.gMaestraId{1} LEFT OUTER JOIN ", HeaderNameGrupos, TableName))
                    .AppendLine(String.Format("{0} gN ON gI.GruposNombreId{1} = gN.NUM_DOC ", HeaderNameGruposNombre, TableName))
                    ' The suffix is {2} here, while {0} and {1} are the month and year, so
                    ' Satellite 1 filters on MESSAT and AñoSAT.
                    .AppendLine(String.Format("WHERE  gI.MES{2} = '{0}' and gI.Año{2} = {1} and gI.Num_Doc >0 ", Replace(Mes, "'", "''"), Año, TableName))
                    .AppendLine(" ORDER BY idGrupo")
                End With

                Dim Dt As DataTable = SqlHelper.ExecuteDatatable(strSQL.ToString, ConnectionString)

                If Dt IsNot Nothing AndAlso Dt.Rows.Count > 0 Then
                    Return Dt
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return Nothing
    End Function
End Class

End Namespace
