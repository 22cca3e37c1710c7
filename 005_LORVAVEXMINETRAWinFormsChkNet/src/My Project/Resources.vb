' CHK_NET's My.Resources (the part lacks its Resources.resx): the images the screens name, as blank placeholders.
Namespace My.Resources
    ''' <summary>
    ''' These members are reached as My.Resources.&lt;Name&gt; from this assembly only. Each
    ''' property is initialised once, when the module is first used, and returns that same object on
    ''' every read.
    ''' </summary>
    Friend Module Resources
        ''' <summary>
        ''' A plain name string; changing it changes what readers of AssemblyName see, not the
        ''' assembly itself.
        ''' </summary>
        Friend ReadOnly Property AssemblyName As String = "CHK_NET"
        ''' <summary>
        ''' A new Bitmap of the given pixel size in the default 32-bit ARGB format with every pixel
        ''' zero, so it draws as fully transparent.
        ''' </summary>
        Friend ReadOnly Property Disable As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property LogoMinetra As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(64, 64)
        Friend ReadOnly Property LogoMinetra2 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(64, 64)
        Friend ReadOnly Property Symbol_Check As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        ''' <summary>
        ''' The size in the name matches the constructor, so layout that sizes to the image gets 12
        ''' by 12 pixels here.
        ''' </summary>
        Friend ReadOnly Property Symbol_Error_3_12x12 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(12, 12)
        Friend ReadOnly Property Symbol_Restricted_12x12 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(12, 12)
        Friend ReadOnly Property accept_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property cancel_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property download_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property error_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        ''' <summary>
        ''' Because every property returns one shared instance, a caller that disposes it or draws
        ''' on it affects every other user of the same resource.
        ''' </summary>
        Friend ReadOnly Property historyitem_32x32 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property info_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property information_32x32 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property minus_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property refreshpivottable_16x16 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property refreshpivottable_32x32 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(32, 32)
        Friend ReadOnly Property reload_24 As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(24, 24)
        Friend ReadOnly Property wait_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
        Friend ReadOnly Property warning_16px As Global.System.Drawing.Bitmap = New Global.System.Drawing.Bitmap(16, 16)
    End Module
End Namespace
