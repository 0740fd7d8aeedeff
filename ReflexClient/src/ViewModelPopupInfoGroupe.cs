using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Common.Datasets_dérivés;
using ReflexClient.Models;
using ReflexClient.ViewModels;

/// <summary>
/// ViewModel de Popup Info Groupe
/// </summary>
partial class ViewModelPopupInfoGroupe : ViewModelBase
{
    private claAppGroupe _appGroupe;
    protected modelGroupeToolTip _model;
    private dsGroupe2 _dsGroupe;
    private dsGroupe2.crmd_groupeRow _crmd_groupeRow;

    public ViewModelPopupInfoGroupe(claBag pBag, ClaAppLayer pBaseCliente)
        : base(pBag, pBaseCliente)
    {
        _appGroupe = new claAppGroupe(_oBag);

        Init_Messenger();
    }

    public void Init_DataSet()
    {
        _dsGroupe = new dsGroupe2();
    }

    /// <summary>
    /// Le dataSet Groupe
    /// </summary>
    public dsGroupe2 dsGroupe { get { return _dsGroupe; } }

    /// <summary>
    /// Model du ToolTip
    /// </summary>
    public modelGroupeToolTip Model
    {
        get { return _model; }
        set { SetProperty(ref _model, value); }
    }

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
    /// Recoit un message du sélecteur de groupes
    /// </summary>
    /// <param name="selection"></param>
    private void selection_opportunite(claMessengerSelection selection)
    {
        // si ok
        if (selection.Id_Table == eSchemaTable.crmd_groupe)
        {
            if (selection.ItemList.Count == 1)
            {
                Fill_Contact(selection.ItemList[0].Id);
            }
        }
    }

    /// <summary>
    /// Charge l'enregistrment demandé
    /// </summary>
    /// <param name="pId_Groupe"></param>
    public void Fill_Contact(int pId_Groupe)
    {
        // on créé un nouvel enregistrement model
        Model = new modelGroupeToolTip();

        // on remplis le DS
        _appGroupe.Fill_Opport_ToolTip(
                    _dsGroupe,
                    _oBag.UserInfo.Id_Env,
                    pId_Groupe
                    );

        // Erreur de chargement
        if (_dsGroupe == null || _dsGroupe.crmd_groupe.Rows.Count == 0)
        {
            MessageBox_Show_Error(_appGroupe.ErrorMsg, lg.Erreur_load);
            return;
        }
        else
        {
            _crmd_groupeRow = _dsGroupe.crmd_groupe[0];
        }

        Fill_Model();
    }
}
