' Swaps the numeric CFDType header field for a DevExpress drop-down listing three CFD types by
' description. CreateControls builds a small Id/Descripcion table and binds the drop-down to the
' CFDType column of the header table. It places the drop-down over the original textbox and hides
' that textbox. Each selection is also copied back into the hidden textbox through the
' EditValueChanged handler.
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports DevExpress.XtraEditors
Imports System.Data

Public Class xFEC690010
    Inherits xEBC110014
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#End Region
    ''' <summary>
    ''' Set once in CreateControls. While it is Nothing, the change handler does nothing.
    ''' </summary>
    Private CtrlTipoCfd As CTRL_NUMERO
    Protected Overrides Sub CreateControls()
        MyBase.CreateControls()
        'Sustituimos el campo numerico del tipo de CFD por una lista con sus descripciones
        Try
            ' CType throws if the control is not a CTRL_NUMERO. The empty Catch then absorbs the
            ' error and leaves the original field in place.
            CtrlTipoCfd = CType(objDocumentUI.GetHeaderControl("CFDType"), CTRL_NUMERO)
            If Not (CtrlTipoCfd Is Nothing) Then
                Dim dtSource As New DataTable("TiposCfds")
                dtSource.Columns.Add("Id", GetType(Integer))
                dtSource.Columns.Add("Descripcion", GetType(String))

                Dim dr As DataRow = dtSource.NewRow
                dr("Id") = 1
                dr("Descripcion") = "Ingreso"
                dtSource.Rows.Add(dr)

                dr = dtSource.NewRow
                dr("Id") = 2
                dr("Descripcion") = "Egreso"
                dtSource.Rows.Add(dr)

                dr = dtSource.NewRow
                dr("Id") = 3
                dr("Descripcion") = "Traslado"
                dtSource.Rows.Add(dr)

                Dim TipoCfdLookupEdit As New LookUpEdit
                With TipoCfdLookupEdit
                    .Location = CtrlTipoCfd.txtField.Location
                    .Width = CtrlTipoCfd.txtField.Width
                    ' EditValue holds the stored Id and the drop-down shows its description, so a
                    ' header with CFDType 2 shows "Egreso".
                    .DataBindings.Add("EditValue", BookDataset.dtEnc, "CFDType")
                    ' A null CFDType shows as blank text.
                    .Properties.NullText = ""
                    .Properties.DisplayMember = "Descripcion"
                    .Properties.ValueMember = "Id"
                    .Properties.DataSource = dtSource
                End With
                AddHandler TipoCfdLookupEdit.EditValueChanged, AddressOf TipoCfdLookupEdit_EditValueChanged
                ' The textbox stays in the control but hidden, and the drop-down takes its
                ' location and width.
                CtrlTipoCfd.txtField.Visible = False
                CtrlTipoCfd.Controls.Add(TipoCfdLookupEdit)

            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub TipoCfdLookupEdit_EditValueChanged(sender As Object, e As EventArgs)
        If Not (CtrlTipoCfd Is Nothing) Then
            ' Writes the selected Id as text, so choosing "Traslado" writes "3". A null EditValue
            ' becomes an empty string.
            CtrlTipoCfd.txtField.Text = Convert.ToString(TryCast(sender, LookUpEdit).EditValue)
        End If

    End Sub
End Class
