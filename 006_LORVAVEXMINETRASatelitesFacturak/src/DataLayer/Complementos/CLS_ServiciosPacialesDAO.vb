' Data access for the ServiciosParciales book. It resolves the book's table through CLS_MAESTRA,
' reads rows by generic operation id (one item) or by operation id (a list), and maps each row to
' CLS_ServiciosParcialesInfo through GetEntityObject.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace DataLayer.Complementos

    Public Class CLS_ServiciosPacialesDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' This book name is used to look up the physical table name.
        ''' </summary>
        Private Const m_BookName As String = "ServiciosParciales"

        Public Shared ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Private ReadOnly Property m_HeaderTableName() As String
            Get
                Return GetHeaderTableName()
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty name unless [GLOBAL].CONFIG is set and the DAO has a connection string.
        ''' The CLS_MAESTRA created here gets no ConnectionString, unlike the instances in the query
        ''' methods below.
        ''' </summary>
        Private Function GetHeaderTableName() As String
            Dim strTableName As String = String.Empty
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(Me.ConnectionString) Then
                strTableName = New eBOOK.DataLayer.CLS_MAESTRA().GetHeaderTableName(CLS_ServiciosPacialesDAO.BookName)
            End If
            Return strTableName
        End Function

        ''' <summary>
        ''' Returns Nothing when the table name does not resolve or no row matches. When several
        ''' rows share the generic id, only the first is mapped.
        ''' </summary>
        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As CLS_ServiciosParcialesInfo
            Dim item As CLS_ServiciosParcialesInfo = Nothing
            Dim dt As New DataTable
            Try
                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
                          }
                Dim ServiciosPacilesTable As String = oMaestra.GetHeaderTableName(CLS_ServiciosPacialesDAO.BookName)

                If String.IsNullOrEmpty(ServiciosPacilesTable) Then Return item
                Dim sqlCheck As String = String.Format("select * from {0} where (OperacionGenericId={1});", ServiciosPacilesTable, GenericOperationId)
                dt = ExecuteDatatable(sqlCheck, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    item = GetEntityObject(dt.Rows(0))
                End If
                Return item
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Returns every row whose OperacionId matches. Returns an empty list, never Nothing, when
        ''' the table name does not resolve or nothing matches.
        ''' </summary>
        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As List(Of CLS_ServiciosParcialesInfo)
            Dim sqlCheck As String
            Dim spInfo As List(Of CLS_ServiciosParcialesInfo)
            Dim dt As New DataTable
            Try
                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
                          }
                Dim ServiciosPacilesTable As String = oMaestra.GetHeaderTableName(CLS_ServiciosPacialesDAO.BookName)
                spInfo = New List(Of CLS_ServiciosParcialesInfo)
                If Not String.IsNullOrEmpty(ServiciosPacilesTable) Then
                    sqlCheck = String.Format("select * from {0} where (OperacionId={1});", ServiciosPacilesTable, OperationId, OperationBookId)
                    dt = ExecuteDatatable(sqlCheck, Nothing, Nothing)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            spInfo.Add(GetEntityObject(row))
                        Next
                    End If
                End If
                Return spInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' A Nothing row gives Nothing. NUM_DOC and OperacionId are cast directly, so a DBNull in
        ''' either throws. OperacionBookId and OperacionGenericId fall back to 0 on DBNull. Text
        ''' columns use ToString, so DBNull values become "".
        ''' </summary>
        Private Function GetEntityObject(row As DataRow) As CLS_ServiciosParcialesInfo
            Dim item As CLS_ServiciosParcialesInfo = Nothing

            If Not row Is Nothing Then

                item = New CLS_ServiciosParcialesInfo

                item.Id = CType(row("NUM_DOC"), Integer)
                item.Version = row("Version").ToString()
                item.NumPerLicoAut = row("NumPerLicoAut").ToString()

                item.Calle = row("Calle").ToString()
                item.NoExterior = row("NoExterior").ToString()
                item.NoInterior = row("NoInterior").ToString()
                item.Referencia = row("Referencia").ToString()
                item.Colonia = row("Colonia").ToString()
                item.Localidad = row("Localidad").ToString()
                item.Municipio = row("Municipio").ToString()
                item.Estado = row("Estado").ToString()
                item.CodigoPostal = row("CodigoPostal").ToString()

                item.OperacionId = CType(row("OperacionId"), Integer)
                item.OperacionBookId = CType(IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0), Integer)

                item.OperacionGenericId = CType(IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0), Integer)
            End If

            Return item
        End Function

    End Class

End Namespace
