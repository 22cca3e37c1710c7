' Stores and reads payment-status entries in an eBOOK book named by the Estatus Pagado prefix.
' Insert and Update hand Nombre and Descripcion field values to the eBOOK data layer, while the
' read methods get the book's header table name from CLS_MAESTRA and query it through SqlHelper.
' The single-row GetentityObject does the row-to-entity mapping that the list overload and
' InstallDefaultValues build on. The connection string comes from the global configuration when
' the object is built, unless the property is set afterwards.
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Utils
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Public Class ClS_EstatusPagadoDAL
    ''' <summary>
    ''' Names the book for every call and is also the Nombre of the second default entry.
    ''' </summary>
    Public Const m_BookNamePrefix = "Estatus Pagado"
    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            ConnectionString = m_ConnectionString
        End Get

        Set(ByVal value As String)
            m_ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' If CONFIG is Nothing or its connection string is empty, m_ConnectionString stays Nothing
    ''' until the property is set, and the SqlHelper reads receive that value.
    ''' </summary>
    Public Sub New()
        If Not [GLOBAL].CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.m_ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End If

    End Sub
    Public Function Insert(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Try
            Dim valueList = New List(Of Common.DataLayer.CLS_FieldValues)
            With EstatusPagadoInfo
                valueList.Add(New Common.DataLayer.CLS_FieldValues("Nombre", .Nombre))
                valueList.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
            End With
            ' Returns whatever InsertinBook returns; on any error the exception is rethrown as a
            ' plain Exception carrying only the message.
            Return eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, valueList, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)

        End Try
    End Function
    Public Function Update(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Try
            Dim valueList = New List(Of Common.DataLayer.CLS_FieldValues)
            With EstatusPagadoInfo
                valueList.Add(New Common.DataLayer.CLS_FieldValues("Nombre", .Nombre))
                valueList.Add(New Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
            End With
            ' Id picks the record to change; entities read back through GetentityObject get it
            ' from the Num_Doc column.
            Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, valueList, Nothing, EstatusPagadoInfo.Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' A column is copied only when it is not DBNull, so null columns leave the entity's defaults.
    ''' A Nothing row, or any exception such as a missing column, yields Nothing, so the list
    ''' overload can hold Nothing entries.
    ''' </summary>
    Public Function GetentityObject(ByVal Row As DataRow) As ClS_EstatusPagadoInfo
        GetentityObject = Nothing
        Try
            If Not Row Is Nothing Then
                Dim entity As New ClS_EstatusPagadoInfo
                With entity
                    If Not IsDBNull(Row("Descripcion")) Then .Descripcion = Row("Descripcion")
                    If Not IsDBNull(Row("Nombre")) Then .Nombre = Row("Nombre")
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")

                End With
                Return entity
            End If

        Catch ex As Exception

        End Try
    End Function
    Public Function GetentityObject() As List(Of ClS_EstatusPagadoInfo)
        GetentityObject = Nothing
        Try
            Dim tableName = New eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim List As New List(Of ClS_EstatusPagadoInfo)
            Dim dtdata As DataTable
            ' The num_doc > 0 filter leaves out rows whose number is zero or negative.
            dtdata = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc > 0;", tableName), Me.ConnectionString)
            For Each Item As DataRow In dtdata.Rows
                List.Add(GetentityObject(Item))
            Next
            Return List
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Function InstallDefaultValues() As Boolean
        Try
            Dim List As List(Of ClS_EstatusPagadoInfo) = GetentityObject()
            ' Seeding runs only when the read finds no rows, so repeated calls do not insert the
            ' defaults again once any entry exists.
            If List Is Nothing Or List.Count <= 0 Then
                List = New List(Of ClS_EstatusPagadoInfo)
                Dim nInfo As New ClS_EstatusPagadoInfo
                nInfo.Nombre = "Estatus Programado"
                nInfo.Descripcion = "Comprobante de Pago Programado."
                List.Add(nInfo)

                nInfo = New ClS_EstatusPagadoInfo
                nInfo.Nombre = m_BookNamePrefix
                nInfo.Descripcion = "Comrpobante de Pago Pagado."
                List.Add(nInfo)

                nInfo = New ClS_EstatusPagadoInfo
                nInfo.Nombre = "Remover Estatus"
                nInfo.Descripcion = "Opcion Remover estatus asignado."
                List.Add(nInfo)

                ' Each entry is inserted on its own. A failure partway leaves the earlier entries
                ' in place and is rethrown.
                For Each Item As ClS_EstatusPagadoInfo In List
                    Me.Insert(Item)
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Function GetEstadosPagado() As DataTable
        Try
            Dim Con As New eBOOK.DataLayer.CLS_MAESTRA : Con.ConnectionString = Me.ConnectionString
            Dim strNameTable = Con.GetHeaderTableName(m_BookNamePrefix)
            ' This is the same query as the list overload, but it returns the raw DataTable and
            ' gives Nothing on any error instead of throwing.
            Dim strSCopdoCfdi = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)", strNameTable), Me.ConnectionString)
            Return strSCopdoCfdi
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetEstado(ByVal Id As Integer) As String
        Try
            Dim strEstado As String = ""
            Dim tableName = New eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(m_BookNamePrefix)
            Dim dtdata As DataTable
            ' Returns the Nombre of the last matching row, or an empty string if none match. For
            ' example, GetEstado(5) with no num_doc 5 returns "".
            dtdata = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where num_doc = {1};", tableName, Id), Me.ConnectionString)
            For Each Item As DataRow In dtdata.Rows
                strEstado = Item("Nombre").ToString()
            Next
            Return strEstado
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
