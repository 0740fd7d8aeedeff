Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.WinForm

''' <summary>
''' Builds what 003's MainViewModel builds for 009 (claBag, ClaAppLayer, claWinUser, ClaWin1Layer)
''' opens the user's last base as 003 does, and a window whose buttons open 009's screens as 003 does.
''' 003's other steps (licence check, login, synchronisations) are not part of it: without them the
''' user has no option. Without a server the base does not open (after the code's own retries) and
''' a screen that reads the base ends in its own error handling.
''' </summary>
Public Module Programme

    <STAThread>
    Public Sub Main()
        Dim oBag As New claBag(False)
        Dim oLocal As CalreVo.Kernel.ClaLocalisation = oBag.Local
        oBag.AddTrace("", 0)

        If Not oLocal.ReadLanguage() Then oBag.AddTrace("Local Language n'a pas pu être résolu", 0)
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(oLocal.Language)

        Dim assemblies As Assembly() = AppDomain.CurrentDomain.GetAssemblies()
        oLocal.AddRessource(ReflexClient.AppLayer.Asy.IdRes, "", "", assemblies)
        oLocal.AddRessource(ReflexClient.WinForm.Asy.IdRes, "", "", assemblies)

        Application.EnableVisualStyles()
        ' As 003's application error handlers: the error is shown, the program goes on.
        AddHandler Application.ThreadException, Sub(sender, e) MsgBox(e.Exception.Message, MsgBoxStyle.Critical)

        Dim oBaseCliente As New ClaAppLayer(oBag)
        ' claRfxSession.Initialiser_Base: opens the user's last base (without a server, its own error message).
        If Not oBaseCliente.Initialize(If(oBag.UserGlobalSettings.Lastbase = "", "ReflexClient", oBag.UserGlobalSettings.Lastbase)) Then MsgBox(oBaseCliente.ErrorMsg, MsgBoxStyle.Critical)
        Dim oWinUser As New claWinUser(oBag, oBaseCliente)
        Dim oWin1Layer As New ClaWin1Layer(oBag.Local, oWinUser, oBaseCliente)

        Application.Run(New frmExemple(oBag, oWinUser, oBaseCliente))
    End Sub

End Module
