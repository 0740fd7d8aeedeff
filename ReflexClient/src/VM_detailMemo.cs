/*
 * Runs the detail view of one memo: it loads a single `crmd_memo` row into `dsMemo_Detail`, copies
 * it into a `modelDetailMemo` for binding and writes the edited fields back into the row before
 * saving. `Instantiate_Memo_Dataset` must run before any load, create or save, since every path
 * indexes that dataset. The current row `oDr` and the input mode together decide what
 * `Sauvegarder` does (insert, update or nothing) and which buttons `Modifier_Bouton_Menu_PJ`
 * enables. Attachments live in `claRfxPJ` and are saved after the memo itself, and every add,
 * update or delete is broadcast on the messenger so other views can refresh.
 */
using System;
using Asy = ReflexClient.Asy;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Windows.Input;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.Models;
using System.Linq;
using ReflexClient;
using Microsoft.VisualBasic;
using ReflexClient.Fenetres;

partial class VM_detailMemo : ViewModelBase
{
	// Fields
	private claAppMemo _oAppMemo_Detail;

	/// <summary>
	/// Replaced by a new instance at the start of every load, create or view action, so bindings
	/// receive a property change each time.
	/// </summary>
	protected modelDetailMemo _oModel;

	private dsMemo0 dsMemo_Detail;

	/// <summary>
	/// First row of `crmd_memo` for the memo on screen; set by each load path and cleared by
	/// `Decharger_Memo`.
	/// </summary>
	private dsMemo0.crmd_memoRow oDr;

	protected eSchemaTable _oTableSource;

	/// <summary>
	/// Context passed when a memo is created and when its attachments are added; reset to -1 by
	/// `Instantiate_Memo_Dataset` and settable through `ConctexteMemoNext`.
	/// </summary>
	private int ConctexteMemo;

	private claRfxPJ _oRfxPJ;

	private bool bPJ_Peut_etre_ajoutee;

	private bool bUser_modif_est_visible;

	protected ICommand _cmd_Visualiser_PJ;

	protected ICommand _cmd_Synchroniser_PJ;

	protected ICommand _cmd_Supprimer_PJ;
	///////////////////////////////////////////////////////////////////////////////
	// CONSTRUCTEUR
	///////////////////////////////////////////////////////////////////////////////
	//
	public VM_detailMemo(claBag aBag, ClaAppLayer aBaseCliente, eSchemaTable TableSource) : base(aBag, aBaseCliente)
	{
		// The memo access object and the attachment helper share the same source table, so
		// attachments are stored against the same kind of memo.
		this._oTableSource = TableSource;

		this._oAppMemo_Detail = new claAppMemo(this._oBag, this._oBaseCliente, TableSource);

		this._oRfxPJ = new claRfxPJ(this._oBag, this._oBaseCliente, this, TableSource);
		this._oRfxPJ.Nb_Colonnes = 2;
	}


	/// <summary>
	/// Call once before loading or creating: it creates the dataset, resets the context to -1,
	/// allows duplication and reinitialises the attachment helper.
	/// </summary>
	public void Instantiate_Memo_Dataset()
	{
		this.dsMemo_Detail = new dsMemo0();
		this.dsMemo_Detail.crmd_memo.IdentifyColumns();

		this.ConctexteMemo = -1;
		this.Duplication_est_autorisee = true;
		this._oRfxPJ.Initialiser();

	}


	public dsMemo0 DsMemo
	{
		get { return dsMemo_Detail; }
	}


	///DataViews
	public DataView dv_ListeCategorieMemo
	{
		// The cached category table's default view, shared with anything else that uses the cache.
		get { return this._oBaseCliente.Cache.ds_CategorieMem.crmp_categorie_mem.DefaultView; }
	}


	public eSchemaTable TableSource
	{
		get { return this._oTableSource; }
	}


