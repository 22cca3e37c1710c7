' Runs lookup dialogs for an invoicing ribbon form, for document headers, payment forms,
' currencies, countries and cancelled payment UUIDs, and writes the chosen keys back into its
' editors. It also strips non-digits from account strings and checks that a foreign currency has
' exchange gain and loss accounts configured. CargarAyuda clears bEnableEvents while its dialog
' runs and restores it in Finally. gSinfGeneralConfig must be set before ValidarMoneda gets a
' currency other than MXN.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Sinf
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Catalogos
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Funciones

Partial Public Class xFEC1120010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' ValidarMoneda reads the exchange-account keys from this field; if it is Nothing, that call
    ''' throws a NullReferenceException.
    ''' </summary>
    Dim gSinfGeneralConfig As CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo

    Private Sub CargarAyuda(sender As Object, BookName As String, HeaderFields As CLS_Template_Field_Collection)

        Dim lstTempField As New CLS_Template_Field_Collection
        Dim strFiltro As String = ""

        ' When events are already disabled, the whole lookup is skipped, so a control change made
        ' while the dialog is open cannot start it again.
        If bEnableEvents Then
            Try
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Dim lBook As New CLS_BookDataset(TemplateDs_Category.Book, BookName)
                Dim sTableName As String = lBook.HeaderTableName

                Dim oTabEstInfo As New CLS_TabEstInfo
                With oTabEstInfo
                    .Description = "Ayuda de Sucursales"
                    .TableName = sTableName
                    If HeaderFields IsNot Nothing AndAlso HeaderFields.Count > 0 Then
                        lstTempField = CLS_Template_Field_Collection.getBaseFields(HeaderFields)
                        If lstTempField IsNot Nothing AndAlso lstTempField.Count > 0 Then
                            Dim fieldCount As Integer = 0
                            ' Only the first six non-Nothing base fields become columns. Nothing
                            ' entries do not advance fieldCount, so they leave no gaps. With three
                            ' fields, Field1 to Field3 are filled and Field4 to Field6 keep their
                            ' defaults.
                            For Each BaseF In lstTempField
                                If BaseF IsNot Nothing Then
                                    Select Case fieldCount
                                        Case 0
                                            .Field1 = BaseF.FieldName
                                            .Header1 = BaseF.Description
                                        Case 1
                                            .Field2 = BaseF.FieldName
                                            .Header2 = BaseF.Description
                                        Case 2
                                            .Field3 = BaseF.FieldName
                                            .Header3 = BaseF.Description
                                        Case 3
                                            .Field4 = BaseF.FieldName
                                            .Header4 = BaseF.Description
                                        Case 4
                                            .Field5 = BaseF.FieldName
                                            .Header5 = BaseF.Description
                                        Case 5
                                            .Field6 = BaseF.FieldName
                                            .Header6 = BaseF.Description
                                    End Select
                                    fieldCount += 1
                                End If
                            Next
                        End If
                    End If
                    ' The predefined filter is parenthesized so its OR terms do not bind with the
                    ' appended conditions. For example, "a=1 OR b=2" becomes "(a=1 OR b=2) AND
                    ' num_doc > 0". A blank filter leaves only the appended condition.
                    strFiltro = IIf(PredefinedFilter.Trim <> String.Empty, "(" & PredefinedFilter & ") AND ", "")

                    ' A user with Permisos(0) false and Permisos(8) true sees only rows whose
                    ' usuario matches their login. Quotes are doubled so the literal stays intact,
                    ' so O'Neil becomes 'O''Neil'.
                    If (Not gUsuario.Permisos(0) AndAlso gUsuario.Permisos(8)) Then
                        strFiltro &= "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                    Else
                        strFiltro &= "num_doc > 0"
                    End If

                    Dim ayuda As New CLS_PERFORMHELP(sender, oTabEstInfo, False, strFiltro, 0)
                    ayuda.PerformHelp()

                    ' If the lookup filled sender, events are switched on just long enough for
                    ' ProcessTabKey to move focus forward and let the next control's handlers run.
                    ' They are then turned off again until Finally.
                    If sender.Text.Trim <> "" Then
                        bEnableEvents = True
                        ProcessTabKey(True)
                        bEnableEvents = False
                    End If

                End With

            Catch ex As Exception
                ' Only the message survives, prefixed with the method name, and the original stack
                ' trace is lost. Finally still resets the cursor and bEnableEvents.
                Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub PerformHelpForma()
        ' This shows the CFDIFormaPago catalog by Clave and Descripcion. If no row comes back, the
        ' editor keeps its current text.
        Dim datos As DataRow = ayudaF4x_(New CLS_BookDataset(GetObjectType(GetType(CFDIFormaPago))).HeaderTable, "", , , "Clave", , "Descripcion")
        If datos IsNot Nothing Then
            FormaPagoButtonEdit.Text = datos("Clave")
        End If
    End Sub

    Private Sub PerformHelpMoneda()
        Dim datos As DataRow = ayudaF4x_(New CLS_BookDataset(GetObjectType(GetType(CFDIMoneda))).HeaderTable, "", , , "Clave", , "Descripcion")
        If datos IsNot Nothing Then
            MonedaButtonEdit.Text = datos("Clave")
        End If
    End Sub

    ''' <summary>
    ''' Keeps only ASCII digits, in their order. For example, "12-34 ab5" gives "12345". Nothing or
    ''' an empty string gives "".
    ''' </summary>
    Private Function SoloNumeros(NumeroCuenta As String) As String
        Dim numeros As String = "0123456789"
        Dim UnaCuenta As String = ""

        If Not String.IsNullOrEmpty(NumeroCuenta) Then
            For Each car As Char In NumeroCuenta.ToCharArray
                If numeros.Contains(car) Then UnaCuenta &= car
            Next

        End If
        Return UnaCuenta
    End Function

    Private Sub PerformCFDIPaisHelp(ByVal Sender As Object)
        ' The help definition is looked up by its description and the first match is used. If
        ' nothing matches, no dialog opens.
        Dim TabEstInfo As List(Of CLS_TabEstInfo) = New CLS_HELP().FindBy(New CLS_TabEstInfo With {.Description = "AYUDA-CFDIPais"})
        If TabEstInfo IsNot Nothing AndAlso TabEstInfo.Count > 0 Then
            Dim ayuda As New CLS_PERFORMHELP(Sender, TabEstInfo(0), False, "", 0)
            ayuda.PerformHelp()

        End If
    End Sub

    ''' <summary>
    ''' The MXN check ignores case. An empty value or MXN returns True without reading the
    ''' configuration. Any other currency throws if the gain key is missing, and then if the loss
    ''' key is missing. The function never returns False.
    ''' </summary>
    Private Function ValidarMoneda(Moneda As String) As Boolean
        If Not String.IsNullOrEmpty(Moneda) Then
            If String.Compare(Moneda, "MXN", True) <> 0 Then

                If String.IsNullOrEmpty(gSinfGeneralConfig.CveCtaUtilidadUSD) Then
                    Throw New Exception("No tiene configurada la cuenta de utilidad cambiaria. Favor de ir a configuración de CxC")
                ElseIf String.IsNullOrEmpty(gSinfGeneralConfig.CveCtaPerdidaUSD) Then
                    Throw New Exception("No tiene configurada la cuenta de pérdida cambiaria. Favor de ir a configuración de CxC")
                End If
            End If
        End If
        Return True
    End Function
    Private Sub AyudaUUIDCancelados()
        ' This lists cancelled payments for the RFC currently in RFCTextEdit, showing UUID,
        ' series, folio and amount.
        Dim datos As Object = ayudaF4x_(New CLS_ComprobanteDAO().GetAyudaPagosCancelados(RFCTextEdit.EditValue), "", "AYUDA-UUID CANCELADOS", "UUID", "UUID", "FOLIOSERIES", "SERIE", "FOLIONUMBER", "FOLIO", "Monto", "Monto")
        If datos IsNot Nothing Then
            TextEditUUIDRelacionado.EditValue = datos("UUID")
            ' The chosen UUID goes both into the editor and into UUIDRelacionado. The relation
            ' type is set to "04" every time a UUID is picked.
            UUIDRelacionado = datos("UUID").ToString
            TextEditTipoRelacion.EditValue = "04"
        End If
    End Sub
End Class
