/*
 * Loads one memo with its attachments and copies its columns into the tooltip Model. It also
 * builds the attachment list and opens an attachment on request. Init_DataSet must run before
 * Fill_Memo. Each successful Fill_Memo creates a new claRfxPJ bound to the memo's table, and the
 * view-attachment command relies on that instance.
 */
using System;
using System.Collections.ObjectModel;
using System.Windows.Input;

using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Common.Datasets_dérivés;
using ReflexClient.Fenetres;
using ReflexClient.Models;
using ReflexClient.ViewModels;

/// <summary>
/// ViewModel de Popup Info Memo
/// </summary>
class ViewModelPopupInfoMemo : ViewModelBase
{
    #region DEF

    private claAppMemo _appMemo;
    private claAppSociete _appSociete;

    #region Champs d'état de liaison

    /// <summary>
    /// Stays null until a memo has loaded successfully. It is replaced on every successful load.
    /// </summary>
    private claRfxPJ _rfxPJ;

    #endregion

    protected modelMemoToolTip _model;
    private dsMemo2 _dsMemo;
    private dsMemo2.crmd_memoRow _Row;

    protected ICommand _cmd_Visualiser_PJ;

    #endregion

    public ViewModelPopupInfoMemo(claBag pBag, ClaAppLayer pBaseCliente)
        : base(pBag, pBaseCliente)
    {
        _appMemo = new claAppMemo(_oBag, _oBaseCliente, eSchemaTable.none);
        _appSociete = new claAppSociete(_oBag);
    }

    public void Init_DataSet()
    {
        _dsMemo = new dsMemo2();
    }

    /// <summary>
    /// Le dataSet Memo
    /// </summary>
    public dsMemo2 dsMemo { get { return _dsMemo; } }

    /// <summary>
    /// Model du ToolTip
    /// </summary>
    public modelMemoToolTip Model
    {
        get { return _model; }
        set { SetProperty(ref _model, value); }
    }

    #region commandes sur les PJ

    /// <summary>
    /// Commande sur le bouton 'Visualiser les PJ'
    /// </summary>
    public ICommand cmd_Visualiser_PJ
    {
        get
        {
            // Created on first access and then reused, so every binding gets the same command
            // instance.
            if (_cmd_Visualiser_PJ == null)
                _cmd_Visualiser_PJ = new RelayCommand(cmd_Visualiser_PJ_Executed);

            return _cmd_Visualiser_PJ;
        }
    }
    #endregion

    /// <summary>
    /// Charge l'enregistrment demandé
    /// </summary>
    /// <param name="pId_Memo"></param>
    public void Fill_Memo(int pId_Memo)
    {
        // on créé un nouvel enregistrement model
        Model = new modelMemoToolTip();

        // on remplis le DS
        _appMemo.Fill_Detail_Memo_Et_Pj(
                    _dsMemo,
                    pId_Memo
                    );

        // Erreur de chargement
        if (_dsMemo == null || _dsMemo.crmd_memo.Rows.Count == 0)
        {
            // Model keeps the empty instance created above, and _Row and _rfxPJ keep their values
            // from any earlier load.
            MessageBox_Show_Error(_appMemo.ErrorMsg, lg.Erreur_load);
            return;
        }
        else
        {
            // Only the first memo row is used.
            _Row = _dsMemo.crmd_memo[0];
        }

        Fill_Model();
    }

    /// <summary>
    /// Rempli le Model du ToolTip
    /// pattern MVVM
    /// </summary>
    private void Fill_Model()
    {
        Model.id_memo = _Row.id_memo;
        if (_Row.id_memo > 0)
        {
            Model.lib_id_memo = string.Format("#{0}", _Row.id_memo);
        }
        else
        {
            Model.lib_id_memo = "";
        }

        Model.id_env = _Row.id_env;
        Model.id_table = _Row.id_table;
        Model.lib_table = _appMemo.GetLibTable(_Row.id_table);

        // The linked company name is looked up only when the memo belongs to the company table and
        // has a positive key. Otherwise lib_soc_rattachee keeps its default.
        if (_Row.id_table == (int)eSchemaTable.crmd_societe && _Row.id_cle_table > 0)
        {
            Model.lib_soc_rattachee = _appSociete.Get_Lib_Societe(_Row.id_cle_table);
        }

        Model.id_cle_table = _Row.id_cle_table;
        Model.annule = _Row.annule;
        Model.id_categorie_memo = _Row.id_categorie_memo;

        // The label is copied only when the id is positive and the text is not empty. The user
        // labels below follow the same rule.
        if (_Row.id_categorie_memo > 0)
        {
            if (!String.IsNullOrEmpty(_Row.lib_categorie_memo))
            {
                Model.lib_categorie_memo = _Row.lib_categorie_memo;
            }
        }

        Model.titre = _Row.titre;
        Model.memo = _Row.memo;
        Model.id_user_creation = _Row.id_user_creation;

        if (_Row.id_user_creation > 0)
        {
            if (!String.IsNullOrEmpty(_Row.lib_user_creation))
            {
                Model.lib_user_creation = _Row.lib_user_creation;
            }
        }

        Model.date_creation = _Row.date_creation;
        Model.date_modif = _Row.date_modif;
        Model.id_user_modif = _Row.id_user_modif;

        if (_Row.id_user_modif > 0)
        {
            if (!String.IsNullOrEmpty(_Row.lib_user_modif))
            {
                Model.lib_user_modif = _Row.lib_user_modif;
            }
        }

        // Instantiate the RfxPJ instance
        _rfxPJ = new claRfxPJ(_oBag, _oBaseCliente, this, (eSchemaTable)_Row.id_table);

        // Initialised before the list is loaded, because the loading call below goes through this
        // instance.
        _rfxPJ.Initialiser();

        // We need to create the liste_pj, if early bound
        // If this is unbound (bound at instanciation)
        // this instruction will be useless
        Model.list_pj = new ObservableCollection<modelPJ>();

        // Attachments are selected by the memo's table key and memo id. They are added into the
        // collection just created on Model.
        _rfxPJ.Charger_Liste_PJ_By_Id_Memo(_Row.id_cle_table, _Row.id_memo, Model.list_pj);
    }

    #region Réponses aux commandes

    /// <summary>
    /// The command parameter must be a boxed int; any other type, or null, throws when unboxed. The
    /// command needs a prior successful Fill_Memo, which creates _rfxPJ.
    /// </summary>
    private void cmd_Visualiser_PJ_Executed(object pId_Doc)
    {
        // On ouvre la pièce-jointe demandée
        _rfxPJ.Action_Visualiser_PJ((int)pId_Doc);
    }

    #endregion
}
