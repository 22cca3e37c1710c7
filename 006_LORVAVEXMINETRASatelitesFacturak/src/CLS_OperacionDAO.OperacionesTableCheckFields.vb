' Builds and runs invoice listings over the header tables of several books, and makes sure a
' book's header table and template carry the fields an operation needs. Both listing functions
' resolve the user's series and branch restrictions first, turn each remaining series into one
' SELECT on its book's header table, join the SELECTs with UNION ALL and run the whole text as one
' query. CheckFields resolves an active book id by name and then runs the header and detail checks
' in that order. CheckFieldsHeader records template definitions and client bindings, then adds all
' missing columns with a single ALTER TABLE.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessObjects
Imports System.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Regresa el nombre de libro para la factura
    ''' </summary>
    Public Shared ReadOnly Property BookName As String = m_BookNamePrefix

    ''' <summary>
    ''' Regresar las operaciones en el libro eFact_Comprobante. 
    ''' Los clientes con varias series requieren que todas las facturas hayan sido guardadas en el mismo libro, por esta razón se hace una forma de generar los datos para los kardex para diferentes libros con la misma estructura
    ''' </summary>
    ''' <param name="IsGenerated">Regresar las facturas que han sido generadas</param>
    ''' <param name="CamposExtra">Se requiere agregar comas al principio. En algunos casos se requiere alimentar con la información de las habitaciones y huéspedes</param>
    ''' <param name="SkipSeriesId">Debe recibir listado de Series que no se pondran en la consulta</param>
    Public Function GetOperacionesTable(IsGenerated As Boolean, Optional CamposExtra As String = "", Optional SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Dim ds As DataTable 'Contendra el resultado filtrado
        Try
            Dim AllText As String = String.Empty
            Dim MaestraName As String
            Dim MASTER As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            ' The branch filter is built only when the eFact_UserSucursal table resolves to a name
            ' and holds at least one row ("0=0" matches every row). Otherwise every branch stays
            ' visible. Single quotes in the login are doubled to keep the literal intact.
            Dim sucursalTableName As String = MASTER.GetHeaderTableName("eFact_UserSucursal")
            Dim UserFilterByAsignatedBranches As String = String.Empty
            If Not String.IsNullOrEmpty(sucursalTableName) Then
                Dim UserSucursal As New CLS_UserSucursalBAL With {.ConnectionString = ConnectionString}
                If UserSucursal.GetUserSucursal("0=0").Count > 0 Then
                    UserFilterByAsignatedBranches = String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario='{1}' )", sucursalTableName, Replace(gUsuario.Login, "'", "''"))
                End If
            End If
            ' Series follow the same rule. If eFact_UserSerie exists and has rows, only the series
            ' assigned to the current login are listed. Otherwise all invoice series are listed.
            Dim NeedsUserFilter As Boolean = False
            Dim seriesTableName As String = MASTER.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(seriesTableName) Then
                Dim UserSerie As New CLS_UserSerieBAL With {.ConnectionString = ConnectionString}
                If UserSerie.GetUserSerie("0=0").Count > 0 Then
                    NeedsUserFilter = True
                End If
            End If
            Dim oSerieDAL As New CLS_SerieDAO With {.ConnectionString = ConnectionString}
            Dim SerieList As List(Of CLS_SerieInfo)
            If NeedsUserFilter Then
                SerieList = oSerieDAL.GetSeriesComprobantes(String.Format("us.AsignadoAUsuario='{0}'", Replace(gUsuario.Login, "'", "''")))
            Else
                SerieList = oSerieDAL.GetSeriesComprobantes()
            End If

            ' Any series whose BookId appears in this table is left out of the listing below.
            Dim BookBranchesPAG As DataTable = oSerieDAL.GetSeriesPAG()

            AllText = String.Empty
            For Each item In SerieList
                ' The caller's skip list is checked by series Id. A null or empty list skips
                ' nothing.
                If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then
                    Dim Skip As Boolean = False
                    For Each SkipSerieId In SkipSeriesId
                        If item.Id = SkipSerieId Then
                            Skip = True
                            Exit For
                        End If
                    Next
                    If Skip Then
                        Continue For
                    End If
                End If
                ' DataTable.Select takes a filter expression such as "BookId=12". Any match drops
                ' this series.
                If BookBranchesPAG.Select(String.Format("BookId={0}", item.BookId)).Length > 0 Then
                    Continue For
                End If
                MaestraName = MASTER.GetHeaderTableName(item.BookId)
                ' Each branch of the UNION ALL must have the same columns in the same order. That
                ' is why every branch gets the same CamposExtra and a placeholder for
                ' IDFacturaFija.
                If Not String.IsNullOrEmpty(AllText) Then AllText &= String.Format("{0}UNION ALL{0}", vbCrLf)
                ' {0}, {4}, {5} and {7} are the header table, {1} the series literal and {2}
                ' IDFacturaFija (real only for series "A", NULL otherwise). {3} holds the extra
                ' fields with a leading comma, {8} the flag, and {9} closes the parenthesis. With
                ' IsGenerated=True the filter reads "(IsGenerated=1 or IsGenerated is null)" plus
                ' the branch filter, so rows with a null flag appear for both True and False. The
                ' LEFT JOIN keeps rows with no note, leaving NOTA null.
                AllText &= String.Format("SELECT 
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
                    from {4} 
                    LEFT OUTER JOIN dbNotas 
                    ON dbNotas.num_doc = {5}.num_doc AND dbNotas.tabname = '{6}' 
                    where({7}.num_doc>0)and(IsGenerated={8} {9}{10}", MaestraName, "'" & item.Serie.Trim & "' AS Serie",
                    IIf(item.Serie.Trim = "A", "IDFacturaFija", "NULL AS IDFacturaFija"), IIf(CamposExtra = "", "", String.Format(",{0}", CamposExtra)),
                    MaestraName, MaestraName, MaestraName, MaestraName, IIf(IsGenerated, "1", "0"), "or IsGenerated is null)", UserFilterByAsignatedBranches)
            Next
            ' If no series remains after filtering, Nothing is returned instead of an empty table,
            ' so callers must check for Nothing.
            If String.IsNullOrEmpty(AllText) Then
                Return Nothing
            Else
                ds = ExecuteDatatable(AllText, Nothing, Nothing)
                Return ds
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Regresar las operaciones en el libro eFact_Comprobante. 
    ''' LOS CLIENTES CON MULTIPLES SERIES REQUIEREN, AUN CUANDO SEAN DIFERENTE TIPO QUE TODAS SE HAYAN GUARDADO EN EL MISMO LIBRO, POR ESTA RAZÓN SE HACE UNA FORMA DE GENERAR LOS DATOS PARA LOS KARDEX PARA DIFERENTES LIBROS CON LA MISMA ESTRUCTURA
    ''' </summary>
    ''' <param name="IsGenerated">Regresar las facturas que han sido generadas</param>
    Public Function GetOperacionesTableALDEVIA(IsGenerated As Boolean, Optional CamposExtra As String = "", Optional SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Dim ds As DataTable 'Contendra el resultado filtrado
        Try
            Dim AllText As String = String.Empty
            Dim MaestraName As String
            Dim Navigation As String()
            Dim MASTER As New CLS_MAESTRA With {
                .ConnectionString = ConnectionString
                }
            Dim sucursalTableName As String = MASTER.GetHeaderTableName("eFact_UserSucursal")
            Dim UserFilterByAsignatedBranches As String = String.Empty
            If Not String.IsNullOrEmpty(sucursalTableName) Then
                Dim UserSucursal As New CLS_UserSucursalBAL With {.ConnectionString = ConnectionString}
                If UserSucursal.GetUserSucursal("0=0").Count > 0 Then
                    UserFilterByAsignatedBranches = String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario='{1}' )", sucursalTableName, Replace(gUsuario.Login, "'", "''"))
                End If
            End If
            Dim NeedsUserFilter As Boolean = False
            Dim seriesTableName As String = MASTER.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(seriesTableName) Then
                Dim UserSerie As New CLS_UserSerieBAL With {.ConnectionString = ConnectionString}
                If UserSerie.GetUserSerie("0=0").Count > 0 Then
                    NeedsUserFilter = True
                End If
            End If
            Dim oSerieDAL As New CLS_SerieDAO With {.ConnectionString = ConnectionString}
            Dim SerieList As List(Of CLS_SerieInfo)
            If NeedsUserFilter Then
                SerieList = oSerieDAL.GetSeriesComprobantes(String.Format("us.AsignadoAUsuario='{0}'", Replace(gUsuario.Login, "'", "''")))
            Else
                SerieList = oSerieDAL.GetSeriesComprobantes()
            End If

            Dim BookBranchesPAG As DataTable = oSerieDAL.GetSeriesPAG()

            AllText = String.Empty
            For Each item In SerieList
                If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then
                    Dim Skip As Boolean = False
                    For Each SkipSerieId In SkipSeriesId
                        If item.Id = SkipSerieId Then
                            Skip = True
                            Exit For
                        End If
                    Next
                    If Skip Then
                        Continue For
                    End If
                End If
                If BookBranchesPAG.Select(String.Format("BookId={0}", item.BookId)).Length > 0 Then
                    Continue For
                End If
                MaestraName = MASTER.GetHeaderTableName(item.BookId)
                If Not String.IsNullOrEmpty(AllText) Then AllText &= String.Format("{0}UNION ALL{0}", vbCrLf)
                ' Navigation is passed as the ParamArray of String.Format: 0 table, 1 flag, 2
                ' closing text, 3 series literal, 4 extra fields, 5 branch filter.
                Navigation = {MaestraName, CStr(IIf(IsGenerated, "1", "0")), "or IsGenerated is null)",
                    "'" & item.Serie.Trim & "' as Serie",
                    CStr(IIf(CamposExtra = "", "", String.Format(",{0}", CamposExtra))),
                    UserFilterByAsignatedBranches}
                ' Unlike GetOperacionesTable, this select returns FolioNumber as Folio. It has no
                ' notes join and no IDFacturaFija, Periodicidad or NOTA columns.
                AllText &= String.Format(
                                "select NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,RFC,RazonSocial,Municipio,Estado,ExpedidoEn," &
                                "TOT_Importe,IVACalculado,TotalaPagar,NoControl,IsGenerated,CVE_BLOQ as BookId, " &
                                "Moneda,Paridad,Departamento, FolioNumber as Folio,{3},Observaciones2 as Huesped, Observaciones3 as Habitacion, NodeOrden as Referencia, Observaciones9{4} from {0} where(num_doc>0)and(IsGenerated={1} {2}{5}",
                  Navigation)
            Next
            If String.IsNullOrEmpty(AllText) Then
                Return Nothing
            Else
                ds = ExecuteDatatable(AllText, Nothing, Nothing)
                Return ds
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Gives one BookId per invoice series, with no user or PAG filtering, so a book shared by two
    ''' series appears twice.
    ''' </summary>
    Public Function GetSeriesBookId() As List(Of Integer)
        Dim result As New List(Of Integer)
        Try
            Dim oSerieDAL = New CLS_SerieDAO With {.ConnectionString = ConnectionString}
            Dim SerieList = oSerieDAL.GetSeriesComprobantes()
            For Each item In SerieList
                result.Add(item.BookId)
            Next item
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Revisar que los campos tengan AllowContains
    ''' </summary>
    Public Overridable Function CheckFields(BookName As String) As Integer
        Try
            ' Only an active book (estatus 'A') with exactly this description is matched. The
            ' lookup runs on the system connection, not the instance's ConnectionString.
            Dim QueryBook = String.Format("select CVE_DOC from dbCONF_BLOQ where (des_bloq='{0}')and(estatus='A');", Replace(BookName, "'", "''"))
            ' If no row matches, ExecuteScalar returns Nothing and CInt gives 0. CheckFieldsHeader
            ' then returns at once because TemplateId <= 0.
            Dim BookId As Integer = CInt(SqlHelper.ExecuteScalar(QueryBook, CONFIG.SystemConnectionString))
            ' The header is checked before the details. Both use the book id as the template id.
            Me.CheckFieldsHeader(BookName, BookId)
            Me.CheckFieldsDetails(BookName, BookId)
            Return BookId
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Header counterpart of CheckFieldsDetails: each header field an operation carries (the
    ''' constants of CLS_OperacionInfo.FieldName.Header) gets a column in the header table of
    ''' BookName and a definition in template TemplateId where it lacks one; what exists is left
    ''' as it is. A new column's type follows the CLS_OperacionInfo property of the constant's name:
    ''' numbers float, dates datetime, flags bit, anything else nvarchar(500). Returns the number of
    ''' columns added.
    ''' </summary>
    Private Function CheckFieldsHeader(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        Dim schema As DataTable = MOD_Funciones.GetHeaderTableSchema(BookName)
        ' With no schema, no columns or no valid template there is nothing to compare against, so
        ' nothing is added.
        If schema Is Nothing OrElse schema.Columns.Count = 0 OrElse TemplateId <= 0 Then Return 0
        Dim added As New List(Of String)
        ' Template positions continue after the existing columns. For example, a table with 40
        ' columns gives the first constant position 40. The counter advances for every field
        ' checked, even ones that already exist.
        Dim position As Integer = schema.Columns.Count
        ' Item1 is the constant's name and is used to find the CLS_OperacionInfo property. Item2
        ' is its string value and is used as the column name.
        Dim fields = GetType(CLS_OperacionInfo.FieldName.Header).GetFields().Select(Function(c) Tuple.Create(c.Name, CStr(c.GetValue(Nothing)))).ToList()
        For Each constant In fields
            Dim name As String = constant.Item2
            ' The Id constant is never added as a column or a template field.
            If name = CLS_OperacionInfo.FieldName.Header.Id Then Continue For
            Dim prop = GetType(CLS_OperacionInfo).GetProperty(constant.Item1)
            Dim kind As FieldType = FieldType.Texto, sqlType As String = "nvarchar(500)"
            ' Nullable types are unwrapped first, so a Nullable(Of Decimal) property maps to float
            ' and Numero. A constant with no matching property is treated as String and gets
            ' nvarchar(500).
            Select Case Type.GetTypeCode(If(prop Is Nothing, GetType(String), If(Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType)))
                Case TypeCode.Decimal, TypeCode.Double, TypeCode.Single, TypeCode.Int16, TypeCode.Int32, TypeCode.Int64
                    kind = FieldType.Numero : sqlType = "float"
                Case TypeCode.DateTime
                    kind = FieldType.Fecha : sqlType = "datetime"
                Case TypeCode.Boolean
                    kind = FieldType.SINO : sqlType = "bit"
            End Select
            ' Two constants can name one column (IepsPorcentaje and IepsPorciento): it is added once.
            If Not schema.Columns.Contains(name) Then added.Add(String.Format("[{0}] {1}", name, sqlType)) : schema.Columns.Add(name)
            ' The template check runs whether or not the column was just added, so an existing
            ' column with no template definition still gets one.
            CheckFieldinTemplate(position, kind, name, TemplateId, "", 500)
            position += 1
        Next
        ' Columns Insert writes under names the constants spell otherwise (or lack).
        For Each extra In {"MetododePago", "FormadePago", "NodeOrden", "ExpLugarExpedicion", "AnioSAT", "RegimenFiscalReceptor"}
            ' AnioSAT is the only extra field typed as a number (float). The rest are text.
            Dim kind As FieldType = If(extra = "AnioSAT", FieldType.Numero, FieldType.Texto)
            If Not schema.Columns.Contains(extra) Then added.Add(String.Format("[{0}] {1}", extra, If(extra = "AnioSAT", "float", "nvarchar(500)"))) : schema.Columns.Add(extra)
            CheckFieldinTemplate(position, kind, extra, TemplateId, "", 500)
            position += 1
        Next
        ' The customer's fields: RFC takes the client book's help, and they all take the client picked there (client bindings).
        Dim customer = {"RFC", "ClaveCliente", "NombreComercial", "RazonSocial", "Calle", "NoExterior", "NoInterior", "Referencia", "Colonia", "Localidad", "Municipio", "Estado", "Pais", "CodigoPostal", "Email"}
        ' Only customer fields in the header section ("E") that have no binding yet (BindingTable
        ' = 0) are touched, so fields already bound keep their settings on later runs.
        For Each f In LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields With {.TemplateId = TemplateId, .SectionType = "E"c}).Where(Function(x) customer.Contains(x.FieldName) AndAlso x.BindingTable = 0)
            If f.FieldName = "RFC" Then f.HelpId = New CLS_ClienteDAO().GetClientHelp()
            ' Each field binds to the client field of the same name. GetBindingClient supplies the
            ' table, and each field is saved on its own.
            f.BindingField = f.FieldName
            f.BindingTable = CLS_ClienteDAO.GetBindingClient(f.FieldName, f.FieldName)
            f.Save()
        Next
        ' schema.Columns.Add only changed the in-memory copy, to catch duplicates. The real table
        ' changes here in one statement, such as "alter table T add [X] float, [Y] nvarchar(500)".
        If added.Count > 0 Then
            Dim master As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ExecuteNonQuery(String.Format("alter table {0} add {1}", master.GetHeaderTableName(BookName), String.Join(", ", added)), Nothing, Nothing)
        End If
        ' The count covers both the constant fields and the extra fields that were added.
        Return added.Count
    End Function
End Class
