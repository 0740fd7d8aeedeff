' Defines a cost-price cube on top of claAppCubeAbstract: the constructor passes its arguments to
' the base, sets this cube's table, key, abbreviation and filter options, then calls
' Initialiser_Cube. Completer_Table_Categories switches columns on or off from client parameters
' and from what f_Accepter_Colonne allows. Fill_Cube and ListeParam_Fill_Liste each rebuild the
' shared Filtre_Specifique string from scratch and then hand off to the base method.
' Delete_Record_TableCube removes the rows for one unit and third party and records a row count.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Public Class ClaAppCubePrixrevient
	Inherits claAppCubeAbstract


    Public Sub New(p_oBag As claBag, p_Id_env As Integer, p_DepuisSynchro As Boolean, p_DepuisFicheSociete As Boolean, p_Lite As Boolean)


        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        ' Runs before Initialiser_Cube, so the table name, keys and filter options are already set
        ' when initialisation runs.
        Ident_Type_Cube()
        Initialiser_Cube()
 
    End Sub

    Private Sub Ident_Type_Cube()
        'Any Change Here In Property : TypeCube => Must Concord With ReflexCubeServeur.ClaParamInitCube : Sub Ident_Type_Cube
        With Me
            ._TypeCube = eTypeCube.cubeMarge
            ._NomTableCube = "rfx_cube_prix_revient"
            ._Config_MesuresERP = True
            ._PrimaryKeyTableCube = "ubeprixrevientid"
            ._Config_frmListe_Options = True
            ._Cle_Registre_RestrictionCodesERP = "cprv"
            ._Abreviation = "cprv"
            ._Config_FiltrePrixRevient = True
            ._Config_FiltreCommandes = True
            ._Config_FiltreDevis = False
            ._Config_FiltreOpport = False
            ._NomTableRestriction = "rfx_restriction_cprv"
            ._Config_FiltreCommerciaux = True
            ._Config_FiltreAcheteurs = False
            ._Config_DepuisTablesCRM = False
            ._TypeCubeParent = eTypeCube.Soc_Tiers
            ._IdTableCube = eSchemaTable.cube_prix_revient
            ._AbreviationTableCube = "cprv"
            ._ExternalPushKey = "ubeprixrevientid"
            ._Config_FiltreAffretement = False
        End With
    End Sub

    Public Overrides Function Delete_Record_TableCube(p_datarow As DataRow, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

        Dim ret As Boolean

        ' The third-party code is quoted with single quotes doubled, so O'Brien becomes
        ' 'O''Brien'; the unit id goes in unquoted.
        Dim SQL_ As String = "delete from rfx_cube_prix_revient " _
            & "where ubeprixrevientuniteid=" & p_datarow("ubeprixrevientuniteid") _
            & " and ubeprixrevienttiers_CODE='" & p_datarow("ubeprixrevienttiers_CODE").ToString.Replace("'", "''") & "'"

        ret = _oDataCube.Delete_Record_TableCube(SQL_, False)
        ' Result_Count is the count from the data layer on success and -1 on failure.
        If ret Then
            Me._Result_Count = Me._oDataCube.Result_Count
        Else
            Me._Result_Count = -1
        End If
        Return ret
    End Function

    Public Overrides Sub Completer_Table_Categories()
        f_Schema_Ajouter_Categories_Code_Stat("stache")


        ' The parameter list is zero-based: for i = 2 the column is PRIX_REVIENT_2 and its Actif
        ' flag and label come from Parametre_Client_zpar(1).
        For i = 1 To 3
            Dim Name As String = "PRIX_REVIENT_" & i.ToString
            Dim Accepte As Boolean = MyBase.Parametre_Client_zpar(i - 1).Actif AndAlso f_Accepter_Colonne(Name)
            ' The column is switched off first, then turned back on with the parameter label only
            ' when it is accepted.
            f_Desactiver_Colonne(Name)
            f_Activer_ou_Desactiver_Colonne(Name, MyBase.Parametre_Client_zpar(i - 1).Libelle, Accepte)
        Next

        Dim Name2 As String = "ENTETE_COMMANDE"

        ' The order header column also needs both its parameter's Actif flag and
        ' f_Accepter_Colonne.
        Dim Accepte2 As Boolean = MyBase.Parametre_Entete_Commande.Actif AndAlso f_Accepter_Colonne(Name2)
        f_Desactiver_Colonne(Name2)
        f_Activer_ou_Desactiver_Colonne(Name2, MyBase.Parametre_Entete_Commande.Libelle, Accepte2)

        Dim AccepteQte As Boolean = f_Accepter_Colonne("QTE_STOCK")
        Dim AccepteVal As Boolean = f_Accepter_Colonne("PRIX_REVIENT")

        Dim AccepteQte_ACHAT As Boolean = f_Accepter_Colonne("QUANTITE_ACHETEE")


        'Categories QTE
        If Not AccepteQte Then
            f_Desactiver_Colonne("QTE_STOCK")
            f_Desactiver_Colonne("QTE_STOCK_RESERVE")
            f_Desactiver_Colonne("QTE_STOCK_DISPO")
            f_Desactiver_Colonne("QTE_STOCK_BRUT")
        End If
        'Categories Val
        If Not AccepteVal Then
            f_Desactiver_Colonne("PRIX_REVIENT")
            f_Desactiver_Colonne("CMUP")
            f_Desactiver_Colonne("CMUMP")
            f_Desactiver_Colonne("COEFFICIENT")
            f_Desactiver_Colonne("MARGE")
        End If
        'Categories ValTot
        If (Not AccepteQte OrElse Not AccepteVal) Then

            f_Desactiver_Colonne("VAL_STOCK")
        End If

        'Categories QTE_ACHETEE
        If Not AccepteQte_ACHAT Then
            f_Desactiver_Colonne("QUANTITE_ACHETEE")
            f_Desactiver_Colonne("PRIX_BRUT_HT_ACHETE")
            f_Desactiver_Colonne("PRIX_NET_HT_ACHETE")
            f_Desactiver_Colonne("DERNIER_PRIX_HT")
            f_Desactiver_Colonne("MONTANT_REMISE_HT_ACHETE")

            f_Desactiver_Colonne("TAUX_REMISE")
        End If
        ' The purchased total is switched off when either the stock quantity group or the
        ' purchased quantity group is refused.
        If (Not AccepteQte OrElse Not AccepteQte_ACHAT) Then

            f_Desactiver_Colonne("MONTANT_TOTAL_HT_ACHETE")
        End If
    End Sub
    ''' <summary>
    ''' Adds a clause only when commercial orders are selected. With production and without other
    ''' orders, it excludes PRO activity and the PRO, KIT and N line types. Without production, it
    ''' keeps rows with tstamp=0 and no rep_interv_id, whether or not other orders are selected.
    ''' </summary>
    Private Sub Filtre_Specifique_Livraisons()

        If FiltreSpecif_Cde_Commerciale Then
            If FiltreSpecif_Cde_Production Then
                If Not FiltreSpecif_Cde_Autre Then
                    Filtre_Specifique += " and ( atccode<>'PRO' and prjcdeligtype_CODE<>'PRO' and prjcdeligtype_CODE<>'KIT' and prjcdeligtype_CODE<>'N' )"
                End If
            Else
                If FiltreSpecif_Cde_Autre Then
                    Filtre_Specifique += " and ( tstamp=0 and rep_interv_id is null )"
                Else
                    Filtre_Specifique += " and ( tstamp=0 and rep_interv_id is null )"
                End If
            End If
        End If

    End Sub

    Public Overrides Sub Fill_Cube(ByVal ds As DataSet, ByVal p_demande_requete As eDemandeRequeteSQL)

        ' The filter is reset on every call, so clauses from an earlier fill are never carried
        ' over.
        Me.Filtre_Specifique = ""

        If Not FiltreInclureAnnules Then
            Filtre_Specifique = "ubeprixrevientid<>0"
        End If

        ' The clause for salespeople or buyers is built on the atynom_LIBELLE column here.
        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            Me.Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("atynom_LIBELLE")
        End If

        Filtre_Specifique_Livraisons()

        ' Filtre_Specifique is fully built before the base fill runs.
        MyBase.Fill_Cube(ds, p_demande_requete)

    End Sub

    Public Overrides Sub ListeParam_Fill_Liste(ByVal ds_Liste As DataSet, ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, p_Demande_Requete As eDemandeRequeteSQL)

        Me.Filtre_Specifique = ""

        If Not FiltreInclureAnnules Then
            ' This list keys its exclusion on mvtstockid, not on the cube's primary key.
            Filtre_Specifique = "mvtstockid<>0"
        End If

        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            ' The list filters salespeople or buyers on thrvendeur_LIBELLE, a different column
            ' from the one Fill_Cube uses.
            Me.Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("thrvendeur_LIBELLE")
        End If

        Filtre_Specifique_Livraisons()

        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)


    End Sub


End Class
