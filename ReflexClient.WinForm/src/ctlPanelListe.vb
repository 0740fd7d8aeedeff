' Declares the ctlPanelListe class without defining any members or behavior.
Imports ReflexClient
Imports ReflexClient.Ressources
Public Class ctlPanelListe

End Class
