' Specializes the shared cube base class for invoice data. The constructor lets the base class
' build its state, then sets the invoice table identity, abbreviations, registry key and feature
' flags, which are in place when Initialiser_Cube runs. Refreshing the configuration reads a
' salesperson or buyer restriction and a currency from the environment registry, then reloads the
' order, stat-code and client parameters that the column activation step relies on. Each cube or
' list fill rebuilds Filtre_Specifique from that restriction before delegating to the base class.
Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.AppLayer
Partial Public Class ClaAppCubeFacture
    Inherits ReflexClient.AppLayer.claAppCubeAbstract


    Public Sub New(p_oBag As claBag, p_Id_env As Integer, p_DepuisSynchro As Boolean, p_DepuisFicheSociete As Boolean, p_Lite As Boolean)

        ' VB requires the base constructor call first; the personalisation values are then set
        ' before the common initialisation.
        MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
        ' *** Personnalisation *** '
        Cube_Facture_Personnalisation()

        ' *** Base pour tous ***'
        Initialiser_Cube()

    End Sub

    ' Colonnes de la table du cube des factures
    Private Const cAppCube_NomTableCubeAbs As String = "NUM_FACTURE"
    ''' <summary>
    ''' Used only with NUM_FACTURE to build the label passed to the data layer on deletion.
    ''' </summary>
    Private Const cAppCube_NomTableCube As String = "NUM_LIGNE"
    Private Const cAppCube_Libelle_Acheteurs_ou_Commerciaux As String = "COMMERCIAL"
    ''' <summary>
    ''' Prefix completed with 1 to 3 in Completer_Table_Categories, giving CODE_STAT_LIBRE_1 to
    ''' CODE_STAT_LIBRE_3.
    ''' </summary>
    Private Const cAppCube_CodeStatLibre As String = "CODE_STAT_LIBRE_"
    Private Const cAppCube_CodeInstanceLibre As String = "INSTANCE_LIBRE_"
    Private Const cAppCube_CodeCmdeClient As String = "NUM_CMDE_CLIENT"
    Private Const cAppCube_Acheteur As String = "ACHETEUR"
    Private Const cAppCube_Code_CommClient1 As String = "CODE_COMM_CLIENT_1"
    Private Const cAppCube_Facturee As String = "COMMERCIAL_FACTURE"
    Private Const cAppCube_Commandee As String = "COMMERCIAL_COMMANDE"
    Private Const _Params_Devise As String = "Devise"

    ''' <summary>
    ''' Fills protected base fields: NUM_FACTURE becomes the primary key, and "Restrict\Facture" is
    ''' the registry key read later for the restriction filter.
    ''' </summary>
    Private Sub Cube_Facture_Personnalisation()
        _TypeCube = eTypeCube.cubeFacture
        _NomTableCube = "CubeFacture"
        _Abreviation = "FAC"
        _AbreviationTableCube = "FAC"
        _IdTableCube = eSchemaTable.T_FACTURE_DETAIL_FAC
        _PrimaryKeyTableCube = cAppCube_NomTableCubeAbs
        _Cle_Registre_RestrictionCodesERP = "Restrict\Facture"
        _ExternalPushKey = "Facture"
        _Config_FiltreCommerciaux = True
        _Config_frmListe_Options = True
    End Sub

    Public Overrides Function Delete_Record_TableCube(p_datarow As DataRow, Optional p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean


        ' The row only supplies text, for example "Suppression table Cube F100 / 3"; the data
        ' layer call receives this label and False.
        Dim _Lib As String = "Suppression table Cube " & p_datarow(cAppCube_NomTableCubeAbs) & " / " & p_datarow(cAppCube_NomTableCube)

        Dim _ReturnValue As Boolean

        _ReturnValue = _oDataCube.Delete_Record_TableCube(_Lib, False)
        ' A failure sets Result_Count to -1 so it cannot be mistaken for a deletion of zero rows;
        ' on success the count is copied from the data layer.
        If Not _ReturnValue Then _Result_Count = -1

        If Not _ReturnValue Then Return False

        _Result_Count = _oDataCube.Result_Count

        Return True
    End Function

    Public Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()

        ' Parameters are reset before being read again from the registry for the current
        ' environment.
        Me.f_Raz_Parametres_Configuration()

        ' An empty value means no restriction, and the fill methods then add no extra filter.
        Filtre_Commerciaux_ou_Acheteurs = Me.Registre_ReadKey_Env(_Cle_Registre_RestrictionCodesERP, "", False)

        '*** Indicateurs ***'
        Parametre_Devise = Me.Registre_ReadKey_Env(_Params_Devise, "VALUE", False)

        ' Completer_Table_Categories reads the Parametre_* values for its column activation, so
        ' this refresh should run before it.
        Me.f_MiseAJour_Actualiser_Parametres_Commande()
        Me.f_MiseAJour_Actualiser_Parametres_Code_Stat()
        Me.f_MiseAJour_Actualiser_Parametres_Client()
    End Sub

    Public Overrides Sub Completer_Table_Categories()

        'Note : '
        'l'ajout de cette table fera que l'on pourra filtrer et choisir avec cette categorie'
        Me.f_Schema_Ajouter_Categories_Code_Stat(cAppCube_Libelle_Acheteurs_ou_Commerciaux)

        Dim _NomColonne As String
        Dim _Accepter_Colonne As Boolean

        ' The loop counter is one-based for column names and zero-based for the arrays: with _i =
        ' 2, CODE_STAT_LIBRE_2 uses Parametre_Client_zpar(1). A column is kept only if its
        ' parameter is active and the column is accepted, and it takes the parameter's label.
        For _i As Integer = 1 To 3

            'Code Stat #Libre '
            _NomColonne = cAppCube_CodeStatLibre & _i.ToString
            _Accepter_Colonne = (Parametre_Client_zpar(_i - 1).Actif) AndAlso Me.f_Accepter_Colonne(_NomColonne)
            Me.f_Activer_ou_Desactiver_Colonne(_NomColonne, Parametre_Client_zpar(_i - 1).Libelle, _Accepter_Colonne)

            'Instance #Libre '
            _NomColonne = cAppCube_CodeInstanceLibre & _i.ToString
            _Accepter_Colonne = (Parametre_Ligne_Commande(_i - 1).Actif) AndAlso Me.f_Accepter_Colonne(_NomColonne)
            Me.f_Activer_ou_Desactiver_Colonne(_NomColonne, Parametre_Ligne_Commande(_i - 1).Libelle, _Accepter_Colonne)
        Next

        'Commande '
        Dim _NomColonneNumCmdeClient As String = cAppCube_CodeCmdeClient
        Dim _AccepterNomColonneNumCmdeClient As Boolean = (Parametre_Entete_Commande.Actif) AndAlso Me.f_Accepter_Colonne(_NomColonneNumCmdeClient)
        Me.f_Activer_ou_Desactiver_Colonne(_NomColonneNumCmdeClient, Parametre_Entete_Commande.Libelle, _AccepterNomColonneNumCmdeClient)

        ' on desactive tous les tops si DATE_AR est desactivee '
        If Not Me.f_Accepter_Colonne("DATE_AR") Then
            ' Dependent columns are switched off together with the column they hang on.
            Me.f_Desactiver_Colonne("DATE_AR")
            Me.f_Desactiver_Colonne("DATE_AR2")
        End If
        ' on desactive tous les tops si DATE_DEMANDEE est desactivee '
        If Not Me.f_Accepter_Colonne("DATE_DEMANDEE") Then
            Me.f_Desactiver_Colonne("DATE_DEMANDEE")
            Me.f_Desactiver_Colonne("DATE_PROMISE")
            Me.f_Desactiver_Colonne("JOUR_ECART_PROMISE")
        End If
        ' on desactive tous les tops si DATE_A_PLANIFIER est desactivee '
        If Not Me.f_Accepter_Colonne("DATE_A_PLANIFIER") Then
            Me.f_Desactiver_Colonne("DATE_A_PLANIFIER")
            Me.f_Desactiver_Colonne("DATE_STATISTIQUE")
        End If

        ' on desactive tous les tops si REF_MOD est desactivee '
        If Not Me.f_Accepter_Colonne("REF_MOD") Then
            Me.f_Desactiver_Colonne("REF_MOD")
            Me.f_Desactiver_Colonne("COMMERCIAL")
            Me.f_Desactiver_Colonne("ADV")
        End If
        ' MODE_REGLEMENT is kept only when both REF_MOD and DATE_DEMANDEE are accepted.
        If (Me.f_Accepter_Colonne("REF_MOD")) = False OrElse (Me.f_Accepter_Colonne("DATE_DEMANDEE")) = False Then
            Me.f_Desactiver_Colonne("MODE_REGLEMENT")
        End If

        If Not Me.f_Accepter_Colonne(cAppCube_Acheteur) Then
            ' " S'il n'y a pas de code acheteur dans l'ERP, on neutralise le code stat commercial client "'
            Me.f_Desactiver_Colonne(cAppCube_Code_CommClient1)
        End If

    End Sub


    Public Overrides Sub Fill_Cube(ds As System.Data.DataSet, p_demande_requete As eDemandeRequeteSQL)
        ' Cleared on every call because the filter is built with &=, which would otherwise stack
        ' onto the previous call's clause.
        Filtre_Specifique = ""

        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            ' The cube is filtered on the invoiced salesperson column.
            Filtre_Specifique &= Me.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(cAppCube_Facturee)
        End If
        MyBase.Fill_Cube(ds, p_demande_requete)
    End Sub

    Public Overrides Sub ListeParam_Fill_Liste(ds_Liste As DataSet, dt_Champs As dsListeConfig.dtListeChampDataTable, p_Demande_Requete As eDemandeRequeteSQL)
        Filtre_Specifique = ""

        If Not String.IsNullOrEmpty(Filtre_Commerciaux_ou_Acheteurs) Then
            ' Lists are filtered on the ordering salesperson column instead of the invoiced one
            ' used by Fill_Cube.
            Filtre_Specifique &= Me.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs(cAppCube_Commandee)
        End If
        MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
    End Sub

End Class
