Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.IO.MemoryStream
Imports System.Data.DataTable
Imports System.Security.Cryptography.X509Certificates
Imports LORVAVEX.MINETRA.BlobStorageImplementation.BlobUtilidades
Imports LORVAVEX.MINETRA.IMPRESIONES
Imports LORVAVEX.MINETRA

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer

    Dim Campos As String = ""
    Dim CamposSimples As String = ""
    ''' <summary>
    ''' Start False, so a new form treats the invoice as neither cancelled nor updated in Zalrevik.
    ''' </summary>
    Dim CanceladoEnZalrevik As Boolean = False
    Dim seActualizoEnZalrevik As Boolean = False
    Dim m_IsReciboNet As Boolean = False

    Private IdZalrevikProject As Integer = 0
    Private IsZalrevikActivate As Boolean = False
    Private ConnectionString As String = String.Empty

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the designer adds none, so Dispose is never called on
        ' Nothing.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs even when disposing is False, so the base form always cleans up.
        MyBase.Dispose(disposing)
    End Sub

End Class
