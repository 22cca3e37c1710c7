' Sends every operation request to the one CLS_OperacionDAO created in the constructor; the class
' keeps no connection of its own, and its ConnectionString reads and writes the DAO's. Save
' chooses between update and insert from the operation's Id. Delete and the book-structure methods
' look up a book's physical header and detail tables through a CLS_MAESTRA built from the current
' ConnectionString, so that property must be set before they run. Reads and status changes pass
' their arguments straight to the DAO.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Namespace BusinessLayer
    ''' <summary>
    ''' Business layer of the pre-invoice operations (the documents of the series books): saves,
    ''' reads, deletes and marks them through CLS_OperacionDAO.
    ''' </summary>
    Partial Public Class CLS_OperacionBAL

        ''' <summary>
        ''' Every method here goes through this instance, which exists from construction on, so
        ''' ConnectionString can be set at any time.
        ''' </summary>
        Protected m_OperacionDAO As CLS_OperacionDAO

        ''' <summary>Set by the interfaces when an operation goes over the configured limits.</summary>
        Public m_ErrorLimites As Boolean

        ''' <summary>
        ''' Stores nothing itself: get and set go to the DAO, and every CLS_MAESTRA built below
        ''' copies this value when it is created.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_OperacionDAO.ConnectionString
            End Get
            Set(value As String)
                m_OperacionDAO.ConnectionString = value
            End Set
        End Property

        Public Property TempPath As String

        Public Sub New()
            m_OperacionDAO = New CLS_OperacionDAO
            ' Defaults to a Temp folder under the application's base directory; callers may
            ' replace it through the property.
            TempPath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp")
        End Sub

