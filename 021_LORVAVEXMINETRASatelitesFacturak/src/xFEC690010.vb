' Replaces the numeric header field for CFDType with a dropdown offering three fixed choices: 1
' Ingreso, 2 Egreso and 3 Traslado. CreateControls builds the choice table and the LookUpEdit,
' then binds the LookUpEdit to the CFDType column of BookDataset.dtEnc. It hides the original text
' box and places the dropdown in its spot. On each selection change, the event handler copies the
' chosen Id back into the hidden text box, so that box still holds the value.
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports CRS = CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.Reporting
Imports FacturakClien = LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports FacturakServer = LORVAVEX.MINETRA.Satelites.Facturak.Server
Imports DevExpress.XtraEditors

Public Class xFEC690010


    ''' <summary>
    ''' Stays Nothing when the header has no CFDType control, which makes both methods skip their
    ''' work.
    ''' </summary>
    Private CtrlTipoCfd As LORVAVEX.MINETRA.WinForms.eBook.CTRL_NUMERO

    Protected Overrides Sub CreateControls()
        MyBase.CreateControls()
        Try
            ' A control of another type makes DirectCast throw, and the catch then skips building
            ' the dropdown.
            CtrlTipoCfd = DirectCast(Me.objDocumentUI.GetHeaderControl("CFDType"), LORVAVEX.MINETRA.WinForms.eBook.CTRL_NUMERO)
            If CtrlTipoCfd IsNot Nothing Then
                'agrego el combo de lookupedit
                Dim dtTiposCfds As New DataTable("TiposCfds")
                dtTiposCfds.Columns.Add("Id", GetType(Integer))
                dtTiposCfds.Columns.Add("Descripcion", GetType(String))

                Dim drTiposCfd As DataRow = dtTiposCfds.NewRow
                drTiposCfd("Id") = 1
                drTiposCfd("Descripcion") = "Ingreso"
                dtTiposCfds.Rows.Add(drTiposCfd)
                drTiposCfd = dtTiposCfds.NewRow
                drTiposCfd("Id") = 2
                drTiposCfd("Descripcion") = "Egreso"
                dtTiposCfds.Rows.Add(drTiposCfd)
                drTiposCfd = dtTiposCfds.NewRow
                drTiposCfd("Id") = 3
                drTiposCfd("Descripcion") = "Traslado"
                dtTiposCfds.Rows.Add(drTiposCfd)

                Dim lookupedit1 As New LookUpEdit
                ' Copying the text box's position and width lets the dropdown take over the hidden
                ' field's slot.
                lookupedit1.Location = CtrlTipoCfd.txtField.Location
                lookupedit1.Width = CtrlTipoCfd.txtField.Width
                With lookupedit1
                    .DataBindings.Add("EditValue", BookDataset.dtEnc, "CFDType")
                    .Properties.NullText = ""
                    .Properties.DisplayMember = "Descripcion"
                    .Properties.ValueMember = "Id"
                    .Properties.DataSource = dtTiposCfds
                End With
                AddHandler lookupedit1.EditValueChanged, AddressOf TipoCfdLookupEdit_EditValueChanged
                CtrlTipoCfd.txtField.Visible = False
                CtrlTipoCfd.Controls.Add(lookupedit1)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TipoCfdLookupEdit_EditValueChanged(sender As System.Object, e As System.EventArgs)
        If CtrlTipoCfd IsNot Nothing Then
            ' Choosing "Egreso" sets EditValue to 2, so the text becomes "2"; a Nothing EditValue
            ' gives an empty string.
            CtrlTipoCfd.txtField.Text = Convert.ToString(TryCast(sender, LookUpEdit).EditValue)
        End If
    End Sub

End Class
