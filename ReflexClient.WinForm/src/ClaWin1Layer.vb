Imports System.Windows.Forms
Imports CalreVo.Controls
Imports ReflexClient.AppLayer
Imports CalreVo.Kernel
Public Class ClaWin1Layer

    ''' <summary>
    ''' Constructeur de couche de présentaiton winforms. Nécessite couche applicative et service user et localisation déjà créés
    ''' </summary>
    ''' <param name="p_oLocal"></param>
    ''' <param name="p_oUser"></param>
    ''' <param name="p_oBaseCliente"></param>
    Public Sub New(ByVal p_oLocal As ClaLocalisation, ByVal p_oUser As claWinUser, ByVal p_oBaseCliente As ClaAppLayer)
        ' Other classes read g_AppLayer, g_Local and g_WinUser directly, so this must run before
        ' they are used. A second instance replaces all three values.
        g_AppLayer = p_oBaseCliente
        g_Local = p_oLocal
        g_WinUser = p_oUser
    End Sub


End Class
