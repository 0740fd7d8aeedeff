Imports ReflexClient.Common
Imports ReflexClient.DataLayer

Partial Public Class claAppSynchroCRM
	Inherits claAppRoot

#Region "Variables Membres"


#Region "Variables Données"




#End Region

#End Region


	''' <summary>
	''' Registers this client on the server: it obtains a new base id, fills one crmx_base row with
	''' the given names and an empty engine, login and password, and saves it. m_ID_Base_Attribue is
	''' set only after the save succeeds. Either server failure returns False with the server's
	''' ErrorMsg.
	''' </summary>
	Private Function Pas_Effectue_Config(ByVal sNom_Base As String, ByVal sNom_Machine As String, ByVal sNom_Source As String, ByVal sType_Client As String) As Boolean


		Dim bOk As Boolean = m_oReflexDbServeur.Set_New_Id_Base()

		If bOk = False Then

			_ErrorMsg = m_oReflexDbServeur.ErrorMsg

			Return False

		End If

		m_ds_Base = New dsBase0

		Dim oRow As dsBase0.crmx_baseRow

		oRow = m_ds_Base.crmx_base.Newcrmx_baseRow

		' Runs before the assignments below, so any value it gives these columns is replaced.
		m_oReflexDbServeur.Init_Row_Base(oRow)

		' CShort throws OverflowException if the attributed id exceeds the Short range.
		oRow.id_base = CShort(m_oReflexDbServeur.ID_Base_Attribue)

		oRow.nom_base = sNom_Base

		oRow.nom_machine = sNom_Machine

		oRow.nom_proprietaire = sType_Client

		oRow.type_client = sType_Client

		oRow.type_moteur = ""

		oRow.datasourcename = sNom_Source

		oRow.databasename = sNom_Base

		oRow.login = ""

		oRow.password = ""

		m_ds_Base.crmx_base.Addcrmx_baseRow(oRow)

		If m_oReflexDbServeur.Update_Detail_Base(m_ds_Base) = False Then

			_ErrorMsg = m_oReflexDbServeur.ErrorMsg

			Return False

		End If

		m_ID_Base_Attribue = m_oReflexDbServeur.ID_Base_Attribue


		Return True

	End Function

	''' <summary>
	''' Records, for one table key and column, the session and modification ids in the ERP reference
	''' table. A new row is added when none exists; otherwise the first existing row gets the new
	''' ids. Tables absent from m_ListeTables are ignored and count as success.
	''' </summary>
	Private Function Pas_Effectue_Synchro(ByVal iID_Table As Short, ByVal iID_Cle_Table As Int32, ByVal iID_Colonne As Short, ByVal iID_Session As Int32, ByVal iID_Modif As Int32) As Boolean


		Dim bPresente As Boolean
		Dim bRempli As Boolean

		bPresente = m_ListeTables.Contains(CType(iID_Table, eSchemaTable))

		If bPresente = False Then

			Return True

		End If

		Dim dsReference_Erp As New dsReferenceErp0

		bRempli = m_oDataSynchroCRM.Fill_Detail_Reference_ERP(dsReference_Erp, iID_Table, iID_Cle_Table, iID_Colonne)

		If bRempli = False Then

			_ErrorMsg = m_oDataSynchroCRM.ErrorMsg
			Return False

		End If

		If dsReference_Erp.crms_reference_erp.Rows.Count = 0 Then

			Dim oRow As dsReferenceErp0.crms_reference_erpRow

			oRow = dsReference_Erp.crms_reference_erp.Newcrms_reference_erpRow()

			oRow.id_table = iID_Table

			oRow.id_cle_table = iID_Cle_Table

			oRow.id_colonne = iID_Colonne

			oRow.id_session = iID_Session

			oRow.id_modif = iID_Modif

			dsReference_Erp.crms_reference_erp.Addcrms_reference_erpRow(oRow)

		Else

			Dim oRow_Temp As dsReferenceErp0.crms_reference_erpRow
			oRow_Temp = dsReference_Erp.crms_reference_erp.Rows(0)

			oRow_Temp.id_session = iID_Session

			oRow_Temp.id_modif = iID_Modif

		End If

		' One update call saves either the added or the modified row.
		If m_oDataSynchroCRM.Update_Detail_Reference_ERP(dsReference_Erp) = False Then

			_ErrorMsg = m_oDataSynchroCRM.ErrorMsg

			Return False

		End If


		Return True

	End Function

	''' <summary>
	''' Trims trailing white space in place; the comparison leaves the reference untouched when
	''' there is none. A Nothing value throws on TrimEnd.
	''' </summary>
	Private Sub Supprimer_Espaces_Fin(ByRef sValeur As String)


		If sValeur.TrimEnd() <> sValeur Then

			sValeur = sValeur.TrimEnd()

		End If

	End Sub

	''' <summary>
	''' Succeeds when iNombre is positive. Otherwise it builds _ErrorMsg from the base name, server
	''' name and code joined with no separator ("BaseA", "SRV", 12 gives "BaseASRV12") and returns
	''' False.
	''' </summary>
	Private Function Preparation_Serveur(ByVal sNom_Base As String, ByVal iNombre As Integer, ByVal sNom_Serveur As String, ByVal iCode As Integer) As Boolean

		If iNombre > 0 Then

			Return True

		End If

		_ErrorMsg = "" & sNom_Base & "" & sNom_Serveur & "" & CStr(iCode) & ""

		Return False

	End Function

	''' <summary>
	''' Pushes client data to the server CRM: it checks the version and the connection, opens a
	''' session, purges then copies, and closes the session. Failures before the session opens
	''' return without closing it; later ones close it first. Each b flag is set to False right
	''' before its test, so every failing branch returns.
	''' </summary>
	Private Function Executer_Synchro_Standard() As Boolean

		Dim b As Boolean

		If Verifier_Cohérence_Version() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = _ErrorMsg

			b = False

			If b = False Then

				Return False

			End If

		End If

		If Verifier_Connexion_Serveur() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = _ErrorMsg

			b = False

			If b = False Then

				Return False

			End If

		End If

		riseProgress(5, Loc.GetText(Asy.IdRes, "", "", New String() {}))

		m_Message_Erreur = ""

		If f_Ouvrir_session() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})

			m_CompteRendu_Session &= System.Environment.NewLine & _ErrorMsg

			b = False

			If b = False Then

				Return False

			End If

		End If

		If Purge_Srv_Table_CRM() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})

			m_CompteRendu_Session &= System.Environment.NewLine & _ErrorMsg

			m_Message_Erreur = ""

			f_Fermer_session()

			b = False

			If b = False Then

				Return False

			End If

		End If

		' The copy runs only after the purge succeeded.
		If Copy_TableFromClient_ToCRM() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})

			m_CompteRendu_Session &= System.Environment.NewLine & _ErrorMsg

			m_Message_Erreur = ""

			f_Fermer_session()

			b = False

			If b = False Then

				Return False

			End If

		End If

		m_Message_Erreur = ""

		f_Fermer_session()

		Return True

	End Function

	''' <summary>
	''' Same sequence in the other direction: the client side is purged and CRM data is copied to
	''' the client. Registry, system parameters, reconstruction visibility date and product version
	''' are then updated before the session closes, and none of their results is used.
	''' </summary>
	Private Function Executer_Synchro_Complete() As Boolean

		Dim b As Boolean

		If Verifier_Cohérence_Version() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = _ErrorMsg

			b = False

			If b = False Then

				Return False

			End If

		End If

		If Verifier_Connexion_Serveur() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = _ErrorMsg

			b = False

			If b = False Then

				Return False

			End If

		End If

		riseProgress(5, Loc.GetText(Asy.IdRes, "", "", New String() {}))

		m_Message_Erreur = ""

		If f_Ouvrir_session() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})

			m_CompteRendu_Session &= System.Environment.NewLine & _ErrorMsg

			b = False

			If b = False Then

				Return False

			End If

		End If

		If Purge_Srv_Table_Client() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})

			m_CompteRendu_Session &= System.Environment.NewLine & _ErrorMsg

			m_Message_Erreur = ""

			f_Fermer_session()

			b = False

			If b = False Then

				Return False

			End If

		End If

		If Copy_TableFromCRM_ToClient() = False Then

			Nb_Erreurs += 1

			m_CompteRendu_Session = Loc.GetText(Asy.IdRes, "", "", New String() {})

			m_CompteRendu_Session &= System.Environment.NewLine & _ErrorMsg

			m_Message_Erreur = ""

			f_Fermer_session()

			b = False

			If b = False Then

				Return False

			End If

		End If

		' Reached only when the copy succeeded.
		pMiseAJourRegistre()

		pMiseAJourReflexParamSystem()

		Mettre_A_Jour_Visibilite_Reconstruction()

		Enregistrer_Version_Produit()

		m_Message_Erreur = ""

		f_Fermer_session()

		Return True

	End Function

	Private Sub Mettre_A_Jour_Visibilite_Reconstruction()

		' Helper with no document domain, used only to update the client's reconstruction
		' visibility date.
		Dim oXmldoc As New claAppXmldoc(_oBag, eDomaineDoc.Aucun, 0)

		oXmldoc.Update_Date_visibilite_Reconstruction_Client()

	End Sub

	Private Sub Enregistrer_Version_Produit()

		' Writes claGlobalInfo.Version_Produit through the local connection's registry helper.
		m_oReflexDbClientLocale.Registre.WriteKey("", claGlobalInfo.Version_Produit)

	End Sub

End Class
