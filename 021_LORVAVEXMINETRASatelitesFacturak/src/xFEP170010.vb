' Rebuilds the stored payment records of one month from the electronic invoices issued in it. The
' user picks a year and a Spanish month name. The click handler fetches that period's invoices,
' deletes their earlier payment records inside one transaction and passes the table to GetXML,
' which calls SavePagos for each invoice XML. SavePagos reads the XML into a DataSet and inserts
' one record per Pago element and one per related DoctoRelacionado element, linked by the key
' Insert2 returns. The commit happens only after every invoice succeeds; otherwise the handler's
' Finally rolls the work back, and BookName and ConnectionString carry the state SavePagos reads.
#Region " Imports "

Imports Minetra.Procnasa.AddIn

Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraVerticalGrid.Rows
Imports DevExpress.XtraSplashScreen

Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Imports System.Drawing

Imports System.Xml
Imports System.IO

#End Region

Public Class xFEP170010

    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Holds the invoices fetched by the last valid click; it is replaced on each run and passed to
    ''' getOperationId and GetXML.
    ''' </summary>
    Dim dtComprobantes As DataTable

    ''' <summary>
    ''' The click handler appends the year and a two-digit month to this prefix, so March 2024 gives
    ''' eFact_Cfds202403.
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Cfds"
    ''' <summary>
    ''' Empty until the first valid click; SavePagos looks up the book id and stamps the invoice id
    ''' and book id on a payment only while this is non-empty.
    ''' </summary>
    Private BookName As String = ""

#Region " Constructors "
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Load sets this only when the global config and its system connection string both exist,
    ''' otherwise it stays Nothing; SavePagos hands it to the payments layer and to the book lookup.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me._ConnectionString
        End Get
        Set(ByVal Value As String)
            Me._ConnectionString = Value
        End Set
    End Property
    Private _ConnectionString As String

#End Region