	public int ConctexteMemoNext
	{
		get { return this.ConctexteMemo; }
		set { this.ConctexteMemo = value; }
	}


	
	public modelDetailMemo Model
	{
		get { return this._oModel; }
		set { this.SetProperty(ref this._oModel, value, "Model"); }
	}

	
	public claRfxPJ RfxPJ
	{
		get { return this._oRfxPJ; }
		set { this.SetProperty(ref this._oRfxPJ, value, "RfxPJ"); }
	}


	public bool PJ_Peut_etre_ajoutee
	{
		get { return this.bPJ_Peut_etre_ajoutee; }
		set { this.SetProperty(ref this.bPJ_Peut_etre_ajoutee, value, "PJ_Peut_etre_ajoutee"); }
	}

	
	public bool User_modif_est_visible
	{
		get { return this.bUser_modif_est_visible; }
		set { this.SetProperty(ref this.bUser_modif_est_visible, value, "User_modif_est_visible"); }
	}


	public ICommand cmd_Visualiser_PJ
	{
		get
		{
			// Each command is created on first read and reused afterwards.
			if (_cmd_Visualiser_PJ == null)
				_cmd_Visualiser_PJ = new RelayCommand(param => Executer_Visualiser_PJ(param));

			return _cmd_Visualiser_PJ;
		}
	}


	public ICommand cmd_Synchroniser_PJ
	{
		get
		{
			if (_cmd_Synchroniser_PJ == null)
				_cmd_Synchroniser_PJ = new RelayCommand(param => Executer_Synchroniser_PJ(param));

			return _cmd_Synchroniser_PJ;
		}
	}


	public ICommand cmd_Supprimer_PJ
	{
		get
		{
			if (_cmd_Supprimer_PJ == null)
				_cmd_Supprimer_PJ = new RelayCommand(param => Executer_Supprimer_PJ(param));

			return _cmd_Supprimer_PJ;
		}
	}


	///////////////////////////////////////////////////////////////////////////////
	// CRUD
	///////////////////////////////////////////////////////////////////////////////
	//

	public bool Action_Creer_Nouveau_Memo()
	{
		// A fresh model is set first, because `New_Memo` fills it and hands its attachment list to
		// the helper.
		this.Model = new modelDetailMemo();

		if (!this.New_Memo())
			return false;

		return true;
	}


	public bool Action_Charger_Memo(int aIdMemo)
	{
		this.Model = new modelDetailMemo();

		if (!this.Charger_Memo(aIdMemo))
			return false;

		return true;
	}


	/// <summary>
	/// The memo is loaded in modified mode and then switched to added mode, so saving inserts a
	/// copy.
	/// </summary>
	public bool Action_Dupliquer_Memo(int aIdMemo)
	{
		this.Model = new modelDetailMemo();

		if (!this.Charger_Memo(aIdMemo))
			return false;

		this.Dupliquer_Memo();

		return true;
	}


	public void Action_Ajouter_Nouveau_Fichier(string aNomFichier)
	{
		this._oRfxPJ.Action_Ajouter_Nouveau_Fichier(aNomFichier);
	}


	public void Action_Ajouter_Nouveau_Mail_Outlook(System.Windows.IDataObject aObj)
	{
		this._oRfxPJ.Action_Ajouter_Nouveau_Mail_Outlook(aObj);
	}


	public void Action_Visualiser_PJ(int aIndex)
	{
		this._oRfxPJ.Action_Visualiser_PJ(aIndex);
	}


	/// <summary>
	/// A read-only view: unlike `Charger_Memo`, it changes neither the input mode nor the
	/// consultation date, loads no attachments and raises no load event. A failed fill and an empty
	/// result both show the same error.
	/// </summary>
	public void Action_Visualiser_Memo(int aIdMemo)
	{
		this.Model = new modelDetailMemo();

		if (!this._oAppMemo_Detail.Fill_Detail_Memo(this.dsMemo_Detail, aIdMemo) || this.dsMemo_Detail.crmd_memo.Count == 0)
		{
			this.MessageBox_Show_Error(this._oAppMemo_Detail.ErrorMsg, General.Msg257);
			return;
		}

		this.oDr = this.dsMemo_Detail.crmd_memo[0];

		this.Set_Memo_Datas(this.oDr);
		this.Set_User_Labels(this.oDr);
		this.Modifier_Bouton_Menu_PJ();
	}


