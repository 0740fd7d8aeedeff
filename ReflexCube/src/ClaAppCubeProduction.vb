' Sets up a production-schedule cube over the tLignesProdHeure table and adapts the base cube's
' schema, fill and delete routines to it. The constructor sets the configuration fields before
' calling Initialiser_Cube. MiseAJour_Actualiser_Parametres_Configuration loads 30
' production-dependency settings from the environment registry, and Completer_Table_Categories
' turns each of them into a schema column. Both fill routines add a user restriction on
' CommandeHeure_IdUserEnt to Filtre_Specifique before handing off to the base class.
Imports ReflexClient.AppLayer
Imports ReflexClient.Common

Public Class ClaAppCubeProduction : Inherits claAppCubeAbstract

    Public Sub New(p_oBag As ReflexClient.Common.claBag, p_Id_env As Integer, p_DepuisSynchro As Boolean, p_DepuisFicheSociete As Boolean, p_Lite As Boolean)
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)

        'Configuration du Cube
        Configurer_Cube_Table()

        'Initialisation du Cube
        Initialiser_Cube()

    End Sub


    Private Sub Configurer_Cube_Table()

        ' Of the filter switches below, only the salespeople filter is enabled; CRM tables, ERP
        ' measures and the other document filters are turned off.
        _TypeCube = eTypeCube.eProduction

        _Config_DepuisTablesCRM = False
        _Config_FiltreOpport = False
        _Config_FiltreCommandes = False
        _Config_FiltreDevis = False
        _Config_FiltrePrixRevient = False

        _Config_FiltreAcheteurs = False
        _Config_FiltreCommerciaux = True

        _Config_MesuresERP = False

        _Config_FiltreAffretement = False

        _IdTableCube = eSchemaTable.tLignesProdHeure

        _NomTableCube = "tLignesProdHeure"

        _Abreviation = "PH"

        _PrimaryKeyTableCube = "tProductionSchedule_ID"

        _AbreviationTableCube = "PH"


        _NomTableRestriction = ""
        _Cle_Registre_RestrictionCodesERP = ""

        _ExternalPushKey = ""

        _Config_frmListe_Options = True

    End Sub

    Public Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()
        MyBase.f_Raz_Parametres_Configuration()

        Parametre_Devise = Registre_ReadKey_Env("sDevise", "", False)

        Me.f_MiseAJour_Actualiser_Parametres_Code_Stat()

        Filtre_Commerciaux_ou_Acheteurs = Registre_ReadKey_Env(_Cle_Registre_RestrictionCodesERP, "", False)

        Parametre_Entete_Commande.Libelle = Registre_ReadKey_Env("CommandeEnteteCube_Libelle", "", False)
        Parametre_Entete_Commande.Actif = Registre_ReadKey_Env("CommandeEnteteCube_Actif", "False", False)

        'Dépendances
        Dim i As Int32
        ' Dependency numbers 1 to 30 map to array slots 0 to 29: for i = 3,
        ' CommandeEnteteCube_DepProd3Actif fills slot 2, and its label defaults to "Dépendance 3".
        For i = 1 To 30
            Parametre_Dependance_Prod(i - 1).Actif = Registre_ReadKey_Env(String.Format("CommandeEnteteCube_DepProd{0}Actif", i), "False", False)
            Parametre_Dependance_Prod(i - 1).Libelle = Registre_ReadKey_Env(String.Format("CommandeEnteteCube_DepProd{0}Libelle", i), String.Format("Dépendance {0}", i), False)
        Next

    End Sub
    Public Overrides Sub Completer_Table_Categories()

        Dim dtCubeChamp As dsCubeSchema.dtCubeChampDataTable = _dsCubeSchema.dtCubeChamp
        Dim ColName As String

        'Code Stat 
        ColName = ""

        ' The column is shown only when the header option read from the registry is on and
        ' f_Accepter_Colonne accepts the name.
        Dim ColActif As Boolean = Parametre_Entete_Commande.Actif AndAlso f_Accepter_Colonne(ColName)

        Me.f_Activer_ou_Desactiver_Colonne(ColName, Parametre_Entete_Commande.Libelle, ColActif)
        f_Schema_Ajouter_Categories_Code_Stat("tClient")


        'Dépendances
        Dim i As Int32
        ' Each call appends one DepProd column, so this loop adds 30 schema rows after the
        ' existing ones.
        For i = 1 To 30
            Add_Dependance_Prod(i)
        Next

    End Sub

    Private Sub Add_Dependance_Prod(ByVal indice As Int32)

        Dim ColName As String = String.Format("DepProd{0}", indice)
        Dim ColLibelle As String = Parametre_Dependance_Prod(indice - 1).Libelle
        Dim ColActif As Boolean = Parametre_Dependance_Prod(indice - 1).Actif

        'La colonne n'est affichée que si elle est active et acceptée
        Dim ColAffichee As Boolean

        ' Flags both conditions, so an active dependency can still stay hidden if
        ' f_Accepter_Colonne rejects its name.
        ColAffichee = ColActif AndAlso f_Accepter_Colonne(ColName)

        Dim dataRow As dsCubeSchema.dtCubeChampRow
        Dim newId As Integer

        ' A new row takes the next free Position: an empty table gives 1, and a highest Position
        ' of 12 gives 13. Successive calls therefore get consecutive positions.
        If _dsCubeSchema.dtCubeChamp.Rows.Count = 0 Then
            newId = 0
        Else
            newId = _dsCubeSchema.dtCubeChamp.Compute("MAX(Position)", "")
        End If

        newId += 1

        dataRow = _dsCubeSchema.dtCubeChamp.AddNewRow(ColName, newId)

        ' If AddNewRow returns Nothing, this dependency is skipped and the remaining ones are
        ' still added.
        If dataRow Is Nothing Then
            Exit Sub
        End If

        dataRow.Cube_LongName = ColLibelle
        dataRow.List_LongName = ColLibelle
        ' A displayed column goes on the rows axis, otherwise on no axis; List_Field uses the same
        ' flag.
        dataRow.Cube_Axis = IIf(ColAffichee = True, ReflexClient.Common.eCubeAxis.Rows, ReflexClient.Common.eCubeAxis.NoAxis)
        dataRow.List_Field = ColAffichee
        dataRow.GroupName = ""
        dataRow.ShortName = ColLibelle
        dataRow.List_GridEnabled = True
        dataRow.List_FilterEnabled = True

    End Sub

    Public Overrides Sub Fill_Cube(ds As System.Data.DataSet, p_demande_requete As eDemandeRequeteSQL)

        ' The filter is reset on every call so a restriction from an earlier fill is not applied
        ' twice.
        Filtre_Specifique = ""

        If FiltreInclureAnnules = False Then Filtre_Specifique = ""

        ' The WHERE fragment is added only when a restriction list was loaded from the registry.
        If String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) = False Then
            Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("CommandeHeure_IdUserEnt")
        End If

        ' The base fill runs afterwards and applies Filtre_Specifique.
        MyBase.Fill_Cube(ds, p_demande_requete)
    End Sub

    Public Overrides Sub ListeParam_Fill_Liste(ds_Liste As DataSet, dt_Champs As dsListeConfig.dtListeChampDataTable, p_Demande_Requete As eDemandeRequeteSQL)
        ' Same filter building as Fill_Cube, but for the list view.
        Filtre_Specifique = ""

        If FiltreInclureAnnules = False Then Filtre_Specifique = ""

        If String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) = False Then
            Filtre_Specifique &= f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("CommandeHeure_IdUserEnt")
        End If

        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
    End Sub

    Public Overrides Function Delete_Record_TableCube(p_datarow As DataRow, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean
        ' Builds the key as "FieldName:FieldValue", e.g. field X with value 5 gives "X:5".
        Dim RestrictionTableName As String = "" & p_datarow("List_FieldName") & ":" & p_datarow("List_FieldValue")
        Dim ok = _oDataCube.Delete_Record_TableCube(RestrictionTableName, False)
        ' On failure _Result_Count becomes -1; on success it takes the data layer's count.
        If ok = False Then
            _Result_Count = -1
        Else
            _Result_Count = _oDataCube.Result_Count
        End If

        Return ok

    End Function

End Class
