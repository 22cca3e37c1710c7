' Stands in for the maker's framework namespace LORVAVEX.MINETRA.CoreFoundation.eBook.Estuder, under which the framework also names
' its menu and ribbon classes: the same classes as LORVAVEX.MINETRA.CoreFoundation.Estuder. They are kept in modules so that files
' importing both CoreFoundation and CoreFoundation.eBook still reach Estuder.* by their bare names.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.Estuder.BusinessLayer
    Public Module EstuderBusinessLayer
        Public Class CLS_MENU
            Inherits Global.LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU
        End Class
        Public Class CLS_RibbonConfiguration
            Inherits Global.LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
        End Class
    End Module
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.Estuder.EntityObjects
    Public Module EstuderEntityObjects
        Public Class CLS_MenuInfo
            Inherits Global.LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
        End Class
        Public Class CLS_RibbonConfigurationInfo
            Inherits Global.LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
        End Class
    End Module
End Namespace