#Region "Save"
        ''' <summary>
        ''' Inserts the operation in the series' book when it has no Id yet, else updates it.
        ''' Returns the operation's Id, which is also set on OperacionInfo.
        ''' </summary>
        Public Overridable Function Save(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            ' An Id above zero counts as already stored; zero or negative means new. On this
            ' branch the result is whatever Update returns, and OperacionInfo.Id is left as it
            ' was.
            If OperacionInfo.Id > 0 Then
                Return m_OperacionDAO.Update(SerieInfo, OperacionInfo)
            End If
            ' Insert's result is written back onto OperacionInfo before it is returned, so saving
            ' the same object again takes the Update branch once Insert has given an Id above
            ' zero.
            OperacionInfo.Id = m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
            Return OperacionInfo.Id
        End Function

        ''' <summary>The same, in the operation's own book.</summary>
        Public Overridable Function Save(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            ' Same Id rule as the overload above, but the DAO is not given a series, only the
            ' operation.
            If OperacionInfo.Id > 0 Then
                Return m_OperacionDAO.Update(OperacionInfo)
            End If
            OperacionInfo.Id = m_OperacionDAO.Insert(OperacionInfo)
            Return OperacionInfo.Id
        End Function

        ''' <summary>Saves the operation's complement kept in the named book.</summary>
        Public Function SaveTo(ByVal BookName As String, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
            ' Only the foreign-trade complement book is accepted; any other name, including an
            ' empty one, throws instead of returning False.
            If BookName = CLS_ComercioExteriorBAL.BookName Then
                Return m_OperacionDAO.InsertCCE2(OperacionInfo)
            End If
            Throw New Exception(String.Format("CLS_OperacionBAL.SaveTo: book {0} no tiene complemento.", BookName))
        End Function

        ''' <summary>Stores a new UUID on an operation already saved and returns its Id.</summary>
        Public Function ActualizarUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            ' The value returned is the Id already on OperacionInfo; the outcome of UpdateUUID is
            ' not part of it.
            m_OperacionDAO.UpdateUUID(OperacionInfo)
            Return OperacionInfo.Id
        End Function

        ''' <summary>Deletes the operation's detail lines and header from the book.</summary>
        Public Function Delete(ByVal BookId As Integer, ByVal Id As Integer) As Integer
            ' Both table names are derived from BookId, and CLS_MAESTRA takes the current
            ' ConnectionString.
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' Detail rows are deleted before the header in one batch, and both statements bind the
            ' same @Id. For BookId 5 and Id 120, the rows with num_doc 120 are removed from book
            ' 5's detail table and then from its header table.
            Dim sql As String = String.Format("delete from {0} where num_doc = @Id; delete from {1} where num_doc = @Id;",
                                              Maestra.GetDetailTableName(BookId), Maestra.GetHeaderTableName(BookId))
            Return m_OperacionDAO.ExecuteNonQuery(sql, New String() {"@Id"}, New Object() {Id})
        End Function
#End Region

#Region "Read"
        Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As CLS_OperacionInfo
            Return m_OperacionDAO.GetOperacion(SerieInfo, New CLS_OperacionInfo With {.Id = OperacionId})
        End Function

        Public Function GetOperacionByComprobante(ByVal SerieInfo As CLS_SerieInfo, ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_OperacionInfo
            Return m_OperacionDAO.GetOperacionByComprobante(SerieInfo, OperationBookId, OperationId)
        End Function

        Public Function GetOperacionByComprobantePago(ByVal Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
            Return m_OperacionDAO.GetOperacionByComprobantePago(Num_Doc, ConnString)
        End Function

        Public Function GetOperacionByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As String
            Return m_OperacionDAO.getOperacionByFolioNumber(SerieInfo, FolioNumber)
        End Function

        Public Function GetOperacionByNumeroControl(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As CLS_OperacionInfo
            Return m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
        End Function

        Public Function GetOperacionDetails(ByVal OperacionBookId As Integer, ByVal OperacionId As Integer, ByVal transac As CLS_SqlCommandWithTransaction) As List(Of CLS_OperacionDetalleInfo)
            Return m_OperacionDAO.GetOperacionDetails(OperacionBookId, OperacionId, transac)
        End Function

        Public Function GetOperacionPolizaCXCByFolioNumber(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String) As CLS_OperacionInfo
            Return m_OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, FolioNumber)
        End Function

        Public Function GetOperacionPolizaCXCByUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal UUID As String) As CLS_OperacionInfo
            Return m_OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, UUID)
        End Function

        ''' <summary>The posted operation found by its UUID, or by its folio when it has none.</summary>
        Public Function GetOperacionContabilizada(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As String, ByVal UUID As String) As CLS_OperacionInfo
            ' The UUID wins when it has any visible character; Nothing, empty or whitespace such
            ' as "  " falls back to the folio lookup.
            If Not String.IsNullOrWhiteSpace(UUID) Then
                Return m_OperacionDAO.GetOperacionPolizaCXCByUUID(SerieInfo, UUID)
            End If
            Return m_OperacionDAO.GetOperacionPolizaCXCByFolioNumber(SerieInfo, FolioNumber)
        End Function

        ''' <summary>The operations not yet generated, of every series but SkipSeriesId, with the extra columns in CamposExtra.</summary>
        Public Function GetOperacionesPendientesTable(ByVal CamposExtra As String, ByVal SkipSeriesId As List(Of Integer)) As DataTable
            ' The three pending-table variants all pass False as the first argument; this variant
            ' also leaves out the series listed in SkipSeriesId.
            Return m_OperacionDAO.GetOperacionesTable(False, CamposExtra, SkipSeriesId)
        End Function

        ''' <summary>
        ''' The same query with the extra columns but no series left out.
        ''' </summary>
        Public Function GetOperacionesPendientesTableAll(ByVal CamposExtra As String) As DataTable
            Return m_OperacionDAO.GetOperacionesTable(False, CamposExtra)
        End Function

        ''' <summary>The pending operations the user sees (the DAO filters by the user's series and branches).</summary>
        Public Function GetOperacionesPendientesTablePorUsuario() As DataTable
            ' No extra columns and no series list.
            Return m_OperacionDAO.GetOperacionesTable(False)
        End Function
#End Region

#Region "Status"
        Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, Optional ByVal EsCancelacion As Boolean = False) As Integer
            Return m_OperacionDAO.UpdateFolioPolizaCXC(OperacionInfo, EsCancelacion)
        End Function

        Public Function UpdatePedidoPreFactura(ByVal OperacionId As Integer, ByVal SerieName As String, ByVal Pedido As Integer) As Integer
            Return m_OperacionDAO.UpdatePedidoPreFactura(OperacionId, SerieName, Pedido)
        End Function

        Public Function UpdatePrepagoTEMP(ByVal SerieInfo As CLS_SerieInfo, ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Return m_OperacionDAO.UpdatePrepagoTEMP(SerieInfo, ComprobanteInfo)
        End Function

        ''' <summary>
        ''' Same DAO call as SetStatusCancelled below, so the two methods give the same result.
        ''' </summary>
        Public Function UpdateStatusCancelado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Return m_OperacionDAO.UpdateStatusCancelado(OperacionInfo)
        End Function

        Public Function SetStatusCancelled(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Return m_OperacionDAO.UpdateStatusCancelado(OperacionInfo)
        End Function

        Public Function UpdateStatusCanceladoOnSATCFDI(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Return m_OperacionDAO.UpdateStatusCanceladoOnSATCFDI(OperacionInfo)
        End Function

        Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            ' The DAO is handed ConnectionString explicitly, which is its own value read back
            ' through the property.
            Return m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, ConnectionString)
        End Function
#End Region

#Region "Book structure"
        Public Function AlterObservacionesPagos() As Integer
            Return m_OperacionDAO.AlterObservacionesPagos()
        End Function

        ''' <summary>Widens ClaveProducto in the detail table of every series book.</summary>
        Public Sub AlterFieldClaveProductoToPrefacturas()
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' One CLS_MAESTRA serves the whole loop; each book Id the DAO lists has its detail
            ' table altered in turn.
            For Each BookId As Integer In m_OperacionDAO.GetSeriesBookId()
                m_OperacionDAO.AlterFieldClaveProductoToPrefacturas(Maestra.GetDetailTableName(BookId))
            Next
        End Sub

        ''' <summary>Turns the discount and VAT rate columns of every series book into float.</summary>
        Public Sub AlterTableFieldsOperacion()
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            For Each BookId As Integer In m_OperacionDAO.GetSeriesBookId()
                ' The header name is resolved once per book and used for both changes, the
                ' discount column first and then the IVA rate column.
                Dim Header As String = Maestra.GetHeaderTableName(BookId)
                m_OperacionDAO.AlterTableFieldDescuentoPct(Header)
                m_OperacionDAO.AlterTableFieldIvaPct(Header)
            Next
        End Sub
#End Region

    End Class
End Namespace
