Imports System.Collections.Generic

''' <summary>
''' Classe comparateur des informations des scripts
''' Va déterminer si un script doit oui ou non être lancé
''' </summary>
Partial Public Class stInformationScriptComparer
  Implements IComparer(Of stInformationScript)

  Public Sub New()
  End Sub
End Class
