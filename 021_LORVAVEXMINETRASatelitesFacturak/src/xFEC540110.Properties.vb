Imports System

Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraRichEdit.API.Native

Imports CFDLib
Imports CrystalDecisions.Shared

Imports DevExpress.XtraReports.UI

Partial Public Class xFEC540110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' This one is Private, unlike the Friend controls above, so only this class can reach it.
    ''' </summary>
    Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

    ''' <summary>
    ''' The setter only stores the value. It raises no event and reloads nothing, so anything shown
    ''' already stays as it is until the screen reads the property again.
    ''' </summary>
    Public Property IsReciboNet As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property
    ''' <summary>
    ''' This auto-property starts as Nothing. Code that reads it must handle Nothing when no caller
    ''' has set it.
    ''' </summary>
' ViewSeries is declared in xFEC540110.vb; built once there.
#If False Then
    Public Property ViewSeries As String
#End If
    ''' <summary>
    ''' This also starts as Nothing. It is set and read independently of ViewSeries and IsReciboNet,
    ''' and no check here ties the three settings together.
    ''' </summary>
' FieldOperation is declared in xFEC540110.vb; built once there.
#If False Then
    Public Property FieldOperation As String
#End If
End Class
