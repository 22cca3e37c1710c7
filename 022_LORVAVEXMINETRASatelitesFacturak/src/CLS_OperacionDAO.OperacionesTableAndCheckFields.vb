' Builds one SQL query that gathers operation headers from several series books and runs it as a
' single DataTable, and resolves a book's key before checking its header and detail fields. Both
' query builders take the same steps. They narrow the series list to the current user's
' assignments when assignment rows exist and drop excluded series and those listed by
' GetSeriesPAG. They then join one SELECT per remaining book with UNION ALL, filtered by
' generation state and, when branch assignments exist, by the user's branches. GetSeriesBookId and
' CheckFields are standalone lookups that use the same connection.
Imports System.Data.SqlTypes
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports System.Data.OleDb
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


#Region "Consultas dinámicas"
    ''' <summary>
    ''' Builds one SELECT per eligible series against that series' header table, left-joins notes
    ''' from dbNotas, and returns Nothing instead of an empty table when no series is left to query.
    ''' Every branch of the UNION ALL must yield the same column list, so per-series differences are
    ''' written as literals or NULL columns rather than left out.
    ''' </summary>
    Public Function GetOperacionesTable(ByVal IsGenerated As Boolean, Optional ByVal CamposExtra As String = "", Optional ByVal SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try

            Dim tableName As String
            Dim sqlGENERATE As String
            Dim SqlRestriccionDeSurcursales As String

            Dim logicaMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

            ' The branch filter is added only when the branch assignment table exists and holds at
            ' least one row. Once it applies, a user with no assigned branches gets an empty IN
            ' list and therefore no rows.
            Dim userSucursalTableName As String = logicaMaestra.GetHeaderTableName("eFact_UserSucursal")
            SqlRestriccionDeSurcursales = String.Empty
            If Not String.IsNullOrEmpty(userSucursalTableName) Then
                Dim UserSucursalBal As New BusinessLayer.CLS_UserSucursalBAL With {.ConnectionString = Me.ConnectionString}
                ' The "0=0" condition matches every row, so this call only checks whether any
                ' assignments exist at all, for any user.
                Dim UserSucursalbook As List(Of EntityObjects.CLS_UserSucursalInfo) = UserSucursalBal.GetUserSucursal("0=0")
                If UserSucursalbook.Count > 0 Then
                    ' The login has its quotes doubled because it is placed inside a SQL string
                    ' literal. The clause starts with " and" because it is appended after the
                    ' IsGenerated group has been closed.
                    SqlRestriccionDeSurcursales = String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario='{1}' )", userSucursalTableName, Replace([GLOBAL].gUsuario.Login, "'", "''"))
                End If
            End If

            Dim hasUserSerieInfo As Boolean = False
            Dim userSerieTableName As String = logicaMaestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(userSerieTableName) Then
                Dim UserSerieBal As New BusinessLayer.CLS_UserSerieBAL With {.ConnectionString = Me.ConnectionString}
                Dim UserSeriebook As List(Of EntityObjects.CLS_UserSerieInfo) = UserSerieBal.GetUserSerie("0=0")
                If UserSeriebook.Count > 0 Then
                    hasUserSerieInfo = True
                End If
            End If
            Dim serieDao As New Facturak.DataLayer.CLS_SerieDAO With {.ConnectionString = Me.ConnectionString}
            Dim BookSeriesCompobantes As List(Of CLS_SerieInfo)


            ' When any series assignment exists, only the series assigned to the current login are
            ' queried, so a login with no assignments gets no series and the method returns
            ' Nothing.
            If hasUserSerieInfo Then
                BookSeriesCompobantes = serieDao.GetSeriesComprobantes(String.Format("us.AsignadoAUsuario='{0}'", Replace([GLOBAL].gUsuario.Login, "'", "''")))

            Else

                BookSeriesCompobantes = serieDao.GetSeriesComprobantes()
            End If

            Dim pagSeriesDal As New CoreFoundation.eBook.DataLayer.Facturak.CLS_SerieDAL()
            Dim seriesPAGTable As DataTable = pagSeriesDal.GetSeriesPAG()

            sqlGENERATE = String.Empty
            For Each item As CLS_SerieInfo In BookSeriesCompobantes

                ' Drops series whose Id is in SkipSeriesId. A null or empty list skips nothing.
                If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then
                    Dim canSkip = False
                    For Each ss In SkipSeriesId
                        If item.Id = ss Then
                            canSkip = True
                            Exit For
                        End If
                    Next
                    If canSkip Then
                        Continue For
                    End If
                End If
                ' Drops any series whose BookId appears in the GetSeriesPAG table. For example,
                ' BookId 7 builds the filter "BookId=7", and one match is enough to leave that
                ' book out of the union.
                Dim seriesPAGFoundRows() As DataRow = seriesPAGTable.Select(String.Format("BookId={0}", item.BookId))
                If seriesPAGFoundRows.Length > 0 Then
                    Continue For
                End If
                tableName = logicaMaestra.GetHeaderTableName(item.BookId)
                ' The separator goes in only before the second and later SELECTs, so the first
                ' branch has no leading UNION ALL.
                If Not String.IsNullOrEmpty(sqlGENERATE) Then
                    sqlGENERATE &= String.Format("{0}UNION ALL{0}", vbCrLf)
                End If
                ' Placeholders 4 and 5 give the table and its alias, built from trimmed Rfc plus
                ' Serie (Rfc "ABC" and Serie "A" give alias "ABCA"). The alias qualifies NUM_DOC
                ' because dbNotas also has num_doc. Only Serie "A" reads IDFacturaFija, and others
                ' emit NULL under that name to keep columns aligned. CamposExtra gets a leading
                ' comma only when it is non-empty. Placeholder 10 closes the parenthesis, so
                ' IsGenerated=True gives "(IsGenerated=1 or IsGenerated is null)", and null rows
                ' come back in both modes.
                sqlGENERATE &= String.Format("SELECT 
                    {0}.NUM_DOC
                    , FHA_ALTA
                    , USUARIO
                    , ULTIMOUSR
                    , RFC
                    , RazonSocial
                    , Municipio
                    , Estado
                    , ExpedidoEn
                    , TOT_Importe
                    , IVACalculado
                    , TotalaPagar
                    , NoControl
                    , IsGenerated
                    , CVE_BLOQ AS BookId
                    , Moneda
                    , Paridad
                    , Departamento
                    , {1}
                    , Observaciones2 AS Huesped
                    , Observaciones3 AS Habitacion
                    , NodeOrden AS Referencia
                    , Observaciones9
                    , {2}
                    , CASE Periodicidad WHEN 0 THEN 'Mensual' WHEN 1 THEN 'Anual' WHEN 2 THEN 'Unico' WHEN 3 THEN 'Trimestral' WHEN 4 THEN 'Semestral' ELSE '' END AS Periodicidad
                    , NOTA
                    {3} 
                    from {4} {5}
                    LEFT OUTER JOIN dbNotas 
                    ON dbNotas.num_doc = {6}.num_doc AND dbNotas.tabname = '{7}' 
                    where({8}.num_doc>0)and(IsGenerated={9} {10}{11}", item.Rfc.Trim() & item.Serie.Trim(), "'" & item.Serie.Trim() & "' AS Serie", IIf(item.Serie.Trim() = "A", "IDFacturaFija", "NULL AS IDFacturaFija"), IIf(CamposExtra = "", "", String.Format(",{0}", CamposExtra)),
                tableName, item.Rfc.Trim() & item.Serie.Trim(),
                item.Rfc.Trim() & item.Serie.Trim(), tableName, item.Rfc.Trim() & item.Serie.Trim(),
                                              IIf(IsGenerated, "1", "0"), "or IsGenerated is null)", SqlRestriccionDeSurcursales)

            Next
            If String.IsNullOrEmpty(sqlGENERATE) Then
                Return Nothing
            End If
            ' The whole union runs as one command, so a single failing branch, for example a
            ' CamposExtra column missing from one book, fails the entire result.
            Return ExecuteDatatable(sqlGENERATE, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Follows the same series selection and filtering as GetOperacionesTable but builds a simpler
    ''' SELECT. It has no dbNotas join and no table alias, adds FolioNumber as Folio, and leaves out
    ''' IDFacturaFija and Periodicidad.
    ''' </summary>
    Public Function GetOperacionesTableALDEVIA(ByVal IsGenerated As Boolean, Optional ByVal CamposExtra As String = "", Optional ByVal SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            Dim tableName As String
            Dim sqlGENERATE As String
            Dim SqlRestriccionDeSurcursales As String

            Dim logicaMaestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

            Dim userSucursalTableName As String = logicaMaestra.GetHeaderTableName("eFact_UserSucursal")
            SqlRestriccionDeSurcursales = String.Empty
            If Not String.IsNullOrEmpty(userSucursalTableName) Then
                Dim UserSucursalBal As New BusinessLayer.CLS_UserSucursalBAL With {.ConnectionString = Me.ConnectionString}
                Dim UserSucursalbook As List(Of EntityObjects.CLS_UserSucursalInfo) = UserSucursalBal.GetUserSucursal("0=0")
                If UserSucursalbook.Count > 0 Then
                    SqlRestriccionDeSurcursales = String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario='{1}' )", userSucursalTableName, Replace([GLOBAL].gUsuario.Login, "'", "''"))
                End If
            End If

            Dim hasUserSerieInfo As Boolean = False
            Dim userSerieTableName As String = logicaMaestra.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(userSerieTableName) Then
                Dim UserSerieBal As New BusinessLayer.CLS_UserSerieBAL With {.ConnectionString = Me.ConnectionString}
                Dim UserSeriebook As List(Of EntityObjects.CLS_UserSerieInfo) = UserSerieBal.GetUserSerie("0=0")
                If UserSeriebook.Count > 0 Then
                    hasUserSerieInfo = True
                End If
            End If
            Dim serieDao As New Facturak.DataLayer.CLS_SerieDAO With {.ConnectionString = Me.ConnectionString}
            Dim BookSeriesCompobantes As List(Of CLS_SerieInfo)


            If hasUserSerieInfo Then
                BookSeriesCompobantes = serieDao.GetSeriesComprobantes(String.Format("us.AsignadoAUsuario='{0}'", Replace([GLOBAL].gUsuario.Login, "'", "''")))

            Else

                BookSeriesCompobantes = serieDao.GetSeriesComprobantes()
            End If

            Dim pagSeriesDal As New CoreFoundation.eBook.DataLayer.Facturak.CLS_SerieDAL()
            Dim seriesPAGTable As DataTable = pagSeriesDal.GetSeriesPAG()

            sqlGENERATE = String.Empty
            For Each item As CLS_SerieInfo In BookSeriesCompobantes

                If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then
                    Dim canSkip = False
                    For Each ss In SkipSeriesId
                        If item.Id = ss Then
                            canSkip = True
                            Exit For
                        End If
                    Next
                    If canSkip Then
                        Continue For
                    End If
                End If
                Dim seriesPAGFoundRows() As DataRow = seriesPAGTable.Select(String.Format("BookId={0}", item.BookId))
                If seriesPAGFoundRows.Length > 0 Then
                    Continue For
                End If
                tableName = logicaMaestra.GetHeaderTableName(item.BookId)
                If Not String.IsNullOrEmpty(sqlGENERATE) Then
                    sqlGENERATE &= String.Format("{0}UNION ALL{0}", vbCrLf)
                End If
                ' The array is passed as the format arguments, so its order fixes the
                ' placeholders: 0 is the table, 1 is the IsGenerated value, 2 closes the
                ' parenthesis, 3 is the Serie literal, 4 is the extra fields and 5 is the branch
                ' filter.
                Dim params As String() = New String() {
                    tableName,
                    IIf(IsGenerated, "1", "0"),
                    "or IsGenerated is null)",
                    "'" & item.Serie.Trim() & "' as Serie",
                    IIf(CamposExtra = "", "", String.Format(",{0}", CamposExtra)),
                    SqlRestriccionDeSurcursales
                }
                sqlGENERATE &= String.Format("select NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,RFC,RazonSocial,Municipio,Estado,ExpedidoEn,TOT_Importe,IVACalculado,TotalaPagar,NoControl,IsGenerated,CVE_BLOQ as BookId, Moneda,Paridad,Departamento, FolioNumber as Folio,{3},Observaciones2 as Huesped, Observaciones3 as Habitacion, NodeOrden as Referencia, Observaciones9{4} from {0} where(num_doc>0)and(IsGenerated={1} {2}{5}", params)

            Next

            If String.IsNullOrEmpty(sqlGENERATE) Then
                Return Nothing
            End If
            Return ExecuteDatatable(sqlGENERATE, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists the BookId of every series from GetSeriesComprobantes in the order returned. Unlike
    ''' the query builders, it applies no user, skip or GetSeriesPAG filtering and keeps duplicate
    ''' BookIds.
    ''' </summary>
    Public Function GetSeriesBookId() As List(Of Integer)
        Dim BookId As New List(Of Integer)
        Try

            Dim serieDao As New Facturak.DataLayer.CLS_SerieDAO With {.ConnectionString = Me.ConnectionString}
            Dim series As List(Of CLS_SerieInfo)
            series = serieDao.GetSeriesComprobantes()
            For Each s As CLS_SerieInfo In series
                BookId.Add(s.BookId)
            Next
            Return BookId
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "Propiedades Virtuales para agregar campos"
    Public Shared ReadOnly Property BookName As String

    ''' <summary>
    ''' Inside this method the BookName parameter hides the shared property of the same name, so
    ''' only the argument is used.
    ''' </summary>
    Public Overridable Function CheckFields(BookName As String) As Integer
        Try
            Dim result As Integer
            Dim sql As String
            ' Looks the book up by description among books whose status is 'A' only. It reads the
            ' system connection string rather than this object's ConnectionString.
            sql = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", Replace(BookName, "'", "''"))
            ' The scalar is converted with CInt, so a non-numeric result throws before any field
            ' check runs.
            result = CInt(DataAccess.SqlHelper.ExecuteScalar(sql, [GLOBAL].CONFIG.SystemConnectionString))
            ' The header fields are checked before the detail fields, each with the same book key.
            ' The key is returned after both checks finish.
            CheckFieldsHeader(BookName, result)
            CheckFieldsDetails(BookName, result)
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
