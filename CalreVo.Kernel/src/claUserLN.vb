''' <summary>
''' Droits de l'utilisateur courant dans une licence nommée (obtenu par
''' claLicenceManager.Charger_User_Licence_Nommee). Valide seulement si la licence nommée est
''' authentique et nomme cet utilisateur.
''' </summary>
Public Class claUserLN

    Private ReadOnly _Options As claChaineOptions

    Friend Sub New(ByVal p_Valide As Boolean, ByVal p_Options As claChaineOptions, ByVal p_Message As String, ByVal p_EnDepassement As Boolean)
        _Valide = p_Valide
        _Options = If(p_Valide, p_Options, New claChaineOptions())
        _Message_Erreur = If(p_Valide, "", p_Message)
        _EnDepassement_DFA = p_Valide AndAlso p_EnDepassement
        _Texte_Depassement = If(_EnDepassement_DFA, p_Message, "")
    End Sub

    Public ReadOnly Property Valide As Boolean

    ''' <summary>Message qui explique pourquoi la licence nommée n'est pas valide.</summary>
    Public ReadOnly Property Message_Erreur As String

    ''' <summary>True si la date de fin d'abonnement est passée mais le délai accordé pas encore écoulé.</summary>
    Public ReadOnly Property EnDepassement_DFA As Boolean

    Public ReadOnly Property Texte_Depassement As String

    Public Function Get_OptionBool(ByVal p_Groupe As Integer, ByVal p_Numero As Integer) As Boolean
        Return _Options.GetOptionBool(p_Groupe, p_Numero)
    End Function

    Public Function Possede_Jeton(ByVal p_Jeton As Byte) As Boolean
        Return _Options.GetOptionJeton(p_Jeton) > 0
    End Function

End Class
