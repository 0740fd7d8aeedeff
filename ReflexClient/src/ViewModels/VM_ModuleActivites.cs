using System;

using System.Data;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using CalreVo.Wpf;


namespace ReflexClient.ViewModels
{
  public class VM_ModuleActivites : ViewModelBase
  {
    #region Variables

    claAppRdv _oAppRdv;

    private claAppTache _oAppTache;

    private dsAgendaEvt3 _ds_Liste_Evt;
    private DataView _dv_Liste_Evt;
    private string _Titre = "";
    private Boolean _Mon_Agenda_checked = false;
    private Boolean _Slot_Bouton_Menu_est_visible = false;

    #endregion

    #region Constructeur

    public VM_ModuleActivites(claBag p_oBag, ClaAppLayer p_oBaseCliente)
      : base(p_oBag, p_oBaseCliente)
    {
      _dv_Liste_Evt = new DataView();
    }

    public void Initialiser()
    {
      _oAppRdv = new claAppRdv(this._oBag, this._oBaseCliente);

      _oAppTache = new claAppTache(this._oBag, this._oBaseCliente);

      Messenger_Abonner();

      _ViewModel_est_Initialise = true;
    }

    #endregion

    #region Propriétés

    public dsAgendaEvt3 ds_Liste_Evt
    {
      get { return _ds_Liste_Evt; }
      set { _ds_Liste_Evt = value; }
    }

    public DataView dv_Liste_Evt
    {
      get { return _dv_Liste_Evt; }
      set { _dv_Liste_Evt = value; }
    }

    public String Titre
    {
      get { return _Titre; }
      set { base.SetProperty<String>(ref _Titre, value); }
    }

    public Boolean Mon_Agenda_checked
    {
      get { return _Mon_Agenda_checked; }
      set { base.SetProperty<Boolean>(ref _Mon_Agenda_checked, value); }
    }

    public Boolean Slot_Bouton_Menu_est_visible
    {
      get { return _Slot_Bouton_Menu_est_visible; }
      set { base.SetProperty<Boolean>(ref _Slot_Bouton_Menu_est_visible, value); }
    }
    #endregion


    #region Evenements
    //------------------
    public event EventHandler ListeEvenements_Actualisation;

    protected void Raise_ListeEvenements_Actualisation(EventArgs e)
    {
      EventHandler handler = this.ListeEvenements_Actualisation;

      if (handler == null)
        return;

      handler(this, e);
    }
    //------------------
    public event EventHandler ListeEvenements_Actualisee;
    protected void Raise_ListeEvenements_Actualisee(EventArgs e)
    {
      EventHandler handler = this.ListeEvenements_Actualisee;

      if (handler == null)
        return;

      handler(this, e);
    }
    //------------------
    public event ActionRequestEventHandler ListeEvenements_Raffraichie;
    protected void Raise_ListeEvenements_Raffraichie(ActionRequestEventArgs e)
    {
      ActionRequestEventHandler handler = this.ListeEvenements_Raffraichie;

      if (handler == null)
        return;

      handler(this, e);
    }

    //------------------
    public event EventHandler itemActivityRightClicked;
    public void Raise_itemActivityRightClicked(object sender)
    {
      EventHandler handler = this.itemActivityRightClicked;

      if (handler == null)
        return;

      handler(sender, new EventArgs());
    }




    public void Action_Charger_Liste_Taches_Non_planifiees()
    {
      // Lancer l'evenement montrant que la liste des evenements est en cours d'actualisation
      this.Raise_ListeEvenements_Actualisation(new EventArgs());

      // Détacher la table du dataview avant l'actualisation
      _dv_Liste_Evt.Table = null;

      // Toutes les taches
      _oAppTache.Id_Unique = -1;

      // Recréer un dataset pour la data source
      _ds_Liste_Evt = new dsAgendaEvt3();

      // Remplir la liste des taches non plannifiees
      _oAppTache.Fill_Liste_Module_Non_planifie(this._ds_Liste_Evt, _oBag.UserInfo.Id_User);

      // Rattacher la table au dataview
      _dv_Liste_Evt.Table = _ds_Liste_Evt.dtEvenement;

      _dv_Liste_Evt.RowFilter = "";

      _dv_Liste_Evt.Sort = "Nom_Module";

      // Lancer l'evenement montrant que la liste des evenements est actualisée
      this.Raise_ListeEvenements_Actualisee(new EventArgs());
    }



    #endregion


    #region Messages de Votre Classe

    #region Les abonnements

    public void Messenger_Abonner()
    {
      // Abonnement à l'enregistrement par Général : mise à jour partout
      Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Evenement, eMessengerContext.General_mise_a_jour_niveau_entreprise);

