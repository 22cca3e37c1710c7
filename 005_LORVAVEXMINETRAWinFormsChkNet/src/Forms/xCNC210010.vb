' Hosts a CreateProjectXtraUserControl that does the work. LicenseInfo, LicenseServiceProxy, the
' default-database lookup and the database-name suggestions are all passed through to it. The
' caller sets SourceProjectInfo and the licence properties before showing the dialog. The Copiar
' button asks the control to copy SourceProjectInfo and closes with OK only when the returned Id
' is above zero; a zero or negative Id leaves the dialog open for another try.
Namespace Forms
''' <summary>
''' Copies SourceProjectInfo into a new project: CreateProjectXtraUserControl1 takes the new
''' connection and names and runs the copy; the dialog closes with OK once the copy has an Id.
''' </summary>
Public Class xCNC210010
    Inherits DevExpress.XtraEditors.XtraForm

    Friend CreateProjectXtraUserControl1 As New Controls.CreateProjectXtraUserControl With {.Dock = DockStyle.Fill}
    Friend WithEvents AcceptSimpleButton As New DevExpress.XtraEditors.SimpleButton With {.Text = "Copiar", .Dock = DockStyle.Bottom}

    Public Property SourceProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

    Public Sub New()
        Text = "Copiar proyecto"
        ClientSize = New Size(640, 520)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(CreateProjectXtraUserControl1)
        Controls.Add(AcceptSimpleButton)
    End Sub

    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
        Get
            Return CreateProjectXtraUserControl1.LicenseInfo
        End Get
        Set(value As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo)
            CreateProjectXtraUserControl1.LicenseInfo = value
        End Set
    End Property

    Public Property LicenseServiceProxy As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return CreateProjectXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            CreateProjectXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Public Function GetNewProjectDefaultDatabase() As Boolean
        Return CreateProjectXtraUserControl1.GetNewProjectDefaultDatabase()
    End Function

    ''' <summary>
    ''' Reads LicenseInfo through the control, so LicenseInfo has to be set first or the call fails
    ''' on Nothing.
    ''' </summary>
    Public Sub SuggestDatabaseNames()
        CreateProjectXtraUserControl1.SuggestDatabaseNames(LicenseInfo.SerialKey)
    End Sub

    Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click
        Try
            If CreateProjectXtraUserControl1.CopyProject(SourceProjectInfo) > 0 Then DialogResult = DialogResult.OK
        Catch ex As Exception
            ' An error from the copy is shown and leaves DialogResult unset, so the dialog stays
            ' open.
            MessageBox.Show(String.Format("AcceptSimpleButton_Click: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
