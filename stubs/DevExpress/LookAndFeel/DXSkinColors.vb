' Stand-in for DevExpress.LookAndFeel.DXSkinColors: the skin's named colours.
Namespace DevExpress.LookAndFeel
    Public NotInheritable Class DXSkinColors
        Public NotInheritable Class FillColors
            ''' <summary>
            ''' These colours are fixed, while DevExpress takes them from the active skin.
            ''' </summary>
            Public Shared ReadOnly Property Success As Color = Color.FromArgb(87, 167, 94)
            Public Shared ReadOnly Property Danger As Color = Color.FromArgb(214, 74, 74)
            Public Shared ReadOnly Property Warning As Color = Color.FromArgb(230, 160, 40)
        End Class
    End Class
End Namespace
