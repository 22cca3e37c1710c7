' Reads and writes delivery-address records kept in the e-book named by BookName, and registers a
' lookup help over them. Writes pass an ordered list of text field values to the base class's
' InsertinBook and UpdateinBook. Reads get the book's header table name from CLS_MAESTRA and query
' it with SQL built by string formatting. Every read sends its rows through the private
' GetEntityObject(Row), so the column-to-property mapping lives in one place.
' GetDeliveryInformationHelp creates the help entry on its first call and finds it on later calls.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer

''' <summary>
''' Gets ConnectionString and the book insert/update helpers from CLS_BaseDataObject and declares no
''' fields of its own.
''' </summary>
Public Class CLS_DeliveryDAO
    Inherits CLS_BaseDataObject

#Region " Variables Privadas "

    ''' <summary>
    ''' Used both to reach the book helpers and, through CLS_MAESTRA.GetHeaderTableName, to find the
    ''' header table that the query methods read.
    ''' </summary>
    Public Const BookName As String = "efact_DeliveryInfo"

    ''' <summary>
    ''' GetDeliveryInformationHelp uses this description both to search for the help entry and to
    ''' create it, so the two steps must keep the same value.
    ''' </summary>
    Public Const DeliveryHelpName As String = "AYUDA-EntregarA"
#End Region

    Public Sub New()
    End Sub

