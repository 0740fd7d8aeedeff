Imports CalreVo.Kernel

Module [Global]

    ''' <summary>
    ''' Created when the module loads; the other globals stay Nothing until assigned.
    ''' </summary>
    Public g_Local As New CalreVo.Kernel.ClaLocalisation

    Public g_WinLayer As claWin2Layer
    Public g_AppLayer As ReflexClient.AppLayer.ClaAppLayer
    Public g_AppUser As ReflexClient.AppLayer.claAppUser
End Module
