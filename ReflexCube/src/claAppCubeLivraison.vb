' Specialises the abstract cube for deliveries. The constructor sets the delivery table name,
' abbreviations, primary key and registry paths before the base cube initialisation runs. The
' configuration refresh reads registry parameters, and Completer_Table_Categories uses parameter
' values to relabel or hide columns. The cube fill and the list fill each rebuild the same extra
' SQL filter in Filtre_Specifique, which excludes cancelled rows and restricts by seller code,
' before handing over to the base fill.
Imports ReflexClient.Common

Partial Public Class claAppCubeLivraison
    Inherits ReflexClient.AppLayer.claAppCubeAbstract

    Public Sub New(ByVal p_oBag As claBag, _
                   ByVal p_Id_env As Integer, _
                   ByVal p_DepuisSynchro As Boolean, _
                   ByVal p_DepuisFicheSociete As Boolean, _
                   ByVal p_Lite As Boolean)
        ' Appel au ncontructeur de la classe mère
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        ' Runs first so the identity fields it sets are already in place when the base cube
        ' initialisation is called.
        InitialiserInstance()
        MyBase.Initialiser_Cube()
    End Sub

    ''' <summary>
    ''' Free-field counts used by Completer_Table_Categories, where index i from 1 to 3 reads the
    ''' zero-based parameter entry i - 1.
    ''' </summary>
    Private Const _Nombre_Champ_Libre_Client As Integer = 3
    Private Const _Nombre_Champ_Libre_LigneCommande As Integer = 3
    ' Filtres SQL : livraisons non annulées, et restriction sur le vendeur (cube puis liste)
    Private Const cst_SQL_Filtre_Non_Annulees As String = "X_ANNULE = 0"
    ''' <summary>
    ''' Seller column that both fills pass to the base class to build the restriction clause.
    ''' </summary>
    Private Const cst_Champ_Code_Vendeur As String = "X_CODE_VENDEUR"
    Private Const cst_Msg_Erreur_Colonnes As String = "Erreur lors de la préparation des colonnes du cube des livraisons."
    Private Const cst_Msg_Erreur_Parametres As String = "Erreur lors de la lecture des paramètres du cube des livraisons."

    ''' <summary>
    ''' The registry key set here is read by MiseAJour_Actualiser_Parametres_Configuration to load
    ''' the ERP code restriction.
    ''' </summary>
    Private Sub InitialiserInstance()
        _TypeCube = eTypeCube.cubeLivraison
        _NomTableCube = "CubeLivraison"
        _Abreviation = "LIV"
        _AbreviationTableCube = "LIV"
        _PrimaryKeyTableCube = "X_PK_HIST"
        _Cle_Registre_RestrictionCodesERP = "Restrict\Livraison"
        _ExternalPushKey = "Livraison"
        _Config_FiltreCommerciaux = True
        _Config_frmListe_Options = True
    End Sub

    Public Overrides Function Delete_Record_TableCube(ByVal p_datarow As System.Data.DataRow, _
                                                      Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

#If Not DEBUG Then
        ' The handler exists only outside DEBUG builds, so debug runs let the exception propagate,
        ' while release builds show a message and return False.
        Try
#End If
        Dim wkey As String
        Dim wresultat As Boolean

        ' Row values are concatenated into the where clause as they are, e.g. X_PK_HIST 42 and
        ' X_JOUR 5 give "X_PK_HIST = 42 AND X_JOUR = 5".
        wkey = "X_PK_HIST = " & p_datarow("X_PK_HIST") _
               & " AND X_JOUR = " & p_datarow("X_JOUR")

        wresultat = MyBase._oDataCube.Delete_Record_TableCube(wkey, False)

        ' A failed delete sets _Result_Count to -1; otherwise the count reported by the data layer
        ' is copied.
        If wresultat = False Then
            _Result_Count = -1
        Else
            _Result_Count = MyBase._oDataCube.Result_Count
        End If

        Return wresultat

#If Not DEBUG Then
        Catch ex As Exception
            MsgBox(cst_Msg_Erreur_Parametres, MsgBoxStyle.Critical, "Désolé, une erreur est survenue..")
            Return False
        End Try
#End If
    End Function

    '****************************************************************************
    'Mise à jour des paramètres de configuration
    '****************************************************************************
    Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()

#If Not DEBUG Then
        Try
#End If

        ' Runs before any registry read, so every value below is set after the reset.
        f_Raz_Parametres_Configuration()

        ' Read with an empty default; an empty value makes both fills skip the seller restriction.
        Filtre_Commerciaux_ou_Acheteurs = Registre_ReadKey_Env(_Cle_Registre_RestrictionCodesERP, "", False)

        Parametre_Devise = Registre_ReadKey_Env("DEVISE")

        MyBase.f_MiseAJour_Actualiser_Parametres_Commande()

        MyBase.f_MiseAJour_Actualiser_Parametres_Client()

        MyBase.f_MiseAJour_Actualiser_Parametres_Code_Stat()

        ' The default "True" keeps the delivery header column active when the key is absent.
        Parametre_Entete_Livraison.Actif = Registre_ReadKey_Env("entete_livraison_actif", "True", False)
        Parametre_Entete_Livraison.Libelle = Registre_ReadKey_Env("entete_livraison_libelle")

#If Not DEBUG Then
        Catch ex As Exception
            MsgBox(cst_Msg_Erreur_Parametres, MsgBoxStyle.Critical, "Désolé, une erreur est survenue...")
        End Try
#End If

    End Sub

    '****************************************************************************
    'Completer_Table_Categories
    '****************************************************************************
    Public Overrides Sub Completer_Table_Categories()

#If Not DEBUG Then
        Try
#End If

        Dim wdtCubeChamp As dsCubeSchema.dtCubeChampDataTable = _dsCubeSchema.dtCubeChamp
        Dim wNom_Champ As String
        Dim wDesactive As Boolean
        Dim i As Integer

        '## principe
        ' appeler la fonction  pour ajouter une colonne de la façon suivante:
        MyBase.f_Schema_Ajouter_Categories_Code_Stat("Categories")

        With Parametre_Client_zpar
            For i = 1 To _Nombre_Champ_Libre_Client
                wNom_Champ = "X_CHAMP_LIBRE_" & i.ToString
                ' A column is hidden only when its parameter is inactive and the base accepts the
                ' column; e.g. i = 2 tests X_CHAMP_LIBRE_2 against Parametre_Client_zpar(1). The
                ' label is passed in both cases.
                wDesactive = ((Parametre_Client_zpar(i - 1).Actif = False AndAlso MyBase.f_Accepter_Colonne(wNom_Champ) = True))
                MyBase.f_Activer_ou_Desactiver_Colonne(wNom_Champ, Parametre_Client_zpar(i - 1).Libelle, wDesactive)
            Next

            For i = 1 To _Nombre_Champ_Libre_LigneCommande
                wNom_Champ = "X_CMDE_CLI_EXTERNE_L" & i.ToString
                wDesactive = ((Parametre_Ligne_Commande(i - 1).Actif = False AndAlso MyBase.f_Accepter_Colonne(wNom_Champ) = True))
                MyBase.f_Activer_ou_Desactiver_Colonne(wNom_Champ, Parametre_Ligne_Commande(i - 1).Libelle, wDesactive)
            Next

            wNom_Champ = "X_CODE_VENDEUR"
            ' The seller column follows the order header parameter, whereas the buyer column below
            ' follows the delivery header parameter.
            wDesactive = ((Parametre_Entete_Commande.Actif = False AndAlso MyBase.f_Accepter_Colonne(wNom_Champ) = True))
            MyBase.f_Activer_ou_Desactiver_Colonne(wNom_Champ, Parametre_Entete_Commande.Libelle, wDesactive)

            wNom_Champ = "X_CODE_ACHETEUR"
            wDesactive = ((Parametre_Entete_Livraison.Actif = False AndAlso MyBase.f_Accepter_Colonne(wNom_Champ) = True))
            MyBase.f_Activer_ou_Desactiver_Colonne(wNom_Champ, Parametre_Entete_Livraison.Libelle, wDesactive)
            ' Accepting the deliverer column hides the contact code column.
            If MyBase.f_Accepter_Colonne("X_LIVREUR") = True Then
                MyBase.f_Desactiver_Colonne("X_CODE_CONTACT")
            End If
            ' The delivery comment column is hidden unless the default delivery comment column is
            ' accepted.
            If MyBase.f_Accepter_Colonne("X_COMMENTAIRE_LIVRAISON_PAR_DEFAUT") Then
            Else
                MyBase.f_Desactiver_Colonne("X_COMMENTAIRE_LIVRAISON")
            End If
        End With

#If Not DEBUG Then
        Catch ex As Exception
            MsgBox(cst_Msg_Erreur_Colonnes, MsgBoxStyle.Critical, Application.ProductName)
        End Try
#End If
    End Sub

    '****************************************************************************
    'Remplissage du cube
    '****************************************************************************
    Overrides Sub Fill_Cube(ByVal ds As System.Data.DataSet, _
                            ByVal p_demande_requete As eDemandeRequeteSQL)

        ' Cleared on every call because the restriction below is appended with &=, so a value left
        ' over from an earlier fill would otherwise accumulate.
        Filtre_Specifique = ""

        If FiltreInclureAnnules Then
        Else
            Filtre_Specifique = cst_SQL_Filtre_Non_Annulees
        End If

        If String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
        Else
            ' When FiltreInclureAnnules is set, Filtre_Specifique is still empty here, so the
            ' filter is the restriction clause alone.
            Filtre_Specifique &= MyBase.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(cst_Champ_Code_Vendeur)
        End If

        MyBase.Fill_Cube(ds, p_demande_requete)

    End Sub

    '****************************************************************************
    'Override de cette fonction à cause du filtre sur les vendeurs ou acheteurs
    'et les annulés
    '****************************************************************************
    Overrides Sub ListeParam_Fill_Liste(ByVal ds_Liste As DataSet, _
                                        ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, _
                                        ByVal p_Demande_Requete As eDemandeRequeteSQL)

        ' The filter is built in the same way as in Fill_Cube, so the list applies the same
        ' cancellation and seller conditions as the cube.
        Me.Filtre_Specifique = ""

        If FiltreInclureAnnules Then
        Else
            Filtre_Specifique = cst_SQL_Filtre_Non_Annulees
        End If

        If String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
        Else
            Filtre_Specifique &= MyBase.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(cst_Champ_Code_Vendeur)
        End If

        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)

    End Sub


End Class
