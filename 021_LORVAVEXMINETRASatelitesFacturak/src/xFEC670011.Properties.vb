' Exposes two Boolean flags on the ribbon form as read-write properties, each backed by its own
' field.
Imports LORVAVEX.MINETRA.eFacturas.Inferfactura
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports LORVAVEX.Minetra.eFacturas.Core
Imports LORVAVEX.MINETRA.Utilities
Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Propiedades"

    ''' <summary>
    ''' Get and Set pass the value straight to m_IsValidaNet, with no checks or change notification.
    ''' </summary>
    Public Property IsValidaNet() As Boolean
        Get
            Return Me.m_IsValidaNet
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsValidaNet = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers must use the spelling IsRecibonet, although its backing field is m_IsReciboNet.
    ''' </summary>
    Public Property IsRecibonet() As Boolean
        Get
            Return Me.m_IsReciboNet
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsReciboNet = Value
        End Set
    End Property
#End Region

End Class
