' Stand-in for DevExpress.Utils.SerializableAppearanceObject: an appearance passed to editor buttons (held only).
Namespace DevExpress.Utils
    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class
End Namespace
