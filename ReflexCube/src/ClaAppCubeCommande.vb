''' <summary>
''' Couche client applicative pour les Commandes
''' </summary>
Partial Public Class ClaAppCubeCommande
    Inherits ReflexClient.AppLayer.claAppCubeAbstract

#Region " Initialisations lors de la création de l'application"
    ''' <summary>
    ''' Constructeur
    ''' </summary>
    ''' <param name="p_oBag"></param>
    ''' <param name="p_Id_env"></param>
    ''' <param name="p_DepuisSynchro"></param>
    ''' <param name="p_DepuisFicheSociete"></param>
    ''' <param name="p_Lite"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal p_oBag As ReflexClient.Common.claBag, ByVal p_Id_env As Integer, _
      ByVal p_DepuisSynchro As Boolean, ByVal p_DepuisFicheSociete As Boolean, ByVal p_Lite As Boolean)
        ' The base constructor runs before any cube-specific field is set, so nothing it does can
        ' see the values assigned in Initialiser_Variables. Initialiser_Cube is called only after
        ' those fields are filled.
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)

        '
        Initialiser_Variables()

        '
        Initialiser_Cube()
    End Sub
#End Region

    ''' <summary>
    ''' Gives the order cube its identity: table CubeCmdGL keyed on ID_CMDGL, and the registry key
    ''' later read into Filtre_Commerciaux_ou_Acheteurs. Delete_Record_TableCube hard-codes the same
    ''' table and key names in its SQL, so changing _NomTableCube or _PrimaryKeyTableCube alone
    ''' leaves the delete pointing at the old ones.
    ''' </summary>
    Private Sub Initialiser_Variables()
        _TypeCube = eTypeCube.cubecommande
        _NomTableCube = "CubeCmdGL"
        _Abreviation = "CMD"
        _AbreviationTableCube = "CMD"
        _PrimaryKeyTableCube = "ID_CMDGL"
        _Cle_Registre_RestrictionCodesERP = "Restrict\Commande"
        _ExternalPushKey = "Commande"
        _Config_FiltreCommerciaux = True
        _Config_FiltreCommandes = True
        _Config_frmListe_Options = True
    End Sub

#Region " Méthodes Overrides"

    ''' <summary>
    ''' Supprimer la ligne du Cube et de la table de base
    ''' </summary>
    ''' <param name="p_datarow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Delete_Record_TableCube(ByVal p_datarow As System.Data.DataRow, _
            Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean
        ' A row is identified by the pair ID_CMDGL and ETBID, both concatenated from the DataRow
        ' into the statement. For example, ID_CMDGL 125 and ETBID 2 give "DELETE FROM CubeCmdGL
        ' WHERE ID_CMDGL = 125 AND ETBID = 2". The function name doubles as the return variable,
        ' so the Boolean from the data layer is also this method's result.
        Delete_Record_TableCube = _oDataCube.Delete_Record_TableCube("DELETE FROM CubeCmdGL WHERE ID_CMDGL = " & _
               p_datarow("ID_CMDGL") & " AND ETBID = " & p_datarow("ETBID"), p_Delete_Aussi_Table_Jumelle)

        '
        If Delete_Record_TableCube Then
            ' After a successful delete the count comes from the data layer, so callers read
            ' _Result_Count rather than the returned Boolean to know how many rows went.
            _Result_Count = _oDataCube.Result_Count
        Else
            ' -1 marks a failed delete, distinct from a successful delete that removed zero rows.
            _Result_Count = -1
        End If

        '
    End Function

    ''' <summary>
    ''' MiseAJour des paramètres de configuration
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()
        '
        f_Raz_Parametres_Configuration()

        '
        f_MiseAJour_Actualiser_Parametres_Code_Stat()

        '
        f_MiseAJour_Actualiser_Parametres_Client()

        '
        Parametre_Devise = Registre_ReadKey_Env("CategorieDevise_Standard", "", False)

        '
        Filtre_Commerciaux_ou_Acheteurs = Registre_ReadKey_Env(_Cle_Registre_RestrictionCodesERP, "", False)

        '
        f_MiseAJour_Actualiser_Parametres_Commande()

        '
    End Sub

    ''' <summary>
    ''' Préfixer la table Cube avec les colonnes supplémentaires
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Completer_Table_Categories()
        '
        With _dsCubeSchema.dtCubeChamp

            '
            f_Schema_Ajouter_Categories_Code_Stat("IdCodeStat")

            '
            ''''''''''''
            '-- Code Stat
            ''''''''''''
            '
            Dim L_IdentifiantMesure_Temp As String

            '
            For I_IdCodeStat As Integer = 1 To 3
                ' The loop runs for n = 1 to 3 but the parameter arrays are zero-based, so each
                ' array must hold at least three entries. For example, n = 2 builds "IdCodeStat_2"
                ' and reads Parametre_Client_zpar(1). The flag is True only when that parameter is
                ' Actif and the column is accepted, and despite its name it is passed as the third
                ' argument together with the parameter's label.
                L_IdentifiantMesure_Temp = "IdCodeStat_" & I_IdCodeStat.ToString
                Dim bDesactive As Boolean = Parametre_Client_zpar(I_IdCodeStat - 1).Actif AndAlso f_Accepter_Colonne(L_IdentifiantMesure_Temp)
                f_Activer_ou_Desactiver_Colonne(L_IdentifiantMesure_Temp, Parametre_Client_zpar(I_IdCodeStat - 1).Libelle, bDesactive)

                '
                L_IdentifiantMesure_Temp = "FL_ZLIBRE_" & I_IdCodeStat.ToString
                ' The same rule applies to the line free zones FL_ZLIBRE_1..3, driven by
                ' Parametre_Ligne_Commande at index n - 1.
                bDesactive = Parametre_Ligne_Commande(I_IdCodeStat - 1).Actif AndAlso f_Accepter_Colonne(L_IdentifiantMesure_Temp)
                f_Activer_ou_Desactiver_Colonne(L_IdentifiantMesure_Temp, Parametre_Ligne_Commande(I_IdCodeStat - 1).Libelle, bDesactive)
            Next

            '
            Dim bDesactive_Temp As Boolean = Parametre_Entete_Commande.Actif AndAlso f_Accepter_Colonne("FC_ZLIBRE")
            ' There is only one header free zone, so FC_ZLIBRE is handled once outside the loop
            ' with Parametre_Entete_Commande.
            f_Activer_ou_Desactiver_Colonne("FC_ZLIBRE", Parametre_Entete_Commande.Libelle, bDesactive_Temp)

            '
            ''''''''''''
            '-- Personnalisés
            ''''''''''''
            '
            Dim bAutoriserPersonnalise As Boolean = f_Accepter_Colonne("ENT_LIBRE")
            '
            If bAutoriserPersonnalise = False Then
                ' Refusing ENT_LIBRE switches off these five columns together. Each of them is
                ' also switched off further down by one of the date or hour groups, so it stays
                ' visible only when both checks pass.
                f_Desactiver_Colonne("FCLIEN")
                f_Desactiver_Colonne("FCRSNS")
                f_Desactiver_Colonne("FCRSNP")
                f_Desactiver_Colonne("FCRSTEL")
                f_Desactiver_Colonne("FCRSEMAIL")
            End If


            ''''''''''''
            '-- Codes champs
            ''''''''''''
            '
            If f_Accepter_Colonne("CL_NCLI") = False Then
                ' The client detail columns depend on CL_NCLI being accepted. CL_PRENOM, CL_RSN2,
                ' CL_ASSUJETTI_TVA and CL_ADR1 are also switched off below by the hour, delivery,
                ' type-of-end-period and cancellation groups respectively.
                f_Desactiver_Colonne("CL_RSN1")
                f_Desactiver_Colonne("CL_RSN2")
                f_Desactiver_Colonne("CL_PRENOM")
                f_Desactiver_Colonne("CL_ASSUJETTI_TVA")
                f_Desactiver_Colonne("CL_ADR1")
            End If

            ' AR_GROUPE is only kept when the article reference column AR_REF is accepted.
            If f_Accepter_Colonne("AR_REF") = False Then
                f_Desactiver_Colonne("AR_GROUPE")
            End If

            ' The EAN column follows the line article number FL_NART.
            If f_Accepter_Colonne("FL_NART") = False Then
                f_Desactiver_Colonne("FL_GencodeEAN")
            End If

            ' From here on, each column is gated on its own acceptance rather than on a parent
            ' column.
            If f_Accepter_Colonne("FC_NCOLI") = False Then
                f_Desactiver_Colonne("FC_NCOLI")
            End If

            If f_Accepter_Colonne("RC_ARTICLE") = False Then
                f_Desactiver_Colonne("RC_ARTICLE")
            End If

            If f_Accepter_Colonne("RC_FAMILLE") = False Then
                f_Desactiver_Colonne("RC_FAMILLE")
            End If

            If f_Accepter_Colonne("FC_ZCLIREF1") = False Then
                f_Desactiver_Colonne("FC_ZCLIREF1")
            End If

            If f_Accepter_Colonne("FC_ZCLIREF2") = False Then
                f_Desactiver_Colonne("FC_ZCLIREF2")
            End If

            '
            Dim bDesactive_Entete_Date_Completes As Boolean = f_Accepter_Colonne("FC_DOCDATE")
            ' These Booleans are True when the column is accepted, despite the "Desactive" in
            ' their names. A False value is what triggers switching off the whole group of derived
            ' columns (month, week, day, end) below.
            Dim bDesactive_Entete_Heure As Boolean = f_Accepter_Colonne("FC_DOCHEUR")
            Dim bDesactive_Entete_Date_Livraison As Boolean = f_Accepter_Colonne("FC_DDELIV")
            Dim bDesactive_Entete_Date_Annulation As Boolean = f_Accepter_Colonne("FC_DDANNUL")
            Dim bDesactive_Entete_TypFinPeriodeLivraison As Boolean = f_Accepter_Colonne("FC_TYPFINPERLIV")
            '
            If bDesactive_Entete_Date_Completes = False Then
                f_Desactiver_Colonne("FC_DOCDATE")
                f_Desactiver_Colonne("FC_DOCMOIS")
                f_Desactiver_Colonne("FC_DOCSEM")
                f_Desactiver_Colonne("FC_DOCJOUR")
            End If
            If bDesactive_Entete_Heure = False Then
                f_Desactiver_Colonne("FC_DOCHEUR")
                f_Desactiver_Colonne("FC_DOCHEURPLUS1")
                f_Desactiver_Colonne("FC_DOCHEURESPE")
                f_Desactiver_Colonne("FCRSNP")
                f_Desactiver_Colonne("FC_DOCHEURSEM")
                f_Desactiver_Colonne("CL_PRENOM")
            End If
            ' Epoch columns combine two sources, so they are switched off as soon as either one is
            ' refused. For example, if the date is accepted but the hour is refused,
            ' FC_DOCHEUREPOCH is still disabled.
            If bDesactive_Entete_Date_Completes = False OrElse bDesactive_Entete_Heure = False Then
                f_Desactiver_Colonne("FC_DOCHEUREPOCH")
            End If

            If bDesactive_Entete_Date_Livraison = False Then
                f_Desactiver_Colonne("FC_DDELIV")
                f_Desactiver_Colonne("FC_DDELIV_MOIS")
                f_Desactiver_Colonne("FC_DDELIV_SEM")
                f_Desactiver_Colonne("FCRSNS")
                f_Desactiver_Colonne("FC_DDELIV_JOUR")
                f_Desactiver_Colonne("CL_RSN2")
                f_Desactiver_Colonne("FC_DDELIV_FIN")
            End If
            ' The delivery-from-document epoch needs both the document date and the delivery date
            ' groups.
            If bDesactive_Entete_Date_Completes = False OrElse bDesactive_Entete_Date_Livraison = False Then
                f_Desactiver_Colonne("FC_DDELIV_DOCEPOCH")
            End If

            If bDesactive_Entete_Date_Annulation = False Then
                f_Desactiver_Colonne("FC_DDANNUL")
                f_Desactiver_Colonne("FC_DDANNUL_MOIS")
                f_Desactiver_Colonne("FC_DDANNUL_SEM")
                f_Desactiver_Colonne("FCRSEMAIL")
                f_Desactiver_Colonne("FC_DDANNUL_JOUR")
                f_Desactiver_Colonne("CL_ADR1")
            End If
            ' Same two-source rule for the cancellation date measured from the document date.
            If bDesactive_Entete_Date_Completes = False OrElse bDesactive_Entete_Date_Annulation = False Then
                f_Desactiver_Colonne("FC_DDANNUL_DOCEPOCH")
            End If

            If bDesactive_Entete_TypFinPeriodeLivraison = False Then
                f_Desactiver_Colonne("FC_TYPFINPERLIV")
                f_Desactiver_Colonne("FC_TYPFINPERLIV_MOIS")
                f_Desactiver_Colonne("FC_TYPFINPERLIV_SEM")
                f_Desactiver_Colonne("FCRSTEL")
                f_Desactiver_Colonne("FC_TYPFINPERLIV_JOUR")
                f_Desactiver_Colonne("CL_ASSUJETTI_TVA")
                f_Desactiver_Colonne("FC_TYPFINPERLIV_FIN")
            End If
            ' Same two-source rule for the type-of-end-period delivery measured from the document
            ' date.
            If bDesactive_Entete_Date_Completes = False OrElse bDesactive_Entete_TypFinPeriodeLivraison = False Then
                f_Desactiver_Colonne("FC_TYPFINPERLIV_DOCEPOCH")
            End If

            ' This epoch combines the delivery date and the type-of-end-period group rather than
            ' the document date, so FC_DOCDATE plays no part here.
            If bDesactive_Entete_Date_Livraison = False OrElse bDesactive_Entete_TypFinPeriodeLivraison = False Then
                f_Desactiver_Colonne("FC_DDELIVEPOCH")
            End If

            '
        End With

        '
    End Sub
#End Region

#Region " Filtres spécifiques"
    ''' <summary>
    ''' Filtres spécifiques suivant le module applicatif
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Construire_Filtres_Specifiques()

        '
        If FiltreSpecif_Cde_Commerciale Then
            ' Each unticked order kind excludes one FC_DOCTYP value: commercial excludes 3,
            ' production excludes 4, and other excludes 31. For example, commercial ticked,
            ' production ticked and other unticked appends only "FC_DOCTYP <> 31 AND ". When all
            ' three are ticked, or none is, nothing is appended and no type restriction applies.
            ' Every clause ends with "AND ".
            If FiltreSpecif_Cde_Production Then
                If FiltreSpecif_Cde_Autre = False Then Filtre_Specifique &= "FC_DOCTYP <> 31 AND "
            ElseIf FiltreSpecif_Cde_Autre Then
                Filtre_Specifique &= "FC_DOCTYP <> 4 AND "
            Else
                Filtre_Specifique &= "FC_DOCTYP <> 4 AND FC_DOCTYP <> 31 AND "
            End If
        ElseIf FiltreSpecif_Cde_Production Then
            If FiltreSpecif_Cde_Autre Then
                Filtre_Specifique &= "FC_DOCTYP <> 3 AND "
            Else
                Filtre_Specifique &= "FC_DOCTYP <> 3 AND FC_DOCTYP <> 31 AND "
            End If
        ElseIf FiltreSpecif_Cde_Autre Then
            ' This is reached only when commercial and production are both unticked, so only type
            ' 31 remains allowed.
            Filtre_Specifique &= "FC_DOCTYP <> 3 AND FC_DOCTYP <> 4 AND "
        End If

        '
    End Sub

    ''' <summary>
    ''' Remplir le cube avec les données
    ''' </summary>
    ''' <param name="ds"></param>
    ''' <param name="p_demande_requete"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Fill_Cube(ByVal ds As DataSet, ByVal p_demande_requete As eDemandeRequeteSQL)
        'période métier, suppression commercial et filtre annulé
        '
        Filtre_Specifique = ""
        ' Filtre_Specifique is rebuilt from empty on every call, so repeated fills do not pile up
        ' clauses. Order lines with a zero balance quantity are dropped unless cancelled orders
        ' are requested. The commercial restriction and then the type exclusions are appended
        ' before the base fill runs.
        If FiltreInclureAnnules = False Then Filtre_Specifique = "FC_SLDQTE <> 0 "
        '
        If String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) = False _
              Then Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("CL_NCOMMER")

        '
        Construire_Filtres_Specifiques()

        '
        MyBase.Fill_Cube(ds, p_demande_requete)

        '
    End Sub

    ''' <summary>
    ''' Remplir la liste de paramètres
    ''' </summary>
    ''' <param name="ds_Liste"></param>
    ''' <param name="dt_Champs"></param>
    ''' <param name="p_Demande_Requete"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ListeParam_Fill_Liste(ByVal ds_Liste As DataSet, _
            ByVal dt_Champs As ReflexClient.Common.dsListeConfig.dtListeChampDataTable, _
            ByVal p_Demande_Requete As eDemandeRequeteSQL)
        'période métier, suppression commercial et filtre annulé
        '
        Filtre_Specifique = ""
        ' The filter is built by the same sequence as in Fill_Cube, so the list and the cube see
        ' the same rows. A change to one method must be mirrored in the other.
        If FiltreInclureAnnules = False Then Filtre_Specifique = "FC_SLDQTE <> 0 "
        '
        If String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) = False _
              Then Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("CL_NCOMMER")

        '
        Construire_Filtres_Specifiques()

        '
        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)

        '
    End Sub
#End Region

End Class
