' Backs a configuration form. It checks the entered settings and opens secondary dialogs that edit
' stored connection or book-based settings for particular interfaces. It also keeps the printer
' and mail fields enabled only while their matching check boxes are checked. Validation reads the
' form's controls and the InterfazConfig object, which must be set beforehand. The SAP and Tactica
' helpers load or create a connection record and keep it in the shared ImportProcessConn field
' before passing it to a connection dialog. The methods wrapped in Try blocks show any exception
' in a message box rather than passing it on.
Imports System.Net.Mail

Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Forms
Imports LORVAVEX.MINETRA.WinForms.eBook.Forms

Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class xFEC640010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

#Region " ... Variables globales ..."

#End Region

#Region " ... Metodos ..."

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure. That failure shows one message,
    ''' moves focus to the offending control where there is one, and returns False, so the user
    ''' fixes one problem at a time.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try

            ' The branch prefix and the temporary directory are required whatever the interface
            ' type. IsNullOrEmpty lets text made only of spaces pass.
            If String.IsNullOrEmpty(SucursalPrefixTextEdit.Text) Then
                MessageBox.Show("Debe indicar la clave de la sucursal a utilizar.")
                SucursalPrefixTextEdit.Focus()

                Return False
            End If

            If String.IsNullOrEmpty(TempDirectoryButtonEdit.Text) Then
                MessageBox.Show("Debe indicar el directorio temporal para la interfaz con archivos.")
                TempDirectoryButtonEdit.Focus()

                Return False
            End If

            ' Each interface type has its own rule. Archivos needs both an input and an output
            ' directory. GenericaConSQL and Brarara need the SQL connection control to report
            ' valid data. Tactica needs nothing more. Any other value, including none chosen,
            ' fails. InterfazConfig must be set before this runs. Otherwise the exception handler
            ' reports the error and the form counts as invalid.
            If InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.File Then
                ' Only emptiness is checked here. The directory paths are not tested for
                ' existence.
                If String.IsNullOrEmpty(InputDirectoryButtonEdit.Text) Then
                    MessageBox.Show("Debe indicar el directorio de entrada para la interfaz con archivos.")
                    InputDirectoryButtonEdit.Focus()

                    Return False
                End If

                If String.IsNullOrEmpty(OutputDirectoryButtonEdit.Text) Then
                    MessageBox.Show("Debe indicar el directorio de salida para la interfaz con archivos.")
                    OutputDirectoryButtonEdit.Focus()

                    Return False
                End If

            ElseIf InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.GenericSQL Or _
               InterfazConfig.InterfaseType = CLS_ConfiguracionInfo.eInterfaseType.Soldenia Then

                ' No focus is moved on this failure, because the problem lies inside the embedded
                ' connection control rather than in a single field of this form.
                If Not InterfaseCtrL_SQLDatabaseConnectionXtraUserControl.DataIsValid Then
                    MessageBox.Show("Debe completar los datos de la configuración de la interfase Generica con SQL.")

                    Return False
                End If

            ElseIf InterfazConfig.InterfaseType <> CLS_ConfiguracionInfo.eInterfaseType.SendAddenda Then
                MessageBox.Show("Debe elegir el tipo de interfaz a utilizar.")
                InterfaseTypeComboBoxEdit.Focus()

                Return False
            End If

            ' Reached only when the common fields are filled and the chosen interface type passed
            ' its own branch.
            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Calls Show on each page of the general tab control. If one page throws, the loop stops
    ''' there, the remaining pages are not shown, and the error goes to a message box.
    ''' </summary>
    Private Sub InitTabPagesControls()
        Try

            For Each ctrl As DevExpress.XtraTab.XtraTabPage In Me.GeneralXtraTabControl.TabPages
                ctrl.Show()
            Next

        Catch ex As Exception
            MessageBox.Show(String.Format("InitTabPagesControls: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only after CLS_SQL.CreateDatabase finishes without an exception. On an
    ''' exception, the assignment below is skipped, so the function keeps its default value of False
    ''' and the user sees a permissions hint instead of the exception text.
    ''' </summary>
    Private Function CreateDatabase(ByVal Server As String, ByVal UserName As String, _
                                    ByVal Password As String, ByVal Database As String) As Boolean
        Try

            CLS_SQL.CreateDatabase(Server, UserName, Password, Database)

            CreateDatabase = True

        Catch ex As Exception
            MessageBox.Show("No fue posible crear la base de datos. Verifique los permisos otorgados al usuarios especificado.")

        End Try
    End Function

    ''' <summary>
    ''' Looks up the stored connection by the key pair program name "SAPB1" and section
    ''' "ImportInvoices". If none exists, it builds a new record with the same keys and an Unknown
    ''' database type, so the dialog always gets a non-null object.
    ''' </summary>
    Private Sub PerformSAPConnectionConfigForm()
        Try

            Dim ConnectionBAL As New CLS_DatabaseConnection

            ' Overwrites the shared ImportProcessConn field. After this method or the Tactica one
            ' runs, the field holds whichever record was loaded last.
            ImportProcessConn = ConnectionBAL.GetEntityObject("SAPB1", "ImportInvoices")

            If ImportProcessConn Is Nothing Then
                ImportProcessConn = New CLS_DatabaseConnectionInfo

                ImportProcessConn.ProgramName = "SAPB1"
                ImportProcessConn.ProgramSectionName = "ImportInvoices"

                ImportProcessConn.DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.Unknown
            End If

            Using xFEC640010_Frm As New xEBC740011
                xFEC640010_Frm.ConnectionInfo = ImportProcessConn
                ' Hides the general information group of the connection dialog, so it shows only
                ' the connection settings for the record passed in.
                xFEC640010_Frm.ShowGeneralInfoGroup = False

                xFEC640010_Frm.ShowDialog()

            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformSAPConnectionConfigForm: {0}", ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the SAP helper, keyed on program name "Tactica" and section "ImportInvoices".
    ''' It also replaces the shared ImportProcessConn field.
    ''' </summary>
    Private Sub PerformTacticaConnectionConfigForm()
        Try

            Dim ConnectionBAL As New CLS_DatabaseConnection

            ImportProcessConn = ConnectionBAL.GetEntityObject("Tactica", "ImportInvoices")

            If ImportProcessConn Is Nothing Then
                ImportProcessConn = New CLS_DatabaseConnectionInfo

                ImportProcessConn.ProgramName = "Tactica"
                ImportProcessConn.ProgramSectionName = "ImportInvoices"

                ImportProcessConn.DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.Unknown
            End If

            Using xFEC640010_Frm As New xEBC740011
                xFEC640010_Frm.ConnectionInfo = ImportProcessConn
                xFEC640010_Frm.ShowGeneralInfoGroup = False

                xFEC640010_Frm.ShowDialog()

            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformTacticaConnectionConfigForm: {0}", ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' Runs the book structure check built from this assembly's name before looking up the
    ''' "XMLQRCfg" book id by name, so the lookup sees the book as the check leaves it. The editor
    ''' is then opened on a single document whose number comes from the XMLQR business object.
    ''' </summary>
    Private Sub PerformXMLQRConfigForm()
        Try

            Dim InterfaceBAL As New Interfaces.CLS_XMLQRBAL
            Dim bookBAL As New CLS_Book

            Dim BookAlreadyExits As Boolean

            ' BookAlreadyExits receives the outcome of the structure check. Nothing later in this
            ' method reads it.
            bookBAL.VerifyBookStruct(Interfaces.CLS_XMLQRBAL.GetBookStructure(My.Resources.AssemblyName), BookAlreadyExits)

            Using XMLQRCfg_Frm As New eBook.xEBC110014
                XMLQRCfg_Frm.BookId = bookBAL.GetId("XMLQRCfg")
                XMLQRCfg_Frm.DocumentNumber = InterfaceBAL.GetDocumentId
                ' Setting OnlyOneDocument together with DocumentNumber keeps the editor on the one
                ' configuration document for this interface.
                XMLQRCfg_Frm.OnlyOneDocument = True

                XMLQRCfg_Frm.WindowState = FormWindowState.Normal
                XMLQRCfg_Frm.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformXMLQRConfigForm: {0}", ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' Same structure check and lookup as the other book helpers, using the "InterfaseBrararaCfg"
    ''' book. Unlike those helpers, it sets only BookId, so the editor is not pinned to a document
    ''' number or limited to one document.
    ''' </summary>
    Private Sub PerformBrararaConfigForm()
        Try

            Dim InterfaceBAL As New Interfaces.CLS_InterfaseBrararaBAL
            Dim bookBAL As New CLS_Book

            Dim BookAlreadyExits As Boolean

            bookBAL.VerifyBookStruct(Interfaces.CLS_InterfaseBrararaBAL.GetBookStructure(My.Resources.AssemblyName), BookAlreadyExits)

            Using XFEC640041Cfg_Frm As New eBook.xEBC110014
                XFEC640041Cfg_Frm.BookId = bookBAL.GetId("InterfaseBrararaCfg")
                XFEC640041Cfg_Frm.WindowState = FormWindowState.Normal
                XFEC640041Cfg_Frm.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformBrararaConfigForm: {0}", ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' Checks the AdminPaq book structure, looks up the "AdminPaqDBFCfg" book, and opens the editor
    ''' on the single document whose number comes from the AdminPaq business object.
    ''' </summary>
    Private Sub PerformAdminPaqConfigForm()
        Try

            Dim InterfaceBAL As New Interfaces.CLS_InterfazAdminPaqBAL
            Dim bookBAL As New CLS_Book

            Dim BookAlreadyExits As Boolean

            bookBAL.VerifyBookStruct(Interfaces.CLS_InterfazAdminPaqBAL.GetBookStructure(My.Resources.AssemblyName), BookAlreadyExits)

            Using AdminPaqDBFCfg_Frm As New eBook.xEBC110014
                AdminPaqDBFCfg_Frm.BookId = bookBAL.GetId("AdminPaqDBFCfg")
                AdminPaqDBFCfg_Frm.DocumentNumber = InterfaceBAL.GetDocumentId
                AdminPaqDBFCfg_Frm.OnlyOneDocument = True

                AdminPaqDBFCfg_Frm.WindowState = FormWindowState.Normal
                AdminPaqDBFCfg_Frm.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformAdminPaqConfigForm: {0}", ex.Message))

        End Try
    End Sub

    ''' <summary>
    ''' Checks the DradaLin book structure, looks up the "InterfazDradaLinCfg" book, and opens the
    ''' editor on the single document whose number comes from the DradaLin business object.
    ''' </summary>
    Private Sub PerformDradaLinConfigForm()
        Try

            Dim InterfaceBAL As New Interfaces.CLS_InterfazDradaLinBAL
            Dim bookBAL As New CLS_Book

            Dim BookAlreadyExits As Boolean

            bookBAL.VerifyBookStruct(Interfaces.CLS_InterfazDradaLinBAL.GetBookStructure(My.Resources.AssemblyName), BookAlreadyExits)

            Using DradaLinCfg_Frm As New eBook.xEBC110014
                DradaLinCfg_Frm.BookId = bookBAL.GetId("InterfazDradaLinCfg")
                DradaLinCfg_Frm.DocumentNumber = InterfaceBAL.GetDocumentId
                DradaLinCfg_Frm.OnlyOneDocument = True

                DradaLinCfg_Frm.WindowState = FormWindowState.Normal
                DradaLinCfg_Frm.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformDradaLinConfigForm: {0}", ex.Message))

        End Try
    End Sub

    Private Sub PerformFacturakToFenrero_ConfigForm()
        Try

        Catch ex As Exception
            MessageBox.Show(String.Format("PerformFacturakToFenrero_ConfigForm: {0}", ex.Message))

        End Try
    End Sub

#End Region

    Private Sub FeedBackProcessSimpleButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FeedBackProcessSimpleButton1.Click
        ' bEnableEvents works as a reentrancy gate. While it is False, clicks are ignored, and it
        ' is cleared for the length of the handler so that events raised during the work do not
        ' run it again.
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try

                ' Only index 2 in the feedback process combo triggers any action. Every other
                ' index, including -1 when nothing is selected, falls through and does nothing.
                Select Case FeedBackProcessComboBoxEdit.SelectedIndex
                    Case 2

                        PerformFacturakToFenrero_ConfigForm()
                End Select

            Catch ex As Exception
                MessageBox.Show(String.Format("FeedBackProcessSimpleButton1_Click: {0}", ex.Message))
            Finally
                ' The Finally block always clears the status message, re-opens the event gate and
                ' restores the cursor, even after an exception. Without it, a failure would leave
                ' the form ignoring clicks and showing the wait cursor.
                SetProgramMessage("")

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub AutomaticSendToPrinterFacturaCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticSendToPrinterFacturaCheckEdit.CheckedChanged
        ' Compares against CheckState.Checked, so an Indeterminate state is handled like Unchecked
        ' and disables the printer name and copy count.
        If AutomaticSendToPrinterFacturaCheckEdit.CheckState = CheckState.Checked Then
            PrinterNameFacturaTextEdit.Enabled = True
            NumberOfCopiesFacturaSpinEdit.Enabled = True
        Else
            PrinterNameFacturaTextEdit.Enabled = False
            NumberOfCopiesFacturaSpinEdit.Enabled = False
        End If
    End Sub

    Private Sub AutomaticSendToPrinterNotaCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticSendToPrinterNotaCheckEdit.CheckedChanged
        ' Mirrors the invoice printer handler for credit notes. The notes printer name and copy
        ' count are editable only in the Checked state.
        If AutomaticSendToPrinterNotaCheckEdit.CheckState = CheckState.Checked Then
            PrinterNameNotasTextEdit.Enabled = True
            NumberOfCopiesNotasSpinEdit.Enabled = True
        Else
            PrinterNameNotasTextEdit.Enabled = False
            NumberOfCopiesNotasSpinEdit.Enabled = False
        End If
    End Sub

    Private Sub AutomaticSendToMailFacturaCheckEdit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticSendToMailFacturaCheckEdit.CheckedChanged
        ' Only the default mail address field depends on this box. Indeterminate counts as
        ' unchecked here too.
        If AutomaticSendToMailFacturaCheckEdit.CheckState = CheckState.Checked Then
            DefaultMailTextEdit.Enabled = True
        Else
            DefaultMailTextEdit.Enabled = False
        End If
    End Sub

End Class
