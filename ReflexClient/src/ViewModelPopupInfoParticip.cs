/*
 * Fills a participant tooltip model either from a contact, with its company and group, or from an
 * application user. The constructor creates the app-layer helpers and registers for selection
 * messages on the TOOLTIP_OPPORT context. A message naming exactly one contact reloads through
 * Fill_Participant, but only when the current model already describes a contact. Fill_Model reads
 * the cached rows _ContactRow, _SocieteRow or _UserRow, so they must be set before it runs, and
 * pEst_Contact chooses which of them it reads.
 */
using System;

using CalreVo.Wpf;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Common.Datasets_dérivés;
using ReflexClient.Fenetres;
using ReflexClient.Models;
using ReflexClient.ViewModels;

/// <summary>
/// ViewModel de Popup Participant
/// </summary>
partial class ViewModelPopupInfoParticip : ViewModelBase
{
    #region DEF

    private claAppSociete _appSociete;

    private claAppGroupe _appGroupe;
    private claAppContact _appContact;
    private claAppUser _appUser;

    /// <summary>
    /// Cached rows read by Fill_Model. _SocieteRow is checked for null there, because a contact may
    /// have no company attached.
    /// </summary>
    protected modelParticipToolTip _model;
    private dsContact0 _dsContact;
    private dsContact0.crmd_contactRow _ContactRow;

    private dsUser0 _dsUser;
    private dsUser0.crmp_userRow _UserRow;
    private dsSociete0 _dsSociete;
    private dsSociete0.crmd_societeRow _SocieteRow;

    #endregion

    public ViewModelPopupInfoParticip(claBag pBag, ClaAppLayer pBaseCliente)
        : base(pBag, pBaseCliente) 
    {
        _appSociete = new claAppSociete(_oBag);

        _appGroupe = new claAppGroupe(_oBag);
        _appContact = new claAppContact(_oBag);
        _appUser = new claAppUser(_oBag);

        Init_Messenger();
    }

    /// <summary>
    /// Le dataSet Société Rattachée (optionnel)
    /// </summary>
    public dsSociete0 dsSociete { get { return _dsSociete; } }

    /// <summary>
    /// Model du ToolTip
    /// </summary>
    public modelParticipToolTip Model
    {
        get { return _model; }
        set { SetProperty(ref _model, value); }
    }

    public void Init_Messenger()
    {
        Messenger.Default.Register<claMessengerSelection>(this,
             selection_participant,
             eMessengerContext.TOOLTIP_OPPORT);
    }

    /// <summary>
    /// Recoit un message du sélecteur de participant
    /// </summary>
    /// <param name="selection"></param>
    private void selection_participant(claMessengerSelection selection)
    {
        // si ok
        // le model doit être un contact
        if (
            selection.Id_Table == eSchemaTable.crmd_contact
            && Model.est_contact
            && selection.ItemList.Count == 1
            )
        {
            // Chargement du contact pointé par l'utilisateur
            Fill_Participant(
                selection.ItemList[0].Id,
                Model.est_contact);
        }
    }

    /// <summary>
    /// Rempli le Model du ToolTip
    /// </summary>
    /// <param name="pEst_Contact"></param>
    private void Fill_Model(bool pEst_Contact)
    {
        // Stored first so that the model records which branch filled it. selection_participant
        // also relies on this flag to accept contact selections.
        Model.est_contact = pEst_Contact;

        if (pEst_Contact)
        {
            // Enregistrement / info contact
            Model.id_particip = _ContactRow.id_contact;
            if (_ContactRow.id_contact > 0)
            {
                Model.lib_id_particip = string.Format("#{0}", _ContactRow.id_contact);
            }
            else
            {
                Model.lib_id_particip = "";
            }

            // Company fields are copied only when a company row is cached with a positive id.
            // Otherwise lib_societe and the company phones keep the model's values.
            if (_SocieteRow != null
                && _SocieteRow.id_societe > 0)
            {
                Model.lib_societe = _SocieteRow.lib_societe;
                Model.tel1_soc = _SocieteRow.teleph_princip;
                Model.tel2_soc = _SocieteRow.teleph_second;

                // The group label is looked up through the app layer, and only for a positive
                // group id.
                if (_SocieteRow.id_groupe > 0)
                {
                    Model.lib_groupe = _appGroupe.Get_Lib_Groupe(_SocieteRow.id_groupe);
                }
            }

            Model.prenom_nom = Libelle_Nom_Prenom(_ContactRow.prenom, _ContactRow.nom);
            // Enregistrement / info contact
            Model.tel1_particip = _ContactRow.telephone_1;
            Model.tel2_particip = _ContactRow.telephone_2;
            Model.tel_perso_particip = _ContactRow.telephone_perso;
            Model.portable_particip = _ContactRow.portable_pro;
            Model.portable_perso_particip = _ContactRow.portable_perso;
            Model.email = _ContactRow.email_pro;
            Model.est_favoris = _ContactRow.favori;
        }
        else
        {
            // Enregistrement / info Utilisateur
            Model.id_particip = _UserRow.id_user;
            if (_UserRow.id_user > 0)
            {
                Model.lib_id_particip = string.Format("#{0}", _UserRow.id_user);
            }
            else
            {
                Model.lib_id_particip = "";
            }

            Model.prenom_nom = Libelle_Nom_Prenom(_UserRow.prenom, _UserRow.nom);
            // Enregistrement / info utilisateur
            Model.email = _UserRow.email;
            // The user branch sets only the email and the first phone. The other contact-only
            // fields keep the model's values.
            Model.tel1_particip = _UserRow.telephone;
        }
    }

    #region Accès services

    /// <summary>
    /// Builds a display name by adding the first name and a space only when the first name is
    /// non-empty. For example, ("Prénom", "Nom") gives "Prénom Nom", and ("", "Nom") gives "Nom".
    /// </summary>
    private string Libelle_Nom_Prenom(string pPrenom, string pNom)
    {
        string lib = "";

        if (!String.IsNullOrEmpty(pPrenom))
        {
            lib = pPrenom + " ";
        }
        lib += pNom;

        return lib;
    }

    #endregion
}
