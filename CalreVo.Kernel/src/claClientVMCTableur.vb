Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' Client du relais tableur (service local qui construit le classeur pour le poste, utile en
''' multi-session). Connexion TCP sur ce poste, au port des préférences de l'utilisateur.
''' Chaque commande est envoyée comme un nombre de champs (Int32) suivi des champs (chaînes
''' préfixées par leur longueur, UTF-8) ; le relais répond par un booléen (succès) et un texte
''' (valeur rendue, ou message d'erreur).
''' </summary>
Public Class claClientVMCTableur

    ''' <summary>Version minimale du relais que ce client sait piloter.</summary>
    Public Const c_Version_Minimale As String = "2.0"

    Private _Type_Client As String
    Private _Client As TcpClient
    Private _Writer As BinaryWriter
    Private _Reader As BinaryReader

    ''' <param name="p_Type_Client">Type du client annoncé au relais (par exemple "05" pour le client Windows).</param>
    Public Sub New(ByVal p_Type_Client As String)
        _Type_Client = p_Type_Client
    End Sub

    Public ReadOnly Property Message_Erreur As String = ""

    ''' <summary>Version annoncée par le relais ; "?" tant qu'elle n'est pas connue.</summary>
    Public ReadOnly Property Version_VMC As String = "?"

    ''' <summary>Les lignes de détail portent leur format ("valeur/Fformat") ; à fixer avant Initialiser_Nouveau_Document.</summary>
    Public Property Donnees_Avec_Format As Boolean

    Public ReadOnly Property Version_VMC_Compatible As Boolean
        Get
            Dim oVersion As Version = Nothing
            Return Version.TryParse(_Version_VMC, oVersion) AndAlso oVersion >= New Version(c_Version_Minimale)
        End Get
    End Property

    ''' <summary>Se connecte au relais sur ce poste et lit sa version.</summary>
    Public Function Connexion_Serveur(ByVal p_Port As Integer) As Boolean
        Try
            _Client = New TcpClient()
            _Client.ReceiveTimeout = 60000
            _Client.SendTimeout = 60000
            _Client.Connect("localhost", p_Port)
            _Writer = New BinaryWriter(_Client.GetStream(), Text.Encoding.UTF8)
            _Reader = New BinaryReader(_Client.GetStream(), Text.Encoding.UTF8)
        Catch ex As Exception
            _Message_Erreur = "Connexion impossible au relais tableur (port " & p_Port & ") : " & ex.Message
            Deconnexion_Serveur()
            Return False
        End Try
        Dim sVersion As String = Nothing
        If Not f_Commande_Reponse(sVersion, "CLIENT", _Type_Client) Then
            Deconnexion_Serveur()
            Return False
        End If
        _Version_VMC = If(String.IsNullOrWhiteSpace(sVersion), "?", sVersion.Trim())
        Return True
    End Function

    Public Sub Deconnexion_Serveur()
        Try
            If _Client IsNot Nothing Then _Client.Close()
        Catch
        End Try
        _Client = Nothing
        _Writer = Nothing
        _Reader = Nothing
    End Sub

    Public Function Initialiser_Nouveau_Document() As Boolean
        Return f_Commande("NOUVEAU", If(Donnees_Avec_Format, "1", "0"))
    End Function

    ''' <summary>Dimensions des entêtes (niveaux de colonnes et de lignes) et options de présentation.</summary>
    Public Function Configurer(ByVal p_Nb_Niveaux_Colonnes As Integer, ByVal p_Nb_Niveaux_Lignes As Integer, ByVal p_Option1 As String, ByVal p_Option2 As String) As Boolean
        Return f_Commande("CONFIGURER", p_Nb_Niveaux_Colonnes.ToString(), p_Nb_Niveaux_Lignes.ToString(), p_Option1, p_Option2)
    End Function

    Public Function Definir_Valeurs_Defaut(ByVal p_Valeur1 As Integer, ByVal p_Valeur2 As Integer) As Boolean
        Return f_Commande("DEFAUTS", p_Valeur1.ToString(), p_Valeur2.ToString())
    End Function

    Public Function Ajouter_Ligne_Titre(ByVal p_Titre As String) As Boolean
        Return f_Commande("TITRE", p_Titre)
    End Function

    Public Function Ajouter_Entete_Colonne(ByVal p_Entete As String) As Boolean
        Return f_Commande("COLONNE", p_Entete)
    End Function

    Public Function Ajouter_Entete_Colonne_MultiNiveaux(ByVal p_Textes() As String, ByVal p_Couleurs() As Color, ByVal p_Couleur As Color) As Boolean
        Return f_Commande(f_Champs_MultiNiveaux("COLONNE_NIVEAUX", p_Textes, p_Couleurs, p_Couleur))
    End Function

    Public Function Ajouter_Entete_Ligne_MultiNiveaux(ByVal p_Textes() As String, ByVal p_Couleurs() As Color, ByVal p_Couleur As Color) As Boolean
        Return f_Commande(f_Champs_MultiNiveaux("LIGNE_NIVEAUX", p_Textes, p_Couleurs, p_Couleur))
    End Function

    ''' <summary>Annonce que les lignes qui suivent sont des lignes de détail.</summary>
    Public Function Ajouter_Type_Ligne_Detail() As Boolean
        Return f_Commande("DETAIL")
    End Function

    ''' <summary>Une ligne de détail déjà mise en forme (valeurs préfixées par leur longueur).</summary>
    Public Function Ajouter_Donnees_Detail(ByVal p_Ligne As String) As Boolean
        Return f_Commande("DONNEES", p_Ligne)
    End Function

    ''' <summary>Une ligne de détail, une valeur par cellule.</summary>
    Public Function Ajouter_Donnees_Detail(ByVal p_Cellules As List(Of String)) As Boolean
        Dim tChamps As New List(Of String) From {"CELLULES"}
        tChamps.AddRange(p_Cellules)
        Return f_Commande(tChamps.ToArray())
    End Function

    ''' <summary>Le classeur sera enregistré dans p_Fichier, la feuille nommée p_Feuille.</summary>
    Public Function Ajouter_Sortie_Fichier(ByVal p_Fichier As String, ByVal p_Feuille As String) As Boolean
        Return f_Commande("SORTIE", p_Fichier, p_Feuille)
    End Function

    Public Function Finaliser_Document() As Boolean
        Return f_Commande("FIN")
    End Function

    Private Shared Function f_Champs_MultiNiveaux(ByVal p_Commande As String, ByVal p_Textes() As String, ByVal p_Couleurs() As Color, ByVal p_Couleur As Color) As String()
        Dim tChamps As New List(Of String) From {p_Commande, ColorTranslator.ToHtml(p_Couleur)}
        For i As Integer = 0 To p_Textes.Length - 1
            tChamps.Add(If(p_Textes(i), ""))
            tChamps.Add(If(p_Couleurs IsNot Nothing AndAlso i < p_Couleurs.Length, ColorTranslator.ToHtml(p_Couleurs(i)), ""))
        Next
        Return tChamps.ToArray()
    End Function

    Private Function f_Commande(ByVal ParamArray p_Champs() As String) As Boolean
        Dim sReponse As String = Nothing
        Return f_Commande_Reponse(sReponse, p_Champs)
    End Function

    Private Function f_Commande_Reponse(ByRef p_Reponse As String, ByVal ParamArray p_Champs() As String) As Boolean
        If _Client Is Nothing Then
            _Message_Erreur = "Le relais tableur n'est pas connecté."
            Return False
        End If
        Try
            _Writer.Write(p_Champs.Length)
            For Each sChamp As String In p_Champs
                _Writer.Write(If(sChamp, ""))
            Next
            _Writer.Flush()
            Dim bOk As Boolean = _Reader.ReadBoolean()
            p_Reponse = _Reader.ReadString()
            If Not bOk Then _Message_Erreur = p_Reponse
            Return bOk
        Catch ex As Exception
            _Message_Erreur = "Communication interrompue avec le relais tableur (" & p_Champs(0) & ") : " & ex.Message
            Return False
        End Try
    End Function

End Class
