Imports ReflexClient.WinForm
#Region " Imports "
Imports ReflexCube

Imports CalreVo.Kernel
Imports CalreVo.Controls
#End Region

Namespace Global.ReflexClient.Common
End Namespace
