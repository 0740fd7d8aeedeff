using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Common.Datasets_dérivés;
using ReflexClient.Models;
using ReflexClient.ViewModels;

/// <summary>
/// ViewModel de Popup Info Opportunité
/// </summary>
partial class ViewModelPopupInfoOpport : ViewModelBase
{
    #region DEF

    private claAppOpport _appOpport;
    protected modelOpportToolTip _model;
    private dsOpport2 _dsOpport;
    private dsOpport2.crmd_opport_infoRow _Row;

    #endregion

    public ViewModelPopupInfoOpport(claBag pBag, ClaAppLayer pBaseCliente)
        : base(pBag, pBaseCliente)
    {
        _appOpport = new claAppOpport(_oBag);

        Init_Messenger();
    }

    public void Init_DataSet()
    {
        _dsOpport = new dsOpport2();
    }

    /// <summary>
    /// Le dataSet Opport
    /// </summary>
    public dsOpport2 dsOpport { get { return _dsOpport; } }

    /// <summary>
    /// Model du ToolTip
    /// </summary>
    public modelOpportToolTip Model
    {
        get { return _model; }
        set { SetProperty(ref _model, value); }
    }

    /// <summary>
    /// Symbole de la devise
    /// </summary>
    public string SymbDevise { get { return _oBaseCliente.Pref_Serveur.Symb_Devise; } }

    /// <summary>
    /// Gère la boucle des Messengers
    /// </summary>
    public void Init_Messenger()
    {
        Messenger.Default.Register<claMessengerSelection>(this,
             selection_opportunite,
             eMessengerContext.TOOLTIP_OPPORT);
    }

    /// <summary>
    /// Recoit un message du sélecteur d'opportunites
    /// </summary>
    /// <param name="selection"></param>
    private void selection_opportunite(claMessengerSelection selection)
    {
        // si ok
        if (selection.Id_Table == eSchemaTable.crmd_opport)
        {
            if (selection.ItemList.Count == 1)
            {
                Fill_Opport(selection.ItemList[0].Id);
            }
        }
    }

    /// <summary>
    /// Charge l'enregistrment demandé
    /// </summary>
    /// <param name="pId_Opport"></param>
    public void Fill_Opport(int pId_Opport)
    {
        // on créé un nouvel enregistrement model
        Model = new modelOpportToolTip();

        // on remplis le DS
        _appOpport.Fill_Opport_ToolTip(
                    _dsOpport,
                    _oBag.UserInfo.Id_Env,
                    pId_Opport
                    );

        // Erreur de chargement
        if (_dsOpport == null || _dsOpport.crmd_opport_info.Rows.Count == 0)
        {
            MessageBox_Show_Error(_appOpport.ErrorMsg, lg.Erreur_load);
            return;
        }
        else
        {
            _Row = _dsOpport.crmd_opport_info[0];
        }

        Fill_Model();
    }
}
