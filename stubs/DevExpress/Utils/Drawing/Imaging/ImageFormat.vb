' Stand-in for the Drawing.Imaging.ImageFormat name as files importing DevExpress.Utils reach it
' (DevExpress.Utils.Drawing.Imaging): hands on the System.Drawing image formats they save with.
Namespace DevExpress.Utils.Drawing.Imaging
    Public NotInheritable Class ImageFormat
        Public Shared ReadOnly Property Png As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Png
    End Class
End Namespace
