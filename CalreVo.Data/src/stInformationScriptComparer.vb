Imports System.Collections.Generic

''' <summary>
''' Classe comparateur des informations des scripts
''' Va déterminer si un script doit oui ou non être lancé
''' </summary>
Partial Public Class stInformationScriptComparer
  Implements IComparer(Of stInformationScript)

  Public Sub New()
  End Sub

  ' Ordre de passage : version de l'application, puis révision de départ
  Public Function Compare(x As stInformationScript, y As stInformationScript) As Integer Implements IComparer(Of stInformationScript).Compare
    Dim vx As Version = Nothing, vy As Version = Nothing
    Version.TryParse(x.strNumVersionApplication, vx)
    Version.TryParse(y.strNumVersionApplication, vy)
    Dim r As Integer = If(vx Is Nothing, New Version(), vx).CompareTo(If(vy Is Nothing, New Version(), vy))
    If r = 0 Then r = x.intNumRevisionApplication.CompareTo(y.intNumRevisionApplication)
    Return r
  End Function
End Class
