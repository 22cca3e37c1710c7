' Generates an electronic document for one retention record when the form is built with its id.
' The button handler loads the record through CLS_RetencionesBAL using the system connection
' string and passes it to CreateCfdWithLorvavexLibrary2. It then reports success, or the exception
' message, in a message box.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC870010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private retId As Integer

    Public Sub New(retId As Integer)

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.retId = retId
        ' retId must be assigned before this click, because the handler reads it to load the
        ' record.
        Me.GeneraXMLButton.PerformClick()

    End Sub

    Public Sub New()

        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub xFEC870010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Me.bStart Then
            Me.bStart = False

            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                ' Both flags are restored in Finally, so a failure while setting the caption is
                ' swallowed and does not leave them False.
                Try
                    Me.FormNameBarStaticItem.Caption = Me.Name
                Catch ex As Exception
                Finally
                    Me.bStart = True
                    Me.bEnableEvents = True
                End Try
            End If

        End If

    End Sub

    Private Sub GeneraXMLButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneraXMLButton.ItemClick

        Dim retencionesLogic As New CLS_RetencionesBAL With {
            .ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
            }

        Try
            ' Success is shown only for a non-Nothing result; a Nothing result shows no message at
            ' all.
            If retencionesLogic.CreateCfdWithLorvavexLibrary2(retencionesLogic.GetRetencion(retId), True) IsNot Nothing Then
                MessageBox.Show("Proceso realizado correctamente")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
