Imports ReflexClient.WinForm
#Region " Imports "
Imports CalreVo.Controls
Imports CalreVo.Kernel
#End Region

Namespace Global.ReflexClient.Common

End Namespace
