' Stores and reads paid-status records in the book named by the "Estatus Pagado" prefix. Records
' go in as ClS_EstatusPagadoInfo objects turned into Nombre/Descripcion field lists, and DataRows
' come back as those objects. Every query uses the connection string taken from the global config
' at construction, which the ConnectionString property can replace. Reads first resolve the header
' table name through CLS_MAESTRA, then select rows by num_doc. InstallDefaultValues reads the
' existing rows first and inserts three default statuses only when the read returns none.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Public Class ClS_EstatusPagadoDAL

#Region "  Constants  "
    ''' <summary>
    ''' Serves both as the book name for every call and as the Nombre of the second default status
    ''' seeded in InstallDefaultValues.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "Estatus Pagado"
#End Region

#Region "  Private Variables  "
    Private m_ConnectionString As String
#End Region

#Region "  Public Methods  "

    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' If the global config is missing or its connection string is empty, m_ConnectionString stays
    ''' Nothing until the property is set.
    ''' </summary>
    Public Sub New()
        If PROCNASA.[GLOBAL].CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
                m_ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
            End If

        End If

    End Sub

    ''' <summary>
    ''' Id is not sent, so the book call decides the record number. The result is whatever
    ''' InsertinBook returns. Failures are rethrown as a plain Exception carrying only the message.
    ''' </summary>
    Public Function Insert(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer

        Try
            Dim FieldValues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)

            With EstatusPagadoInfo
                FieldValues.Add(New CLS_FieldValues("Nombre", .Nombre))
                FieldValues.Add(New CLS_FieldValues("Descripcion", .Descripcion))
            End With

            Return InsertinBook(m_BookNamePrefix,
                         FieldValues, Nothing)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function Update(ByVal EstatusPagadoInfo As ClS_EstatusPagadoInfo) As Integer
        Try
            Dim fieldValues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
            With EstatusPagadoInfo
                fieldValues.Add(New CLS_FieldValues("Nombre", .Nombre))
                fieldValues.Add(New CLS_FieldValues("Descripcion", .Descripcion))
            End With

            ' The record is located by Id, which GetentityObject fills from the Num_Doc column.
            Return UpdateinBook(m_BookNamePrefix, fieldValues, Nothing, EstatusPagadoInfo.Id)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' A Nothing row gives Nothing, and DBNull columns keep the object's defaults. Any exception,
    ''' such as a missing column, is swallowed after the object exists, so a partly filled object
    ''' can be returned.
    ''' </summary>
    Public Function GetentityObject(ByVal Row As DataRow) As ClS_EstatusPagadoInfo
        Dim EstatusPagadoInfo As ClS_EstatusPagadoInfo = Nothing
        Try
            If Row IsNot Nothing Then
                EstatusPagadoInfo = New ClS_EstatusPagadoInfo
                With EstatusPagadoInfo
                    If Not IsDBNull(Row("Descripcion")) Then .Descripcion = Row("Descripcion")
                    If Not IsDBNull(Row("Nombre")) Then .Nombre = Row("Nombre")
                    If Not IsDBNull(Row("Num_Doc")) Then .Id = Row("Num_Doc")
                End With
            End If
        Catch ex As Exception
        End Try
        Return EstatusPagadoInfo
    End Function

    Public Function GetentityObject() As List(Of ClS_EstatusPagadoInfo)
        Dim EstatusPagadoInfo As List(Of ClS_EstatusPagadoInfo) = Nothing

        Try
            Dim MD = New CLS_MAESTRA

            Dim TableName = MD.GetHeaderTableName(m_BookNamePrefix)


            Dim list As List(Of ClS_EstatusPagadoInfo) = New List(Of ClS_EstatusPagadoInfo)
            ' Rows with num_doc of zero or less are left out. Each remaining row is mapped through
            ' the DataRow overload.
            Dim sqlStr As String = String.Format("Select * from {0} where num_doc > 0;", TableName)
            Dim table As DataTable = SqlHelper.ExecuteDatatable(sqlStr, ConnectionString)
            For Each Row As DataRow In table.Rows
                list.Add(GetentityObject(Row))
            Next

            EstatusPagadoInfo = list
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return EstatusPagadoInfo
    End Function

    Public Function InstallDefaultValues() As Boolean
        Try
            Dim list = GetentityObject()
            ' Seeding happens only when the read comes back empty. The three statuses are inserted
            ' in order: programmed, paid (named by the prefix), then remove. True is returned
            ' whether or not anything was inserted.
            If list Is Nothing Or list.Count <= 0 Then
                list = New List(Of ClS_EstatusPagadoInfo)
                Dim Objeto = New ClS_EstatusPagadoInfo

                With Objeto
                    .Nombre = "Estatus Programado"
                    .Descripcion = "Comprobante de Pago Programado."
                End With

                list.Add(Objeto)

                Objeto = New ClS_EstatusPagadoInfo

                With Objeto
                    .Nombre = m_BookNamePrefix
                    .Descripcion = "Comrpobante de Pago Pagado."
                End With

                list.Add(Objeto)

                Objeto = New ClS_EstatusPagadoInfo

                With Objeto
                    .Nombre = "Remover Estatus"
                    .Descripcion = "Opcion Remover estatus asignado."
                End With

                list.Add(Objeto)

                For Each oItem In list
                    Insert(oItem)
                Next
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Unlike GetentityObject, this returns the raw DataTable and returns Nothing on any failure
    ''' instead of throwing.
    ''' </summary>
    Public Function GetEstadosPagado() As DataTable
        Try
            Dim Maestro = New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName = Maestro.GetHeaderTableName(m_BookNamePrefix)

            Dim SqlStr = String.Format("select * from {0} where (num_doc>0)", TableName)

            Dim oTable = SqlHelper.ExecuteDatatable(SqlStr, ConnectionString)

            Return oTable
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetEstado(ByVal Id As Integer) As String
        Try
            Dim Estado = ""
            Dim MD = New CLS_MAESTRA

            Dim TableName = MD.GetHeaderTableName(m_BookNamePrefix)


            ' Id is an Integer, so the formatted SQL holds only digits. With no match the result
            ' is "". If several rows match, the loop leaves the last row's Nombre; for example,
            ' GetEstado(2) gives the Nombre of the row whose num_doc is 2.
            Dim sqlStr As String = String.Format("Select * from {0} where num_doc = {1};", TableName, Id)
            Dim table As DataTable = SqlHelper.ExecuteDatatable(sqlStr, ConnectionString)
            For Each Row As DataRow In table.Rows
                Estado = Row("Nombre").ToString
            Next

            Return Estado

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
