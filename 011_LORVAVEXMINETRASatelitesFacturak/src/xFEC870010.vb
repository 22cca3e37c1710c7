''' <summary>
''' Windows form that generates a CFD for one retention record: the business layer loads the
''' retention by retId and builds the CFD, and the outcome is shown in a message box. Passing an id
''' to the constructor runs this generation immediately, before the form is displayed.
''' </summary>
Public Class xFEC870010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Private retId As Integer

    Public Sub New(retId As Integer)
        InitializeComponent()
        Me.retId = retId
        GeneraXMLButton.PerformClick()
    End Sub
    ''' <summary>
    ''' The parameterless constructor leaves retId at zero.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub xFEC870010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            ' Both flags are cleared so re-entrant events skip this handler, and the Finally block
            ' restores them even if setting the caption fails.
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    Try
                        FormNameBarStaticItem.Caption = Me.Name
                    Catch ex As Exception
                    End Try
                Finally
                    bStart = True
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub GeneraXMLButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneraXMLButton.ItemClick
        Dim bal As New BusinessLayer.CLS_RetencionesBAL With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
        Try
            Dim cfd = bal.CreateCfdWithLorvavexLibrary2(bal.GetRetencion(retId), True)
            ' A Nothing result shows no message at all.
            If cfd IsNot Nothing Then
                MessageBox.Show("Proceso realizado correctamente")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
