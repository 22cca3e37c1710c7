' Reads and writes the company's record (RFC, business name, fiscal address and phone), which is
' kept in a book whose header table name CLS_MAESTRA resolves from a fixed prefix. The read
' methods query that table for rows with num_doc greater than zero. GetCompaniaInfo maps the first
' such row into a CLS_CompaniaInfo, and GetDocumentNumber returns the first num_doc or 0. Insert
' and Update build the same list of text field/value pairs and pass it to the inherited
' InsertinBook and UpdateinBook; Update targets the row given by CompaniaInfo.Id. The inherited
' ConnectionString must be set before any call, because every method passes it to CLS_MAESTRA or
' SqlHelper.
#Region "Imported Types" 

Imports LORVAVEX.MINETRA.eFacturas.Cancelables
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.PROCNASA.DataAccess

#End Region

''' <summary>
''' Permite realizar operaciones de Busqueda, Alta, Baja y Cambios en la información de la Compañia Emisora.
''' Solo se debe tener una instancia de Compañia
''' </summary>

Public Class CLS_CompaniaDAO

    Inherits CLS_BaseDataObject

#Region "Declaraciones"

    ''' <summary>
    ''' Every method uses this prefix to find the book, so changing it redirects all reads and
    ''' writes at once.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_CompanyInfo"

#End Region

    ''' <summary>
    ''' Recupera toda la informacion en el Objeto CompaniaInfo
    ''' La informacion se obtiene del libro CompaniaInfo
    ''' </summary>
    Public Function GetCompaniaInfo() As CLS_CompaniaInfo
        Dim Table As System.Data.DataTable
        Dim Ren As System.Data.DataRow
        Dim ComInfo As CLS_CompaniaInfo = Nothing

        Try

            ' Yields only rows with num_doc > 0, so each row read below has a positive, non-null
            ' num_doc.
            Table = GetCompaniaInfoAsTable()
            If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                ' Only the first row is used and any others are ignored; the query has no ORDER
                ' BY, so with several rows which one comes first is not fixed.
                Ren = Table.Rows(0)
                ComInfo = New CLS_CompaniaInfo

                ' The Id read here is the value Update later passes to UpdateinBook, so an object
                ' loaded by this method can be updated in place.
                ComInfo.Id = CType(Ren("num_doc"), Integer)
                ComInfo.Rfc = Ren("rfc").ToString()
                ComInfo.RazonSocial = Ren("razonSocial").ToString()

                ' ToString turns a DBNull column into an empty string, so null text fields come
                ' back as "" rather than Nothing.
                ComInfo.DomicilioFical.Calle = Ren("calle").ToString()
                ComInfo.DomicilioFical.noExterior = Ren("noExterior").ToString()
                ComInfo.DomicilioFical.noInterior = Ren("noInterior").ToString()
                ComInfo.DomicilioFical.Colonia = Ren("colonia").ToString()
                ComInfo.DomicilioFical.Localidad = Ren("localidad").ToString()
                ComInfo.DomicilioFical.Municipio = Ren("municipio").ToString()
                ComInfo.DomicilioFical.Estado = Ren("estado").ToString()
                ComInfo.DomicilioFical.Pais = Ren("pais").ToString()
                ComInfo.DomicilioFical.CodigoPostal = Ren("codigoPostal").ToString()
                ComInfo.DomicilioFical.Referencia = Ren("referencia").ToString()

                ComInfo.Telefono = Ren("telefono").ToString()

            End If
            ' Returns Nothing when the table is Nothing or has no rows, so callers must check for
            ' Nothing before using the result.
            Return ComInfo

        Catch ex As Exception
            ' Callers get a plain Exception whose message is prefixed with this method's name; the
            ' original exception is not attached as an inner exception.
            Throw New Exception(String.Format("CLS_CompaniaDAO.GetCompaniaInfo: {0}", ex.Message))
        End Try

    End Function

    Public Function GetCompaniaInfoAsTable() As System.Data.DataTable
        Try
            Dim sqlStm As String
            Dim TableName As String
            Dim MAestra_BL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}

            ' Converts the logical book prefix into the physical header table name used in the SQL
            ' below.
            TableName = MAestra_BL.GetHeaderTableName(m_BookNamePrefix)
            ' The num_doc>0 filter leaves out rows whose num_doc is zero or negative.
            sqlStm = String.Format("select * from {0} where (num_doc>0);", TableName)

            Return SqlHelper.ExecuteDatatable(sqlStm, Me.ConnectionString)

        Catch ex As Exception
            Throw ex

        End Try
    End Function

    Public Function GetCompaniaTableSchema() As System.Data.DataTable
        Return GetHeaderTableSchema(m_BookNamePrefix)
    End Function

    Public Function GetDocumentNumber() As Integer
        Dim MAestra_BL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableName As String = MAestra_BL.GetHeaderTableName(m_BookNamePrefix)
        ' TOP 1 with no ORDER BY returns an arbitrary positive num_doc when several rows qualify.
        Dim SqlStm As String = String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName)
        Dim oValue As Object = SqlHelper.ExecuteScalar(SqlStm, Me.ConnectionString)

        ' Any result that is missing, non-numeric or not positive maps to 0. For example, no rows
        ' gives 0 and a num_doc of 7 gives 7, so 0 means there is no company record.
        If oValue IsNot Nothing AndAlso IsNumeric(oValue) AndAlso CInt(oValue) > 0 Then
            Return CInt(oValue)
        Else
            Return 0
        End If

    End Function

    Public Function Insert(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
        Try
            ' The field names and their order here must match those in Update and the columns that
            ' GetCompaniaInfo reads.
            Dim camposValues As New List(Of CLS_FieldValues)

            With CompaniaInfo

                camposValues.Add(New CLS_FieldValues("rfc", .Rfc, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("razonSocial", .RazonSocial, FieldType.Text))

                camposValues.Add(New CLS_FieldValues("calle", .DomicilioFical.Calle, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("NoExterior", .DomicilioFical.noExterior, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("NoInterior", .DomicilioFical.noInterior, FieldType.Text))

                camposValues.Add(New CLS_FieldValues("colonia", .DomicilioFical.Colonia, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("localidad", .DomicilioFical.Localidad, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("municipio", .DomicilioFical.Municipio, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("estado", .DomicilioFical.Estado, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("pais", .DomicilioFical.Pais, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("codigoPostal", .DomicilioFical.CodigoPostal, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("referencia", .DomicilioFical.Referencia, FieldType.Text))

                camposValues.Add(New CLS_FieldValues("telefono", .Telefono, FieldType.Text))

            End With

            ' The third argument is passed as Nothing, and the integer that InsertinBook returns
            ' is handed straight back to the caller.
            Return InsertinBook(m_BookNamePrefix, camposValues, Nothing)

        Catch ex As Exception
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Builds the same field list as Insert, so a column added to one must also be added to the
    ''' other.
    ''' </summary>
    Public Function Update(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
        Try
            Dim camposValues As New List(Of CLS_FieldValues)

            With CompaniaInfo

                camposValues.Add(New CLS_FieldValues("rfc", .Rfc, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("razonSocial", .RazonSocial, FieldType.Text))

                camposValues.Add(New CLS_FieldValues("calle", .DomicilioFical.Calle, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("NoExterior", .DomicilioFical.noExterior, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("NoInterior", .DomicilioFical.noInterior, FieldType.Text))

                camposValues.Add(New CLS_FieldValues("colonia", .DomicilioFical.Colonia, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("localidad", .DomicilioFical.Localidad, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("municipio", .DomicilioFical.Municipio, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("estado", .DomicilioFical.Estado, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("pais", .DomicilioFical.Pais, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("codigoPostal", .DomicilioFical.CodigoPostal, FieldType.Text))
                camposValues.Add(New CLS_FieldValues("referencia", .DomicilioFical.Referencia, FieldType.Text))

                camposValues.Add(New CLS_FieldValues("telefono", .Telefono, FieldType.Text))

            End With

            ' CompaniaInfo.Id selects the row to change, so it must hold the num_doc of an
            ' existing record, such as one loaded by GetCompaniaInfo.
            Return UpdateinBook(m_BookNamePrefix, camposValues, Nothing, CompaniaInfo.Id)

        Catch ex As Exception
            Throw ex

        End Try
    End Function

End Class