	private bool New_Memo()
	{
		// Added mode is set first so that `Modifier_Bouton_Menu_PJ` grants edit and attachment
		// rights. The default category is written to the row before `Set_Memo_Datas` copies the
		// row, so the model shows it.
		this.Changer_ModeSaisie(eModeSaisie.ms_Added);

		this._oAppMemo_Detail.New_Detail_Memo(this.dsMemo_Detail, this.ConctexteMemoNext);
		this.oDr = this.dsMemo_Detail.crmd_memo[0];

		this.Format_Champs_De_Saisie();
		this.Set_Memo_Datas(this.oDr);
		this._oRfxPJ.Initialiser_Liste_PJ(this.Model.List_PJ);
		this.Set_User_Labels(this.oDr);
		this.Modifier_Bouton_Menu_PJ();
		this.Raise_Model_Charge(new EventArgs());
		this.ViewTitle = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_85, ResMan_0.Get_182, Array.Empty<string>());

		return true;
	}


	private bool Charger_Memo(int aIdMemo)
	{
		// Modified mode is set before the fill; a failed fill and a missing row each show their
		// own message and return false.
		this.Changer_ModeSaisie(eModeSaisie.ms_Modified);

		if (!this._oAppMemo_Detail.Fill_Detail_Memo(this.dsMemo_Detail, aIdMemo))
		{
			this.MessageBox_Show_Error(this._oAppMemo_Detail.ErrorMsg, ResMan_0.Get_205);
			return false;
		}

		if (this.dsMemo_Detail.crmd_memo.Count == 0)
		{
			this.MessageBox_Show_Error(this._oAppMemo_Detail.ErrorMsg, this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_206, ResMan_0.Get_207, Array.Empty<string>()));
			return false;
		}

		this.oDr = this.dsMemo_Detail.crmd_memo[0];

		this.Set_Memo_Datas(this.oDr);
		// Attachments are read by the row's table key and memo id into the new model's list; only
		// then is the memo marked as consulted and the load event raised.
		this._oRfxPJ.Charger_Liste_PJ_By_Id_Memo(this.oDr.id_cle_table, this.oDr.id_memo, this.Model.List_PJ);
		this.Set_User_Labels(this.oDr);
		this.Modifier_Bouton_Menu_PJ();
		this.Marquer_Memo_Consulte(aIdMemo);
		this.Raise_Model_Charge(new EventArgs());
		this.ViewTitle = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_201, ResMan_0.Get_202, Array.Empty<string>());

		return true;
	}


	private bool Dupliquer_Memo()
	{
		// Only a memo loaded for edit can be duplicated. Its row status becomes Added so the next
		// save inserts it, and the title gets a localised suffix.
		if (this.ModeSaisie != eModeSaisie.ms_Modified)
			return false;

		this.Changer_ModeSaisie(eModeSaisie.ms_Added);

		this.oDr.Change_status_to_Added();
		this.Model.titre = this.Model.titre + ResMan_0.Get_208 + this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_209, ResMan_0.Get_210, Array.Empty<string>()) + ResMan_0.Get_211;
		this.ViewTitle = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_203, ResMan_0.Get_204, Array.Empty<string>());

		return true;
	}


	private void Notifier_Memo_Modifie(int aIdMemo)
	{
		// The message carries the memo table and the one memo id under the modified-memo context.
		claMessengerSelection oSelection = new claMessengerSelection(eSchemaTable.None, -1);
		oSelection.Id_Table = eSchemaTable.crmd_memo;
		oSelection.ItemList.Add(aIdMemo, "", false);
		CalreVo.Wpf.Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.Memo_Modifie);
	}


	private void Marquer_Memo_Consulte(int aIdMemo)
	{
		// The consultation date is written first, then a checked selection for this memo is
		// broadcast.
		this._oAppMemo_Detail.Update_Date_consultation(aIdMemo);

		claMessengerSelection oSelection = new claMessengerSelection(eSchemaTable.None, -1);
		oSelection.Id_Table = eSchemaTable.crmd_memo;
		oSelection.Checked = true;
		oSelection.ItemList.Add(aIdMemo, "", false);
		CalreVo.Wpf.Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.Memo_Consulte);
	}


	public bool Sauvegarder(bool bExitAfter)
	{
		bool result;

		// With no memo loaded, or one only being viewed, there is nothing to save and the method
		// reports success.
		if ((this.ModeSaisie == eModeSaisie.ms_None) || (this.ModeSaisie == eModeSaisie.ms_Viewed))
			result = true;
		else
		{
			if ((!this.Validate_Memo()) || (!this.Form_Validations()))
				return false;

			// The model fields are copied into the row before the change check below, so an edit
			// to the title, category or text counts as a dataset change.
			this.Calculer_Proprietes();

			if (this.ModeSaisie == eModeSaisie.ms_Added)
			{
				// When closing, answering No to the save prompt drops the new memo and still
				// returns true, so the view can close.
				if (bExitAfter)
				{
					string msgTitle = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_30, ResMan_0.Get_85, Array.Empty<string>());
					string msg = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_85, ResMan_0.Get_86, Array.Empty<string>());
					if (this.MessageBox_Show(msg, msgTitle, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None) == System.Windows.MessageBoxResult.No)
						return true;
				}
				result = this.Add_Memo_In_Database();
			}
			else
			{
				// With no change in the row or in the attachments, nothing is sent; the success
				// toast appears only when the view stays open.
				if (!CalreVo.Kernel.DatasetTools.HasChanges(this.dsMemo_Detail) && !this._oRfxPJ.HasChanges)
				{
					if (!bExitAfter)
						this.Toaster_Send_Success(this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_143, ResMan_0.Get_89, Array.Empty<string>()), "");
					return true;
				}

				if (bExitAfter)
				{
					string msgTitle = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_54, ResMan_0.Get_85, Array.Empty<string>());
					string msg = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_128, ResMan_0.Get_69, Array.Empty<string>());
					if (this.MessageBox_Show(msg, msgTitle, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None) == System.Windows.MessageBoxResult.No)
						return true;
				}
				result = this.Update_Memo();
			}
		}

		return result;
	}


	private bool Validate_Memo()
	{
		// Handlers of the unload event must mark the request completed; otherwise the save stops
		// with an error.
		RequestEventArgs oArgs = new RequestEventArgs();
		this.Raise_Model_Dechargement(oArgs);

		if (!oArgs.Completed)
		{
			string sCaption = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_212, ResMan_0.Get_213, Array.Empty<string>());
			this.MessageBox_Show_Error(ResMan_0.Get_214, sCaption);
			return false;
		}

		return true;
	}


	protected bool Form_Validations()
	{
		// This flag is set by `Modifier_Bouton_Menu_PJ` from the user's CRM right and the input
		// mode; a title is then required.
		if (Modification_est_autorisee != true)
		{
			string sMsg = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_115, ResMan_0.Get_93, Array.Empty<string>());
			MessageBox_Show_Error(ResMan_0.Get_10, sMsg);
			return false;
		}

		if (Memo_Has_Titre() != true)
			return false;

		return true;
	}


	private bool Memo_Has_Titre()
	{
		// An empty or null title blocks the save with a message.
		if (string.IsNullOrEmpty(this.Model.titre))
		{
			this.MessageBox_Show_Error(this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_133, ResMan_0.Get_14, Array.Empty<string>()), this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_57, ResMan_0.Get_146, Array.Empty<string>()));
			return false;
		}

		return true;
	}


	private bool Add_Memo_In_Database()
	{
		string sMessageError;
		string sCaption;

		// On success the dataset and then the model accept their changes, so later saves only see
		// new edits. Attachments are added using the memo id read from the row after the insert.
		bool bReturn = this._oAppMemo_Detail.Add_Detail_Memo(this.dsMemo_Detail);

		if (bReturn == false)
		{
			sMessageError = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_125, ResMan_0.Get_102, Array.Empty<string>()) + System.Environment.NewLine + this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_102, ResMan_0.Get_100, Array.Empty<string>()) + this._oAppMemo_Detail.ErrorMsg;
			sCaption = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_44, ResMan_0.Get_142, Array.Empty<string>());
			this.MessageBox_Show_Error(sMessageError, sCaption);

			return false;
		}
		else
		{
			this.dsMemo_Detail.AcceptChanges();
		}

		this._oModel.AcceptChanges();

		this.RfxPJ.Add_Liste_PJ(this.ConctexteMemoNext, this.oDr.id_memo);

		this.Notifier_Memo_Modifie(this.oDr.id_memo);

		sMessageError = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_82, ResMan_0.Get_36, Array.Empty<string>()) + "";
		Toaster_Send_Success(sMessageError, "");
		return true;
	}


	private bool Update_Memo()
	{
		string sMessageError;
		string sCaption;

		// The update follows the insert path: accept changes, save the attachment changes and
		// broadcast the memo id.
		bool bReturn = this._oAppMemo_Detail.Update_Detail_Memo(this.dsMemo_Detail);

		if (bReturn == false)
		{
			sMessageError = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_138, ResMan_0.Get_90, Array.Empty<string>());
			sMessageError += this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_116, ResMan_0.Get_50, Array.Empty<string>()) + this._oAppMemo_Detail.ErrorMsg;
			sCaption = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_30, ResMan_0.Get_147, Array.Empty<string>());
			this.MessageBox_Show_Error(sMessageError, sCaption);

			return false;
		}
		else
		{
			this.dsMemo_Detail.AcceptChanges();
		}

		this._oModel.AcceptChanges();

		this.RfxPJ.Update_Liste_PJ();

		this.Notifier_Memo_Modifie(this.oDr.id_memo);

		sMessageError = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_144, ResMan_0.Get_77, Array.Empty<string>()) + "";
		Toaster_Send_Success(sMessageError, "");
		return true;
	}


	private bool Remove_Memo(int idMemo)
	{
		string sMessageError;
		string sCaption;

		// Only the id is sent to the server; on success the same id is broadcast as modified so
		// lists can drop it.
		bool bReturn = this._oAppMemo_Detail.Remove_Memo(idMemo);

		if (bReturn == false)
		{
			sCaption = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_67, ResMan_0.Get_122, Array.Empty<string>());
			sMessageError = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_130, ResMan_0.Get_148, Array.Empty<string>()) + System.Environment.NewLine + this._oAppMemo_Detail.ErrorMsg;
			this.MessageBox_Show_Error(sMessageError, sCaption);
			return false;
		}

		this.Notifier_Memo_Modifie(idMemo);

		sCaption = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_17, ResMan_0.Get_41, Array.Empty<string>());
		this.Toaster_Send_Success(sCaption, "");
		return true;
	}


	private bool Reactivation_Memo(int idMemo)
	{
		return false;
	}


	#region Getter / Setter

	private void Set_Memo_Datas(dsMemo0.crmd_memoRow aDr)
	{
		// A stored memo shows its id, for example 42 becomes "id. 42"; a new row with an id of
		// zero or less shows an empty label.
		this.Model.id_Memo = aDr.id_memo;
		if (aDr.id_memo > 0)
			this.Model.lib_id_memo = string.Format("id. {0}", aDr.id_memo);
		else
			this.Model.lib_id_memo = "";
		this.Model.titre = aDr.titre;
		this.Model.Date_creation = aDr.date_creation;
		this.Model.Id_user_modif = aDr.id_user_modif;
		// Creator and modifier names come from the user cache, looked up by their ids.
		this.Model.Prenom_nom_user_modif = this._oBaseCliente.Cache.Get_Nom_User(aDr.id_user_modif);
		this.Model.Id_user_creation = aDr.id_user_creation;
		this.Model.id_Categorie_memo = aDr.id_categorie_memo;
		this.Model.Prenom_nom_user_creation = this._oBaseCliente.Cache.Get_Nom_User(aDr.id_user_creation);
		this.Model.Date_modif = aDr.date_modif;
		this.Model.Memo = aDr.memo;
		this.Model.Annule = aDr.annule;
	}


	/// <summary>Le modèle saisi (titre, catégorie, texte) dans la note avant son enregistrement</summary>
	private void Calculer_Proprietes()
	{
		// The row is written from the model here, just before saving, rather than while the user
		// types.
		this.oDr.titre = this.Model.titre;
		this.oDr.id_categorie_memo = this.Model.id_Categorie_memo;
		this.oDr.memo = this.Model.Memo;
	}


	private void Set_User_Labels(dsMemo0.crmd_memoRow aDr)
	{
		// The modifier line is shown when another user edited the memo or the modification date
		// differs from the creation date; the same user and date hide it.
		this.User_modif_est_visible = aDr.id_user_creation != aDr.id_user_modif || aDr.date_creation != aDr.date_modif;
	}


	private void Format_Champs_De_Saisie()
	{
		// A new memo starts with the first cached category; `First` throws if that table is empty.
		this.oDr.id_categorie_memo = Enumerable.First<dsCategorieMem0.crmp_categorie_memRow>
			(_oBaseCliente.Cache.ds_CategorieMem.crmp_categorie_mem).id_categorie_memo;
	}
	#endregion


	#region Actions Commandes

	public bool Action_Supprimer_Model()
	{
		string sQuestion = "";
		string sInfo = "";

		// Deletion needs the right granted in modified mode; the confirmation defaults to No, and
		// only a successful server delete unloads the memo.
		if (!this.Suppression_est_autorisee)
		{
			sQuestion = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_75, ResMan_0.Get_32, Array.Empty<string>());
			sInfo = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_215, ResMan_0.Get_216, Array.Empty<string>());
			this.MessageBox_Show_Error(sInfo, sQuestion);
			return false;
		}

		sQuestion = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_75, ResMan_0.Get_32, Array.Empty<string>());
		sInfo = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_120, ResMan_0.Get_35, Array.Empty<string>());
		sInfo = sInfo + System.Environment.NewLine + this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_40, ResMan_0.Get_15, Array.Empty<string>());

		if (this.MessageBox_Show(sInfo, sQuestion, System.Windows.MessageBoxImage.Exclamation, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None) == System.Windows.MessageBoxResult.No)
			return false;

		if (this.Remove_Memo(this.oDr.id_memo) == false)
			return false;

		this.Decharger_Memo();

		return true;
	}


	public bool Action_Reactiver_Memo()
	{
		string sQuestion = "";
		string sInfo = "";

		// Same confirmation flow as deletion, but the memo stays loaded afterwards.
		if (!this.Reactivation_est_autorisee)
		{
			sQuestion = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_124, ResMan_0.Get_98, Array.Empty<string>());
			sInfo = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_217, ResMan_0.Get_218, Array.Empty<string>());
			this.MessageBox_Show_Error(sInfo, sQuestion);
			return false;
		}

		sQuestion = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_124, ResMan_0.Get_98, Array.Empty<string>());
		sInfo = this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_84, ResMan_0.Get_38, Array.Empty<string>());
		sInfo = string.Concat(sInfo, System.Environment.NewLine, this._oLocal.GetText(Asy.IdRes, ResMan_0.Get_113, ResMan_0.Get_123, Array.Empty<string>()));

		if (this.MessageBox_Show(sInfo, sQuestion, System.Windows.MessageBoxImage.Exclamation, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None) == System.Windows.MessageBoxResult.No)
			return false;

		if (this.Reactivation_Memo(this.oDr.id_memo) == false)
			return false;

		return true;
	}


	protected void Decharger_Memo()
	{
		// Leaves the view empty: with the mode back to None, a later `Sauvegarder` returns true
		// without writing anything.
		this.oDr = null;
		this.dsMemo_Detail.crmd_memo.Clear();
		this.Model_est_Charge = false;
		this.Changer_ModeSaisie(eModeSaisie.ms_None);
	}


	private void Executer_Visualiser_PJ(object param)
	{
		this._oRfxPJ.Action_Visualiser_PJ((int)param);
	}


	private void Executer_Synchroniser_PJ(object param)
	{
		this._oRfxPJ.Action_Synchro_Ponctuelle_PJ((int)param);
	}


	private void Executer_Supprimer_PJ(object param)
	{
		int iIndex;
		// The parameter is either a `ParamPJ` carrying the index or a boxed int; any other type
		// makes the cast throw.
		ParamPJ oParam = param as ParamPJ;

		if (oParam != null)
			iIndex = oParam.Index;
		else
			iIndex = (int)param;

		this._oRfxPJ.Action_Supprimer_PJ(iIndex);
	}

	#endregion


	#region UTILITAIRES

	private void Modifier_Bouton_Menu_PJ()
	{
		// All rights are reset first, so a user without the CRM right ends with none. With the
		// right, added or read-only mode allows editing and attachments, and modified mode also
		// allows deletion.
		this.Modification_est_autorisee = false;
		this.Suppression_est_autorisee = false;
		this.Reactivation_est_autorisee = false;
		this.PJ_Peut_etre_ajoutee = false;

		if (this._oBag.UserInfo.Modification_CRM_Autorisee)
		{
			if (this.ModeSaisie == eModeSaisie.ms_Added || this.ModeSaisie == eModeSaisie.ms_ReadOnly)
			{
				this.Modification_est_autorisee = true;
				this.PJ_Peut_etre_ajoutee = true;
			}

			if (this.ModeSaisie == eModeSaisie.ms_Modified)
			{
				this.Modification_est_autorisee = true;
				this.Suppression_est_autorisee = true;
				this.PJ_Peut_etre_ajoutee = true;
			}
		}

		// Every attachment is viewable and has its menu shown; it can be deleted in every mode
		// except viewed, whatever the CRM right.
		foreach (modelPJ lData in Model.List_PJ)
		{
			lData.Est_Consultable = true;
			lData.Bouton_Menu_est_visible = true;
			lData.Est_Supprimable = false;

			if (ModeSaisie != eModeSaisie.ms_Viewed)
				lData.Est_Supprimable = true;
		}
	}
	#endregion


	/// <summary>
	/// Command parameter for attachment actions; `Executer_Supprimer_PJ` reads only its `Index`.
	/// </summary>
	internal class ParamPJ
	{
		private eTypeToolTip eType;
		private int iIdTable;
		private int iIndex;
		private bool bEtat;

		public eTypeToolTip TypeToolTip
		{
			get => this.eType;
			set => this.eType = value;
		}

		public int IdTable
		{
			get => this.iIdTable;
			set => this.iIdTable = value;
		}

		public int Index
		{
			get => this.iIndex;
			set => this.iIndex = value;
		}

		public bool Etat
		{
			get => this.bEtat;
			set => this.bEtat = value;
		}
	}
}
