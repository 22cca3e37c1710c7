' Holds the configuration helpers of the form: each Perform...ConfigForm method prepares a
' settings record or book and opens a modal editor on it, and the check-box handlers switch
' printer and mail fields on or off. The two connection helpers load a stored record, keyed by a
' program name and the section "ImportInvoices", into the shared ImportProcessConn field. If none
' is stored they build a default record, then hand it to the xEBC740011 dialog. The book helpers
' first verify the book structure for their interface, then open xEBC110014 on the book id found
' by name. The Perform helpers and the button handler catch their own exceptions and show them in
' a message box instead of passing them on.
Partial Public Class xFEC640010
    Inherits MINETRA.WinForms.MinetraGeneralXtraForm

#Region " Declaraciones "

#End Region

#Region " Init Form Components "

    Private Sub InitTabPagesControls()
        Try
            ' Shows each tab page of GeneralXtraTabControl in turn. An exception on one page ends
            ' the loop, so later pages are skipped and the error is reported by message box.
            For Each tab As DevExpress.XtraTab.XtraTabPage In GeneralXtraTabControl.TabPages
                tab.Show()
            Next
        Catch ex As Exception
            MessageBox.Show($"InitTabPagesControls: {ex.Message}")
        End Try
    End Sub

#End Region

#Region " Setup Form Options "

    ''' <summary>
    ''' Returns True when the shared SQL helper returns without throwing, and False after any
    ''' exception. The exception is reported with a fixed message about user permissions rather than
    ''' the exception text.
    ''' </summary>
    Private Function CreateDatabase(ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal Database As String) As Boolean
        Try
            CoreFoundation.Common.BusinessLayer.CLS_SQL.CreateDatabase(Server, UserName, Password, Database)
            Return True
        Catch ex As Exception
            MessageBox.Show("No fue posible crear la base de datos. Verifique los permisos otorgados al usuarios especificado.")
        End Try
        Return False
    End Function

    Private Sub PerformSAPConnectionConfigForm()
        Try
            Dim imp As New CoreFoundation.eBOOK.BusinessLayer.InternalBooks.CLS_DatabaseConnection
            ' The lookup result replaces whatever ImportProcessConn held before, so the SAPB1
            ' record becomes the value seen by any other code reading that field.
            ImportProcessConn = imp.GetEntityObject("SAPB1", "ImportInvoices")

            ' When nothing is stored yet, a fresh record is built with the same program and
            ' section keys and the AdminPaq_SQLSERVER database type, so the dialog always receives
            ' a non-null record.
            If ImportProcessConn Is Nothing Then
                ImportProcessConn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo()
                ImportProcessConn.ProgramName = "SAPB1"
                ImportProcessConn.ProgramSectionName = "ImportInvoices"
                ImportProcessConn.DatabaseType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.eDatabaseType.AdminPaq_SQLSERVER
            End If

            ' The dialog receives the record through ConnectionInfo with its general info group
            ' hidden. ShowDialog blocks until it closes, and Using then disposes the form; nothing
            ' in this method writes the record back afterwards.
            Using frm As New WinForms.eBook.Forms.xEBC740011
                With frm
                    .ConnectionInfo = ImportProcessConn
                    .ShowGeneralInfoGroup = False
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"PerformSAPConnectionConfigForm: {ex.Message}")
        End Try
    End Sub

    Private Sub PerformTacticaConnectionConfigForm()
        Try
            Dim imp As New CoreFoundation.eBOOK.BusinessLayer.InternalBooks.CLS_DatabaseConnection
            ' Same flow as the SAPB1 helper but keyed by "Tactica". A missing record is again
            ' defaulted with the AdminPaq_SQLSERVER database type.
            ImportProcessConn = imp.GetEntityObject("Tactica", "ImportInvoices")

            If ImportProcessConn Is Nothing Then
                ImportProcessConn = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo()
                ImportProcessConn.ProgramName = "Tactica"
                ImportProcessConn.ProgramSectionName = "ImportInvoices"
                ImportProcessConn.DatabaseType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo.eDatabaseType.AdminPaq_SQLSERVER
            End If

            Using frm As New WinForms.eBook.Forms.xEBC740011
                With frm
                    .ConnectionInfo = ImportProcessConn
                    .ShowGeneralInfoGroup = False
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"PerformTacticaConnectionConfigForm: {ex.Message}")
        End Try
    End Sub

    Private Sub PerformXMLQRConfigForm()
        Try
            Dim XMLQRBAL As New BusinessLayer.Interfaces.CLS_XMLQRBAL
            Dim eBook As New eBooK.BusinessLayer.CLS_Book
            Dim bStructChanged As Boolean
            ' VerifyBookStruct runs before GetId so that the lookup of the "XMLQRCfg" book by name
            ' works against a structure already checked against GetBookStructure for this
            ' assembly.
            eBook.VerifyBookStruct(Facturak.BusinessLayer.Interfaces.CLS_XMLQRBAL.GetBookStructure(My.Resources.AssemblyName), bStructChanged)
            Using frm As New WinForms.eBook.xEBC110014
                With frm
                    .BookId = eBook.GetId("XMLQRCfg")
                    ' The editor is pinned to the single document id returned by
                    ' CLS_XMLQRBAL.GetDocumentId, with OnlyOneDocument set to True.
                    .DocumentNumber = XMLQRBAL.GetDocumentId()
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"PerformXMLQRConfigForm: {ex.Message}")
        End Try
    End Sub

    Private Sub PerformBrararaConfigForm()
        Try
            Dim BrararaBAL As New BusinessLayer.Interfaces.CLS_InterfaseBrararaBAL
            Dim eBook As New eBooK.BusinessLayer.CLS_Book
            Dim bStructChanged As Boolean
            ' Same verify-then-open order as the XMLQR helper, using the structure defined by
            ' CLS_InterfaseBrararaBAL.
            eBook.VerifyBookStruct(Facturak.BusinessLayer.Interfaces.CLS_InterfaseBrararaBAL.GetBookStructure(My.Resources.AssemblyName), bStructChanged)
            Using frm As New WinForms.eBook.xEBC110014
                With frm
                    ' Unlike the other book helpers, no DocumentNumber or OnlyOneDocument value is
                    ' set, so the editor is opened on the "InterfaseBrararaCfg" book id alone.
                    .BookId = eBook.GetId("InterfaseBrararaCfg")
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"PerformBrararaConfigForm: {ex.Message}")
        End Try
    End Sub

    Private Sub PerformAdminPaqConfigForm()
        Try
            Dim AdminPaqBAL As New BusinessLayer.Interfaces.CLS_InterfazAdminPaqBAL
            Dim eBook As New eBooK.BusinessLayer.CLS_Book
            Dim bStructChanged As Boolean
            eBook.VerifyBookStruct(Facturak.BusinessLayer.Interfaces.CLS_InterfazAdminPaqBAL.GetBookStructure(My.Resources.AssemblyName), bStructChanged)
            Using frm As New WinForms.eBook.xEBC110014
                With frm
                    .BookId = eBook.GetId("AdminPaqDBFCfg")
                    ' The document number comes from CLS_InterfazAdminPaqBAL.GetDocumentId, and
                    ' the editor is restricted to that one document.
                    .DocumentNumber = AdminPaqBAL.GetDocumentId()
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"PerformAdminPaqConfigForm: {ex.Message}")
        End Try
    End Sub

    Private Sub PerformDradaLinConfigForm()
        Try
            ' The variable named AdminPaqBAL here holds a CLS_InterfazDradaLinBAL instance; its
            ' GetDocumentId supplies the document number below.
            Dim AdminPaqBAL As New BusinessLayer.Interfaces.CLS_InterfazDradaLinBAL
            Dim eBook As New eBooK.BusinessLayer.CLS_Book
            Dim bStructChanged As Boolean
            eBook.VerifyBookStruct(Facturak.BusinessLayer.Interfaces.CLS_InterfazDradaLinBAL.GetBookStructure(My.Resources.AssemblyName), bStructChanged)
            Using frm As New WinForms.eBook.xEBC110014
                With frm
                    .BookId = eBook.GetId("InterfazDradaLinCfg")
                    .DocumentNumber = AdminPaqBAL.GetDocumentId()
                    .OnlyOneDocument = True
                    .WindowState = FormWindowState.Normal
                    .ShowDialog()
                End With
            End Using
        Catch ex As Exception
            MessageBox.Show($"PerformDradaLinConfigForm: {ex.Message}")
        End Try
    End Sub

    Private Sub PerformFacturakToFenrero_ConfigForm()
        Try

        Catch ex As Exception
            MessageBox.Show($"PerformFacturakToFenrero_ConfigForm: {ex.Message}")
        End Try
    End Sub

#End Region

#Region " Control Events "

    Private Sub FeedBackProcessSimpleButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FeedBackProcessSimpleButton1.Click
        ' bEnableEvents works as a re-entrancy guard. It is cleared while the handler runs and
        ' restored in Finally, so a click arriving during the work is ignored and an exception
        ' cannot leave events disabled.
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Dim istance As Integer
                istance = FeedBackProcessComboBoxEdit.SelectedIndex
                ' Only index 2 of FeedBackProcessComboBoxEdit opens a form. With no selection,
                ' SelectedIndex is -1 and, like every other index, falls to Case Else.
                Select Case istance
                    Case 2
                        PerformFacturakToFenrero_ConfigForm()
                    Case Else

                End Select
            Catch ex As Exception
                MessageBox.Show($"FeedBackProcessSimpleButton1_Click: {ex.Message}")
            Finally
                ' Runs whether or not the branch threw: clears the program message, re-enables
                ' events and restores the cursor.
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

#End Region

#Region " Extra Code "

    Private Sub AutomaticSendToPrinterFacturaCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticSendToPrinterFacturaCheckEdit.CheckedChanged

        ' Only the Checked state enables the invoice printer name and copies fields; Unchecked and
        ' Indeterminate both disable them.
        If AutomaticSendToPrinterFacturaCheckEdit.CheckState = CheckState.Checked Then
            PrinterNameFacturaTextEdit.Enabled = True
            NumberOfCopiesFacturaSpinEdit.Enabled = True
        Else
            PrinterNameFacturaTextEdit.Enabled = False
            NumberOfCopiesFacturaSpinEdit.Enabled = False
        End If

    End Sub

    Private Sub AutomaticSendToPrinterNotaCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticSendToPrinterNotaCheckEdit.CheckedChanged

        ' Same rule for the credit-note printer fields: anything other than Checked disables both.
        If AutomaticSendToPrinterNotaCheckEdit.CheckState = CheckState.Checked Then
            PrinterNameNotasTextEdit.Enabled = True
            NumberOfCopiesNotasSpinEdit.Enabled = True
        Else
            PrinterNameNotasTextEdit.Enabled = False
            NumberOfCopiesNotasSpinEdit.Enabled = False
        End If
    End Sub

    Private Sub AutomaticSendToMailFacturaCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AutomaticSendToMailFacturaCheckEdit.CheckedChanged

        ' The default mail field is editable only while automatic mail sending for invoices is
        ' Checked.
        If AutomaticSendToMailFacturaCheckEdit.CheckState = CheckState.Checked Then
            DefaultMailTextEdit.Enabled = True
        Else
            DefaultMailTextEdit.Enabled = False
        End If
    End Sub

#End Region

End Class
