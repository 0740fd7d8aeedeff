Imports CalreVo.Kernel

Module [Global]

    ''' <summary>
    ''' Created when the module loads; the other globals stay Nothing until assigned.
    ''' </summary>
    Public g_Local As New CalreVo.Kernel.ClaLocalisation

    Public g_WinLayer As claWin2Layer
    Public g_AppLayer As ReflexClient.AppLayer.ClaAppLayer
    Public g_AppUser As ReflexClient.AppLayer.claAppUser

    ''' <summary>
    ''' The start: splash, session bag, the windows layer (error handler), the application layer and
    ''' the licence check, which ends the program when it refuses; then the list of the bases and the
    ''' main window.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        Dim oSplash As New frmDemarrage
        oSplash.Show()
        oSplash.Refresh()
        Dim oBag As New ReflexClient.Common.claBag(True)
        g_WinLayer = New claWin2Layer
        Dim bLicenceOk As Boolean = g_WinLayer.Initialiser_Application(oBag)
        oSplash.Close()
        If Not bLicenceOk Then Exit Sub
        g_WinLayer.Mettre_a_jour_Liste_Bases()
        Application.Run(New frmMainAdmin(oBag))
        g_WinLayer.Terminer()
    End Sub
End Module
