' Reads and writes nationality types in the Retencion_Nacionalidad eBook. Insert wraps one value
' in a field list and hands it to InsertinBook. getTiposNacionalidadTable queries the book's
' header table over SQL. getTiposNacionalidad maps each returned row through GetTipoNacionalidad
' into an info object, and verifyDefaultRegisters uses that list to add the two default
' nationalities when they are absent. All database access uses the connection string set by the
' constructor, and every catch rethrows the exception it caught.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports SpreadsheetGear

Namespace DataLayer
Public Class CLS_TipoNacionalidad_DAL

    Public Const BookName As String = "Retencion_Nacionalidad"

    Public Property ConnectionString As String

    ''' <summary>
    ''' Constructor de la clase 
    ''' </summary>
    Public Sub New()
        ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, "")
    End Sub
    ''' <summary>
    ''' Inserta el tipo de nacionalidad al eBook de Retencion_Nacionalidad
    ''' </summary>
    ''' <param name="TipoInfo">Tipo de nacionalidad a insertar</param>
    Public Function Insert(ByVal TipoInfo As CLS_TipoNacionalidad_Info) As Integer
        Try

            Dim m_fvalues As New List(Of CLS_FieldValues)

            ' The value is stored under the TipoNacion field, which is the same column
            ' GetTipoNacionalidad reads back, and it is marked as a Normal field type.
            m_fvalues.Add(New CLS_FieldValues("TipoNacion", TipoInfo.Nacionalidad, ModEnums.FieldType.Normal))

            Return InsertinBook(BookName, m_fvalues, Nothing, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function getTiposNacionalidadTable()
        Try
            Dim m_maestra = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            ' CLS_MAESTRA resolves the header table that holds the book's rows. Only rows with
            ' num_doc above zero are returned, so rows at zero or below are left out.
            Dim m_qry As String = String.Format("select * from {0} where (num_doc>0)", m_maestra.GetHeaderTableName(BookName))
            Return SqlHelper.ExecuteDatatable(m_qry, ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetTipoNacionalidad(ByVal Row As DataRow) As CLS_TipoNacionalidad_Info
        Try
            Dim result As New CLS_TipoNacionalidad_Info
            With result
                ' A null TipoNacion leaves Nacionalidad at its default value instead of failing
                ' the assignment.
                If Not IsDBNull(Row("TipoNacion")) Then .Nacionalidad = Row("TipoNacion")
            End With
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Convierte todos los tipos de nacionalidad en una lista
    ''' </summary>
    Public Function getTiposNacionalidad() As List(Of CLS_TipoNacionalidad_Info)
        Try
            Dim result As New List(Of CLS_TipoNacionalidad_Info)
            Dim item As CLS_TipoNacionalidad_Info
            Dim list As DataTable = CType(getTiposNacionalidadTable(), DataTable)
            ' A Nothing or empty table gives an empty list, not Nothing.
            If Not list Is Nothing AndAlso list.Rows.Count > 0 Then
                For Each row As DataRow In list.Rows
                    item = Me.GetTipoNacionalidad(row)
                    result.Add(item)
                Next
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Sub verifyDefaultRegisters()
        Try
            Dim oDataAccess As New CLS_TipoNacionalidad_DAL
            ' Both checks search this one list read at the start, so an insert made by the first
            ' check is not seen by the second. For example, if only Nacional is present, just
            ' Extranjero is inserted.
            Dim remoteList As List(Of CLS_TipoNacionalidad_Info) = oDataAccess.getTiposNacionalidad

            Dim toSearch = New CLS_TipoNacionalidad_Info With {.Nacionalidad = "Nacional"}
            Dim remoteInfo As CLS_TipoNacionalidad_Info = remoteList.Find(AddressOf toSearch.FindBy)
            If remoteInfo Is Nothing Then oDataAccess.Insert(toSearch)

            toSearch = New CLS_TipoNacionalidad_Info With {.Nacionalidad = "Extranjero"}
            remoteInfo = remoteList.Find(AddressOf toSearch.FindBy)
            If remoteInfo Is Nothing Then oDataAccess.Insert(toSearch)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
End Namespace
