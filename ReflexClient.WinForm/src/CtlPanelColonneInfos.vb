''' <summary>
''' Creates its controls through InitializeComponent and adds no state or behaviour of its own.
''' </summary>
Public Class CtlPanelColonneInfos

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
