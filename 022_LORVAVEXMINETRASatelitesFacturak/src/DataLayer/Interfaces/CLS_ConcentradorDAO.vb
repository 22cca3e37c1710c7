' Reads the hub configuration kept in the ConcentradorCfg book and uses it to copy locally issued
' invoices into a remote hub project. GetGeneralConfiguracion loads the header row and, through
' ConcentradorDetails, the series-to-book routing rows. InsertToHub relies on that list in
' hub.Detalle to decide where each invoice goes. It checks for a duplicate, inserts the invoice
' into a monthly eFact_Cfds book, copies the source operation through InsertToHubPrefactura, links
' the two, syncs the client, runs the private DE_ helpers for SALDO_DE operations, and finally has
' UpdateSendToHub flag the local row. Configuration reads use the inherited ConnectionString,
' while hub work uses the explicit local and remote connection strings.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer.Interfaces

Partial Public Class CLS_ConcentradorDAO
  Inherits CLS_BaseDataObject
  ''' <summary>
  ''' Name of the eBOOK book whose header row holds the hub settings (claveSucursal, idProyectoRaiz,
  ''' fechaProceso) and whose detail rows map a branch series to a destination book id. Every
  ''' table-name lookup in this class and UpdatefechaProceso resolve through it.
  ''' </summary>
  Public Const BookName As String = "ConcentradorCfg"

#Region "Constructor"

#End Region
#Region " Properties "


#End Region

#Region " CRUD Operations "
  ''' <summary>
  ''' Obtiene el objeto GeneralConfiguracionConcentrador
  ''' </summary>
  ''' <returns>CLS_GeneralConfiguracionConcentradorInfo</returns>
  Public Function GetGeneralConfiguracion() As EntityObjects.Interfaces.CLS_ConcentradorInfo
    ' Convenience overload: a fresh CLS_ConcentradorInfo is filled by the overload below and
    ' returned. The caller therefore always gets a non-Nothing object, even when the book has no
    ' qualifying header row.
    Dim GeneralConfiguracionInfo As New EntityObjects.Interfaces.CLS_ConcentradorInfo
    Return GetGeneralConfiguracion(GeneralConfiguracionInfo)
  End Function
  ''' <summary>
  ''' Returns the num_doc of a config header row with num_doc &gt; 0, or 0 when there is none. The
  ''' IF EXISTS batch makes the scalar 0 rather than Nothing on an empty table. With rows numbered 0
  ''' and 4, only 4 qualifies, so 4 is returned. With several positive rows, the result is whichever
  ''' row TOP 1 yields, since there is no ORDER BY.
  ''' </summary>
  Public Function GetDocumentId() As Integer
    Try
      ' The table name is resolved through this object's ConnectionString, but the query below
      ' runs on the global system connection string. Both must therefore point at the project that
      ' owns the book.
      Dim HelperBAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
      Dim TableName As String = HelperBAL.GetHeaderTableName(BookName)
      If Not String.IsNullOrEmpty(TableName) Then
        Dim sQuery As New Text.StringBuilder
        sQuery.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", TableName))
        sQuery.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", TableName))
        sQuery.AppendLine("else")
        sQuery.AppendLine("select 0;")
        ' ExecuteScalar gives an Object, and the function's Integer return type converts it
        ' implicitly.
        Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sQuery.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
      Else
        ' An empty table name means the book is not registered. This exception lands in the Catch
        ' below and is rewrapped like any other error.
        Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
      End If
    Catch ex As Exception
      ' Every failure, including the one raised above, is written to the console and rethrown as a
      ' new Exception carrying only the prefixed message. The original exception type and stack
      ' are not carried over.
      Dim errMessage As String = String.Format("CLS_ConcentradorDAO.GetDocumentId: {0}", ex.Message)
      Console.WriteLine(errMessage)
      Throw New Exception(errMessage)
    End Try
  End Function
  ''' <summary>
  ''' Obtiene el objeto GeneralConfiguracionConcentrador
  ''' </summary>
  ''' <param name="GeneralConfiguracionInfo">CLS_GeneralConfiguracionConcengradorInfo</param>
  ''' <returns>CLS_GeneralConfiguracionConcentradorInfo</returns>
  Public Function GetGeneralConfiguracion(ByVal GeneralConfiguracionInfo As EntityObjects.Interfaces.CLS_ConcentradorInfo) As EntityObjects.Interfaces.CLS_ConcentradorInfo

    ' Fills the passed instance in place and returns the same reference. Its Detalle is always
    ' replaced with a fresh list from ConcentradorDetails, whether or not a header row was found.
    Dim strSQL As String = ""

    Try
      Dim Dtb As DataTable
      Dim HelperBAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
      Dim TableName As String = HelperBAL.GetHeaderTableName(BookName)

      ' An empty name means the ConcentradorCfg book is not registered in the project behind
      ' ConnectionString.
      If String.IsNullOrEmpty(TableName) Then
        Throw New Exception("No existe book ConcentradorCFG...")
      End If

      ' Only the first header row with num_doc > 0 is read; rows numbered 0 or below are excluded
      ' by the filter.
      strSQL = String.Format("select top 1 * from {0} where (num_doc>0);", TableName)
      Dtb = ExecuteDatatable(strSQL, Nothing, Nothing)

      ' When no row matches, the instance keeps whatever Id, idProyectoRaiz, claveSucursal and
      ' fechaProceso it had on entry, but Detalle is still loaded below.
      If Not Dtb Is Nothing And Dtb.Rows.Count > 0 Then
        Dim row As DataRow = Dtb.Rows(0)
        With GeneralConfiguracionInfo
          ' Each nullable column is copied only when it holds a value, so a DBNull leaves the
          ' property at its prior value instead of failing the assignment.
          If Not IsDBNull(row("num_doc")) Then
            .Id = row("num_doc")
          End If
          If Not IsDBNull(row("idProyectoRaiz")) Then
            .idProyectoRaiz = row("idProyectoRaiz")
          End If
          ' claveSucursal has no null check: DBNull.ToString yields an empty string, so a null key
          ' becomes "" after Trim.
          .claveSucursal = row("claveSucursal").ToString.Trim()
          If Not IsDBNull(row("fechaProceso")) Then
            .fechaProceso = row("fechaProceso")
          End If
        End With
      End If
      ' The routing rows come from their own query over every detail row with num_doc > 0. They
      ' are not filtered by the header Id read above.
      GeneralConfiguracionInfo.Detalle = ConcentradorDetails()
      Return GeneralConfiguracionInfo
    Catch ex As Exception
      Throw ex
    End Try
  End Function
  ''' <summary>
  ''' Returns the raw detail table of the config book, restricted to the document with num_doc = 1.
  ''' ConcentradorDetails differs: it takes every row with num_doc &gt; 0 and maps each one to an
  ''' entity.
  ''' </summary>
  Public Function ConcentradorConfigurationDetailsTable() As DataTable
    Dim strSQL As String = ""
    Try
      Dim HelperBAL As New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
      Dim dtlTableName As String = HelperBAL.GetDetailTableName(BookName)
      ' Same guard as the header lookups: an unregistered book raises before any query is built.
      If String.IsNullOrEmpty(dtlTableName) Then
        Throw New Exception("No existe book ConcentradorCFG...")
      End If

      ' num_doc = 1 is a fixed document number, so only that document's detail lines are returned.
      strSQL = String.Format("Select * from {0} where (num_doc = 1);", dtlTableName)
      Return ExecuteDatatable(strSQL, Nothing, Nothing)
    Catch ex As Exception
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Builds the series routing list used by InsertToHub: one CLS_ConcentradorDetalleInfo per detail
  ''' row, carrying the branch series and the destination book id. An empty or Nothing table yields
  ''' an empty list, never Nothing.
  ''' </summary>
  Public Function ConcentradorDetails() As List(Of EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo)
    Dim strSQL As String = ""
    Dim Dtb As DataTable
    Dim row As DataRow
    Dim DtlTableName As String
    Dim ListadoDetail As List(Of EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo)
    Dim DetailConcentrador As EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo
    Dim HelperBAL As eBOOK.DataLayer.CLS_MAESTRA

    Try
      HelperBAL = New eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
      DtlTableName = HelperBAL.GetDetailTableName(BookName)

      If String.IsNullOrEmpty(DtlTableName) Then
        Throw New Exception("No existe book ConcentradorCFG...")
      End If

      ' Every detail row with num_doc > 0 is read, across all header documents of the book.
      strSQL = String.Format("select * from {0} where (num_doc>0);", DtlTableName)
      Dtb = ExecuteDatatable(strSQL, Nothing, Nothing)
      ListadoDetail = New List(Of EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo)
      If Not Dtb Is Nothing AndAlso Dtb.Rows.Count > 0 Then
        ' Rows are kept in the order the query returns them. InsertToHub stops at the first entry
        ' whose serieSucursal matches, so when a series appears twice the earlier row wins.
        For Each row In Dtb.Rows
          DetailConcentrador = New EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo
          ' Both columns are assigned without DBNull checks, so each detail row is expected to
          ' carry both a series and a destination book.
          DetailConcentrador.serieSucursal = row("serieSucursal")
          DetailConcentrador.bookDestino = row("bookDestino")
          ListadoDetail.Add(DetailConcentrador)
        Next
      End If
      Return ListadoDetail
    Catch ex As Exception
      Throw ex
    End Try

  End Function
  ''' <summary>
  ''' Pushes one local invoice row to the hub. hub.Detalle must already be loaded (see
  ''' GetGeneralConfiguracion), and row must carry every column read below. The steps run in order,
  ''' on the remote connection unless noted. The local row is flagged as sent only after all of them
  ''' succeed; any exception stops the chain and leaves the flag unset. A Nothing row does nothing
  ''' and returns Nothing.
  ''' </summary>
  Public Function InsertToHub(row As DataRow, project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, hub As EntityObjects.Interfaces.CLS_ConcentradorInfo, connectionStringLocal As String, connectionStringRemote As String)
    Dim errMessage As String = ""
    Dim ComprobanteFactura As New CLS_ComprobanteInfo
    Dim ComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL
    Try
      If Not row Is Nothing Then
        ' The row is mapped to a CLS_ComprobanteInfo only so the business layer can check whether
        ' the same voucher already exists; that check receives both connection strings.
        ComprobanteFactura = llenado(row)
        If Not ComprobanteBAL.ExisteComprobanteConcentrador(ComprobanteFactura, connectionStringLocal, connectionStringRemote) Then

          Dim OperationBookId As Integer
          Dim SerieRow As Object
          OperationBookId = 0
          ' A null series becomes "", which can then match only a routing entry whose
          ' serieSucursal is also empty.
          SerieRow = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))

          ' Linear search over the routing list, where the first matching series sets
          ' OperationBookId. Example: with entries (A, 12) and (B, 15), series B routes to book
          ' 15.
          For Each detail As EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo In hub.Detalle
            If SerieRow = detail.serieSucursal Then
              ' Convert.ToInt16 limits the destination book id to -32768..32767; a larger
              ' configured value throws OverflowException.
              OperationBookId = Convert.ToInt16(detail.bookDestino)
              Exit For
            End If
          Next
          ' Zero means no routing entry matched, or the matching entry was configured with book 0.
          ' Either way, nothing has been written to the hub yet.
          If OperationBookId = 0 Then
            Throw New Exception("No se encontró donde depositar en el Concentrador, las Facturas de la Serie: " & SerieRow & ". Favor de verificar la Configuración del Concentrador [ book ConcentradorCfg ]")
          End If

          Dim SerieHub As CLS_SerieInfo
          Dim SerieHubBAL As New BusinessLayer.CLS_SerieBAL
          ' The series must also exist in the hub project, and its BookId must equal the routed
          ' book. Configuration and hub therefore have to agree before any insert happens.
          SerieHub = SerieHubBAL.GetSeriesBySerie(SerieRow, connectionStringRemote)
          If SerieHub Is Nothing Then
            Throw New Exception("No existe Serie: " & SerieRow & " en el Proyecto Concentrador.")
          Else
            If OperationBookId <> SerieHub.BookId Then
              Throw New Exception("El bookId: " & OperationBookId & ", configurado para la Serie: " & SerieRow & ", no existe en el Proyecto Concentrador. Favor de verificar la Configuración [ book ConcentradorCfg ] de este proyecto")
            End If
          End If

          With PROCNASA.GLOBAL.CONFIG
            ' Field list for the hub invoice row. Text columns fall back to "" on DBNull. Numeric
            ' and date columns are tagged with their FieldType so InsertinBook can format them,
            ' and Boolean flags are written as 1 or 0.
            Dim Campos As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CertificateSerialNumber", IIf(IsDBNull(row("CertificateSerialNumber")), "", row("CertificateSerialNumber"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CFDXML", IIf(IsDBNull(row("CFDXML")), "", row("CFDXML"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("DigitalSeal", IIf(IsDBNull(row("DigitalSeal")), "", row("DigitalSeal"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioApprovalNumber", IIf(IsDBNull(row("FolioApprovalNumber")), "", row("FolioApprovalNumber")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioApprovalYear", IIf(IsDBNull(row("FolioApprovalYear")), "", row("FolioApprovalYear")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSeries", IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OriginalString", IIf(IsDBNull(row("OriginalString")), "", row("OriginalString"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Version", IIf(IsDBNull(row("Version")), "", row("Version"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", IIf(IsDBNull(row("Email")), "", row("Email"))))
            ' InvoiceDate has no null fallback. It is also converted further down to pick the
            ' monthly book, so it must be present.
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", row("InvoiceDate"), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationType", IIf(IsDBNull(row("OperationType")), "", row("OperationType")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerieId", IIf(IsDBNull(row("SerieId")), "", row("SerieId")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            ' The row's own OperationBookId and OperationId are copied now. After the operation
            ' has been copied to the hub, both are overwritten through the UpdateinBook call
            ' further down.
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationBookId", IIf(IsDBNull(row("OperationBookId")), "", row("OperationBookId")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationId", IIf(IsDBNull(row("OperationId")), "", row("OperationId")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorRFC", IIf(IsDBNull(row("ReceptorRFC")), "", row("ReceptorRFC"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorName", IIf(IsDBNull(row("ReceptorName")), "", row("ReceptorName"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ReceptorResponse", IIf(IsDBNull(row("ReceptorResponse")), "", row("ReceptorResponse"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SubTotal", IIf(IsDBNull(row("SubTotal")), "", row("SubTotal")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", IIf(IsDBNull(row("IVA")), "", row("IVA")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Total", IIf(IsDBNull(row("Total")), "", row("Total")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            ' IsCancelled and IsSent are used directly as IIf conditions, so they must not be
            ' DBNull. IsPaid is the only flag that maps DBNull to 0.
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsCancelled", IIf(row("IsCancelled"), 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsSent", IIf(row("IsSent"), 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", IIf(IsDBNull(row("NoControl")), "", row("NoControl"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pedimento", IIf(IsDBNull(row("Pedimento")), "", row("Pedimento"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FhaPedimento", IIf(IsDBNull(row("FhaPedimento")), "", row("FhaPedimento"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Aduana", IIf(IsDBNull(row("Aduana")), "", row("Aduana"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsPaid", If(IsDBNull(row("IsPaid")), 0, If(CBool(row("IsPaid")), 1, 0)), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))

            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("UUID", IIf(IsDBNull(row("UUID")), "", row("UUID"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaTimbrado", IIf(IsDBNull(row("FechaTimbrado")), "", row("FechaTimbrado")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateFieldType))

            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorClave", IIf(IsDBNull(row("EmisorClave")), "", row("EmisorClave"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorRFC", IIf(IsDBNull(row("EmisorRFC")), "", row("EmisorRFC"))))
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EmisorName", IIf(IsDBNull(row("EmisorName")), "", row("EmisorName"))))

            ' The hub column codeProject receives the local row's claveSucursal, tagged as
            ' numeric.
            Campos.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("codeProject", IIf(IsDBNull(row("claveSucursal")), "", row("claveSucursal")), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))

            ' The target book is chosen per invoice month: eFact_Cfds followed by the year and a
            ' two-digit month. Month 3 gives varMes "03" and month 11 stays "11"; the "0#" format
            ' leaves a four-digit year unchanged.
            Dim FechaOp As DateTime = Convert.ToDateTime(row("InvoiceDate"))
            Dim varYear = Format(FechaOp.Year(), "0#")
            Dim varMes = IIf(CInt(FechaOp.Month()) < 10, String.Format("0{0}", FechaOp.Month()), FechaOp.Month().ToString())
            Dim ProjectFactBookName As Object = String.Format("{0}{1}{2}", "eFact_Cfds", varYear, varMes)

            ' InsertinBook returns the new document id. A value of 0 or less skips all remaining
            ' steps, including the SendToHub flag, without raising.
            Dim doc_Id As Integer = eBOOK.DataLayer.Functions.InsertinBook(ProjectFactBookName, Campos, , connectionStringRemote)

            '================= Si insertó el Mov de Prefactura, Registro el mov de Factura
            If doc_Id > 0 Then
              Dim OperationBAL As New BusinessLayer.CLS_OperacionBAL
              Dim PrefacturaInfo As New CLS_OperacionInfo
              Dim SerieBAL_Orig As New BusinessLayer.CLS_SerieBAL
              Dim order_id As Integer
              Dim serie_id As Integer
              Dim FolioSerie As String
              Dim FolioNumber As String
              Dim InvoiceDate As String
              Dim SerieInfo_Orig As CLS_SerieInfo

              ' These columns must be non-null here: the "" fallback passed to Convert.ToInt32
              ' throws FormatException, and at that point the invoice row is already in the hub.
              order_id = Convert.ToInt32(IIf(IsDBNull(row("OperationBookId")), "", row("OperationBookId")))
              serie_id = Convert.ToInt32(IIf(IsDBNull(row("OperationId")), "", row("OperationId")))
              FolioSerie = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))
              FolioNumber = IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber"))
              InvoiceDate = IIf(IsDBNull(row("InvoiceDate")), "", row("InvoiceDate"))

              ' The source series and operation are read through overloads that take no connection
              ' string, unlike the hub lookups that pass connectionStringRemote. The invoice row's
              ' folio, number and date then overwrite the loaded operation's values.
              SerieInfo_Orig = SerieBAL_Orig.GetSeriesBySerie(FolioSerie.ToString)
              PrefacturaInfo = OperationBAL.GetOperacionByComprobante(SerieInfo_Orig, order_id, serie_id)
              PrefacturaInfo.FolioSerie = FolioSerie.ToString
              PrefacturaInfo.FolioNumber = FolioNumber
              ' CDate on the "" fallback throws, so InvoiceDate is required here as well.
              PrefacturaInfo.InvoiceDate = CDate(InvoiceDate)

              ' The source operation is copied into the routed destination book of the hub. The
              ' returned id becomes the OperationId written onto the hub invoice next, together
              ' with the routed OperationBookId.
              Dim OperationInt_Id As Integer = InsertToHubPrefactura(PrefacturaInfo, project, OperationBookId, connectionStringRemote)

              Dim CamposUpdate As New Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
              CamposUpdate.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationBookId", OperationBookId, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
              CamposUpdate.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("OperationId", OperationInt_Id, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
              eBOOK.DataLayer.Functions.UpdateinBook(ProjectFactBookName, CamposUpdate, , doc_Id, connectionStringRemote)

              '================= Inserta Cliente Sat, si no existe en el proyecto Concentrador
              Dim ClienteBAL As New CLS_ClienteBAL
              ' The receiver is always offered to the hub client catalog first. Only afterwards
              ' may the SALDO_DE branch add or adjust a client record keyed by RFC plus
              ' ControlInterno.
              ClienteBAL.SaveToFillCatalog(PrefacturaInfo.Receptor, connectionStringRemote)

              ' Only operations whose Observaciones10 equals SALDO_DE credit a client balance;
              ' every other operation skips straight to the SendToHub flag.
              If PrefacturaInfo.Observaciones10 = "SALDO_DE" Then
                '================= Si es Mov. por SALDO_DE cliente se busca el cliente, para darlo de alta, si no existe el cliente en el concentrador
                Dim ClienteDAO As New CLS_ClienteDAO
                Dim ClienteInfo As CLS_ClienteInfo = Nothing

                ' Client upsert keyed on RFC and ControlInterno, where ControlInterno comes from
                ' ExtraNumerico10. If no client has the RFC, a new one is saved. If one exists
                ' with an empty ControlInterno, it is filled in and updated. If one exists with a
                ' different ControlInterno, a second client with the same RFC is inserted. If both
                ' values match, nothing changes.
                ClienteInfo = ClienteDAO.GetClienteByRfc_Concentrador(PrefacturaInfo.Receptor.Rfc, connectionStringRemote, 0)
                If ClienteInfo Is Nothing Then
                  PrefacturaInfo.Receptor.ControlInterno = PrefacturaInfo.ExtraNumerico10.ToString.Trim()
                  ClienteBAL.SaveToFillCatalog(PrefacturaInfo.Receptor, connectionStringRemote)
                Else
                  If ClienteInfo.ControlInterno = "" Then
                    ClienteInfo.ControlInterno = PrefacturaInfo.ExtraNumerico10.ToString.Trim()
                    ' doc_Id is reused to hold the client write's result. The invoice id is no
                    ' longer needed here, because the SendToHub flag uses the row's NUM_DOC.
                    doc_Id = ClienteDAO.Update(ClienteInfo, connectionStringRemote)
                  Else
                    ' The empty Then branch is the no-change case: the existing client already has
                    ' this RFC and ControlInterno.
                    If ClienteInfo.Rfc = PrefacturaInfo.Receptor.Rfc And ClienteInfo.ControlInterno = PrefacturaInfo.ExtraNumerico10 Then
                    Else
                      PrefacturaInfo.Receptor.ControlInterno = PrefacturaInfo.ExtraNumerico10.ToString.Trim()
                      doc_Id = ClienteDAO.Insert(PrefacturaInfo.Receptor, connectionStringRemote)
                    End If
                  End If
                End If

                '================= Validar si se tienen que dar de alta sus parámetros
                ClienteInfo = Nothing
                ' The client is fetched again by RFC and ControlInterno so the helpers work on the
                ' record from whichever of the three paths above ran. The record must exist, since
                ' the helpers dereference it without checks.
                ClienteInfo = ClienteDAO.GetClienteBy_RfcControlInterno_Concentrador(PrefacturaInfo.Receptor.Rfc, PrefacturaInfo.ExtraNumerico10, connectionStringRemote)
                DE_CtaContableCliente(ClienteInfo, connectionStringRemote)
                DE_TarjetaDineroElectronicoCliente(ClienteInfo, connectionStringRemote)

                '================= Si el mov. es por Saldo de...  Se acredita el importe a la Cuenta de Cliente
                ClienteInfo = Nothing
                ' Fetched once more after the helpers, so the balance posting reads the client's
                ' CveCtaContable as it stands after the account step.
                ClienteInfo = ClienteDAO.GetClienteBy_RfcControlInterno_Concentrador(PrefacturaInfo.Receptor.Rfc, PrefacturaInfo.ExtraNumerico10, connectionStringRemote)
                DE_AcreditaSaldoCliente(ClienteInfo, PrefacturaInfo, connectionStringRemote)
              End If
              '=================
              UpdateSendToHub(ProjectFactBookName, row("NUM_DOC"), connectionStringLocal)
            End If
          End With
        Else
          ' Duplicate path: nothing is written, and the error message names the series, folio and
          ' date so the caller can identify the invoice.
          Dim SerieRow As String = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))
          Dim DocumentoRow As String = IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber"))
          Dim FechaRow As String = IIf(IsDBNull(row("InvoiceDate")), "", row("InvoiceDate"))
          Throw New Exception("Comprobante ya existe en Concentrador; FACTURA: " & "Serie: " & SerieRow & " " & "Folio: " & DocumentoRow & " " & "Fecha: " & FechaRow)
        End If
      End If
      ' The function has no declared return type, so it returns Object and always returns Nothing
      ' on success. Callers learn of failure only through exceptions.
      Return Nothing
    Catch ex As Exception
      Throw ex
    End Try

  End Function

  ''' <summary>
  ''' Maps an invoice row to a CLS_ComprobanteInfo for the duplicate check in InsertToHub. Text and
  ''' numeric columns fall back to "" on DBNull, IsPaid falls back to 0, and FechaTimbrado falls
  ''' back to a fixed placeholder date string. IsCancelled and IsSent are read without a null check.
  ''' </summary>
  Public Function llenado(row As DataRow) As CLS_ComprobanteInfo
    Dim ComprobanteBook As New CLS_ComprobanteInfo
    With ComprobanteBook
      .CertificateSerialNumber = IIf(IsDBNull(row("CertificateSerialNumber")), "", row("CertificateSerialNumber"))
      .CFDXML = IIf(IsDBNull(row("CFDXML")), "", row("CFDXML"))
      .DigitalSeal = IIf(IsDBNull(row("DigitalSeal")), "", row("DigitalSeal"))
      .FolioApprovalNumber = IIf(IsDBNull(row("FolioApprovalNumber")), "", row("FolioApprovalNumber"))
      .FolioNumber = IIf(IsDBNull(row("FolioNumber")), "", row("FolioNumber"))
      .FolioApprovalYear = IIf(IsDBNull(row("FolioApprovalYear")), "", row("FolioApprovalYear"))
      .FolioSeries = IIf(IsDBNull(row("FolioSeries")), "", row("FolioSeries"))
      .OriginalString = IIf(IsDBNull(row("OriginalString")), "", row("OriginalString"))
      .Version = IIf(IsDBNull(row("Version")), "", row("Version"))
      .Email = IIf(IsDBNull(row("Email")), "", row("Email"))
      .InvoiceDate = IIf(IsDBNull(row("InvoiceDate")), "", row("InvoiceDate"))
      .OperationType = IIf(IsDBNull(row("OperationType")), "", row("OperationType"))
      .SerieId = IIf(IsDBNull(row("SerieId")), "", row("SerieId"))
      .OperationBookId = IIf(IsDBNull(row("OperationBookId")), "", row("OperationBookId"))
      .OperationId = IIf(IsDBNull(row("OperationId")), "", row("OperationId"))
      .ReceptorRfc = IIf(IsDBNull(row("ReceptorRFC")), "", row("ReceptorRFC"))
      .ReceptorName = IIf(IsDBNull(row("ReceptorName")), "", row("ReceptorName"))
      .ReceptorResponse = IIf(IsDBNull(row("ReceptorResponse")), "", row("ReceptorResponse"))
      .SubTotal = IIf(IsDBNull(row("SubTotal")), "", row("SubTotal"))
      .Iva = IIf(IsDBNull(row("IVA")), "", row("IVA"))
      .Total = IIf(IsDBNull(row("Total")), "", row("Total"))
      .IsCancelled = IIf(row("IsCancelled"), 1, 0)
      .IsSent = IIf(row("IsSent"), 1, 0)
      .NumeroControl = IIf(IsDBNull(row("NoControl")), "", row("NoControl"))
      .Pedimento = IIf(IsDBNull(row("Pedimento")), "", row("Pedimento"))
      .FechaPedimento = IIf(IsDBNull(row("FhaPedimento")), "", row("FhaPedimento"))
      .Aduana = IIf(IsDBNull(row("Aduana")), "", row("Aduana"))
      .IsPaid = If(IsDBNull(row("IsPaid")), 0, If(CBool(row("IsPaid")), 1, 0))
      .UUID = IIf(IsDBNull(row("UUID")), "", row("UUID"))

      ' Unlike the other columns, a null FechaTimbrado becomes a fixed date string rather than "",
      ' so the property always receives a date literal.
      .FechaTimbrado = IIf(IsDBNull(row("FechaTimbrado")), "1900-01-01", row("FechaTimbrado"))

      .EmisorClave = IIf(IsDBNull(row("EmisorClave")), "", row("EmisorClave"))
      .EmisorRFC = IIf(IsDBNull(row("EmisorRFC")), "", row("EmisorRFC"))
      .EmisorName = IIf(IsDBNull(row("EmisorName")), "", row("EmisorName"))
      ' codeProject is taken from claveSucursal, the same mapping InsertToHub writes to the hub
      ' row.
      .codeProject = IIf(IsDBNull(row("claveSucursal")), "", row("claveSucursal"))
    End With
    Return ComprobanteBook
  End Function

  ''' <summary>
  ''' Sets SendToHub = 1 on the local header row with the given num_doc, resolving the header table
  ''' from bookName on the local connection. It returns ExecuteNonQuery's affected-row count, so 0
  ''' means no row had that num_doc.
  ''' </summary>
  Public Function UpdateSendToHub(bookName As String, num_doc As Integer, connectionStringLocal As String) As Integer
    Try
      Dim sQuery As String
      Dim headerName As String = MOD_Funciones.GetHeaderTableNameConcentrador(bookName, connectionStringLocal)

      ' num_doc is an Integer parameter, so it appears in the statement as a plain number.
      sQuery = String.Format("update {0} set {1} = 1 where num_doc = {2};", headerName, "SendToHub", num_doc)
      Return PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sQuery, connectionStringLocal)
    Catch ex As Exception
      ' Errors are rethrown with the method name prefixed; only the original message is kept.
      Throw New Exception(String.Format("CLS_COncentradorDAO.UpdateSendToHub: {0}", ex.Message))
    End Try
  End Function

  ''' <summary>
  ''' Saves the whole configuration object, header plus routing rows, into the ConcentradorCfg book
  ''' by delegating to Update. String.Format with a single {0} yields BookName unchanged.
  ''' </summary>
  Public Function UpdatefechaProceso(ConcentradorInfo As EntityObjects.Interfaces.CLS_ConcentradorInfo) As Integer
    Try
      Dim TargetBookName As String = String.Format("{0}", BookName)
      Return Update(ConcentradorInfo, TargetBookName)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Copies an operation into the hub book identified by bookId_SerieHub and returns InsertinBook's
  ''' new document id. The header gets the receiver and fiscal address, the issuing-place address,
  ''' payment and currency terms, totals, taxes, observations, numeric extras and the delivery
  ''' party. Each Detalle item becomes one detail line. ExpedidoEn, Receptor, its DomicilioFical and
  ''' EntregarA are all dereferenced without checks.
  ''' </summary>
  Public Function InsertToHubPrefactura(OperationInfo As CLS_OperacionInfo, project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, bookId_SerieHub As Integer, remoteConnection As String) As Integer
    Try
      Dim CamposEncabezado As New Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpedidoEn", OperationInfo.ExpedidoEn.Nombre))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RFC", OperationInfo.Receptor.Rfc))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NombreComercial", OperationInfo.Receptor.NombreComercial))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RazonSocial", OperationInfo.Receptor.RazonSocial))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Calle", OperationInfo.Receptor.DomicilioFical.Calle))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoExterior", OperationInfo.Receptor.DomicilioFical.noExterior))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoInterior", OperationInfo.Receptor.DomicilioFical.noInterior))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Referencia", OperationInfo.Receptor.DomicilioFical.Referencia))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Colonia", OperationInfo.Receptor.DomicilioFical.Colonia))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Localidad", OperationInfo.Receptor.DomicilioFical.Localidad))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Municipio", OperationInfo.Receptor.DomicilioFical.Municipio))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Estado", OperationInfo.Receptor.DomicilioFical.Estado))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Pais", OperationInfo.Receptor.DomicilioFical.Pais))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CodigoPostal", OperationInfo.Receptor.DomicilioFical.CodigoPostal))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Email", OperationInfo.Receptor.Email))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("CondicionesPago", OperationInfo.CondicionesPago))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MetododePago", OperationInfo.MetodoPago))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FormadePago", OperationInfo.FormaPago))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Moneda", OperationInfo.Moneda))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Paridad", OperationInfo.Paridad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      ' numIVA stores the rate as an integer. For a Double or Decimal rate, Convert.ToInt32 rounds
      ' to the nearest whole number with halves to even, so 16.4 gives 16 and 10.5 gives 10.
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("numIVA", Convert.ToInt32(OperationInfo.TasaIva), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NodeOrden", OperationInfo.NumeroOrden))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoControl", OperationInfo.NumeroControl))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("NoRemision", OperationInfo.NumeroControl))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("MotivoDescuento", OperationInfo.MotivoDescuento))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("deDescuento", OperationInfo.DescuentoPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descuento", OperationInfo.DescuentoImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TOT_Importe", OperationInfo.Subtotal, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalaPagar", OperationInfo.TotalImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVACalculado", OperationInfo.TotalIva, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCalle", OperationInfo.ExpedidoEn.Calle))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoExterior", OperationInfo.ExpedidoEn.NoExterior))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpNoInterior", OperationInfo.ExpedidoEn.NoInterior))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpReferencia", OperationInfo.ExpedidoEn.Referencia))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpColonia", OperationInfo.ExpedidoEn.Colonia))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpLocalidad", OperationInfo.ExpedidoEn.Localidad))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpMunicipio", OperationInfo.ExpedidoEn.Municipio))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpEstado", OperationInfo.ExpedidoEn.Estado))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpPais", OperationInfo.ExpedidoEn.Pais))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExpCodigoPostal", OperationInfo.ExpedidoEn.CodigoPostal))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones", OperationInfo.Observaciones1))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones2", OperationInfo.Observaciones2))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones3", OperationInfo.Observaciones3))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones4", OperationInfo.Observaciones4))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones5", OperationInfo.Observaciones5))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones6", OperationInfo.Observaciones6))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones7", OperationInfo.Observaciones7))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones8", OperationInfo.Observaciones8))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones9", OperationInfo.Observaciones9))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Observaciones10", OperationInfo.Observaciones10))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico1", OperationInfo.ExtraNumerico1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico2", OperationInfo.ExtraNumerico2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico3", OperationInfo.ExtraNumerico3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico4", OperationInfo.ExtraNumerico4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico5", OperationInfo.ExtraNumerico5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico6", OperationInfo.ExtraNumerico6, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico7", OperationInfo.ExtraNumerico7, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico8", OperationInfo.ExtraNumerico8, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico9", OperationInfo.ExtraNumerico9, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumerico10", OperationInfo.ExtraNumerico10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioSerie", OperationInfo.FolioSerie))
      ' FolioSerie, FolioNumber and InvoiceDate hold the invoice values InsertToHub copied onto
      ' the operation, so the hub operation carries the invoice folio rather than the source
      ' operation's own.
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FolioNumber", OperationInfo.FolioNumber, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("InvoiceDate", OperationInfo.InvoiceDate, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable0", OperationInfo.TotalGravado0, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable10", OperationInfo.TotalGravado10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Gravable15", OperationInfo.TotalGravado15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva10", OperationInfo.TotalIva10, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Iva15", OperationInfo.TotalIva15, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporte", OperationInfo.IepsImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentaje", OperationInfo.IepsPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionISR", OperationInfo.IsrRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("RetencionIVA", OperationInfo.IvaRetenido, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHPorciento", OperationInfo.ISHPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ISHImporte", OperationInfo.ISHImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveCliente", OperationInfo.Receptor.ClaveCliente))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarANombre", OperationInfo.EntregarA.NombreComercial))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarARazonSocial", OperationInfo.EntregarA.RazonSocial))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAColonia", OperationInfo.EntregarA.DomicilioFical.Colonia))
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("EntregarAEstado", OperationInfo.EntregarA.DomicilioFical.Estado))
      ' Booleans are stored as 1/0 numerics, the same convention used for the invoice flags.
      CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IsGenerated", IIf(OperationInfo.IsGenerated, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))

      '''''''''''''''''''' Datos del Detalle '''''''''''''''''''''
      Dim MatrizDatosDetail As New Generic.List(Of Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
      ' One inner list is built per detail line. InsertinBook receives the header list and this
      ' matrix in the same call.
      Dim LineaDetail As Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

      For Each ItemOperationDetailInfo As CLS_OperacionDetalleInfo In OperationInfo.Detalle
        LineaDetail = New Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
        With ItemOperationDetailInfo
          ' ClaveProducto is the only field given an explicit StringFieldType; the other text
          ' fields use the two-argument constructor.
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ClaveProducto", .Identificacion, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.StringFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Codigo", .Codigo))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Medida", .Unidades))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Descripcion", .Descripcion))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ValorUnitario", .ValorUnitario, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Importe", .Importe, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          ' The detail IVA column receives the line's tax percentage, not a tax amount.
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IVA", .IvaPorciento, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET", .Observaciones))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDelCFD", IIf(.ExcluirDelCFD, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExcluirDeImpresion", IIf(.ExcluirDeImpresion, 1, 0), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsImporteDET", .IepsImporte, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("IepsPorcentajeDET", .IepsPorcentaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET2", .Observaciones2))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET3", .Observaciones3))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET4", .Observaciones4))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ObservacionesDET5", .Observaciones5))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET1", .ExtraNumerico1, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET2", .ExtraNumerico2, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET3", .ExtraNumerico3, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET4", .ExtraNumerico4, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          LineaDetail.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("ExtraNumericoDET5", .ExtraNumerico5, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
        End With
        MatrizDatosDetail.Add(LineaDetail)
      Next

      ' This overload takes the book id as an Integer, whereas the invoice insert in InsertToHub
      ' passes a book name.
      Return eBOOK.DataLayer.Functions.InsertinBook(bookId_SerieHub, CamposEncabezado, MatrizDatosDetail, remoteConnection)
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Actualiza un registro de la tabla
  ''' </summary>
  ''' <param name="ConcentradorInfo">Objeto ConcentradorInfo</param>
  ''' <returns>Integer</returns>
  Public Function Update(ByVal ConcentradorInfo As EntityObjects.Interfaces.CLS_ConcentradorInfo, BookName As String) As Integer
    ' Writes the header fields and the routing rows from Detalle into document ConcentradorInfo.Id
    ' of the named book, and returns UpdateinBook's result. Inside this method the BookName
    ' parameter hides the class constant. No connection string is passed to UpdateinBook here.
    Try
      Dim CamposEncabezado As New Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
      With ConcentradorInfo
        CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("claveSucursal", .claveSucursal))
        CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("fechaProceso", .fechaProceso, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateFieldType))
        CamposEncabezado.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("idProyectoRaiz", .idProyectoRaiz, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
      End With

      Dim MatrizDatos As New Generic.List(Of Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
      Dim Registro As Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
      ' Each routing entry becomes one detail record holding bookDestino (numeric) and
      ' serieSucursal. Detalle must not be Nothing; an empty list yields an empty matrix.
      For Each infoItem As EntityObjects.Interfaces.CLS_ConcentradorDetalleInfo In ConcentradorInfo.Detalle
        Registro = New Generic.List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
        With infoItem
          Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("bookDestino", .bookDestino, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NumericFieldType))
          Registro.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("serieSucursal", .serieSucursal))
        End With
        MatrizDatos.Add(Registro)
      Next
      Return (eBOOK.DataLayer.Functions.UpdateinBook(BookName, CamposEncabezado, MatrizDatos, ConcentradorInfo.Id))
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Gives a client a ledger account when it has none. It returns at once if CveCtaContable is
  ''' already set; otherwise AltaCuenta_Automatica creates an account under a fixed parent account
  ''' for the client's eClient record. A Nothing result is treated as a clash with an existing
  ''' account number and raised.
  ''' </summary>
  Private Sub DE_CtaContableCliente(ClienteInfo As CLS_ClienteInfo, remoteConexionString As String)
    Try
      ' ClienteInfo must not be Nothing. The early exit means repeated SALDO_DE runs for the same
      ' client skip account creation.
      If ClienteInfo.CveCtaContable.ToString.Trim() <> "" Then
        Exit Sub
      End If
      Dim BookClientId = ClienteInfo.Id()
      Dim cvecta_padre = "1140000000"
      Dim CtaMadre_info As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
      Dim CuentaContableBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL With {.ConnectionString = remoteConexionString}
      ' The parent account is looked up by its fixed key on the remote connection before the new
      ' account is derived from it.
      CtaMadre_info = CuentaContableBAL.GetCuentaInfo(cvecta_padre)

      Dim clientBookName = "eClient"
      ' The variable named clientRazonSocial holds the column name NombreComercial, and
      ' clientNombreComercial holds RazonSocial. They are passed positionally in that order to
      ' AltaCuenta_Automatica, so exchanging them changes which column each parameter reads.
      Dim clientRazonSocial = "NombreComercial"
      Dim clientNombreComercial = "RazonSocial"
      Dim ClienteSAT_CtaContableType = "C"
      ' HelperDataTable is assigned first, so it is already in place on the same BAL instance when
      ' AltaCuenta_Automatica runs.
      CuentaContableBAL.HelperDataTable = CuentaContableBAL.GetCuentasContablesExt("CveCtaContable", "")
      ' The dataset is limited to the single eClient document whose num_doc equals the client's
      ' Id.
      Dim BookClientDataSet = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(clientBookName, String.Format("num_doc>0 and num_doc = {0}", BookClientId))
      Dim newNumeroCuenta = CuentaContableBAL.AltaCuenta_Automatica(BookClientDataSet, CtaMadre_info, BookClientId, clientRazonSocial, clientNombreComercial, ClienteSAT_CtaContableType, "105.01")
      If Not newNumeroCuenta Is Nothing Then
      Else
        Throw New Exception("La Cuenta no fué dada de alta, porque el numero de cuenta asignado automáticamente ya existe para otra cuenta;")
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Makes sure the client holds an electronic-money card. If a card in the TarjetasDineroElectr
  ''' book already has this ClientId, nothing changes; otherwise the first unassigned card (ClientId
  ''' below 1) is given to the client. When no free card exists, the method returns without error
  ''' and the client stays without a card.
  ''' </summary>
  Private Sub DE_TarjetaDineroElectronicoCliente(ClienteInfo As CLS_ClienteInfo, remoteConexionString As String)
    Try
      '------------------- Se inserta el dato del cliente
      Dim tarjetas_dineroElectronico = "TarjetasDineroElectr"
      Dim TarjetasDineroElectrBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book With {.ConnectionString = remoteConexionString}
      Dim TarjetasDineroElectrInfo = TarjetasDineroElectrBAL.GetBook(tarjetas_dineroElectronico)
      Dim query As String = ""
      Dim dtb As DataTable = Nothing

      query = "SELECT * FROM " & TarjetasDineroElectrInfo.HeaderTableName
      ' The client's Id is concatenated into the SQL as a number, and num_doc > 0 excludes
      ' non-positive rows in both queries.
      query += " WHERE ClientId = " & ClienteInfo.Id() & " AND num_doc > 0"
      dtb = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query, remoteConexionString)
      If Not dtb Is Nothing Then
        If dtb.Rows.Count = 0 Then
          '------------------- Se asigna el Cliente, en la primer tarjeta que no tenga cliente ---------------------------
          query = "SELECT TOP 1 num_doc FROM " & TarjetasDineroElectrInfo.HeaderTableName
          ' Without ORDER BY, TOP 1 takes whichever free card the server returns first, not
          ' necessarily the lowest num_doc.
          query += " WHERE ClientId < 1 AND num_doc > 0"
          dtb = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(query, remoteConexionString)
          If Not dtb Is Nothing AndAlso dtb.Rows.Count > 0 Then
            Dim num_doc_tarjeta = 0
            num_doc_tarjeta = dtb.Rows(0)("num_doc")
            query = "UPDATE " & TarjetasDineroElectrInfo.HeaderTableName
            query += " SET ClientId =" & ClienteInfo.Id
            query += " WHERE num_doc =" & num_doc_tarjeta
            ' The update binds the card to the client by num_doc; the affected-row count is not
            ' checked.
            PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(query, remoteConexionString)
          End If
        Else
        End If
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Posts the SALDO_DE credit through ContabilizaPagoCxC: the operation's Subtotal, the client's
  ''' ledger account, and the fixed abono account that the existing comment labels as the clients'
  ''' electronic wallet. The posting has zero commission and is dated on the invoice date. A result
  ''' of 0 or less is raised as an error.
  ''' </summary>
  Private Sub DE_AcreditaSaldoCliente(ClienteInfo As CLS_ClienteInfo, OperacionInfo As CLS_OperacionInfo, remoteConexionString As String)
    Dim CanalId As Integer = 0
    Try
      ' ClienteInfo comes from the last re-fetch in InsertToHub, so CveCtaContable reflects the
      ' account step that ran just before.
      Dim cta_contable As String = ClienteInfo.CveCtaContable
      ' FolioNumber is converted to Integer on assignment, so a non-numeric folio throws here
      ' before anything is posted.
      Dim NumDocumento As Integer = OperacionInfo.FolioNumber
      Dim cta_contable_abono = "1130000001" 'MONEDERO ELECTRONICO DE CLIENTES
      Dim ImportePago As Double = OperacionInfo.Subtotal
      Dim ImporteComision As Double = 0
      ' The Polizas period is set to this date's month and year before posting, so it already
      ' matches fechaPol when ContabilizaPagoCxC runs.
      Dim fechaPol As Date = OperacionInfo.InvoiceDate
      'Valida el cambio de periodo en variables de Polizas
      ValidacionCambiaPeriodo(fechaPol.Month, fechaPol.Year, remoteConexionString)

      Dim ContabilizaBAL As New BusinessLayer.Procesos.CLS_ContabilizaBAL With {.ConnectionString = remoteConexionString}
      ' CanalId is the posting's result: values above 0 mean success, and anything else raises
      ' below.
      CanalId = ContabilizaBAL.ContabilizaPagoCxC(OperacionInfo.UUID, cta_contable, NumDocumento, cta_contable_abono, ImportePago, ImporteComision, fechaPol)
      If CanalId > 0 Then
        'Todo se grabó OK
      Else
        Throw New Exception("La Póliza de Abono de SALDO no fue grabada correctamente;")
      End If
    Catch ex As Exception
      Throw ex
    End Try
  End Sub

  ''' <summary>
  ''' Both Polizas project variables are always overwritten, MesProceso first and then AnioProceso,
  ''' each read, changed and saved separately. Nothing is compared with the current values, so the
  ''' period can move backwards as well as forwards. A failure between the two saves leaves the
  ''' month changed but not the year.
  ''' </summary>
  Private Sub ValidacionCambiaPeriodo(MesProcesoNuevo As Integer, AnioProcesoNuevo As Integer, remoteConexionString As String)
    Dim varBook = "Polizas"
    Dim varHashCode = "Polizas"

    Try
      Dim ProjectVariableBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL With {.ConnectionString = remoteConexionString}
      ' The book name and the hash code are both Polizas; the third argument selects which
      ' variable record is read.
      Dim Objeto_ProjectVariableInfo = ProjectVariableBAL.GetProjectVariable(varBook, varHashCode, "MesProceso")
      Objeto_ProjectVariableInfo.NumeroValue = MesProcesoNuevo
      ProjectVariableBAL.Save(Objeto_ProjectVariableInfo)

      Objeto_ProjectVariableInfo = ProjectVariableBAL.GetProjectVariable(varBook, varHashCode, "AnioProceso")
      Objeto_ProjectVariableInfo.NumeroValue = AnioProcesoNuevo
      ProjectVariableBAL.Save(Objeto_ProjectVariableInfo)
    Catch ex As Exception
      Throw ex
    End Try
  End Sub
#End Region

End Class


End Namespace