#Region "Metodos Generador"

    ''' <summary>
    ''' Sends the eleven address columns as text under the same names that GetEntityObject(Row)
    ''' reads back. num_doc is not sent, and the Integer result is whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(DeliveryInfo As EntityObjects.CLS_DeliveryInfo) As Integer
        Try
            Dim FieldsValues As New List(Of CLS_FieldValues)

            FieldsValues.Add(New CLS_FieldValues("Calle", DeliveryInfo.Calle, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Ciudad", DeliveryInfo.Ciudad, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Clave", DeliveryInfo.Clave, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("CodigoPostal", DeliveryInfo.CodigoPostal, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Colonia", DeliveryInfo.Colonia, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Estado", DeliveryInfo.Estado, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("NombreSucursal", DeliveryInfo.NombreSucursal, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("NumeroExterior", DeliveryInfo.NumeroExterior, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("NumeroInterior", DeliveryInfo.NumeroInterior, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Pais", DeliveryInfo.Pais, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("RFC", DeliveryInfo.RFC, ModEnums.FieldType.Text))
            Return InsertinBook(BookName, FieldsValues, Nothing)
        Catch ex As Exception
            ' Only ex.Message is wrapped, so callers lose the original exception type and stack
            ' trace and see a plain Exception prefixed with the method name.
            Dim Msj As String = String.Format("CLS_DeliveryDAO.Insert: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same field list as Insert with num_doc added first, converted to text with CStr.
    ''' The Id is therefore passed twice: once as that field value and once as UpdateinBook's last
    ''' argument.
    ''' </summary>
    Public Function Update(DeliveryInfo As EntityObjects.CLS_DeliveryInfo) As Integer
        Try
            Dim FieldsValues As New List(Of CLS_FieldValues)

            FieldsValues.Add(New CLS_FieldValues("num_doc", CStr(DeliveryInfo.Id), ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Calle", DeliveryInfo.Calle, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Ciudad", DeliveryInfo.Ciudad, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Clave", DeliveryInfo.Clave, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("CodigoPostal", DeliveryInfo.CodigoPostal, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Colonia", DeliveryInfo.Colonia, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Estado", DeliveryInfo.Estado, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("NombreSucursal", DeliveryInfo.NombreSucursal, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("NumeroExterior", DeliveryInfo.NumeroExterior, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("NumeroInterior", DeliveryInfo.NumeroInterior, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("Pais", DeliveryInfo.Pais, ModEnums.FieldType.Text))
            FieldsValues.Add(New CLS_FieldValues("RFC", DeliveryInfo.RFC, ModEnums.FieldType.Text))
            Return UpdateinBook(BookName, FieldsValues, Nothing, DeliveryInfo.Id)
        Catch ex As Exception
            Dim Msj As String = String.Format("CLS_DeliveryDAO.Insert: {0}", ex.Message)
            Console.WriteLine(Msj)
            Throw New Exception(Msj)
        End Try
    End Function

    ''' <summary>
    ''' Maps one header-table row to an entity. num_doc becomes Id, or 0 when it is DBNull, and each
    ''' text column is trimmed. A DBNull text column becomes an empty string because DBNull.ToString
    ''' returns one. A row missing any of these twelve columns throws here.
    ''' </summary>
    Private Function GetEntityObject(Row As DataRow) As EntityObjects.CLS_DeliveryInfo
        Try
            Dim DeliveryInfo As New EntityObjects.CLS_DeliveryInfo

            DeliveryInfo.Id = IIf(IsDBNull(Row("num_doc")) = False, Row("num_doc"), 0)
            DeliveryInfo.Calle = Row("Calle").ToString.Trim()
            DeliveryInfo.Ciudad = Row("Ciudad").ToString.Trim()
            DeliveryInfo.Clave = Row("Clave").ToString.Trim()
            DeliveryInfo.CodigoPostal = Row("CodigoPostal").ToString.Trim()
            DeliveryInfo.Colonia = Row("Colonia").ToString.Trim()
            DeliveryInfo.Estado = Row("Estado").ToString.Trim()
            DeliveryInfo.NombreSucursal = Row("NombreSucursal").ToString.Trim()
            DeliveryInfo.NumeroExterior = Row("NumeroExterior").ToString.Trim()
            DeliveryInfo.NumeroInterior = Row("NumeroInterior").ToString.Trim()
            DeliveryInfo.Pais = Row("Pais").ToString.Trim()
            DeliveryInfo.RFC = Row("RFC").ToString.Trim()
            Return DeliveryInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Looks up one record by num_doc. The table name is resolved with this object's
    ''' ConnectionString, but the query runs on PROCNASA.GLOBAL.CONFIG.SystemConnectionString. The
    ''' Integer is formatted unquoted, so Id 7 gives "select * from H where num_doc=7;". Returns
    ''' Nothing when no row matches and maps only the first row when several do.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_DeliveryInfo
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeaderName As String = oMaestra.GetHeaderTableName(BookName)
            Dim strSql As String = String.Format("select * from {0} where {1}={2};", HeaderName, "num_doc", Id)
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim DeliveryInfo As EntityObjects.CLS_DeliveryInfo = Nothing
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                DeliveryInfo = GetEntityObject(row)
            End If
            Return DeliveryInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the first record whose RFC and Clave both equal the given values, skipping rows with
    ''' num_doc 0 or below. Both strings pass through sqlEscape before being quoted. Returns Nothing
    ''' when no row matches.
    ''' </summary>
    Public Function GetEntityObject(RFC As String, Clave As String) As EntityObjects.CLS_DeliveryInfo
        Try
            Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeaderName As String = oMaestra.GetHeaderTableName(BookName)
            Dim strSql As New Text.StringBuilder(String.Format("select * from {0} where num_doc > 0 and {1}='{2}' ", HeaderName, "RFC", PROCNASA.Funciones.sqlEscape(RFC)))
            strSql.Append(String.Format("and {0} = '{1}';", "Clave", PROCNASA.Funciones.sqlEscape(Clave)))
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim DeliveryInfo As EntityObjects.CLS_DeliveryInfo = Nothing
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                DeliveryInfo = GetEntityObject(row)
            End If
            Return DeliveryInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a query by example. A fresh CLS_DeliveryInfo supplies the default values, and each
    ''' property that differs from its default, ignoring surrounding spaces and letter case, adds an
    ''' equality filter. For example, with only RFC set to "abc", the clause becomes "where
    ''' (NUM_DOC&gt;0) and (RFC='abc')", and the value is used untrimmed. A Nothing argument or an
    ''' empty result returns Nothing, not an empty list.
    ''' </summary>
    Public Function FindBy(DeliveryInfo As EntityObjects.CLS_DeliveryInfo) As List(Of EntityObjects.CLS_DeliveryInfo)
        Dim oRes As List(Of EntityObjects.CLS_DeliveryInfo) = Nothing
        Try
            If DeliveryInfo IsNot Nothing Then
                Dim odf As New EntityObjects.CLS_DeliveryInfo
                ' The fixed NUM_DOC>0 term lets every later condition start with " and ", and it
                ' also excludes records with num_doc 0 or below.
                Dim swWhere As New Text.StringBuilder("where (NUM_DOC>0)")
                If DeliveryInfo.Id <> odf.Id Then swWhere.Append(String.Format(" and ({0}={1})", "num_doc", DeliveryInfo.Id))
                If DeliveryInfo.Calle.Trim.ToUpper <> odf.Calle.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "Calle", PROCNASA.Funciones.sqlEscape(DeliveryInfo.Calle)))
                If DeliveryInfo.Ciudad.Trim.ToUpper <> odf.Ciudad.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "Ciudad", PROCNASA.Funciones.sqlEscape(DeliveryInfo.Ciudad)))
                If DeliveryInfo.Clave.Trim.ToUpper <> odf.Clave.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "Clave", PROCNASA.Funciones.sqlEscape(DeliveryInfo.Clave)))
                If DeliveryInfo.CodigoPostal.Trim.ToUpper <> odf.CodigoPostal.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "CodigoPostal", PROCNASA.Funciones.sqlEscape(DeliveryInfo.CodigoPostal)))
                If DeliveryInfo.Colonia.Trim.ToUpper <> odf.Colonia.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "Colonia", PROCNASA.Funciones.sqlEscape(DeliveryInfo.Colonia)))
                If DeliveryInfo.Estado.Trim.ToUpper <> odf.Estado.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "Estado", PROCNASA.Funciones.sqlEscape(DeliveryInfo.Estado)))
                If DeliveryInfo.NombreSucursal.Trim.ToUpper <> odf.NombreSucursal.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "NombreSucursal", PROCNASA.Funciones.sqlEscape(DeliveryInfo.NombreSucursal)))
                If DeliveryInfo.NumeroExterior.Trim.ToUpper <> odf.NumeroExterior.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "NumeroExterior", PROCNASA.Funciones.sqlEscape(DeliveryInfo.NumeroExterior)))
                If DeliveryInfo.NumeroInterior.Trim.ToUpper <> odf.NumeroInterior.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "NumeroInterior", PROCNASA.Funciones.sqlEscape(DeliveryInfo.NumeroInterior)))
                If DeliveryInfo.Pais.Trim.ToUpper <> odf.Pais.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "Pais", PROCNASA.Funciones.sqlEscape(DeliveryInfo.Pais)))
                If DeliveryInfo.RFC.Trim.ToUpper <> odf.RFC.Trim.ToUpper Then swWhere.Append(String.Format(" and ({0}='{1}')", "RFC", PROCNASA.Funciones.sqlEscape(DeliveryInfo.RFC)))

                Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim HeaderName As String = oMaestra.GetHeaderTableName(BookName)
                Dim strSql As String = String.Format("select * from {0} {1};", HeaderName, swWhere.ToString())
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    oRes = New List(Of EntityObjects.CLS_DeliveryInfo)
                    For Each row As DataRow In dt.Rows
                        oRes.Add(GetEntityObject(row))
                    Next
                End If
            End If
            Return oRes
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the Id of this book's lookup help entry and creates the entry if none has
    ''' DeliveryHelpName as its description. When GetBookId gives 0 or less, no branch returns a
    ''' value, so the function ends with VB's default Integer result of 0.
    ''' </summary>
    Public Function GetDeliveryInformationHelp() As Integer
        Try
            'Obteniendo ID del libro
            Dim oBook As New CLS_Conf_Bloq With {.ConnectionString = Me.ConnectionString}
            Dim BookId As Integer = oBook.GetBookId(BookName)

            If BookId > 0 Then
                Dim oTab As New CoreFoundation.eBook.DataLayer.CLS_TAB_EST
                Dim TabFil As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
                TabFil.Description = DeliveryHelpName
                ' The insert below reuses this filter object, so a created entry keeps
                ' DeliveryHelpName as its Description and later calls find it instead of inserting
                ' again.
                Dim lista As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = oTab.FindBy(TabFil)
                If Not lista Is Nothing AndAlso lista.Count > 0 Then
                    ' If several entries share the description, the first one in the list wins.
                    Return lista(0).Id
                Else
                    Dim oMaestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    ' The help shows Clave, RFC and NombreSucursal, with NombreSucursal headed
                    ' "Descripción". Code joins a fixed prefix to the book id, so BookId 12 gives
                    ' "AF4-12". TableName is the same header table that the query methods read.
                    With TabFil
                        .Field1 = "Clave"
                        .Field2 = "RFC"
                        .Field3 = "NombreSucursal"
                        .Code = "AF4-" & BookId
                        .Header1 = "Clave"
                        .Header2 = "RFC"
                        .Header3 = "Descripción"
                        .TableName = oMaestra.GetHeaderTableName(BookName)
                    End With
                    Return oTab.Insert(TabFil)
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region
End Class

End Namespace
