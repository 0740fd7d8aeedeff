/*
 * Loads one attachment header by id and maps it into the tooltip model exposed through the
 * bindable Model property. Init_DataSet is expected to run before Fill_PJ, because Fill_PJ hands
 * _dsDocHeader1 to the claAppPJ instance to be filled. Fill_PJ resets the model and the cached
 * row, runs the load, and stops with a message on either failure case. Otherwise it caches the
 * first header row and calls Fill_Model, which reads only that cached row.
 */
using System;

using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Common.Datasets_dérivés;
using ReflexClient.Models;
using ReflexClient.ViewModels;

/// <summary>
/// ViewModel de Popup Info PJ
/// </summary>
class ViewModelPopupInfoPJ : ViewModelBase
{
    private claAppPJ _appPJ;
    protected modelPJToolTip _model;
    private dsDocHeader1 _dsDocHeader1;
    private dsDocHeader1.crmd_doc_headerRow _dsDocHeader1Row = null;

    public ViewModelPopupInfoPJ(claBag pBag, ClaAppLayer pBaseCliente, eSchemaTable pIdTable)
        : base(pBag, pBaseCliente)
    {
        // The schema table given to the constructor goes to the claAppPJ instance, which does the
        // loading.
        _appPJ = new claAppPJ(_oBag, pIdTable);
    }

    public void Init_DataSet()
    {
        _dsDocHeader1 = new dsDocHeader1();
    }

    /// <summary>
    /// Le dataSet des en-têtes de PJ
    /// </summary>
    public dsDocHeader1 dsDocHeader1 { get { return _dsDocHeader1; } }

    /// <summary>
    /// Model du ToolTip
    /// </summary>
    public modelPJToolTip Model
    {
        get { return _model; }
        set { SetProperty(ref _model, value); }
    }

    /// <summary>
    /// Charge l'enregistrment demandé
    /// </summary>
    /// <param name="pId_Doc"></param>
    public void Fill_PJ(int pId_Doc)
    {
        // on créé un nouvel enregistrement model
        Model = new modelPJToolTip();
        // Cleared so a failed load does not leave the previous document's row cached.
        _dsDocHeader1Row = null;

        // on remplis le DS
        bool trouve = _appPJ.Fill_Detail_Header1_PJ(
                    _dsDocHeader1,
                    pId_Doc
                    );

        // Erreur de chargement
        if (!trouve)
        {
            // A false result from the app layer means the load failed, so its ErrorMsg is shown
            // and the model stays a fresh empty instance.
            MessageBox_Show_Error(_appPJ.ErrorMsg, lg.Erreur_load);
            return;
        }

        if (_dsDocHeader1.crmd_doc_header.Rows.Count == 0)
        {
            // A successful call that returns no header row is reported as a missing record, with
            // the id formatted into the message.
            MessageBox_Show_Error(String.Format(lg.Opport_no_exist, pId_Doc), lg.Erreur_load);
            return;
        }

        _dsDocHeader1Row = _dsDocHeader1.crmd_doc_header[0];

        Fill_Model();
    }


    /// <summary>
    /// Rempli le Model du ToolTip
    /// </summary>
    private void Fill_Model()
    {
        // Enregistrement / info pj
        Model.id_pj = _dsDocHeader1Row.id_doc;
        // Example: id_doc 42 gives "#42", while zero or a negative id gives an empty label.
        if (_dsDocHeader1Row.id_doc > 0)
        {
            Model.lib_id_pj = String.Format("#{0}", _dsDocHeader1Row.id_doc);
        }
        else
        {
            Model.lib_id_pj = "";
        }

        // With a name and an extension, the name, separator and extension are joined. A name alone
        // is used as is, and an empty name leaves nom_fichier at the new model's value.
        if (!String.IsNullOrEmpty(_dsDocHeader1Row.nom_fichier)
            && !String.IsNullOrEmpty(_dsDocHeader1Row.extension_doc))
        {
            Model.nom_fichier = _dsDocHeader1Row.nom_fichier + lg.PiecesJointes_Fichier_Extension_separator + _dsDocHeader1Row.extension_doc;
        } else if (!String.IsNullOrEmpty(_dsDocHeader1Row.nom_fichier))
        {
            Model.nom_fichier = _dsDocHeader1Row.nom_fichier;
        }

        Model.prenom_nom_user_creation = _dsDocHeader1Row.lib_user_creation;
        Model.taille_origine_ko = _dsDocHeader1Row.taille_ori_ko;
        Model.date_creation = _dsDocHeader1Row.date_creation;
    }
}