#Region "Form Events"

    ''' <summary>
    ''' The body runs once, because bStart is cleared on first entry, and bEnableEvents stays false
    ''' meanwhile so handlers that check it ignore the year and month values set here.
    ''' </summary>
    Private Sub xFEP170010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                ' Mostrar nombre de la pantalla en la barra de estado
                FormNameBarStaticItem.Caption = Name

                Try

                    If LORVAVEX.PROCNASA.[GLOBAL].CONFIG IsNot Nothing Then
                        If Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then
                            Me.ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
                        End If
                    End If
                    ' Defaults the period to the current year and month.
                    Me.YearSpinEdit.Value = Now.Year
                    ' The month name is taken from a Spanish culture so that GetMesNumber, which
                    ' knows only Spanish names, matches it under any regional setting.
                    MonthComboBoxEdit.Text = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month)

                Catch ex As Exception
                    ' An error only shows its message; Finally still restores the flag and the
                    ' cursor.
                    MessageBox.Show(ex.Message)
                Finally
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub GenerarRelacionPagosSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerarRelacionPagosSimpleButton.Click
        ' While the flag is false a click does nothing, so a click raised during a run cannot
        ' start a second one.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            ' Declared outside Try so Finally can roll back whatever transaction was opened.
            Dim chkconns As LORVAVEX.PROCNASA.Clases.CLS_CHKConnections = Nothing
            Try
                Dim ComprobanteBAL As BusinessLayer.CLS_ComprobanteBAL = New BusinessLayer.CLS_ComprobanteBAL
                Dim Year As Integer = Convert.ToInt32(Me.YearSpinEdit.Value)
                Dim Month As Integer = GetMesNumber(Me.MonthComboBoxEdit.Text)
                ' Years up to 2008 stop the run before any data is read or deleted.
                If Year <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                ' GetMesNumber returns 0 for any text that is not a month name it knows, which
                ' ends the run here.
                If Month <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                ' Format with "0#" pads only the month: year 2024 stays "2024", and month 3
                ' becomes "03".
                BookName = String.Concat(m_BookNamePrefix, Format(Year, "0#"), Format(Month, "0#"))


                ' Each returned row must carry CFDXML, OperationID, NUM_DOC and ReceptorRFC, which
                ' GetXML reads.
                dtComprobantes = ComprobanteBAL.GetComprobantesEmitidosTableOperationType(Year, Month)

                ' With no invoices for the period nothing is deleted and no transaction is opened.
                If dtComprobantes.Rows.Count > 0 Then
                    ' Comma-separated ids of the fetched invoices, passed with the period to
                    ' DeleteComprobantes.
                    Dim List As String = getOperationId(dtComprobantes)
                    ' Deletion and rebuild share one transaction, which GetXML commits only when every
                    ' invoice was saved, so an invoice whose XML fails to parse keeps its earlier records.
                    chkconns = New LORVAVEX.PROCNASA.Clases.CLS_CHKConnections
                    chkconns.StartConnectionsAndTransactions()
                    ' GetXML commits through this same shared property, so it must be set before
                    ' GetXML runs.
                    LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = chkconns
                    ComprobanteBAL.DeleteComprobantes(Year, Month, List)
                    GetXML(dtComprobantes)
                Else
                    MessageBox.Show(String.Format("No se encontro informació para el año: {0} mes: {1}", Year, Month), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ' Rolls back what GetXML did not commit; after the commit it does nothing.
                If chkconns IsNot Nothing Then chkconns.CloseWithRollBack()
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows a wait form with a running counter and calls SavePagos for each invoice in table
    ''' order. Its Catch shows the error and does not rethrow, so the rollback is left to the
    ''' caller's Finally. No value is returned, and the caller does not use one.
    ''' </summary>
    Private Function GetXML(comprobantes As DataTable)
        Dim ProgresBar As SplashScreenManager = New SplashScreenManager(Me, GetType(WaitForm1), False, False)
        ' One-based position shown in the counter: with 3 rows the wait form reads 1 de 3..., then
        ' 2 de 3..., then 3 de 3....
        Dim count As Integer = 1
        ' Set only after the commit, so the success message appears only when every invoice was
        ' saved.
        Dim completed As Boolean = False
        Try
            SetProgramMessage("Procesando Información..")
            ProgresBar.ShowWaitForm()

            For Each dr As DataRow In comprobantes.Rows
                ' CType throws on a DBNull in any of these four columns, which ends the loop for
                ' the whole period.
                Dim XML As String = CType(dr("CFDXML"), String)
                Dim OperationiId As String = CType(dr("OperationID"), String)
                Dim ComprobanteId As String = CType(dr("NUM_DOC"), String)
                Dim RFC As String = CType(dr("ReceptorRFC"), String)
                ProgresBar.SetWaitFormCaption("Relación de pagos")
                ProgresBar.SetWaitFormDescription(String.Format("{0} de {1}...", count, comprobantes.Rows.Count))
                ' An error in SavePagos stops the loop, and nothing of the period is committed.
                SavePagos(XML, OperationiId, ComprobanteId, RFC)
                count += 1
            Next
            ' An exception raised before this line leaves the transaction uncommitted for the
            ' caller to roll back.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections.CloseWithCommit()
            completed = True
        Catch ex As Exception
            MessageBox.Show(String.Format("GetXML: {0}", ex.Message))
        Finally
            ' The wait form is closed in every case, before the success message is shown.
            ProgresBar.CloseWaitForm()
            If completed Then
                MessageBox.Show(String.Format("Relación de pagos de {0} {1} finalizado correctamente.", MonthComboBoxEdit.Text, YearSpinEdit.Value), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            SetProgramMessage("")
        End Try
    End Function

    ''' <summary>
    ''' Converts one invoice's XML into payment rows. ReadXml turns each repeated element into a
    ''' table named after it, with the attributes as columns, so Pago and DoctoRelacionado become
    ''' tables of those names. Any failure is rethrown with a SavePagos prefix, and the original is
    ''' kept as the inner exception.
    ''' </summary>
    Private Function SavePagos(ByVal XML As String, ByVal OperationId As String, ByVal ComprobanteID As String, ByVal RFC As String)
        Try
            ' One pago and one docto object are filled and inserted again for each row, so each
            ' insert sends the current field values of the shared object.
            Dim pagosBAL As CLS_ComplementosPagosBAL = New CLS_ComplementosPagosBAL() With {.ConnectionString = Me.ConnectionString}
            Dim OperacionID As Integer = 0
            Dim lpagos As List(Of CLS_Pago) = New List(Of CLS_Pago)
            Dim pago As CLS_Pago = New CLS_Pago()
            Dim docto As CLS_DoctoRelacionado = New CLS_DoctoRelacionado
            Dim strReader As StringReader = New StringReader(XML)
            Dim ds As New DataSet
            ' DTDs are prohibited and no resolver is set, so parsing reads only the given string;
            ' text that is not well-formed XML throws here and ends the period's run.
            ds.ReadXml(XmlReader.Create(strReader, New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}))
            Dim Book As eBOOK.DataLayer.CLS_Conf_Bloq
            Dim BookID As Integer

            If ds IsNot Nothing Then
                ' An XML with no Pago element inserts nothing and returns without error.
                If ds.Tables.Contains("Pago") Then
                    If ds.Tables("Pago").Rows.Count > 0 Then
                        For Each dr As DataRow In ds.Tables("Pago").Rows

                            ' Each column check covers an optional attribute: when no Pago element
                            ' has it, the column is absent and the field is left as it was.
                            If ds.Tables("Pago").Columns.Contains("FechaPago").ToString Then
                                pago.FechaPago = dr("FechaPago").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                                pago.FormaDePagoP = dr("FormaDePagoP").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("MonedaP").ToString Then
                                pago.MonedaP = dr("MonedaP").ToString
                            End If

                            ' Reads FormaDePagoP again and stores 0 when it is empty, replacing
                            ' the value assigned a few lines above.
                            If ds.Tables("Pago").Columns.Contains("FormaDePagoP").ToString Then
                                pago.FormaDePagoP = IIf(dr("FormaDePagoP").ToString = "", 0, dr("FormaDePagoP").ToString)
                            End If

                            If ds.Tables("Pago").Columns.Contains("Monto").ToString Then
                                ' An empty Monto is stored as 0.
                                pago.Monto = IIf(dr("Monto").ToString = "", 0, dr("Monto").ToString)
                            End If

                            If ds.Tables("Pago").Columns.Contains("NumOperacion").ToString Then
                                pago.NumOperacion = dr("NumOperacion").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("RfcEmisorCtaOrd").ToString Then
                                pago.RfcEmisorCtaOrd = dr("RfcEmisorCtaOrd").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("NomBancoOrdExt").ToString Then
                                pago.NomBancoOrdExt = dr("NomBancoOrdExt").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("CtaOrdenante").ToString Then
                                pago.CtaOrdenante = dr("CtaOrdenante").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("RfcEmisorCtaBen").ToString Then
                                pago.RfcEmisorCtaBen = dr("RfcEmisorCtaBen").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("CtaBeneficiario").ToString Then
                                pago.CtaBeneficiario = dr("CtaBeneficiario").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("TipoCadPago").ToString Then
                                pago.TipoCadPago = dr("TipoCadPago").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("CertPago").ToString Then
                                pago.CertPago = dr("CertPago").ToString
                            End If

                            If ds.Tables("Pago").Columns.Contains("CadPago").ToString Then
                                pago.CadPago = dr("CadPago").ToString
                            End If

                            ' The invoice's operation id and receiver RFC are copied onto every
                            ' payment of that invoice.
                            pago.OperacionId = OperationId
                            pago.RFC = RFC
                            ' The click handler sets BookName before GetXML runs, and the book id
                            ' is looked up again for each payment row.
                            If BookName <> "" Then
                                Book = New eBOOK.DataLayer.CLS_Conf_Bloq() With {.ConnectionString = Me.ConnectionString}
                                BookID = Book.GetBookId(BookName)
                                pago.ComprobanteId = ComprobanteID
                                pago.ComprobanteBookId = BookID
                            End If
                            'Insertar Pago
                            OperacionID = pagosBAL.Insert2(pago, True)

                            ' Each payment row scans all DoctoRelacionado rows and keeps those
                            ' whose Pago_Id equals its own. ReadXml creates that column to link
                            ' nested elements to their parent element. With two payments holding
                            ' one document each, the first pass inserts only the document whose
                            ' Pago_Id matches the first payment.
                            If ds.Tables.Contains("DoctoRelacionado") Then

                                If ds.Tables("DoctoRelacionado").Rows.Count > 0 Then


                                    For Each _dr As DataRow In ds.Tables("DoctoRelacionado").Rows

                                        If _dr("Pago_Id").ToString = dr("Pago_Id").ToString Then

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("IdDocumento").ToString Then
                                                docto.IdDocumento = _dr("IdDocumento").ToString
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("Serie").ToString Then
                                                docto.Serie = _dr("Serie").ToString
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("Folio").ToString Then
                                                docto.Folio = _dr("Folio").ToString
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("MonedaDR").ToString Then
                                                docto.MonedaDR = _dr("MonedaDR").ToString
                                            End If

                                            ' When the TipoCambioDR column exists, the assignment
                                            ' below replaces this "1" with the row's value; a row
                                            ' without that attribute keeps 1 for MXN, else gets 0.
                                            If docto.MonedaDR.Equals("MXN") Then
                                                docto.TipoCambioDR = "1"
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("TipoCambioDR").ToString Then
                                                docto.TipoCambioDR = IIf(_dr("TipoCambioDR").ToString = "", IIf(docto.MonedaDR.Equals("MXN"), "1", 0), _dr("TipoCambioDR"))

                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("MetodoDePagoDR").ToString Then
                                                docto.MetodoDePagoDR = _dr("MetodoDePagoDR").ToString
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("NumParcialidad").ToString Then
                                                docto.NumParcialidad = _dr("NumParcialidad").ToString
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoAnt").ToString Then
                                                ' Empty balance and paid amounts, here and in the
                                                ' two checks below, are stored as 0.
                                                docto.ImpSaldoAnt = IIf(_dr("ImpSaldoAnt").ToString = "", 0, _dr("ImpSaldoAnt").ToString)

                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpPagado").ToString Then
                                                docto.ImpPagado = IIf(_dr("ImpPagado").ToString = "", 0, _dr("ImpPagado").ToString)
                                            End If

                                            If ds.Tables("DoctoRelacionado").Columns.Contains("ImpSaldoInsoluto").ToString Then
                                                docto.ImpSaldoInsoluto = IIf(_dr("ImpSaldoInsoluto").ToString = "", 0, _dr("ImpSaldoInsoluto").ToString)
                                            End If

                                            ' Links the document to the payment just inserted,
                                            ' through the key Insert2 returned.
                                            docto.OperacionId = OperacionID
                                            pagosBAL.Insert3(docto, True)
                                        Else
                                            Continue For

                                        End If

                                    Next
                                End If
                            End If
                        Next
                    End If

                End If
            End If

        Catch ex As Exception
            ' The prefix lets GetXML's message name this method, and the inner exception keeps the
            ' original error.
            Throw New Exception(String.Format("SavePagos: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Joins every row's OperationId with a comma and a space, so ids 15 and 22 give "15, 22". The
    ''' click handler calls it only with at least one row. On an error, such as a DBNull id, it
    ''' shows a message and returns Nothing, and the caller carries on with that value.
    ''' </summary>
    Private Function getOperationId(ByVal Comprobantes As DataTable) As String
        Try
            Dim OperationList(Comprobantes.Rows.Count - 1) As String

            Dim count As Integer = 0
            ' Load Operation Id's
            For Each dr As DataRow In Comprobantes.Rows
                OperationList(count) = CType(dr("OperationId"), String)
                count += 1
            Next
            Return Join(OperationList, ", ")
        Catch ex As Exception
            MessageBox.Show(String.Format("getOperationId: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lowercases the name and maps it to 1 through 12. Besides the Spanish names, only "february"
    ''' is accepted. Any other text, including an empty combo, returns 0.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower()
            Case "enero" : Return 1
            Case "febrero", "february" : Return 2
            Case "marzo" : Return 3
            Case "abril" : Return 4
            Case "mayo" : Return 5
            Case "junio" : Return 6
            Case "julio" : Return 7
            Case "agosto" : Return 8
            Case "septiembre" : Return 9
            Case "octubre" : Return 10
            Case "noviembre" : Return 11
            Case "diciembre" : Return 12
            Case Else : Return 0
        End Select
    End Function

    ''' <summary>
    ''' Only closes the form; data is written by the generate button alone.
    ''' </summary>
    Private Sub GuardarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Me.Close()
    End Sub

#End Region

End Class
