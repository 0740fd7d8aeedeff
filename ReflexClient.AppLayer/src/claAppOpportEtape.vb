' Application logic for the stages of a sales opportunity. It loads stage lists and stage details
' into typed datasets through the data layer, builds new unsaved stage rows, and saves, adds or
' deactivates a stage inside a database transaction. The three write methods follow one order:
' reset indicators, begin the transaction, change or check the first row, record the change, write
' it, mark the opportunity as modified, then commit. A failed step jumps to a rollback label and
' leaves the failing collaborator's message in _ErrorMsg.
Imports CalreVo.Kernel

Public Class claAppOpportEtape
	Inherits claAppRoot

	Private m_DataOpportEtape As DataLayer.claDataOpportEtape

	Private m_AppOpport As claAppOpport
	Private m_AppModif As claAppModif

	Public Sub New(p_oBag As Common.claBag)
		MyBase.New(p_oBag)

		' The data object shares this instance's environment id and database connection, so its
		' writes fall inside the transactions begun here.
		m_DataOpportEtape = New DataLayer.claDataOpportEtape(_Id_env, oDataBase)
		m_AppOpport = New claAppOpport(_oBag)
		m_AppModif = New claAppModif()
	End Sub

	Public Sub Fill_Liste_opport_etape(ds As Common.dsOpportEtape1, p_Id_Opport As Integer, p_Id_Scenario_vente As Integer, p_Id_Etape_courante As Integer)
		Dim l_DS As New Common.dsOpportEtape1
		Dim l_DT As Common.dsOpportEtape1.crmd_opport_etapeRow

		'-----------------------------------------------
		ds.Clear()

		' ds first receives the sales stages of the scenario. The opportunity's own stages are
		' loaded into a separate dataset so they can be adjusted before being merged in.
		m_DataOpportEtape.Fill_Liste_Etape_vente(ds, p_Id_Scenario_vente)

		m_DataOpportEtape.Fill_Liste_Opport_etape(l_DS, p_Id_Opport)

		For Each l_DT In l_DS.crmd_opport_etape.Rows
			If Not l_DT.Ismemo_etapeNull Then
				' For list display, the memo is cut down to its first line.
				l_DT.memo_etape = StringTools.Get_1stLine(l_DT.memo_etape, True)
			End If

			' Flags the row whose sales stage matches the current stage id passed by the caller.
			l_DT.etape_courante = (l_DT.id_etape_vente = p_Id_Etape_courante)
		Next
		ds.Merge(l_DS)
	End Sub

	Public Function Fill_Detail_Etape_Max(ds As Common.dsOpportEtape0, p_Id_Opport As Integer) As Boolean
		Dim l_OK As Boolean

		'-----------------------------------------------
		ds.Clear()

		Me.f_Raz_indicateurs()

		l_OK = m_DataOpportEtape.Fill_Detail_Etape_Max(ds, p_Id_Opport)
		If l_OK = False Then
			_ErrorMsg = m_DataOpportEtape.ErrorMsg
			' Clearing again discards anything the failed load left in ds.
			ds.Clear()
			Return False
		End If

		Return True
	End Function

	Public Function Fill_Detail_opport_etape(ds As Common.dsOpportEtape0, p_Id_Opport_etape As Integer) As Boolean
		Dim l_OK As Boolean

		'-----------------------------------------------
		ds.Clear()

		Me.f_Raz_indicateurs()

		l_OK = m_DataOpportEtape.Fill_Detail_opport_etape(ds, p_Id_Opport_etape)
		If l_OK = False Then
			_ErrorMsg = m_DataOpportEtape.ErrorMsg
			ds.Clear()
			Return False
		End If

		' A complement row is added only when the stage was found, so ds carries the same pair of
		' rows that New_Detail_opport_etape builds.
		If ds.crmd_opport_etape.Rows.Count > 0 Then
			'...Commentaire
			Dim l_R As Common.dsOpportEtape0.complementRow

			l_R = ds.complement.NewcomplementRow
			ds.complement.AddcomplementRow(l_R)
		End If

		Return True
	End Function

	Public Function Fill_Detail_Etape_courante(ds As Common.dsOpportEtape1, p_Id_Opport As Integer) As Boolean
		Dim l_OK As Boolean

		'-----------------------------------------------
		ds.Clear()

		Me.f_Raz_indicateurs()

		l_OK = m_DataOpportEtape.Fill_Detail_Etape_courante(ds, p_Id_Opport)
		If l_OK = False Then
			_ErrorMsg = m_DataOpportEtape.ErrorMsg
			ds.Clear()
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' Nouvelle étape d'une opportunité pour l'étape de vente d'une ligne de la liste des étapes (détail et complément).
	''' </summary>
	Public Sub New_Detail_opport_etape(ds As Common.dsOpportEtape0, p_Id_Opport As Integer, p_Row_Etape_vente As Common.dsOpportEtape1.crmd_opport_etapeRow)
		Dim l_R As Common.dsOpportEtape0.crmd_opport_etapeRow
		Dim l_C As Common.dsOpportEtape0.complementRow

		ds.Clear()

		l_R = ds.crmd_opport_etape.Newcrmd_opport_etapeRow()
		' Id 0 marks a row that has not been saved yet. Add_Detail_opport_etape replaces it with a
		' real id.
		l_R.id_opport_etape = 0
		l_R.id_env = CByte(_Id_env)
		l_R.id_opport = p_Id_Opport
		' With no sales-stage row, the stage id falls back to 0 and the label to an empty string.
		l_R.id_etape_vente = If(p_Row_Etape_vente Is Nothing, 0, p_Row_Etape_vente.id_etape_vente)
		l_R.date_deb_etape = Today
		l_R.Setdate_echean_etapeNull()
		l_R.Setdate_sign_prevueNull()
		l_R.probabilite = 0
		l_R.montant = 0
		l_R.montant_pondere = 0
		l_R.marge = 0
		l_R.marge_pondere = 0
		l_R.prix_mille = 0
		' Indicators are stored as text. m_Calcul_Detail_opport_etape later divides them as
		' numbers.
		l_R.indicateur = "0"
		l_R.indicateur_pondere = "0"
		l_R.memo_etape = ""
		ds.crmd_opport_etape.Addcrmd_opport_etapeRow(l_R)

		l_C = ds.complement.NewcomplementRow
		l_C.lib_etape_vente = If(p_Row_Etape_vente Is Nothing, "", p_Row_Etape_vente.lib_etape_vente)
		ds.complement.AddcomplementRow(l_C)
	End Sub

	''' <summary>
	''' Première étape d'une nouvelle opportunité : la première étape de vente de son scénario (aucune : étape 0).
	''' </summary>
	Public Sub NewFirst_Detail_opport_etape(ds As Common.dsOpportEtape0, p_Id_Opport As Integer, p_Id_Scenario_vente As Integer)
		Dim l_DS As New Common.dsOpportEtape1

		m_DataOpportEtape.Fill_Liste_Etape_vente(l_DS, p_Id_Scenario_vente)

		' Uses the first sales stage in the order the data layer returns them. For a scenario with
		' no stages, Nothing is passed, which gives stage 0.
		New_Detail_opport_etape(ds, p_Id_Opport, If(l_DS.crmd_opport_etape.Rows.Count = 0, Nothing, l_DS.crmd_opport_etape(0)))
	End Sub

	''' <summary>
	''' Enregistre les changements d'une étape (valeurs calculées, journal, opportunité tracée).
	''' </summary>
	Public Function Update_Detail_opport_etape(ds As Common.dsOpportEtape0) As Boolean
		' Only the first stage row is handled, so ds must contain at least one.
		Dim l_R As Common.dsOpportEtape0.crmd_opport_etapeRow = ds.crmd_opport_etape.Rows(0)

		Me.f_Raz_indicateurs()

		oDataBase.BeginTransaction()

		' The check runs after the transaction has begun, so a failure still passes through the
		' rollback.
		If Me.f_Controle_Detail_Opport_etape(l_R) = False Then
			GoTo Rollback_
		End If
		m_Calcul_Detail_opport_etape(l_R)

		If m_AppModif.Extract_Changes(ds, eSchemaTable._crmd_opport_etape, l_R.id_opport_etape, "", "") = False Then
			_ErrorMsg = m_AppModif.ErrorMsg
			GoTo Rollback_
		End If

		If m_DataOpportEtape.Update_Detail_opport_etape(ds) = False Then
			_ErrorMsg = m_DataOpportEtape.ErrorMsg
			GoTo Rollback_
		End If

		If m_AppOpport.Tracer_Modification_Opport(l_R.id_opport) = False Then
			_ErrorMsg = m_AppOpport.ErrorMsg
			GoTo Rollback_
		End If

		' When the commit fails, no rollback is called here. The database's own message is
		' reported instead.
		If oDataBase.Commit Then Return True

		_ErrorMsg = oDataBase.ErrorMsg
		Return False

Rollback_:
		oDataBase.Rollback()
		Return False
	End Function

	''' <summary>
	''' When p_TransactionStarted is True, the caller owns the transaction: nothing is begun or
	''' committed here, but a failure still calls Rollback.
	''' </summary>
	Public Function Add_Detail_opport_etape(ds As Common.dsOpportEtape0, Optional ByVal p_TransactionStarted As Boolean = False) As Boolean
		Dim l_OK As Boolean = False
		Dim l_Reflex_Updated As Boolean = False
		Dim l_R As Common.dsOpportEtape0.crmd_opport_etapeRow = ds.crmd_opport_etape.Rows(0)

		Me.f_Raz_indicateurs()

		If p_TransactionStarted = False Then
			oDataBase.BeginTransaction()
		End If

		If Me.f_Controle_Detail_Opport_etape(l_R) = False Then
			GoTo Rollback_
		End If
		m_Calcul_Detail_opport_etape(l_R)
		' A returned id of 0 means no id could be reserved.
		l_R.id_opport_etape = oDataBase.GetNextId(eSchemaTable._crmd_opport_etape)
		If l_R.id_opport_etape = 0 Then
			_ErrorMsg = "[EN] " & oDataBase.ErrorMsg
			GoTo Rollback_
		End If

		If m_AppModif.Trace_Add(eSchemaTable._crmd_opport_etape, l_R.id_opport_etape) = False Then
			_ErrorMsg = m_AppModif.ErrorMsg
			GoTo Rollback_
		End If

		l_Reflex_Updated = m_DataOpportEtape.Update_Detail_opport_etape(ds)
		' On failure, _ErrorMsg is not filled from the data layer here.
		If l_Reflex_Updated = False Then
			GoTo Rollback_
		End If

		If m_AppOpport.Tracer_Modification_Opport(l_R.id_opport) = False Then
			_ErrorMsg = m_AppOpport.ErrorMsg
			GoTo Rollback_
		End If

		' Because OrElse short-circuits, Commit is not called when the caller started the
		' transaction.
		If p_TransactionStarted OrElse oDataBase.Commit Then
			l_OK = True
			Return l_OK
		End If

		_ErrorMsg = oDataBase.ErrorMsg
		l_OK = False
		Return l_OK

Rollback_:
		oDataBase.Rollback()
		l_OK = False

		Return l_OK
	End Function

	''' <summary>
	''' Deactivation keeps the row. It clears its dates, amount, probability and memo, and records
	''' the change with the delete sync action.
	''' </summary>
	Public Function Desactivate_opport_etape(ds As Common.dsOpportEtape0) As Boolean
		Dim l_OK As Boolean = False
		Dim l_Reflex_Updated As Boolean = False
		Dim l_R As Common.dsOpportEtape0.crmd_opport_etapeRow = ds.crmd_opport_etape.Rows(0)

		f_Raz_indicateurs()

		oDataBase.BeginTransaction()

		l_R.Setdate_deb_etapeNull()
		l_R.Setdate_echean_etapeNull()
		l_R.Setdate_sign_prevueNull()
		l_R.montant = 0
		l_R.montant_pondere = 0
		' Margin and indicator are left as they are, and their weighted values are not recomputed
		' here.
		l_R.probabilite = 0
		l_R.memo_etape = ""

		If m_AppModif.Extract_Changes(ds, eSchemaTable._crmd_opport_etape, l_R.id_opport_etape, c_ModifAction.SYNC_ACTION_DELETE, "") = False Then
			_ErrorMsg = m_AppModif.ErrorMsg
			GoTo Rollback_
		End If
		l_Reflex_Updated = m_DataOpportEtape.Update_Detail_opport_etape(ds)
		If l_Reflex_Updated = False Then
			GoTo Rollback_
		End If
		'--------------
		If m_AppOpport.Tracer_Modification_Opport(l_R.id_opport) = False Then
			_ErrorMsg = m_AppOpport.ErrorMsg
			GoTo Rollback_
		End If

		If oDataBase.Commit Then
			l_OK = True
			Return l_OK
		End If

		_ErrorMsg = oDataBase.ErrorMsg
		l_OK = False
		Return l_OK

Rollback_:
		oDataBase.Rollback()
		l_OK = False

		Return l_OK
	End Function

	''' <summary>
	''' Mise à jour des valeurs calculées dans la ligne
	''' </summary>
	Private Sub m_Calcul_Detail_opport_etape(r As Common.dsOpportEtape0.crmd_opport_etapeRow)
		' Probability is applied as a percentage. For example, with montant 2000 and probabilite
		' 40, the weighted amount is 2000 / 100 * 40 = 800.
		r.indicateur_pondere = r.indicateur / 100 * r.probabilite

		r.montant_pondere = r.montant / 100 * r.probabilite

		r.marge_pondere = r.marge / 100 * r.probabilite
	End Sub

	Private Function f_Controle_Detail_Opport_etape(r As Common.dsOpportEtape0.crmd_opport_etapeRow) As Boolean
		Dim l_OK As Boolean = False

		' The start date is the only field checked. The error text comes from a localized
		' resource.
		If r.Isdate_deb_etapeNull Then
			_ErrorMsg = Loc.GetText(Asy.IdRes, "APPL_RES_9600", "ITEM_10001", New String() {})
			l_OK = False
			Return l_OK
		Else
			l_OK = True
		End If

		Return l_OK
	End Function
End Class
