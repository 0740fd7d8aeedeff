Module [Global]

#Region "Objets globaux de l'application"

    ''' <summary>
    ''' Supplies the localized root captions through GetText, with a French fallback text.
    ''' </summary>
    Public g_Local As New CalreVo.Kernel.ClaLocalisation
    Public g_AppLayer As ReflexClient.AppLayer.ClaAppLayer
    Public g_WinUser As claWinUser

#End Region

End Module

''' <summary>
''' Numérotation des jours de l'axe temporel d'un cube (Numerotation_Jours de la configuration du
''' tableau), dans l'ordre de la liste de frmCubeConfig.
''' </summary>
Public Enum eNumerotationJour
    Jour_de_lAnnee = 0
    Jour_du_Mois = 1
    Jour_de_la_Semaine = 2
End Enum

''' <summary>
''' Granularité des achats (filtre du cube achats, Filtre_Granularite) : toutes les lignes, les
''' lignes de commande ou les réceptions.
''' </summary>
Public Enum eGranulariteAchat
    Tout = 0
    Commande = 1
    Reception = 2
End Enum

''' <summary>Cases de filtre de frmCube : la première reçoit la société quand le cube est ouvert depuis sa fiche.</summary>
Public Enum selFiltres
    FiltreSociete = 0
End Enum

''' <summary>Retour du choix de la valeur de remplacement d'un paramètre annulé (frmAdminParam).</summary>
Public Enum SelectionPiker
    Abandonner = 0
    Valider = 1
End Enum

''' <summary>Écriture des nombres dans une autre base.</summary>
Public Module NumerationTools

    ''' <summary>Le nombre en hexadécimal (majuscules), complété à gauche par des zéros jusqu'à p_Largeur chiffres.</summary>
    Public Function Convert_Integer_To_Hexa(ByVal p_Valeur As UInteger, ByVal p_Largeur As Integer) As String
        Return p_Valeur.ToString("X").PadLeft(p_Largeur, "0"c)
    End Function

End Module
