''' <summary>
''' Configures a purchase-order cube on top of the abstract cube base. The constructor fills in the
''' cube's table, key, abbreviation and filter flags, then asks the base to initialise. Settings are
''' reloaded from environment registry keys and then used to hide schema columns whose source column
''' is rejected. Before the base fill methods run, the cube and list queries build an extra SQL
''' condition in Filtre_Specifique. Deletion builds its own SQL against the purchase header table
''' and records the affected row count.
''' </summary>
Public Class claAppCubeAchat
	Inherits ReflexClient.AppLayer.claAppCubeAbstract

    Public Sub New(p_oBag As ReflexClient.Common.claBag, p_Id_env As Integer, p_DepuisSynchro As Boolean, p_DepuisFicheSociete As Boolean, p_Lite As Boolean)
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        ' Configuration is set before the base initialisation is called, so Initialiser_Cube runs
        ' with these values already in place.
        f_Run_Initialise_Config()
        MyBase.Initialiser_Cube()
    End Sub

#Region "Config"
    Private Sub f_Run_Initialise_Config()
        With Me
            ._TypeCube = eTypeCube.Achat
            ._PrimaryKeyTableCube = "Id_entete_commande_ach"
            ._IdTableCube = eSchemaTable.Entete_Commande_Ach
            ._NomTableCube = "Entete_Commande_Ach"
            ._AbreviationTableCube = "ENCA"
            ._Abreviation = "ENCA"
            ._Config_DepuisTablesCRM = False
            ._Config_MesuresERP = False
            ._Cle_Registre_RestrictionCodesERP = "Restrict\Achat"
            ._NomTableRestriction = "Représentant"
            ._Config_frmListe_Options = True
            ._Config_FiltreAcheteurs = True
            ._Config_FiltreCommerciaux = False
            ._Config_FiltrePrixRevient = False
            ._Config_FiltreDevis = False
            ._Config_FiltreCommandes = False
            ._Config_FiltreAffretement = False
            ._Config_FiltreOpport = False
            ._ExternalPushKey = "Achat"
        End With
    End Sub
#End Region

