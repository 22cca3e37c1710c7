' Keeps two in-memory tables behind a master-detail grid of payment complements and their related
' documents, and offers a lookup help for a header field. CargarTablaComplementos and
' CargarTablaDocRel define the columns, and InsertarComplemento adds numbered header rows. On its
' first call setDoctoRel joins both tables in the shared DataSet ds, then adds each payment's
' documents through InsertarDoctoRel and binds the grid. ActualizaCompDocRel copies an edited
' payment into PagoList, then calls setDoctoRel and ActualizaComplementos so the detail rows and
' header cells match it. The insert methods write cells by position, so the column order in the
' Cargar methods is a contract.
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDI40
Imports LORVAVEX.MINETRA.Satelites.Facturak.ComplementoPagos

Imports System.IO.Path
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.WinForms.eBoox
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib
Imports LORVAVEX.MINETRA.Datastore
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Imports DevExpress.XtraGrid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.WinForms.eBook


Partial Public Class xFEC1130011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "CAMPOS PREDEFINIDOS"
#End Region

#Region "EVENTOS"
    ''' <summary>
    ''' Opens the lookup for the control in sender over the header table of the named book. Its
    ''' columns are the first six base fields of HeaderFields, and its filter limits the rows the
    ''' user may pick.
    ''' </summary>
    Private Sub CargarAyuda(sender As Object,
                            BookName As String,
                            HeaderFields As CLS_Template_Field_Collection)

        Dim mFields As New CLS_Template_Field_Collection
        Dim mHelpProperty As MINETRA.WinForms.eBook.CLS_PERFORMHELP
        Dim PredFilter As String = ""
        Dim ExecuteGlobalFilters As Boolean
        Dim TableName As String = ""
        Dim HelpInfo As New MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo

        Dim mBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
        Dim col As Integer

        ' bEnableEvents doubles as a reentrancy guard. It is cleared for the whole lookup so
        ' events fired by the help or by focus changes do nothing, and the Finally block always
        ' sets it back.
        If bEnableEvents Then
            Try
                bEnableEvents = False
                Cursor = Cursors.WaitCursor

                Dim Bk As New CLS_Book
                mBookInfo = Bk.GetBook(BookName)
                TableName = mBookInfo.HeaderTableName
                With HelpInfo
                    .Description = "Ayuda de Sucursales"
                    .TableName = TableName

                    ' The fields fill slots 1 to 6 in collection order. Nothing entries are
                    ' skipped without using a slot. From the seventh field on, col passes 5 and no
                    ' Case matches, so those fields are dropped.
                    If HeaderFields IsNot Nothing AndAlso HeaderFields.Count > 0 Then
                        mFields = CLS_Template_Field_Collection.getBaseFields(HeaderFields)
                        If mFields IsNot Nothing AndAlso mFields.Count > 0 Then
                            col = 0
                            For Each TField As MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Fields In mFields
                                If TField IsNot Nothing Then
                                    Select Case col
                                        Case 0
                                            .Field1 = TField.FieldName
                                            .Header1 = TField.Description
                                        Case 1
                                            .Field2 = TField.FieldName
                                            .Header2 = TField.Description
                                        Case 2
                                            .Field3 = TField.FieldName
                                            .Header3 = TField.Description
                                        Case 3
                                            .Field4 = TField.FieldName
                                            .Header4 = TField.Description
                                        Case 4
                                            .Field5 = TField.FieldName
                                            .Header5 = TField.Description
                                        Case 5
                                            .Field6 = TField.FieldName
                                            .Header6 = TField.Description

                                    End Select
                                    col += 1
                                End If
                            Next
                        End If
                    End If
                    ' A non-blank PredefinedFilter is wrapped in parentheses before AND is added,
                    ' so its own OR clauses cannot bind to the conditions appended below. With
                    ' PredefinedFilter "a=1 OR b=2" and no user restriction, the result is "(a=1
                    ' OR b=2) AND num_doc > 0".
                    PredFilter = IIf(PredefinedFilter.Trim <> String.Empty, "(" & PredefinedFilter & ") AND ", "")

                    ' A user without permission 0 but with permission 8 only sees rows whose
                    ' usuario equals their login. Single quotes in the login are doubled so the
                    ' value stays one SQL string literal, for example O'Neil becomes 'O''Neil'.
                    If gUsuario.Permisos(0) = False AndAlso gUsuario.Permisos(8) Then
                        PredFilter &= "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                    Else
                        PredFilter &= "num_doc > 0"
                    End If

                    ' ExecuteGlobalFilters is never assigned, so the help receives its default
                    ' value False.
                    mHelpProperty = New MINETRA.WinForms.eBook.CLS_PERFORMHELP(sender, HelpInfo, ExecuteGlobalFilters, PredFilter, 0)
                    mHelpProperty.PerformHelp()

                    ' After a value is picked, events are briefly turned back on so that moving to
                    ' the next control runs its normal handlers. The flag is cleared again so the
                    ' Finally block is the one place that finally restores it.
                    If sender.Text.Trim <> "" Then
                        bEnableEvents = True
                        ProcessTabKey(True)
                        bEnableEvents = False

                    End If

                End With
            Catch ex As Exception
                ' The message is prefixed with the method name, but the new exception does not
                ' carry the original one as an inner exception.
                Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
            Finally
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub
#End Region

#Region "METODOS"
    ''' <summary>
    ''' Adds the documents of Pago as detail rows of the complement whose ID is IdRel. Documents
    ''' whose IdDocumento already appears under that ID are skipped.
    ''' </summary>
    Private Sub setDoctoRel(Pago As CLS_Pago, IdRel As String)
        ' A DataTable can belong to only one DataSet, so the tables and the relation are added
        ' just once, and Contador marks that this has happened. The last argument False creates no
        ' constraints, so detail rows do not need an existing master row.
        If Contador = 0 Then
            ds.Tables.Add(DtComplementos)
            ds.Tables.Add(DtDocRelacionados)
            Dim Rel = New DataRelation("Doc", DtComplementos.Columns("ID"), DtDocRelacionados.Columns("ID"), False)
            ds.Relations.Add(Rel)
            Contador += 1
        End If

        ' The filter text inserts IdRel unquoted, while every column is string-typed. The rows
        ' found are the existing detail rows of this complement.
        Dim DtDR As DataRow() = DtDocRelacionados.Select(String.Format("ID = {0}", IdRel))
        Dim Esta As Boolean
        Dim DoctoRel As CLS_DoctoRelacionado

        ' A document is inserted only if it differs from every existing row. Esta turns True on a
        ' mismatch and back to False with an early exit on a match. Example: existing rows A and
        ' B, payment documents A and C. A matches and is skipped. C differs from both and is
        ' inserted.
        If DtDR IsNot Nothing AndAlso DtDR.Length > 0 Then
            Esta = False
            DoctoRel = New CLS_DoctoRelacionado
            For Each Doc In Pago.Documentos
                For Each DoctoRow As DataRow In DtDR
                    If DoctoRow("IdDocumento").ToString.Trim = Doc.IdDocumento Then
                        Esta = False
                        Exit For
                    Else
                        Esta = True
                        DoctoRel = Doc
                    End If
                Next

                If Esta Then
                    Me.InsertarDoctoRel(DoctoRel, IdRel)
                    ' The tables are renamed before the grid is bound because the binding looks
                    ' the master table up by the name "Compl".
                    DtComplementos.TableName = "Compl"
                    DtDocRelacionados.TableName = "Doc"
                    Me.GridControlComplementos.DataSource = ds.Tables("Compl")
                End If
            Next

        Else

            ' No rows exist yet for this ID, so every document is added. If Pago.Documentos is
            ' empty, the DataSource is left as it was and only the refresh runs.
            For Each Doc In Pago.Documentos
                Me.InsertarDoctoRel(Doc, IdRel)
                DtComplementos.TableName = "Compl"
                DtDocRelacionados.TableName = "Doc"
                Me.GridControlComplementos.DataSource = ds.Tables("Compl")
            Next
        End If

        GridControlComplementos.RefreshDataSource()
    End Sub
    ''' <summary>
    ''' Columns.Add with only a name creates String columns, so IDs and amounts are stored as text.
    ''' InsertarComplemento fills cells 0 to 18 in exactly this order.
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
    ''' <summary>
    ''' The new ID is the last row's ID plus one, not the highest ID in the table. With rows 1, 2
    ''' and 3 present, the new row gets ID 4 and the label "Complemento 4". An empty table starts at
    ''' 1.
    ''' </summary>
    Private Sub InsertarComplemento()
        Dim DrComplemento As DataRow
        Dim ultimo As Integer

        If DtComplementos IsNot Nothing AndAlso DtComplementos.Rows.Count > 0 Then
            ultimo = DtComplementos.Rows(DtComplementos.Rows.Count - 1)("ID")
        Else
            ultimo = 0
        End If

        DrComplemento = DtComplementos.NewRow()
        DrComplemento(0) = ultimo + 1
        DrComplemento(1) = "Complemento " & ultimo + 1
        DrComplemento(2) = ""
        DrComplemento(3) = ""
        DrComplemento(4) = ""
        ' TipoCambioP, Monto and NumOperacion start as "0", and every other column starts empty.
        DrComplemento(5) = "0"
        DrComplemento(6) = "0"
        DrComplemento(7) = "0"
        DrComplemento(8) = ""
        DrComplemento(9) = ""
        DrComplemento(10) = ""
        DrComplemento(11) = ""
        DrComplemento(12) = ""
        DrComplemento(13) = ""
        DrComplemento(14) = ""
        DrComplemento(15) = ""
        DrComplemento(16) = ""
        DrComplemento(17) = ""
        DrComplemento(18) = ""

        DtComplementos.Rows.Add(DrComplemento)
    End Sub
    ''' <summary>
    ''' Column order matches the positional writes in InsertarDoctoRel. ID holds the owning
    ''' complement's ID, and the relation in setDoctoRel joins on it.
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
    Private Sub InsertarDoctoRel(DoctoRel As CLS_DoctoRelacionado, idRel As String)
        Dim DrDoctoRel As DataRow

        DrDoctoRel = DtDocRelacionados.NewRow()
        With DoctoRel
            DrDoctoRel(0) = idRel
            DrDoctoRel(1) = .IdDocumento
            DrDoctoRel(2) = .Serie
            DrDoctoRel(3) = .Folio
            DrDoctoRel(4) = .MonedaDR
            ' A blank exchange rate is stored as 1, so a document with no rate is treated at
            ' parity. The same default is applied to TipoCambioP in ActualizaComplementos.
            DrDoctoRel(5) = If(String.IsNullOrWhiteSpace(.TipoCambioDR), 1, .TipoCambioDR)
            DrDoctoRel(6) = .MetodoDePagoDR
            DrDoctoRel(7) = .NumParcialidad
            DrDoctoRel(8) = .ImpSaldoAnt
            DrDoctoRel(9) = .ImpPagado
            DrDoctoRel(10) = .ImpSaldoInsoluto
        End With
        DtDocRelacionados.Rows.Add(DrDoctoRel)
    End Sub
    ''' <summary>
    ''' Writes the fields of Pago into the grid row(s) whose ID equals the member ID, going through
    ''' the view so the bound DataTable changes as well.
    ''' </summary>
    Private Sub ActualizaComplementos(Pago As CLS_Pago)

        Dim rwSelected As Integer = GridViewComplementos.FocusedRowHandle
        ' When InitialPag is set, the target is forced to ID 1. Otherwise the update needs a
        ' focused data row (handle >= 0) or Auto, and returns without changes if neither holds.
        If InitialPag IsNot Nothing Then
            ID = 1
        Else
            If rwSelected >= 0 Or Auto Then
            Else
                Exit Sub
            End If
        End If

        ' Data-row handles run from 0 to DataRowCount - 1. Every row with a matching ID is
        ' updated, not only the first one.
        For i = 0 To GridViewComplementos.DataRowCount - 1
            If GridViewComplementos.GetRowCellValue(i, "ID") = ID Then

                With Pago
                    GridViewComplementos.SetRowCellValue(i, "CuentaPago", .CuentaPago)
                    GridViewComplementos.SetRowCellValue(i, "FormaDePagoP", .FormaDePagoP)
                    GridViewComplementos.SetRowCellValue(i, "MonedaP", .MonedaP)
                    GridViewComplementos.SetRowCellValue(i, "TipoCambioP", If(String.IsNullOrWhiteSpace(.TipoCambioP), 1, .TipoCambioP))
                    GridViewComplementos.SetRowCellValue(i, "Monto", .Monto)
                    GridViewComplementos.SetRowCellValue(i, "NumOperacion", .NumOperacion)
                    GridViewComplementos.SetRowCellValue(i, "RfcEmisorCtaOrd", .RfcEmisorCtaOrd)
                    GridViewComplementos.SetRowCellValue(i, "NomBancoOrdExt", .NomBancoOrdExt)
                    GridViewComplementos.SetRowCellValue(i, "CtaOrdenante", .CtaOrdenante)
                    GridViewComplementos.SetRowCellValue(i, "RfcEmisorCtaBen", .RfcEmisorCtaBen)
                    GridViewComplementos.SetRowCellValue(i, "CtaBeneficiario", .CtaBeneficiario)
                    GridViewComplementos.SetRowCellValue(i, "TipoCadPago", .TipoCadPago)
                    GridViewComplementos.SetRowCellValue(i, "CertPago", .CertPago)
                    GridViewComplementos.SetRowCellValue(i, "CadPago", .CadPago)
                    GridViewComplementos.SetRowCellValue(i, "SelloPago", .SelloPago)
                    GridViewComplementos.SetRowCellValue(i, "RFC", .RFC)
                    GridViewComplementos.SetRowCellValue(i, "FechaPago", .FechaPago)
                End With
            End If
        Next

    End Sub
    ''' <summary>
    ''' Overwrites the PagoList entry at rwSelected property by property, so the existing object is
    ''' updated and not replaced. It then refreshes the detail rows and the header row for the
    ''' complement IDSelect.
    ''' </summary>
    Private Sub ActualizaCompDocRel(PagoSeleccioando As CLS_Pago, Pago As CLS_Pago, rwSelected As Integer, IDSelect As Integer)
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
        ' The old Documentos list is cleared before its reference is replaced with the list from
        ' Pago.
        PagoList(rwSelected).Documentos.Clear()
        PagoList(rwSelected).Documentos = Pago.Documentos
        PagoInfoExtra(rwSelected) = Extra

        ' setDoctoRel runs first because, on a first call, it attaches the tables to ds and binds
        ' the grid. ActualizaComplementos then writes through that bound grid view.
        Call Me.setDoctoRel(Pago, IDSelect)
        Me.ActualizaComplementos(Pago)

    End Sub
#End Region

End Class
