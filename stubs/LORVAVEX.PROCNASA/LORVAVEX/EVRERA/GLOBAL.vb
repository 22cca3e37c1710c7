' Stand-in for the maker's framework module LORVAVEX.EVRERA.GLOBAL: the same state as LORVAVEX.PROCNASA.GLOBAL.
Namespace LORVAVEX.EVRERA
    Public Module [GLOBAL]
        Public Property CONFIG As PROCNASA.BusinessLayer.CLS_Config99
            Get
                Return PROCNASA.GLOBAL.CONFIG
            End Get
            Set(value As PROCNASA.BusinessLayer.CLS_Config99)
                PROCNASA.GLOBAL.CONFIG = value
            End Set
        End Property
        Public Property gUsuario As PROCNASA.Classes.CLS_USUARIO
            Get
                Return PROCNASA.GLOBAL.gUsuario
            End Get
            Set(value As PROCNASA.Classes.CLS_USUARIO)
                PROCNASA.GLOBAL.gUsuario = value
            End Set
        End Property
    End Module
End Namespace