      // Abonnement aux messages: tache, rdv
      Messenger.Default.Register<claMessengerSelection>(this, Messenger_Raffraichir_Evenement, eMessengerContext.TableTache_MessageSelection);
    }
    #endregion

    #region Les événements

    public void Messenger_Raffraichir_Evenement(claMessengerSelection p_Selection)
    {

      // Si la table notifiée n'est ni une tache ni un rdv alors quitter
      if (p_Selection.Id_Table != eSchemaTable.dtRdv && p_Selection.Id_Table != eSchemaTable.dtTache)
        return;

      // Liste des événements à afficher par le Viewmodel n'est pas initialisée
      if (!_ViewModel_est_Initialise || (ds_Liste_Evt == null || ds_Liste_Evt.Tables.Count == 0) || (p_Selection.ItemList.Count == 0))
      {
        return;
      }

      dsAgendaEvt3 oDs_Selection;
      dsAgendaEvt3.dtEvenementRow oDtEvenementRow_Cible;
      dsAgendaEvt3.dtEvenementRow oDtEvenementRow_Source;

      foreach (claElement oElement in p_Selection.ItemList)
      {
        oDs_Selection = (dsAgendaEvt3)ds_Liste_Evt.Clone();

        // Remplir données source
        Fill_DataSource(oDs_Selection, p_Selection, oElement.Id);

        // Recherche Existence Cible ?
        oDtEvenementRow_Cible = _ds_Liste_Evt.dtEvenement.Find_ByTableEnreg((byte)p_Selection.Id_Table, oElement.Id);

        try
        {
          // Si pas d'enregistrement dans la source
          if (oDs_Selection.Tables[0].Rows.Count == 0)
          {
            // Recherche Existence en tant que cible
            if (oDtEvenementRow_Cible == null)
              continue;

            // Enlever l'enregistrement de La liste des taches non plannifiees
            Int32 idEvent = oDtEvenementRow_Cible.id_event;
            oDtEvenementRow_Cible.Delete();

            // Lancer l'evenement montrant qu'il faut aussi faire qqchose dans le planificateur
            this.Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.ToDelete_Evenement, idEvent, ""));

            // Finir la boucle
            continue;
          }

          // Source alimentée
          oDtEvenementRow_Source = (dsAgendaEvt3.dtEvenementRow)oDs_Selection.Tables[0].Rows[0];

          // S'il existe l'enregistrement
          if (oDtEvenementRow_Cible != null)
          {
            // Raffraichir
            oDtEvenementRow_Source.id_event = oDtEvenementRow_Cible.id_event;

            // A n'utiliser que si mono enregistrement
            oDtEvenementRow_Source.AcceptChanges();

            // Merge des données source dans cible
            _ds_Liste_Evt.Merge(oDs_Selection, false, MissingSchemaAction.Ignore);

            // Lancer l'evenement montrant qu'il faut aussi faire qqchose dans le planificateur
            this.Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.ToSwitchID, oDtEvenementRow_Cible.id_event, ""));

            // Finir la boucle
            continue;
          }

          // Sauvegarder
          _ds_Liste_Evt.Merge(oDs_Selection, false, MissingSchemaAction.Ignore);

          // Recherche Existence Cible ?
          oDtEvenementRow_Cible = _ds_Liste_Evt.dtEvenement.Find_ByTableEnreg((byte)p_Selection.Id_Table, oElement.Id);

          // Lancer l'evenement montrant qu'il faut  faire qqchose dans le planificateur
          this.Raise_ListeEvenements_Raffraichie(new ActionRequestEventArgs(eActionRequest.ToAdd_Evenement, oDtEvenementRow_Cible.id_event, ""));
        }

        catch (Exception ex)
        {
          base.MessageBox_Show_Error(@"VM: " + System.Reflection.MethodBase.GetCurrentMethod().Name + @" :" + _oLocal.GetText(Asy.IdRes, "", "", Array.Empty<String>()) + Environment.NewLine + ex.Message, "");
        }
      }

      // Cloturer les modifications
      _ds_Liste_Evt.AcceptChanges();
    }

    private void Fill_DataSource(dsAgendaEvt3 p_dsAgendaEvt, claMessengerSelection p_Selection, int idTache)
    {
      switch (p_Selection.Id_Table)
      {
        case eSchemaTable.dtTache:
          _oAppTache.Id_Unique = idTache;
          _oAppTache.Fill_Liste_Module_Non_planifie(p_dsAgendaEvt, this._oBag.UserInfo.Id_User);
          break;
        default:
          break;
      }
    }

    #endregion

    #endregion

  }
}
