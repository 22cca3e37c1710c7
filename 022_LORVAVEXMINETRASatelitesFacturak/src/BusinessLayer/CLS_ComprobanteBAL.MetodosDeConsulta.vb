Imports LORVAVEX.MINETRA.CoreFoundation.GlobalObjects
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Localization
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.FE.CFDI33v.Extensiones.ServicesTime33
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Xml.Serialization
Imports Xt = LORVAVEX.MINETRA.Satelites.Facturak.FE.CFDI33v.Libs.Domain.Complemento.IECompras
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Bal
Imports LORVAVEX.Core.v4.Satellite.Domain.Entities.FiscalEntity
Imports LORVAVEX.CesionCore.v1.Implementation.Domain
Imports LORVAVEX.Satelites.Facturak.Foundation.Core.v4.Domain.TypesV4
Imports LORVAVEX.MINETRA.Satelites.Facturak.Core.v4


Namespace BusinessLayer
    Partial Public Class CLS_ComprobanteBAL

#Region "Métodos para Facturak"

#Region "Métodos de consulta"

#Region "GetComprobantesEmitidos"

        ''' <summary>
        ''' Recupera el listado de comprobantes emitidos para versión de Nómina > 1.2
        ''' </summary>
        ''' <param name="FieldOperation"></param>
        ''' <returns></returns>
        Public Overridable Function GetComprobantesEmitidosWithOperationTablePE(ByVal FieldOperation As String) As DataTable
            Try
                ' Replaces the held DAO. Later calls to methods that do not create their own DAO
                ' reuse this instance.
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetComprobantesEmitidosWithOperationTablePE(FieldOperation)
            Catch ex As Exception
                ' Throw keeps the original stack trace from the DAO.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Recupera el listado de comprobantes emitidos para un cliente de Eliminado 21/03/2013
        ''' </summary>
        ''' <param name="ClientRFC">RFC del cliente</param>
        ''' <returns></returns>
        Public Function GetComprobantesEmitidosTable(ByVal ClientRFC As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable(ClientRFC)
        End Function

        ''' <summary>
        ''' Obtiene los comprobantes emitidos del contribuyente.
        ''' </summary>
        ''' <param name="ClientRFC"></param>
        ''' <param name="EbookDB"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDB As String, ByVal TipoOperacion As TipoOperacion, Optional Filtro As String = "") As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidos33Table(ClientRFC, EbookDB, TipoOperacion, Filtro)
        End Function
        ''' <summary>
        ''' Leaves the operation type and filter to the DAO's own two-argument overload.
        ''' </summary>
        Public Function GetComprobantesEmitidos33Table(ByVal ClientRFC As String, ByVal EbookDB As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidos33Table(ClientRFC, EbookDB)
        End Function


        ''' <summary>
        ''' Recupera el listado de comprobantes emitidos de un cliente con una clave determinada
        ''' </summary>
        ''' <param name="ClaveCliente">Clave del cliente interno de ECO</param>
        ''' <returns></returns>
        ''' <history>Se modifica metodo para retornar comprobantes anteriormente cancelados</history>
        Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente)
        End Function

        ''' <summary>
        ''' Recupera el listado de comprobantes emitidos de un cliente con una clave determinada filtrando por mes y año
        ''' </summary>
        ''' <param name="ClaveCliente">Clave del cliente interno de ECO</param>
        ''' <param name="Anio">Anio que se desea filtrar</param>
        ''' <param name="Mes">Mes que se desea filtrar</param>
        ''' <returns></returns>
        Public Function GetComprobantesEmitidosTable_ByClaveCliente(ByVal ClaveCliente As String, ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByClaveCliente(ClaveCliente, Anio, Mes)
        End Function

        ''' <summary>
        ''' Recupera el listado de comprobantes emitidos de un cliente con un RFC determinado
        ''' </summary>
        ''' <param name="RFCCliente">RFC del cliente</param>
        ''' <returns></returns>
        Public Function GetComprobantesEmitidosTable_ByRFCCliente(ByVal RFCCliente As String) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTable_ByRFCCliente(RFCCliente)
        End Function

        ''' <summary>
        ''' Recupera el listado de comprobantes emitidos a partir de una fecha especificada
        ''' </summary>
        ''' <param name="Fecha">Fecha inicial de emision del comprobante</param>
        ''' <returns></returns>
        Public Function GetComprobantesEmitidosByFecha(ByVal Fecha As Date) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosByFecha(Fecha)
        End Function

#End Region

#Region "GetComprobantesCancelados"

        ''' <summary>
        ''' Recupera el listado de comprobantes cancelados
        ''' </summary>
        ''' <returns></returns>
        Public Function GetComprobantesCanceladosTable() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetComprobantesCanceladosTable()
            Catch ex As Exception
                ' Throw ex restarts the stack trace at this method, so the DAO frames of the
                ' failure are not in the rethrown exception.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Recupera el listado de comprobantes cancelados
        ''' </summary>
        ''' <returns></returns>
        Public Function GetComprobantesCanceladosTableSS() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetComprobantesCanceladosTableSS()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetCFDIsCanceladosPdtesSATTable() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetCFDIsCanceladosPdtesSATTable()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "GetComprobantes"
        ''' <summary>
        ''' Obtiene todos los comprobantes emitios en el eBook
        ''' </summary>
        ''' <returns></returns>
        Public Function GetComprobantesTables() As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetComprobantesTables()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' No DAO is created here, so m_ComprobanteDAO must already be set.
        ''' </summary>
        Public Function GetAllComprobantesTable() As DataTable
            Try
                Return m_ComprobanteDAO.GetAllComprobantesTable()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' No DAO is created here, so m_ComprobanteDAO must already be set.
        ''' </summary>
        Public Function GetAllUUIDCancelled() As DataTable
            Try
                Return m_ComprobanteDAO.GetAllUUIDCancelled()
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Recupera los comprobantes de una fecha determinada
        ''' </summary>
        ''' <param name="initialDate">Fecha</param>
        ''' <returns></returns>
        Public Function GetComprobantesbyInitialDate(ByVal initialDate As Date) As DataTable
            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                Return m_ComprobanteDAO.GetComprobantesbyFecha(initialDate)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "GetComprobantes para valores en reportes"
        ''' <summary>
        ''' Obtien los comprobantes activos y cancelados para generar reportes AF-30, IVA y CVD.
        ''' </summary>
        ''' <param name="Anio"></param>
        ''' <param name="Mes"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetComprobantesToReportTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            ' Builds one table from two sources. It holds the month's invoices from the report
            ' query, all marked active, plus every cancelled invoice whose cancellation falls in
            ' the same year and month.
            Dim ComprobantesTable As DataTable
            Dim CanceladosTable As DataTable
            Dim ConCanceladosTable As DataTable

            Try
                m_ComprobanteDAO = New CLS_ComprobanteDAO()
                ComprobantesTable = m_ComprobanteDAO.GetComprobantesToReportTable(Anio, Mes)
                ' This runs before the cancelled rows are added, so only rows from the report
                ' query get IsCancelled = False. The query result must have an IsCancelled column,
                ' or the assignment throws ArgumentException.
                For Each ComprobanteRow As DataRow In ComprobantesTable.Rows
                    ComprobanteRow("IsCancelled") = False
                Next
                ' Fetches every cancelled invoice and filters by month in memory. The cost grows
                ' with the whole cancelled history, not with the requested month.
                CanceladosTable = m_ComprobanteDAO.GetComprobantesCanceladosTable()
                ' This is the same table, not a copy, so imported rows are appended to
                ' ComprobantesTable itself.
                ConCanceladosTable = ComprobantesTable
                For Each CanceladoRow As DataRow In CanceladosTable.Rows
                    ' Cancelled rows with no CancelledOn value are never included.
                    If Not IsDBNull(CanceladoRow("CancelledOn")) Then
                        ' The cancellation month decides inclusion, not the issue month. With Mes
                        ' = 3, a row cancelled in month 3 of a different year is left out.
                        ' CancelledOn must convert with CDate, or InvalidCastException ends the
                        ' whole call.
                        If Anio = Year(CDate(CanceladoRow("CancelledOn"))) And Mes = Month(CDate(CanceladoRow("CancelledOn"))) Then
                            ' ImportRow copies the row into this table. Its IsCancelled value
                            ' comes from the cancelled table and is not set by this method.
                            ConCanceladosTable.ImportRow(CanceladoRow)
                        End If
                    End If
                Next
                Return ConCanceladosTable
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

#Region "GetComprobante"
        ''' <summary>
        ''' Recupera un comprobante
        ''' </summary>
        ''' <param name="ComprobanteInfo">Datos parciales del comprobante</param>
        ''' <returns></returns>
        Public Function GetComprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(ComprobanteInfo)
        End Function

        ''' <summary>
        ''' Recupera un comprobante
        ''' </summary>
        ''' <param name="SerieName">Nombre de la serie del comprobante</param>
        ''' <param name="OperationId">Numero de folio del comprobante</param>
        ''' <returns></returns>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(SerieName, OperationId)
        End Function

        ''' <summary>
        ''' Se obtiene el comprobante por el numero de documento y el bookID
        ''' </summary>
        ''' <param name="Num_Doc">Numero de documento</param>
        ''' <param name="BookId">Booked del comprobante</param>
        ''' <returns></returns>
        Public Function GetComprobanteByBookIdNum_Doc(ByVal Num_Doc As String, ByVal BookId As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByBookIdNum_Doc(Num_Doc, BookId)
        End Function

        ''' <summary>
        ''' Recupera un comprobante
        ''' </summary>
        ''' <param name="SerieName">Nombre de la serie del comprobante</param>
        ''' <param name="OperationId">Numero de folio del comprobante</param>
        ''' <param name="MesesConsulta">Meses donde se realiza la consulta</param>
        ''' <returns></returns>
        Public Function GetComprobante(ByVal SerieName As String, ByVal OperationId As Integer, ByVal MesesConsulta As Integer) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(SerieName, OperationId, MesesConsulta)
        End Function

        Public Function GetComprobanteBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteBySerieFolio(SerieName, FolioNumber)
        End Function

        Public Function GetComprobanteByUUID(ByVal UUID As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByUUID(UUID)
        End Function
        Public Function GetComprobanteByNoControl(SerieName As String, NoControl As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByNoControl(SerieName, NoControl)
        End Function

        Public Function GetComprobanteBySerieFolioFecha(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Fecha As Date) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteBySerieFolioFecha(SerieName, FolioNumber, Fecha)
        End Function

        Public Function GetComprobanteByUuidFecha(ByVal UUID As String, ByVal Fecha As DateTime) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobanteByUuidFecha(UUID, Fecha)
        End Function

        ''' <summary>
        ''' Obtiene un comprobante con su UUID
        ''' </summary>
        ''' <param name="UUID">Folio Fiscal (UUID) del comprobante</param>
        ''' <returns>Información del comprobante</returns>
        Public Function GetComprobante(ByVal UUID As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(UUID)
        End Function

        ''' <summary>
        ''' Obtiene un comprobante por medio de la OperationId, funcíona en conjunto con el GetOperationId del BalLib
        ''' </summary>
        ''' <param name="OpId"></param>
        ''' <returns></returns>
        Public Function GetComprobanteByOpId(ByVal OpId As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobantebyOPID(OpId)
        End Function

        ''' <summary>
        ''' Obtiene una nota de la vista de nomina BR 
        ''' </summary>
        ''' <param name="filtro">escribe un filtro para obtener la nota</param>
        ''' <returns></returns>
        Public Function GetNotaVenta(ByVal filtro As String) As DataTable
            Return m_ComprobanteDAO.GetNotaVenta(filtro)
        End Function

        ''' <summary>
        ''' Los documentos relacionados (libro de documentos de relación) de la operación, como tabla:
        ''' FolioSeries, FolioNumber, UUID, Total, Monto, TipoRelacion, ... de cada comprobante relacionado.
        ''' </summary>
        Public Function GetDocumentoRelacionTable(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As DataTable
            Dim Table As New DataTable("DocumentoRelacion")
            Dim Props = GetType(CLS_DocumentoRelacionInfo).GetProperties()
            For Each P In Props
                Table.Columns.Add(P.Name, P.PropertyType)
            Next
            Dim Documentos = New CLS_DocumentoRelacionBAL With {.ConnectionString = ConnectionString}.GetDocumentoRelacionTable(OperationBookId, OperationId)
            If Documentos IsNot Nothing Then
                For Each Documento As CLS_DocumentoRelacionInfo In Documentos
                    Table.Rows.Add(Props.Select(Function(P) If(P.GetValue(Documento), DBNull.Value)).ToArray())
                Next
            End If
            Return Table
        End Function

        ''' <summary>Los comprobantes emitidos del mes con su tipo de operación (CLS_ComprobanteDAO).</summary>
        Public Function GetComprobantesEmitidosTableOperationType(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
            Return m_ComprobanteDAO.GetComprobantesEmitidosTableOperationType(Anio, Mes)
        End Function

        ''' <summary>Borra del mes los comprobantes de la lista de Ids (CLS_ComprobanteDAO).</summary>
        Public Function DeleteComprobantes(ByVal Anio As Integer, ByVal Mes As Integer, ByVal ListIds As String) As Boolean
            Return m_ComprobanteDAO.DeleteComprobantes(Anio, Mes, ListIds)
        End Function

        ''' <summary>El número de folio del comprobante con ese UUID; "" cuando no existe.</summary>
        Public Function GetFolioxUUID(ByVal UUID As String) As String
            Dim Comprobante As CLS_ComprobanteInfo = m_ComprobanteDAO.GetComprobante(UUID)
            If Comprobante Is Nothing Then Return ""
            Return Comprobante.FolioNumber
        End Function

#End Region

#End Region

#Region "GetcomprobanteESD"
        ''' <summary>
        ''' Obtiene un comprobante cuando el SerieFolio esta vacio
        ''' </summary>
        ''' <param name="UUID"></param>
        ''' <param name="BookName"></param>
        ''' <returns></returns>
        Public Function GetComprobante(ByVal UUID As String, BookName As String) As CLS_ComprobanteInfo
            Return m_ComprobanteDAO.GetComprobante(UUID, BookName)
        End Function
#End Region

#Region " Métodos de envio por correo "

        ''' <summary>
        ''' Routes through the three-argument overload with no configuration and no template.
        ''' Overriding that overload changes this one too.
        ''' </summary>
        Public Overloads Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Return SendByMail(ComprobanteInfo, Nothing, Nothing)
        End Function

        ''' <summary>
        ''' A bare Nothing as the second argument matches both two-argument overloads and does not
        ''' compile. Type it as CLS_PrintTemplateInfo or CLS_EstuderConfigurationInfo.
        ''' </summary>
        Public Overloads Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal PrintTemplateInfo As CLS_PrintTemplateInfo) As Integer
            Return SendByMail(ComprobanteInfo, Nothing, PrintTemplateInfo)
        End Function

        ''' <summary>
        ''' Routes through the three-argument overload with no template. Overriding that overload
        ''' changes this one too.
        ''' </summary>
        Public Overloads Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, GeneralCfg As CLS_EstuderConfigurationInfo) As Integer
            Return SendByMail(ComprobanteInfo, GeneralCfg, Nothing)
        End Function

        ''' <summary>
        ''' All shorter overloads end here, and this one passes Nothing as the fourth argument. The
        ''' four-argument overload therefore receives Nothing for every part a caller leaves out.
        ''' </summary>
        Public Overloads Overridable Function SendByMail(ByVal ComprobanteInfo As CLS_ComprobanteInfo, _
                                                         ByVal GeneralCfg As CLS_EstuderConfigurationInfo, _
                                                         ByVal PrintTemplateInfo As CLS_PrintTemplateInfo) As Integer
            Return SendByMail(ComprobanteInfo, GeneralCfg, PrintTemplateInfo, Nothing)
        End Function

#End Region

#End Region

    End Class
End Namespace
