' Keeps a grid of payment complements in step with a list of payments. Two DataTables are used:
' DtComplementos holds one row per complement and DtDocRelacionados one row per related document,
' joined through a shared ID column. CargarTablaComplementos and CargarTablaDocRel must define the
' columns first, because InsertarComplemento and InsertarDoctoRel fill rows by column position.
' When a payment is edited, ActualizaCompDocRel copies it into PagoList, setDoctoRel adds its
' documents under the complement's ID, and ActualizaComplementos writes the payment fields into
' the matching grid row. CargarAyuda opens a lookup over the book's header table, restricted by
' the current user's permissions.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDI.CFD07
Imports LORVAVEX.PROCNASA

Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Declaraciones "
#End Region

    ''' <summary>
    ''' Builds a CLS_TabEstInfo that describes the lookup: the table comes from the book's header
    ''' table, up to six display columns come from the header fields, and there is a filter.
    ''' CLS_PERFORMHELP then runs that lookup against the sender control.
    ''' </summary>
    Private Sub CargarAyuda(ByVal sender As System.Object, ByVal BookName As String, ByVal HeaderFields As CLS_Template_Field_Collection)
        Dim tabHeaderFields As New CLS_Template_Field_Collection
        Dim strFiltroAyuda As String = ""

        Dim HeaderTable As String

        Dim oHelp As CLS_TabEstInfo
        Dim oHelpDetails As CLS_TabEstInfo

        ' bEnableEvents works as a re-entry guard, so events raised while the lookup runs do not
        ' start another one. The Finally block turns it back on even when an exception is thrown.
        If bEnableEvents Then
            Try
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                ' Obtiene información del Libro
                HeaderTable = New CLS_Book().GetBook(BookName).HeaderTableName
                'Define la ayuda
                oHelp = New CLS_TabEstInfo


                ' oHelpDetails refers to the same object as oHelp, so everything set in this With
                ' block is what CLS_PERFORMHELP receives.
                oHelpDetails = oHelp
                With oHelpDetails
                    .Description = "Ayuda de Sucursales"
                    ' Define Tabla
                    .TableName = HeaderTable

                    ' Define Header Fields
                    If Not HeaderFields Is Nothing Then
                        If HeaderFields.Count > 0 Then
                            ' Only the fields returned by getBaseFields are used. i advances only
                            ' for non-null fields, so nulls leave no gaps: if the second field is
                            ' Nothing, the third fills Field2/Header2. Any field after the sixth
                            ' is ignored.
                            tabHeaderFields = CLS_Template_Field_Collection.getBaseFields(HeaderFields)
                            If Not tabHeaderFields Is Nothing Then
                                If tabHeaderFields.Count > 0 Then
                                    Dim i As Integer = 0
                                    For Each oField As CLS_Template_Fields In tabHeaderFields
                                        If Not oField Is Nothing Then
                                            Select Case i
                                                Case 0
                                                    .Field1 = oField.FieldName
                                                    .Header1 = oField.Description
                                                Case 1
                                                    .Field2 = oField.FieldName
                                                    .Header2 = oField.Description
                                                Case 2
                                                    .Field3 = oField.FieldName
                                                    .Header3 = oField.Description
                                                Case 3
                                                    .Field4 = oField.FieldName
                                                    .Header4 = oField.Description
                                                Case 4
                                                    .Field5 = oField.FieldName
                                                    .Header5 = oField.Description
                                                Case 5
                                                    .Field6 = oField.FieldName
                                                    .Header6 = oField.Description
                                            End Select
                                            i = i + 1
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                    'Se obtiene el Predefined Filter
                    strFiltroAyuda = IIf(PredefinedFilter.Trim() <> String.Empty, "(" & PredefinedFilter & ") AND ", "")

                    ' A non-blank PredefinedFilter is wrapped in parentheses and ANDed in front of
                    ' this part. A user who lacks the all-branches permission but has the
                    ' prefacturista permission sees only rows carrying their login. For example, a
                    ' PredefinedFilter of "a=1" gives "(a=1) AND usuario = 'x' and num_doc > 0".
                    ' Single quotes in the login are doubled so the value stays a single literal
                    ' inside the filter.
                    If Not CType(gUsuario, PROCNASA.Classes.CLS_ELEMENTO).Permisos([GLOBAL].eFXPermisos.USUARIO_TODAS_SUCURSALES) _
                       AndAlso CType(gUsuario, Classes.CLS_ELEMENTO).Permisos([GLOBAL].eFXPermisos.USUARIO_ES_PREFACTURISTA) Then
                        strFiltroAyuda &= "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                    Else
                        strFiltroAyuda &= "num_doc > 0"
                    End If

                End With
                'Realiza la ayuda
                Dim oHlpCustomer As CLS_PERFORMHELP = New CLS_PERFORMHELP(sender, oHelp, False, strFiltroAyuda, 0)
                oHlpCustomer.PerformHelp()

                ' After a value has been picked, events are switched on only for the duration of
                ' ProcessTabKey, which moves focus to the next control and lets that control's
                ' handlers run. They are then switched off again until the Finally block restores
                ' them.
                If sender.Text.Trim <> "" Then
                    bEnableEvents = True
                    ProcessTabKey(True)
                    bEnableEvents = False
                End If
                oHelpDetails = Nothing
            Catch ex As Exception
                ' Only the original message, prefixed with the method name, is carried into the
                ' new exception.
                Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' On the first call, when Contador is 0, both tables are added to ds and linked by the "Doc"
    ''' relation from complement ID to document ID. Constraints are off, so document rows do not
    ''' require a matching complement row. Contador then stops later calls from adding the tables
    ''' and relation a second time.
    ''' </summary>
    Private Sub setDoctoRel(ByVal Pago As CLS_Pago, ByVal IdRel As String)
        ''Se evalúa si es la primer relación o no de doctos.
        If Contador = 0 Then
            ds.Tables.Add(DtComplementos)
            ds.Tables.Add(DtDocRelacionados)

            Dim relDoc As New DataRelation("Doc", DtComplementos.Columns("ID"), DtDocRelacionados.Columns("ID"), False)

            ds.Relations.Add(relDoc)

            Contador += 1
        End If


        Dim dr As DataRow()
        ' IdRel goes into the filter expression unquoted, so it has to be text that the expression
        ' can compare as a number.
        dr = DtDocRelacionados.Select(String.Format("ID = {0}", IdRel))

        ''Iteración de doctos relacionados
        If dr IsNot Nothing AndAlso dr.Length > 0 Then
            Dim Insert As Boolean = False
            Dim Doc As New CLS_DoctoRelacionado
            For Each Dr2 In Pago.Documentos
                ' Insert ends up True only if no existing row for this ID has the same
                ' IdDocumento. A match sets False and leaves the loop, and each non-match sets
                ' True. The result is that only payment documents not already listed get added.
                For Each Dr1 As DataRow In dr
                    If Dr1("IdDocumento").ToString().Trim = Dr2.IdDocumento Then
                        Insert = False
                        Exit For
                    Else
                        Insert = True
                        Doc = Dr2
                    End If
                Next

                If Insert = True Then
                    InsertarDoctoRel(Doc, IdRel)


                    ' The tables are renamed so that ds.Tables("Compl") finds the complement
                    ' table. The grid is rebound after every insert.
                    DtComplementos.TableName = "Compl"
                    DtDocRelacionados.TableName = "Doc"

                    GridControlComplementos.DataSource = ds.Tables("Compl")
                End If
            Next
        Else
            ''Iteración de doctos relacionados
            For Each DrDoc In Pago.Documentos
                InsertarDoctoRel(DrDoc, IdRel)


                DtComplementos.TableName = "Compl"
                DtDocRelacionados.TableName = "Doc"

                GridControlComplementos.DataSource = ds.Tables("Compl")
            Next
        End If

        ' Refreshes the grid so it shows rows that were added straight into its bound tables.
        GridControlComplementos.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Defines 19 columns, none of them given a type. InsertarComplemento fills them by index 0 to
    ''' 18, so their order must stay as written.
    ''' </summary>
    Private Sub CargarTablaComplementos()
        DtComplementos.Columns.Add("ID")

        DtComplementos.Columns.Add("Complemento")
        DtComplementos.Columns.Add("CuentaPago")
        DtComplementos.Columns.Add("FormaDePagoP")
        DtComplementos.Columns.Add("MonedaP")
        DtComplementos.Columns.Add("TipoCambioP")
        DtComplementos.Columns.Add("Monto")
        DtComplementos.Columns.Add("NumOperacion")
        DtComplementos.Columns.Add("RfcEmisorCtaOrd")
        DtComplementos.Columns.Add("NomBancoOrdExt")
        DtComplementos.Columns.Add("CtaOrdenante")
        DtComplementos.Columns.Add("RfcEmisorCtaBen")
        DtComplementos.Columns.Add("CtaBeneficiario")
        DtComplementos.Columns.Add("TipoCadPago")
        DtComplementos.Columns.Add("CertPago")
        DtComplementos.Columns.Add("CadPago")
        DtComplementos.Columns.Add("SelloPago")
        DtComplementos.Columns.Add("RFC")
        DtComplementos.Columns.Add("FechaPago")
    End Sub

    Private Sub InsertarComplemento()


        Dim IdActual As Integer = 0
        Dim drComp As DataRow


        ' The new ID is the last row's ID plus one, not the highest ID in the table. With rows 1,
        ' 2 and 3, the new row gets ID 4 and the text "Complemento 4", because + is evaluated
        ' before &. An empty table yields ID 1.
        IdActual = If(DtComplementos IsNot Nothing AndAlso DtComplementos.Rows.Count > 0, DtComplementos.Rows(DtComplementos.Rows.Count - 1).Item("ID"), 0)

        drComp = DtComplementos.NewRow

        drComp(0) = IdActual + 1
        drComp(1) = "Complemento " & IdActual + 1
        drComp(2) = ""
        drComp(3) = ""
        drComp(4) = ""
        ' Positions 5, 6 and 7 (TipoCambioP, Monto, NumOperacion) start as "0". Every other field
        ' starts empty.
        drComp(5) = "0"
        drComp(6) = "0"
        drComp(7) = "0"
        drComp(8) = ""
        drComp(9) = ""
        drComp(10) = ""
        drComp(11) = ""
        drComp(12) = ""
        drComp(13) = ""
        drComp(14) = ""
        drComp(15) = ""
        drComp(16) = ""
        drComp(17) = ""
        drComp(18) = ""
        DtComplementos.Rows.Add(drComp)
    End Sub
    ''' <summary>
    ''' Defines 11 columns, filled by index in InsertarDoctoRel. ID holds the complement ID that the
    ''' "Doc" relation matches on.
    ''' </summary>
    Private Sub CargarTablaDocRel()
        DtDocRelacionados.Columns.Add("ID")
        DtDocRelacionados.Columns.Add("IdDocumento")
        DtDocRelacionados.Columns.Add("Serie")
        DtDocRelacionados.Columns.Add("Folio")
        DtDocRelacionados.Columns.Add("MonedaDR")
        DtDocRelacionados.Columns.Add("TipoCambioDR")
        DtDocRelacionados.Columns.Add("MetodoDePagoDR")
        DtDocRelacionados.Columns.Add("NumParcialidad")
        DtDocRelacionados.Columns.Add("ImpSaldoAnt")
        DtDocRelacionados.Columns.Add("ImpPagado")
        DtDocRelacionados.Columns.Add("ImpSaldoInsoluto")

    End Sub
    Private Sub InsertarDoctoRel(ByVal DoctoRel As CLS_DoctoRelacionado, ByVal idRel As String)
        Dim drDocRel As DataRow
        drDocRel = DtDocRelacionados.NewRow

        With DoctoRel
            drDocRel(0) = idRel
            drDocRel(1) = .IdDocumento
            drDocRel(2) = .Serie
            drDocRel(3) = .Folio
            drDocRel(4) = .MonedaDR
            ' A blank exchange rate is stored as 1.
            drDocRel(5) = If(String.IsNullOrWhiteSpace(.TipoCambioDR), 1, .TipoCambioDR)
            drDocRel(6) = .MetodoDePagoDR
            drDocRel(7) = .NumParcialidad
            drDocRel(8) = .ImpSaldoAnt
            drDocRel(9) = .ImpPagado
            drDocRel(10) = .ImpSaldoInsoluto
        End With

        DtDocRelacionados.Rows.Add(drDocRel)
    End Sub
    ''' <summary>
    ''' Writes a payment's fields into every grid data row whose ID equals the shared ID value. If
    ''' no row matches, nothing changes, and rows with other IDs are left as they are.
    ''' </summary>
    Private Sub ActualizaComplementos(ByVal Pago As CLS_Pago)
        ''Actualización por codigo de los Complementos.
        Dim FocusedRow As Integer = GridViewComplementos.FocusedRowHandle

        ' When InitialPag is set, the target is always complement 1. Otherwise the method stops
        ' when no row has focus (the handle is negative) and Auto is False.
        If InitialPag IsNot Nothing Then
            ID = 1
        ElseIf Not (FocusedRow >= 0 Or Auto = True) Then
            Exit Sub
        End If

        For i As Integer = 0 To GridViewComplementos.DataRowCount - 1
            If GridViewComplementos.GetRowCellValue(i, "ID") = ID Then
                GridViewComplementos.SetRowCellValue(i, "CuentaPago", Pago.CuentaPago)
                GridViewComplementos.SetRowCellValue(i, "FormaDePagoP", Pago.FormaDePagoP)
                GridViewComplementos.SetRowCellValue(i, "MonedaP", Pago.MonedaP)
                ' A blank exchange rate is shown as 1, the same rule InsertarDoctoRel applies to
                ' document rows.
                GridViewComplementos.SetRowCellValue(i, "TipoCambioP", If(String.IsNullOrWhiteSpace(Pago.TipoCambioP), 1, Pago.TipoCambioP))
                GridViewComplementos.SetRowCellValue(i, "Monto", Pago.Monto)
                GridViewComplementos.SetRowCellValue(i, "NumOperacion", Pago.NumOperacion)
                GridViewComplementos.SetRowCellValue(i, "RfcEmisorCtaOrd", Pago.RfcEmisorCtaOrd)
                GridViewComplementos.SetRowCellValue(i, "NomBancoOrdExt", Pago.NomBancoOrdExt)
                GridViewComplementos.SetRowCellValue(i, "CtaOrdenante", Pago.CtaOrdenante)
                GridViewComplementos.SetRowCellValue(i, "RfcEmisorCtaBen", Pago.RfcEmisorCtaBen)
                GridViewComplementos.SetRowCellValue(i, "CtaBeneficiario", Pago.CtaBeneficiario)
                GridViewComplementos.SetRowCellValue(i, "TipoCadPago", Pago.TipoCadPago)
                GridViewComplementos.SetRowCellValue(i, "CertPago", Pago.CertPago)
                GridViewComplementos.SetRowCellValue(i, "CadPago", Pago.CadPago)
                GridViewComplementos.SetRowCellValue(i, "SelloPago", Pago.SelloPago)
                GridViewComplementos.SetRowCellValue(i, "RFC", Pago.RFC)
                GridViewComplementos.SetRowCellValue(i, "FechaPago", Pago.FechaPago)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies each field of Pago into the existing PagoList entry at rwSelected, so that object
    ''' stays in the list. It then updates the grid: document rows under IDSelect first, then the
    ''' complement row itself.
    ''' </summary>
    Private Sub ActualizaCompDocRel(ByVal PagoSeleccioando As CLS_Pago, ByVal Pago As CLS_Pago, ByVal rwSelected As Integer, ByVal IDSelect As Integer)
        PagoList(rwSelected).CadPago = Pago.CadPago
        PagoList(rwSelected).CertPago = Pago.CertPago
        PagoList(rwSelected).ComprobanteBookId = Pago.ComprobanteBookId
        PagoList(rwSelected).ComprobanteId = Pago.ComprobanteId
        PagoList(rwSelected).CtaBeneficiario = Pago.CtaBeneficiario
        PagoList(rwSelected).CtaOrdenante = Pago.CtaOrdenante
        PagoList(rwSelected).CuentaPago = Pago.CuentaPago
        PagoList(rwSelected).FechaPago = Pago.FechaPago
        PagoList(rwSelected).FormaDePagoP = Pago.FormaDePagoP
        PagoList(rwSelected).GranTotalPago = Pago.GranTotalPago
        PagoList(rwSelected).Id = Pago.Id
        PagoList(rwSelected).Impuestos = Pago.Impuestos
        PagoList(rwSelected).IsGenerated = Pago.IsGenerated
        PagoList(rwSelected).MonedaP = Pago.MonedaP
        ' Monto is converted with CDbl before it is stored.
        PagoList(rwSelected).Monto = CDbl(Pago.Monto)
        PagoList(rwSelected).NomBancoOrdExt = Pago.NomBancoOrdExt
        PagoList(rwSelected).NumOperacion = Pago.NumOperacion
        PagoList(rwSelected).OperacionId = Pago.OperacionId
        PagoList(rwSelected).RFC = Pago.RFC
        PagoList(rwSelected).RfcEmisorCtaBen = Pago.RfcEmisorCtaBen
        PagoList(rwSelected).RfcEmisorCtaOrd = Pago.RfcEmisorCtaOrd
        PagoList(rwSelected).SelloPago = Pago.SelloPago
        PagoList(rwSelected).TipoCadPago = Pago.TipoCadPago
        PagoList(rwSelected).TipoCambioP = Pago.TipoCambioP
        PagoList(rwSelected).TotalPropina = Pago.TotalPropina

        PagoList(rwSelected).Documentos.Clear()

        PagoList(rwSelected).Documentos = Pago.Documentos

        ' PagoInfoExtra is indexed the same way as PagoList, so the two stay aligned at
        ' rwSelected.
        PagoInfoExtra(rwSelected) = Extra

        ''Actualiza los Documentos Relacionados.
        setDoctoRel(Pago, IDSelect)

        ''Actualización por codigo de los Complementos.
        ActualizaComplementos(Pago)

    End Sub

End Class
