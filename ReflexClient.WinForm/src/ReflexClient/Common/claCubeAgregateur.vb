Imports ReflexClient.WinForm
Namespace Global.ReflexClient.Common


End Namespace
