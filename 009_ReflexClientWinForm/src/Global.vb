Module [Global]

#Region "Objets globaux de l'application"

    ''' <summary>
    ''' Supplies the localized root captions through GetText, with a French fallback text.
    ''' </summary>
    Public g_Local As New CalreVo.Kernel.ClaLocalisation
    Public g_AppLayer As ReflexClient.AppLayer.ClaAppLayer
    Public g_WinUser As claWinUser

#End Region

End Module
