' Exposes two Boolean flags as read/write properties, and each one reads and writes its own
' backing field directly, with no checks or side effects.
Partial Public Class xFEC670011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Property IsValidaNet As Boolean
        Get
            Return m_IsValidaNet
        End Get
        Set(value As Boolean)
            m_IsValidaNet = value
        End Set
    End Property

    Property IsRecibonet As Boolean
        Get
            Return m_IsReciboNet
        End Get
        Set(value As Boolean)
            m_IsReciboNet = value
        End Set
    End Property
End Class
