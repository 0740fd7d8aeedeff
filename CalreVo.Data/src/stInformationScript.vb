''' <summary>
''' Classe utilisé pour destockage des informations des scripts
''' </summary>
Public Class stInformationScript
  Public strDescription As String
  Public strNumVersionProgramme As String
  Public strNumVersionApplication As String
  Public strNumVersionResultat As String
  Public intNumRevisionApplication As Integer
  Public intNumRevisionResultat As Integer
  Public strCodeProgramme As String
  Public blnMultiPasse As Boolean
  Public strChemin As String

  Public Sub New()
  End Sub
End Class