#Region "Miscellaneous"
    'Surcharge

    Public Overrides Function Delete_Record_TableCube(p_datarow As DataRow, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean
        ' The row is identified by both its environment id and its header id. The !!Schema!! token
        ' stays in the text as it is passed to the data layer.
        Dim l_sql As String = "Delete From !!Schema!!.Entete_Commande_Ach where Id_env_Entete_Commande_Ach = " & p_datarow.Item("Id_Env_Entete_Commande_Ach") & _
                              " and Id_Entete_Commande_Ach = " & p_datarow.Item("Id_Entete_Commande_Ach")
        If Not _oDataCube.Delete_Record_TableCube(l_sql, False) Then
            ' A failed delete sets the count to -1, so callers can tell a failure apart from a
            ' delete that removed zero rows.
            _Result_Count = -1
            Return False
        End If
        _Result_Count = _oDataCube.Result_Count
        Return True
    End Function

    Public Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()
        ' The base reset runs first, so any parameter not read below keeps its reset state.
        MyBase.f_Raz_Parametres_Configuration()
        ' The restriction key defaults to an empty string, and an empty value makes both query
        ' methods skip the buyer restriction.
        Filtre_Commerciaux_ou_Acheteurs = Registre_ReadKey_Env(_Cle_Registre_RestrictionCodesERP, "", False)
        Parametre_Devise = Registre_ReadKey_Env("Devise", , False)
        Parametre_Entete_Commande_Ach.Actif = CBool(Registre_ReadKey_Env("Parametre_Entete_Commande_Ach_Actif", , False))
        Parametre_Entete_Commande_Ach.Libelle = Registre_ReadKey_Env("Parametre_Entete_Commande_Ach_Libelle", , False)
        f_MiseAJour_Actualiser_Parametres_Code_Stat()
        ' Only the first client parameter slot, index 0, is loaded for this cube.
        Parametre_Client_zpar(0).Actif = CBool(Registre_ReadKey_Env("ParamClientActif", , False))
        Parametre_Client_zpar(0).Libelle = Registre_ReadKey_Env("Parametre_Client_1", , False)
    End Sub

    Public Overrides Sub Completer_Table_Categories()
        With _dsCubeSchema
            With .dtCubeChamp

                Dim l_strcolonne As String
                Dim bLibelleColonneParamAchat As Boolean

                MyBase.f_Schema_Ajouter_Categories_Code_Stat("")

                'On va toiletter quelques colonnes inutiles/trop longues au niveau des libellés dans la table des colonnes disponibles (variable de cube)
                l_strcolonne = "Reference_val_catalog"
                bLibelleColonneParamAchat = Parametre_Entete_Commande_Ach.Actif
                ' The catalogue value column takes the configured label, and it stays active only
                ' when the purchase-header parameter is enabled and the column itself is accepted.
                f_Activer_ou_Desactiver_Colonne(l_strcolonne, Parametre_Entete_Commande_Ach.Libelle, bLibelleColonneParamAchat AndAlso f_Accepter_Colonne(l_strcolonne))
                ' Each check below follows one pattern: when a lead column is rejected, the key or
                ' detail columns that depend on it are disabled with it.
                If Not f_Accepter_Colonne("Reference_catalogue_Libelle") Then
                    f_Desactiver_Colonne("Reference_catalogue")
                    f_Desactiver_Colonne("Tarif_Annee")
                    f_Desactiver_Colonne("Tarif_Id_Tarif_moyen_annee")
                    f_Desactiver_Colonne("Tarif_Id_env_Tarif_moyen_annee")
                End If
                If Not f_Accepter_Colonne("Nom_Representant_Nom") Then
                    f_Desactiver_Colonne("Id_Env_Entete_Commande_Ach")
                    f_Desactiver_Colonne("Id_Entete_Commande_Ach")
                    f_Desactiver_Colonne("Id_val_Entite")
                End If
                ' Id_val_Entite also depends on the header environment id, so it is disabled even
                ' when the representative name column is accepted.
                If Not f_Accepter_Colonne("Id_Env_Entete_Commande_Ach") Then f_Desactiver_Colonne("Id_val_Entite")
                If Not f_Accepter_Colonne("Id_env_fournisseur") Then
                    f_Desactiver_Colonne("Id_Fournisseur")
                    f_Desactiver_Colonne("Nom_Fournisseur_Libelle1")
                    f_Desactiver_Colonne("Ville_Fournisseur")
                End If
                ' This covers the case where the supplier environment id is accepted but the
                ' supplier id is not. In that case only the town column is dropped.
                If Not f_Accepter_Colonne("Id_Fournisseur") Then
                    f_Desactiver_Colonne("Ville_Fournisseur")
                End If
                If Not f_Accepter_Colonne("Id_Depot") Then f_Desactiver_Colonne("Id_Env_Depot")
                If Not f_Accepter_Colonne("Id_transporteur") Then f_Desactiver_Colonne("Id_Env_Transporteur")
                If Not f_Accepter_Colonne("Id_acheteur") Then f_Desactiver_Colonne("Id_Env_Acheteur")
                If Not f_Accepter_Colonne("Code_devise") Then f_Desactiver_Colonne("Id_Env_devise")
                If Not f_Accepter_Colonne("Id_env_Parametre_client_zpar_0") Then f_Desactiver_Colonne("Id_Parametre_client_zpar_0")
                If Not f_Accepter_Colonne("Code_agence") Then f_Desactiver_Colonne("Id_agence")

            End With
        End With
    End Sub


#End Region

#Region "Requêtage"

    Public Overrides Sub Fill_Cube(ds As System.Data.DataSet, p_demande_requete As eDemandeRequeteSQL)

        ' The filter is rebuilt on every call. For example, with cancelled records excluded and a
        ' restriction set, it becomes "HasCotes = 1" followed by the clause built for
        ' Nom_Acheteur.
        Filtre_Specifique = ""
        If Not FiltreInclureAnnules Then
            Filtre_Specifique = "HasCotes = 1"
        End If

        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("Nom_Acheteur")
        End If
        MyBase.Fill_Cube(ds, p_demande_requete)
    End Sub

    'Surcharge : Requêtage table Liste (selon l'attribut Event_Renseigner_Parametres_Requete_SQL déclaré dans le schéma)
    Public Overrides Sub ListeParam_Fill_Liste(ds_Liste As DataSet, dt_Champs As ReflexClient.Common.dsListeConfig.dtListeChampDataTable, p_Demande_Requete As eDemandeRequeteSQL)
        Filtre_Specifique = ""

        If Not FiltreInclureAnnules Then
            Filtre_Specifique = "HasCotes = 1"
        End If
        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            ' The list query restricts on CodeCommercial, while the cube restricts on
            ' Nom_Acheteur.
            Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("CodeCommercial")
        End If
        ' The granularity condition is appended after the buyer restriction and before the base
        ' list query runs.
        f_Build_Where_Granularite()
        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
    End Sub
#End Region

#Region "Privee"
    'Filtre restrictif sur Granularité
    Private Sub f_Build_Where_Granularite()
        ' Only values 2 and 1 add a condition, and any other value leaves the filter unchanged.
        ' For example, granularity 1 with cancelled records excluded and no restriction gives
        ' "HasCotes = 1 AND Deliv_en_cours=1".
        Select Case Filtre_Granularite
            Case 2
                Filtre_Specifique &= " AND Commande_Interagences=1"
            Case 1
                Filtre_Specifique &= " AND Deliv_en_cours=1"
        End Select
    End Sub
#End Region


End Class
