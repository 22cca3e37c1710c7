' Shows, in a vertical grid, the Boletin records for SatelliteName between OldVersion and
' NewVersion. On Load, guarded by the shared bEnableEvents flag, LoadData fetches the records from
' CLS_ProductsProcess.GetVersiones, reverses their order, and adds one category row per version
' holding a date row, a cleaned Boletin text row and a link row. The three properties must be set
' before the form loads, because LoadData reads them. Each helper rewraps failures with its own
' name as a prefix, so the message the Load handler shows reads as a chain of method names.
Imports System.Data.SqlClient
Imports DevExpress.XtraVerticalGrid
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Forms
Public Class xCNC290010

    Public Property SatelliteName As String
    Public Property OldVersion As String
    Public Property NewVersion As String

    ''' <summary>
    ''' Builds a bare editor row holding a caption and value; the other helpers start from it and
    ''' then attach a specific editor.
    ''' </summary>
    Private Function CreateRowToVGrid(AllowEdit As Boolean, caption As String, value As Object) As Rows.EditorRow
        Try
            Dim eRow As Rows.EditorRow
            eRow = New Rows.EditorRow
            With eRow
                .Properties.Caption = caption
                .Properties.Value = value
                .Properties.AllowEdit = AllowEdit
            End With
            Return eRow

        Catch ex As Exception
            Throw New Exception(String.Format("CreateRowToVGrid: {0}", ex.Message))
        End Try
    End Function

    Private Function CreateBoletinRowToVGrid(value As Object) As Rows.EditorRow
        Try

            ' The non-greedy pattern removes each tag on its own, so "<b>Hi</b> there" becomes "Hi
            ' there" rather than losing everything between the first "<" and the last ">".
            value = System.Text.RegularExpressions.Regex.Replace(value, "<.*?>", String.Empty)
            Dim sValue As String = value.ToString
            ' The entities listed here are decoded first. Any others, such as "&amp;" or "&lt;",
            ' are decoded afterwards by HtmlDecode.
            sValue = sValue.Replace("&quot;", """").Replace("&nbsp;", " ").Replace("&apos;", Chr(145))
            sValue = sValue.Replace("&ntilde;", "ñ").Replace("&Ntilde;", "Ñ")
            sValue = sValue.Replace("&aacute;", "á").Replace("&Aacute;", "Á")
            sValue = sValue.Replace("&eacute;", "é").Replace("&Eacute;", "É")
            sValue = sValue.Replace("&iacute;", "í").Replace("&Iacute;", "Í")
            sValue = sValue.Replace("&oacute;", "ó").Replace("&Oacute;", "Ó")
            sValue = sValue.Replace("&uacute;", "ú").Replace("&Uacute;", "Ú")
            sValue = System.Net.WebUtility.HtmlDecode(sValue)



            Dim eRow As Rows.EditorRow
            eRow = CreateRowToVGrid(False, "Boletin", sValue)
            With eRow
                ' A new memo repository item is added to the grid's collection for every Boletin
                ' row, one per version. HTML drawing is off so the cleaned text shows literally,
                ' and AutoHeight lets the row grow to fit the wrapped text.
                Dim memo As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit = CType(VersionesVGridControl.RepositoryItems.Add("MemoEdit"), DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit)
                memo.AllowHtmlDraw = DevExpress.Utils.DefaultBoolean.False
                memo.WordWrap = True
                memo.ReadOnly = True
                memo.AutoHeight = True
                memo.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                .Properties.RowEdit = memo
            End With
            Return eRow

        Catch ex As Exception
            Throw New Exception(String.Format("CreateBoletinRowToVGrid: {0}", ex.Message))
        End Try
    End Function

    Private Function CreateURLRowToVGrid(value As Object) As Rows.EditorRow
        Try
            Dim eRow As Rows.EditorRow
            ' Unlike the date and Boletin rows, this row is created with AllowEdit set to True.
            eRow = CreateRowToVGrid(True, "Mas Información", value)
            With eRow
                Dim hyperLink As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit = CType(VersionesVGridControl.RepositoryItems.Add("HyperLinkEdit"), DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit)
                hyperLink.AutoHeight = True
                .Properties.RowEdit = hyperLink
            End With
            Return eRow

        Catch ex As Exception
            Throw New Exception(String.Format("CreateURLRowToVGrid: {0}", ex.Message))
        End Try
    End Function

    Sub LoadData()
        Try
            Dim arrVersiones() As CLS_VersionBoletinInfo = CLS_ProductsProcess.GetVersiones(SatelliteName, OldVersion, NewVersion)
            ' The records are displayed in the reverse of the order GetVersiones returns them, so
            ' the last record returned appears first.
            arrVersiones = arrVersiones.Reverse.ToArray
            ' When no records come back, no rows are added and the grid's docking and sizing are
            ' left untouched.
            If arrVersiones.Count > 0 Then

                For Each version As CLS_VersionBoletinInfo In arrVersiones
                    Dim cRow As New Rows.CategoryRow(String.Format("Version: {0}", version.Version))
                    ' The date uses full day and month names in the current culture's language.
                    cRow.ChildRows.Add(CreateRowToVGrid(False, "Fecha", version.Fecha.ToString("dddd, dd MMMM yyyy")))
                    cRow.ChildRows.Add(CreateBoletinRowToVGrid(version.Boletin))
                    cRow.ChildRows.Add(CreateURLRowToVGrid(version.URLBoletin))
                    VersionesVGridControl.Rows.Add(cRow)
                Next

                VersionesVGridControl.Dock = DockStyle.Fill
                ' RecordWidth is set after BestFit, so the fixed width of 620 replaces whatever
                ' width the fit chose.
                VersionesVGridControl.BestFit()
                VersionesVGridControl.RecordWidth = 620

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub

    Private Sub xCNC290010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bEnableEvents stays cleared while loading, so other handlers that check the same flag do
        ' nothing in the meantime. The Finally block restores the flag and the cursor even when
        ' LoadData throws.
        If bEnableEvents Then
            If bEnableEvents = True Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try
                    FormNameBarStaticItem.Caption = MyBase.Name

                    LoadData()

                Catch ex As Exception
                    ' Load errors are shown to the user as an information message and are not
                    ' rethrown, so the form still opens.
                    MessageBox.Show(String.Format("xCNC290010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)


                Finally
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try
            End If
        End If
    End Sub

End Class
End Namespace
