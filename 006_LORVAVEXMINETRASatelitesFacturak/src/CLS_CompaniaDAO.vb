' Reads and writes a single company record (tax id, name, fiscal address, phone) kept as the
' header of the book named by the prefix eFact_CompanyInfo. Reads get the physical header table
' name from CLS_MAESTRA, using the inherited ConnectionString, and then query that table with
' SqlHelper. GetCompaniaInfo builds on GetCompaniaInfoAsTable and maps one row into a
' CLS_CompaniaInfo. Writes hand a list of column/value pairs to the eBOOK data layer's
' InsertinBook or UpdateinBook under the same prefix. Update relies on CompaniaInfo.Id, which
' GetCompaniaInfo fills from num_doc.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.ModEnumerations
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Security
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports eBOOK = LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Public Class CLS_CompaniaDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book prefix shared by every read, schema lookup and write here; changing it points all of
    ''' them at a different book's header table.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_CompanyInfo"

#Region " "
    Public Function GetCompaniaInfo() As CLS_CompaniaInfo
        ' Stays Nothing when the table is null or has no rows, so callers must check for Nothing
        ' rather than expect an empty object.
        Dim outCompania As CLS_CompaniaInfo = Nothing
        Try
            Dim oDT As DataTable = GetCompaniaInfoAsTable()
            If oDT IsNot Nothing AndAlso oDT.Rows.Count > 0 Then
                ' Only the first row is mapped; any other rows with num_doc above zero are
                ' ignored.
                Dim oDR As DataRow = oDT.Rows(0)
                outCompania = New CLS_CompaniaInfo
                ' num_doc becomes the Id that Update later passes to UpdateinBook to pick the row;
                ' a DBNull here makes CInt throw, which the Catch below reports.
                outCompania.Id = CInt(oDR("num_doc"))
                outCompania.Rfc = oDR("rfc").ToString
                outCompania.RazonSocial = oDR("razonSocial").ToString
                outCompania.DomicilioFical.Calle = oDR("calle").ToString
                outCompania.DomicilioFical.noExterior = oDR("noExterior").ToString
                outCompania.DomicilioFical.noInterior = oDR("noInterior").ToString
                outCompania.DomicilioFical.Colonia = oDR("colonia").ToString
                outCompania.DomicilioFical.Localidad = oDR("localidad").ToString
                outCompania.DomicilioFical.Municipio = oDR("municipio").ToString
                outCompania.DomicilioFical.Estado = oDR("estado").ToString
                outCompania.DomicilioFical.Pais = oDR("pais").ToString
                outCompania.DomicilioFical.CodigoPostal = oDR("codigoPostal").ToString
                outCompania.DomicilioFical.Referencia = oDR("referencia").ToString
                outCompania.Telefono = oDR("telefono").ToString
            End If
            Return outCompania
        Catch ex As Exception
            ' Rethrows with the class and method name prefixed to the message; only the message
            ' text is carried into the new exception.
            Throw New Exception(String.Format("CLS_CompaniaDAO.GetCompaniaInfo: {0}", ex.Message))
        End Try
    End Function

    Public Function GetCompaniaInfoAsTable() As DataTable
        Try
            Dim outDT As DataTable
            Dim bDAO As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' The table name is derived from the book prefix rather than fixed, and it is
            ' formatted directly into the SQL text below.
            Dim tableName As String = bDAO.GetHeaderTableName(m_BookNamePrefix)
            ' The num_doc>0 filter skips rows whose number is zero or negative, so such rows never
            ' reach GetCompaniaInfo.
            outDT = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0);", tableName), ConnectionString)
            Return outDT
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetCompaniaTableSchema() As DataTable
        ' The schema is looked up through the same book prefix that the reads and writes use.
        Return (MOD_Funciones.GetHeaderTableSchema(m_BookNamePrefix))
    End Function

    Public Function GetDocumentNumber() As Integer
        Dim outnum As Integer
        Dim bDAO As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim tableName As String = bDAO.GetHeaderTableName(m_BookNamePrefix)
        Dim oObj As Object
        oObj = SqlHelper.ExecuteScalar(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", tableName), ConnectionString)
        ' outnum keeps its default of 0 unless the scalar is numeric and above zero; for example,
        ' a result of 7 returns 7, while Nothing or a non-numeric value returns 0.
        If (oObj IsNot Nothing) AndAlso ((IsNumeric(oObj)) AndAlso CInt(oObj) > 0) Then
            outnum = CInt(oObj)
        End If
        Return outnum
    End Function

    Public Function Insert(CompaniaInfo As CLS_CompaniaInfo) As Integer
        Try
            ' Column names are paired with their values, and every field is sent as text
            ' (FieldType.St), including the postal code and phone.
            Dim listCampos As New List(Of CLS_FieldValues)
            With CompaniaInfo
                listCampos.Add(New CLS_FieldValues("rfc", .Rfc, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("razonSocial", .RazonSocial, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("calle", .DomicilioFical.Calle, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("NoExterior", .DomicilioFical.noExterior, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("NoInterior", .DomicilioFical.noInterior, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("colonia", .DomicilioFical.Colonia, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("localidad", .DomicilioFical.Localidad, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("municipio", .DomicilioFical.Municipio, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("estado", .DomicilioFical.Estado, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("pais", .DomicilioFical.Pais, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("codigoPostal", .DomicilioFical.CodigoPostal, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("referencia", .DomicilioFical.Referencia, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("telefono", .Telefono, ModEnums.FieldType.St))
            End With

            ' The integer from InsertinBook is passed back to the caller unchanged.
            Dim idCOMP As Integer = eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, listCampos, Nothing)
            Return idCOMP
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Update(CompaniaInfo As CLS_CompaniaInfo) As Integer
        Try
            ' This is the same field list as Insert; both lists must be edited together when a
            ' column is added or renamed.
            Dim listCampos As New List(Of CLS_FieldValues)
            With CompaniaInfo
                listCampos.Add(New CLS_FieldValues("rfc", .Rfc, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("razonSocial", .RazonSocial, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("calle", .DomicilioFical.Calle, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("NoExterior", .DomicilioFical.noExterior, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("NoInterior", .DomicilioFical.noInterior, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("colonia", .DomicilioFical.Colonia, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("localidad", .DomicilioFical.Localidad, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("municipio", .DomicilioFical.Municipio, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("estado", .DomicilioFical.Estado, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("pais", .DomicilioFical.Pais, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("codigoPostal", .DomicilioFical.CodigoPostal, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("referencia", .DomicilioFical.Referencia, ModEnums.FieldType.St))
                listCampos.Add(New CLS_FieldValues("telefono", .Telefono, ModEnums.FieldType.St))
            End With

            ' CompaniaInfo.Id selects the row to update; GetCompaniaInfo fills it from num_doc, so
            ' an object built by hand needs its Id set first.
            Dim res As Integer = eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, listCampos, Nothing, CompaniaInfo.Id)
            Return res
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

End Class
