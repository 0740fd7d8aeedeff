' Sets up the COM/FAC statistics cube on top of claAppCubeAbstract. The constructor fills the
' type, table names, filter flags and registry key before the base Initialiser_Cube runs. The
' configuration refresh resets the base settings, reads the ERP restriction codes and the currency
' from the environment registry, then calls the base refreshers. Both fill methods rebuild
' Filtre_Specifique from those restriction codes before handing off to the base fill.
Option Explicit On

Imports ReflexClient.Common
Imports ReflexClient.DataLayer
Imports ReflexClient.AppLayer


Public Class ClaAppCubeStacomfac
    Inherits claAppCubeAbstract

#Region "Declarations & Accesseurs proprietes"

	''' <summary>  => Chargement de Cube avec Id_Env et Login </summary>
	Public Sub New(ByVal p_oBag As claBag, ByVal p_Id_env As Integer, ByVal p_DepuisSynchro As Boolean, ByVal p_DepuisFicheSociete As Boolean, ByVal p_Lite As Boolean)
		MyBase.New(p_oBag, p_Id_env, p_DepuisSynchro, p_DepuisFicheSociete, p_Lite)
		' The properties are assigned after the base constructor and before Initialiser_Cube, so
		' that call sees this cube's values.
		Me.f_initialiserValeurDeParametresProprietes()

		MyBase.Initialiser_Cube()
	End Sub

	Private Sub f_initialiserValeurDeParametresProprietes()
		_TypeCube = eTypeCube.cubeStacomfac
		' This key is read in MiseAJour_Actualiser_Parametres_Configuration to fill
		' Filtre_Commerciaux_ou_Acheteurs, which drives the filters in both fill methods.
		_Cle_Registre_RestrictionCodesERP = "GRP_INTERNE"

		_Config_FiltreAcheteurs = False
		_Config_FiltreDevis = False
		_Config_FiltrePrixRevient = False
		_ExternalPushKey = "DIS"
		_AbreviationTableCube = "COM/FAC"

		_NomTableRestriction = ""
		_Config_FiltreOpport = False

		_PrimaryKeyTableCube = ""
		_Config_MesuresERP = False
		_IdTableCube = eSchemaTable.PIV_CUBE_STACOMFAC
		_Config_frmListe_Options = True
		_Config_FiltreCommerciaux = True

		_Abreviation = "COM/FAC"
		_NomTableCube = "SYS_CUBE_STACOMFAC"
		_Config_FiltreCommandes = False
		_Config_FiltreAffretement = False
	End Sub

#End Region

#Region "Override des operations pour le cube"


	Public Overrides Function Delete_Record_TableCube(ByVal p_datarow As System.Data.DataRow, Optional ByVal p_Delete_Aussi_Table_Jumelle As Boolean = False) As Boolean

		' The criterion joins the row's PTK2321, PTK2319 and PTK2064 values unquoted; for example
		' 12, 7 and 3 give "DIS_ID_CLIENT=12 AND ACH_ID_CLIENT=7 AND DEV_FAC_ID_TYP_DOC=3".
		Dim bRet As Boolean
		'---           010101010101010101     ---
		Dim sCritereDeSuppression As String = _
							"DIS_ID_CLIENT=" & p_datarow("PTK2321") & _
							" AND ACH_ID_CLIENT=" & p_datarow("PTK2319") & _
							" AND DEV_FAC_ID_TYP_DOC=" & p_datarow("PTK2064")

		'---           010101010101010101     ---
		bRet = Me._oDataCube.Delete_Record_TableCube(sCritereDeSuppression, False)

		' A failed delete sets _Result_Count to -1, so callers can tell it from a real count; a
		' success copies the data layer's count.
		If bRet = False Then
			Me._Result_Count = -1			'Pas de lignes supprimees => erreur
			Return bRet
		Else
			Me._Result_Count = Me._oDataCube.Result_Count
		End If

		'---           010101010101010101     ---

		Return bRet

	End Function

#End Region

#Region "Actualisation des parametres du cube Commandes"


	''' <summary>↓↓ MAJ_ACTUALISER_PARAMETRES_CONFIG_CUBE ↓↓ : Actualiser les parametres principaux du cube</summary>
	''' <remarks> Modifie le: 27/10/2010 </remarks>
	Public Overrides Sub MiseAJour_Actualiser_Parametres_Configuration()
		' The base reset runs first so that each refresh starts from cleared settings before the
		' registry values are read.
		MyBase.f_Raz_Parametres_Configuration()


		'---           010101010101010101     ---
		Me.Filtre_Commerciaux_ou_Acheteurs = MyBase.Registre_ReadKey_Env(Me._Cle_Registre_RestrictionCodesERP, "", False)

		'---           010101010101010101     ---
		Me.Parametre_Devise = MyBase.Registre_ReadKey_Env("DEVISE_GLOBALE", "", False)

		'---           010101010101010101     ---
		MyBase.f_MiseAJour_Actualiser_Parametres_Commande()

		'---           010101010101010101     ---
		MyBase.f_MiseAJour_Actualiser_Parametres_Code_Stat()

		'---           010101010101010101     ---
		MyBase.f_MiseAJour_Actualiser_Parametres_Code_Stat_PF()

		'---           010101010101010101     ---
		MyBase.f_MiseAJour_Actualiser_Parametres_Client()

	End Sub
#End Region

#Region "Lecture des données les listes et tableaux croisés"

	Public Overrides Sub Fill_Cube(ByVal ds As System.Data.DataSet, ByVal p_demande_requete As eDemandeRequeteSQL)
		'---          2011-02-16        ---
		Me.Filtre_Specifique = ""
		' Filtre_Specifique is emptied on every call, so filters never pile up across calls; with
		' no restriction codes it stays empty.
		If Not String.IsNullOrEmpty(Me.Filtre_Commerciaux_ou_Acheteurs) Then
			Me.Filtre_Specifique &= MyBase.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("SCO")
		End If

		MyBase.Fill_Cube(ds, p_demande_requete)
	End Sub

	Public Overrides Sub ListeParam_Fill_Liste( _
	  ByVal ds_Liste As System.Data.DataSet, _
	  ByVal dt_Champs As dsListeConfig.dtListeChampDataTable, _
	  ByVal p_Demande_Requete As eDemandeRequeteSQL)
		'---          2011-02-16        ---
		Me.Filtre_Specifique = ""
		If Not String.IsNullOrEmpty(Me.Filtre_Commerciaux_ou_Acheteurs) Then
			' The list query uses the alias AUG, while Fill_Cube uses SCO.
			Me.Filtre_Specifique &= MyBase.f_Construire_SQL_Where_Commerciaux_ou_Acheteurs("AUG")
		End If

		MyBase.ListeParam_Fill_Liste(ds_Liste, dt_Champs, p_Demande_Requete)
	End Sub

#End Region

End Class
