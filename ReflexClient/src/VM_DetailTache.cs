/*
 * Drives the detail screen of one task. It loads a task row and its complement row into a dsTache0
 * dataset through claAppTache and copies them into a modelDetailTache for binding. On Confirmer it
 * copies the model back into the rows and inserts or updates through the same claAppTache.
 * Initialiser must run once before any entry point (NouveauCreer, NouveauVisualiser, CreerCopie,
 * VisualiserApresEdition), and each entry point replaces Model before filling it. The rows
 * m_drv_tache and m_drv_complement are shared by every later step, and ModeSaisie decides both the
 * rights granted by Visualiser_ControlesModifiables and the save path in Confirmer. Attachments go
 * through a claRfxPJ helper, and saves, status changes, anonymisation and reactivation send
 * Messenger messages to listening task lists.
 */
using System;
using MahApps.Metro.IconPacks;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Models;
using CalreVo.Wpf;

internal partial class VM_DetailTache : ReflexClient.ViewModels.ViewModelBase {

#region "Attributs"

    /// <summary>
    /// Application-layer object behind every load, insert, update, status change, removal and
    /// reactivation of a task here; its ErrorMsg is shown whenever one of its calls returns false.
    /// </summary>
    private readonly ReflexClient.AppLayer.claAppTache m_oAppTache;

#endregion


#region "Attributs"

    /// <summary>
    /// Bound model; each entry point assigns a new instance before Fill_Model, so its combo lists
    /// start from what a fresh modelDetailTache holds.
    /// </summary>
    protected ReflexClient.Models.modelDetailTache m_Model;
    /// <summary>
    /// Created in Initialiser and refilled by Fill_Detail_Tache or New_Detail_Tache; after either
    /// call the code reads row 0 of crmd_tache and of complement.
    /// </summary>
    private ReflexClient.Common.dsTache0 m_DS_Tache;

    /// <summary>
    /// Row 0 of crmd_tache and of complement; after loading, every read and write of task data goes
    /// through these two rows.
    /// </summary>
    private ReflexClient.Common.dsTache0.crmd_tacheRow m_drv_tache;
    private ReflexClient.Common.dsTache0.complementRow m_drv_complement;

    /// <summary>
    /// Agenda user given to new tasks by InitializeModel; set once in the constructor.
    /// </summary>
    protected short m_Id_User;

    /// <summary>
    /// Company, contact and opportunity context; Initialiser resets them to empty objects, and
    /// InitializeModel copies the Id and Libelle of Societe and Opport into a new task.
    /// </summary>
    private ReflexClient.Common.claElementSociete m_oClaElementSociete;
    private ReflexClient.Common.claElement m_oClaElementContact;
    private ReflexClient.Common.claElement m_oClaElementOpport;

    /// <summary>
    /// Requested planning range for a new task; an Item1 at or below ctDATE_MIN means no planning.
    /// </summary>
    private System.Tuple<DateTime, DateTime> m_DateDeb_DateFin;

    private bool m_chk_journee_entiere;
    /// <summary>
    /// Length in minutes of a timed, not full-day, new task; Initialiser sets it to 60.
    /// </summary>
    private int m_IntervalleMinutes;

    private bool m_Update;
    private bool m_Description_est_modifiable;

    /// <summary>
    /// Attachment helper bound to the crmd_tache_pj table; it is created in the constructor with
    /// this view model as its owner.
    /// </summary>
    private ReflexClient.ViewModels.claRfxPJ m_oRfxPJ;

    private bool m_Opport_Est_Visible;

    /// <summary>
    /// Each of these is created on first use by the matching cmd_ getter and reused afterwards.
    /// </summary>
    protected System.Windows.Input.ICommand m_cmd_Visualiser_PJ;
    protected System.Windows.Input.ICommand m_cmd_Synchroniser_PJ;
    protected System.Windows.Input.ICommand m_cmd_Supprimer_PJ;

#endregion

#region "Constructeur"

    /// <summary>
    /// Creates only the two helpers; the dataset and the context objects wait for Initialiser.
    /// </summary>
    public VM_DetailTache(ReflexClient.Common.claBag oBag, ReflexClient.AppLayer.ClaAppLayer oBase, short Id_User = 0)
        : base(oBag, oBase) {

        // An Id_User of 0, the default, means the logged-in user's id becomes the agenda user for
        // new tasks.
        if ((Id_User == 0 ? 1 : 0) != 0) {
            m_Id_User = _oBag.UserInfo.Id_User;
        } else {
            m_Id_User = Id_User;
        }

        m_oAppTache = new ReflexClient.AppLayer.claAppTache(_oBag, _oBaseCliente);

        m_oRfxPJ = new ReflexClient.ViewModels.claRfxPJ(_oBag, _oBaseCliente, this, eSchemaTable.crmd_tache_pj);
    }

#endregion

#region "Methodes & Fonctions publiques"

    /// <summary>
    /// Must be called before any entry point. It creates the dataset and resets Societe, Contact,
    /// Opport, the date range (today to today), full day and 60 minutes, so callers set those
    /// properties after this call and before NouveauCreer.
    /// </summary>
    public void Initialiser() {
        m_DS_Tache = new dsTache0();

        m_oClaElementSociete = new ReflexClient.Common.claElementSociete();
        m_oClaElementContact = new ReflexClient.Common.claElement();
        m_oClaElementOpport = new ReflexClient.Common.claElement();

        m_DateDeb_DateFin = new Tuple<DateTime, DateTime>(DateTime.Today, DateTime.Today);
        m_chk_journee_entiere = true;
        m_IntervalleMinutes = 60;

        m_oRfxPJ.Initialiser();

        m_DS_Tache.crmd_tache.IdentifyColumns();
    }

    public ReflexClient.Common.dsTache0 DS {
        get {
            return m_DS_Tache;
        }
    }

    /// <summary>
    /// DataTable.DefaultView returns one shared instance per table, so sorting or filtering this
    /// view also changes it for every other user of the cached table.
    /// </summary>
    public System.Data.DataView dv_ListeTypeTache {
        get {
            return _oBaseCliente.Cache.ds_TypeTache.crmp_type_tache.DefaultView;
        }
    }

    public System.Collections.Generic.Dictionary<int, string> LibFix_Priorite {
        get {
            return _oBaseCliente.Cache.LibFix_Priorite;
        }
    }

    public ReflexClient.Common.claElementSociete Societe {
        get {
            return m_oClaElementSociete;
        }
        set {
            m_oClaElementSociete = value;
        }
    }

    public ReflexClient.Common.claElement Contact {
        get {
            return m_oClaElementContact;
        }
        set {
            m_oClaElementContact = value;
        }
    }

    public ReflexClient.Common.claElement Opport {
        get {
            return m_oClaElementOpport;
        }
        set {
            m_oClaElementOpport = value;
        }
    }

    /// <summary>
    /// Set before NouveauCreer to pre-plan the new task; only InitializeModel reads it.
    /// </summary>
    public System.Tuple<DateTime, DateTime> DateDeb_DateFin {
        get {
            return m_DateDeb_DateFin;
        }
        set {
            m_DateDeb_DateFin = value;
        }
    }

    public bool chk_journee_entiere {
        get {
            return m_chk_journee_entiere;
        }
        set {
            m_chk_journee_entiere = value;
        }
    }

    public int IntervalleMinutes {
        get {
            return m_IntervalleMinutes;
        }
        set {
            m_IntervalleMinutes = value;
        }
    }

    /// <summary>
    /// Unlike Model, RfxPJ and Opport_Est_Visible, this and the other plain-field setters do not go
    /// through SetProperty.
    /// </summary>
    public bool Is_Modification {
        get {
            return m_Update;
        }
        set {
            m_Update = value;
        }
    }

    public bool Description_est_modifiable {
        get {
            return m_Description_est_modifiable;
        }
        set {
            m_Description_est_modifiable = value;
        }
    }

    public ReflexClient.Models.modelDetailTache Model {
        get {
            return m_Model;
        }
        set {
            SetProperty(ref m_Model, value);
        }
    }

    public ReflexClient.ViewModels.claRfxPJ RfxPJ {
        get {
            return m_oRfxPJ;
        }
        set {
            SetProperty(ref m_oRfxPJ, value);
        }
    }

    /// <summary>
    /// Set by Visualiser_ControlesModifiables from the user's profile access to the task module.
    /// </summary>
    public bool Opport_Est_Visible {
        get {
            return m_Opport_Est_Visible;
        }
        set {
            SetProperty(ref m_Opport_Est_Visible, value);
        }
    }

    public System.Windows.Input.ICommand cmd_Visualiser_PJ {
        get {
            if ((m_cmd_Visualiser_PJ == null ? 1 : 0) != 0) {
                m_cmd_Visualiser_PJ = new CalreVo.Wpf.RelayCommand(this.visualiserDocPJ_Executed);
            }
            return m_cmd_Visualiser_PJ;
        }
    }

    public System.Windows.Input.ICommand cmd_Synchroniser_PJ {
        get {
            if ((m_cmd_Synchroniser_PJ == null ? 1 : 0) != 0) {
                m_cmd_Synchroniser_PJ = new CalreVo.Wpf.RelayCommand(this.synchroniserDocPJ_Executed);
            }
            return m_cmd_Synchroniser_PJ;
        }
    }

    /// <summary>
    /// Accepts either a modelPJ or a boxed int id; see supprimerDocPJ_Executed.
    /// </summary>
    public System.Windows.Input.ICommand cmd_Supprimer_PJ {
        get {
            if ((m_cmd_Supprimer_PJ == null ? 1 : 0) != 0) {
                m_cmd_Supprimer_PJ = new CalreVo.Wpf.RelayCommand(this.supprimerDocPJ_Executed);
            }
            return m_cmd_Supprimer_PJ;
        }
    }

#endregion
#region "Actions/Commandes"

    /// <summary>
    /// Starts a new task; returns false only when Nouveau finds no task type.
    /// </summary>
    public bool NouveauCreer() {
        Model = new ReflexClient.Models.modelDetailTache();

        if ((Nouveau() ? 1 : 0) == 0) {
            return false;
        }

        return true;
    }

    /// <summary>
    /// Opens an existing task read-only; returns false after showing the error when loading fails.
    /// </summary>
    public bool NouveauVisualiser(int Id) {
        Model = new ReflexClient.Models.modelDetailTache();

        if ((VisualiserExistant(Id) ? 1 : 0) == 0) {
            return false;
        }

        return true;
    }

    /// <summary>
    /// Reloads a task in Visualisation mode after anonymisation. Unlike VisualiserExistant, it sets
    /// no title, does not reload attachments, does not record the consultation and raises no
    /// Model_Charge event.
    /// </summary>
    public void VisualiserApresEdition(int Id) {
        Model = new ReflexClient.Models.modelDetailTache();

        eModeSaisie Mode = eModeSaisie.Visualisation;
        Changer_ModeSaisie(Mode);

        if ((m_oAppTache.Fill_Detail_Tache(m_DS_Tache, Id) ? 1 : 0) == 0) {
            MessageBox_Show_Error(m_oAppTache.ErrorMsg, ReflexClient.Localizer.ERR_ID_Caption);
            return;
        }

        m_drv_tache = m_DS_Tache.crmd_tache[0];

        m_drv_complement = m_DS_Tache.complement[0];

        Fill_Model();

        Visualiser_ControlesModifiables();
    }

    /// <summary>
    /// VisualiserExistant leaves ModeSaisie at Visualisation, which is what Passer_En_Mode_Copie
    /// requires, so its return value is not checked here.
    /// </summary>
    public bool CreerCopie(int Id) {
        Model = new ReflexClient.Models.modelDetailTache();

        if (VisualiserExistant(Id) == false) {
            return false;
        }

        Passer_En_Mode_Copie();

        return true;
    }

    /// <summary>
    /// Attachment actions are passed straight to the RfxPJ helper.
    /// </summary>
    public void Ajouter_Nouveau_Fichier(string Nom_Fichier) {
        RfxPJ.Action_Ajouter_Nouveau_Fichier(Nom_Fichier);
    }

    public void Ajouter_Nouveau_Mail_Outlook(System.Windows.IDataObject Object_Outlook) {
        RfxPJ.Action_Ajouter_Nouveau_Mail_Outlook(Object_Outlook);
    }

    public void Visualiser_PJ(int Id_Tache_PJ) {
        RfxPJ.Action_Visualiser_PJ(Id_Tache_PJ);
    }

    /// <summary>
    /// Needs a loaded task. The new status is written through m_oAppTache directly, so m_drv_tache
    /// and Model keep their previous status here.
    /// </summary>
    public void Changer_Statut(eStatutTache Id_Statut) {
        //Update la workflow_task par une méthode spécifique 
        m_oAppTache.Update_Statut_Tache(m_drv_tache.id_tache, Id_Statut);

        //SendMessage pour actialisation liste associée (VM_TabTaches)
        setOrderTacheStatutChanged(m_drv_tache.id_tache);
    }

#endregion

#region "Fonctions (non publiques)"

    /// <summary>
    /// Refuses to start when the cached type table is empty, because InitializeModel takes its
    /// first row as the default type.
    /// </summary>
    private bool Nouveau() {
        if (System.Linq.Enumerable.Count<ReflexClient.Common.dsTypeTache0.crmp_type_tacheRow>(_oBaseCliente.Cache.ds_TypeTache.crmp_type_tache) == 0) {
            string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_AucunTypeTache_Caption;
            string MessageContent = string.Concat(ReflexClient.Localizer.VM_DetailTache_Message_AucunTypeTache, System.Environment.NewLine);
            MessageContent += ReflexClient.Localizer.VM_DetailTache_Message_AucunTypeTache_Detail;
            MessageBox_Show_Error(MessageContent, MessageTitle);
            return false;
        }

        eModeSaisie Mode = eModeSaisie.Creation;
        Changer_ModeSaisie(Mode);

        // New_Detail_Tache must leave one row in crmd_tache and one in complement, since both are
        // read at index 0 below.
        m_oAppTache.New_Detail_Tache(m_DS_Tache);

        //ViewHeader
        ViewTitle = ReflexClient.Localizer.VM_DetailTache_ModeNouveau;

        m_drv_tache = m_DS_Tache.crmd_tache[0];

        m_drv_complement = m_DS_Tache.complement[0];

        // Defaults are written into the rows first, so Fill_Model copies them into the model.
        InitializeModel();

        Fill_Model();

        // A new task starts an empty attachment list instead of loading one by id.
        RfxPJ.Initialiser_Liste_PJ(m_Model.List_PJ);

        Visualiser_ControlesModifiables();

        Raise_Model_Charge(new System.EventArgs());

        return true;
    }

    private bool VisualiserExistant(int Id) {
        eModeSaisie Mode = eModeSaisie.Visualisation;
        Changer_ModeSaisie(Mode);

        // On failure the mode is already Visualisation, but no row has been read and the model
        // stays blank.
        if ((m_oAppTache.Fill_Detail_Tache(m_DS_Tache, Id) ? 1 : 0) == 0) {
            MessageBox_Show_Error(m_oAppTache.ErrorMsg, "Ouverture Détail Tâche");
            return false;
        }

        m_drv_tache = m_DS_Tache.crmd_tache[0];

        //Header ?
        ViewTitle = ReflexClient.Localizer.VM_DetailTache_ModeVisualisation;

        m_drv_complement = m_DS_Tache.complement[0];

        Fill_Model();

        // Attachments are loaded after Fill_Model, keyed by the row's id_tache, into the model's
        // List_PJ.
        RfxPJ.Charger_Liste_PJ_By_Id_Entite(m_drv_tache.id_tache, m_Model.List_PJ);

        Visualiser_ControlesModifiables();

        // Records the consultation only after the view is set up; this also notifies listeners.
        Update_Date_consultation(Id);

        Raise_Model_Charge(new System.EventArgs());

        return true;
    }

    /// <summary>
    /// Only a task shown in Visualisation can become a copy; any other mode returns false and
    /// changes nothing.
    /// </summary>
    private bool Passer_En_Mode_Copie() {
        if (ModeSaisie != eModeSaisie.Visualisation) {
            return false;
        }

        Changer_ModeSaisie(eModeSaisie.Creation);

        // The loaded row keeps all its values; Change_status_to_Added is applied to it, and in
        // Creation mode Confirmer sends it to Save_InsertNew.
        m_drv_tache.Change_status_to_Added();

        ViewTitle = ReflexClient.Localizer.VM_DetailTache_ModeNouveau;

        return true;
    }

    /// <summary>
    /// Stores the consultation date, then sends a selection message under Order_Tache_Consultation
    /// with the task id as its only item. Only this message sets Checked.
    /// </summary>
    private void Update_Date_consultation(int Id_Tache) {
        m_oAppTache.Update_Date_consultation(Id_Tache);

        // The message is built with Aucun and -1, then its Id_Table is switched to crmd_tache_pj.
        ReflexClient.Common.claMessengerSelection oMessage = new ReflexClient.Common.claMessengerSelection(eSchemaTable.Aucun, -1);
        oMessage.Id_Table = eSchemaTable.crmd_tache_pj;
        oMessage.Checked = true;
        oMessage.ItemList.Add(Id_Tache, "", false);
        CalreVo.Wpf.Messenger.Default.Send<ReflexClient.Common.claMessengerSelection>(oMessage, ReflexClient.Common.eMessengerContext.Order_Tache_Consultation);
    }

    /// <summary>
    /// Same message shape as setOrderTacheCreate; only the messenger context differs, so receivers
    /// tell the two apart by context.
    /// </summary>
    private void setOrderTacheStatutChanged(int Id_Tache) {
        ReflexClient.Common.claMessengerSelection oMessage = new ReflexClient.Common.claMessengerSelection(eSchemaTable.Aucun, -1);
        oMessage.Id_Table = eSchemaTable.crmd_tache_pj;
        oMessage.ItemList.Add(Id_Tache, "", false);
        CalreVo.Wpf.Messenger.Default.Send<ReflexClient.Common.claMessengerSelection>(oMessage, ReflexClient.Common.eMessengerContext.Order_Tache_Statut_Changed);
    }

    private void setOrderTacheCreate(int Id_Tache) {
        ReflexClient.Common.claMessengerSelection oMessage = new ReflexClient.Common.claMessengerSelection(eSchemaTable.Aucun, -1);
        oMessage.Id_Table = eSchemaTable.crmd_tache_pj;
        oMessage.ItemList.Add(Id_Tache, "", false);
        CalreVo.Wpf.Messenger.Default.Send<ReflexClient.Common.claMessengerSelection>(oMessage, ReflexClient.Common.eMessengerContext.Order_Tache_Create);
    }

    /// <summary>
    /// Copies both rows into the model field by field, then rebuilds the combo lists and status
    /// fields. The list fills append, which is why every caller first replaces Model.
    /// </summary>
    private void Fill_Model() {
        {
            var withBlock = m_Model;
            withBlock.id_tache = m_drv_tache.id_tache;

            // An id_tache of 0 or less gets an empty label instead of a formatted id.
            if (m_drv_tache.id_tache > 0) {
                withBlock.lib_id_tache = string.Format(ReflexClient.Localizer.VM_DetailTache_Id, m_drv_tache.id_tache);
            } else {
                withBlock.lib_id_tache = "";
            }

            withBlock.agenda_uid = m_drv_tache.agenda_uid;
            // Est_Sync_Agenda_Externe is only ever set here, to true; with a null or empty uid the
            // model's value is left unchanged.
            if (!string.IsNullOrEmpty(m_drv_tache.agenda_uid)) {
                withBlock.Est_Sync_Agenda_Externe = true;
            }

            withBlock.titre = m_drv_tache.titre;
            // A due date equal to ctDATE_MIN gets no text. A set due date is shown as a one-day
            // full-day range, for example day D to day D plus one.
            if (m_drv_tache.date_echeance != Constantes.ctDATE_MIN) {
                withBlock.text_date_echeance = ReflexClient.ReflexHelper.GetTextRangeDate(_oBag, m_drv_tache.date_echeance, m_drv_tache.date_echeance.AddDays(1), true);
            }

            withBlock.date_echeance = m_drv_tache.date_echeance;
            if (m_drv_tache.date_planif != Constantes.ctDATE_MIN) {
                withBlock.text_date_planif = ReflexClient.ReflexHelper.GetTextRangeDate(_oBag, m_drv_tache.date_planif, m_drv_tache.date_fin_planif, m_drv_tache.journee_entiere);
            }

            withBlock.date_planif = m_drv_tache.date_planif;
            withBlock.date_fin_planif = m_drv_tache.date_fin_planif;
            withBlock.chk_journee_entiere = m_drv_tache.journee_entiere;
            withBlock.id_user_agenda = m_drv_tache.id_user_agenda;
            withBlock.prenom_nom_user_agenda = _oBaseCliente.Cache.Get_Nom_User(m_drv_tache.id_user_agenda);
            // An unknown priority id falls back to the VM_DetailTache_Priorite format filled with
            // the id. For example, id 4 with no cached entry shows that text with 4.
            withBlock.lib_priorite = _oBaseCliente.Cache.LibFix_Priorite.TryGetValue(m_drv_tache.id_priorite, out string Libelle_Priorite) == false
                ? string.Format(ReflexClient.Localizer.VM_DetailTache_Priorite, m_drv_tache.id_priorite)
                : Libelle_Priorite;
            withBlock.img_priorite = Get_Image_From_Id_Priorite(m_drv_tache.id_priorite);
            withBlock.Id_user_creation = m_drv_tache.id_user_creation;
            withBlock.Prenom_nom_user_creation = _oBaseCliente.Cache.Get_Nom_User(m_drv_tache.id_user_creation);
            withBlock.Id_origine_creation = m_drv_tache.id_origine_creation;
            withBlock.id_type_tache = m_drv_tache.id_type_tache;
            withBlock.Id_user_modif = m_drv_tache.id_user_modif;
            withBlock.Date_creation = m_drv_tache.date_creation;
            withBlock.Date_modif = m_drv_tache.date_modif;
            withBlock.Description = m_drv_tache.description;
            withBlock.Note = m_drv_tache.note;
            withBlock.chk_uid_non_trouve = m_drv_tache.sync_uid_non_trouve;
            // Always starts unchecked; Fill_DS_From_Model acts on it only once the user checks it.
            withBlock.chk_recreer_agenda_externe = false;
            withBlock.id_statut = m_drv_tache.id_statut_tache;
            withBlock.Annule = m_drv_tache.annule;
            withBlock.id_priorite = m_drv_tache.id_priorite;
            withBlock.id_societe = m_drv_tache.id_societe;
            withBlock.lib_societe = m_drv_complement.lib_societe;
            withBlock.id_opport = m_drv_tache.id_opport;
            withBlock.lib_opport = m_drv_complement.objet_opport;

            // The status label, the icon and the allowed transitions all rely on id_statut_tache
            // read above.
            fillListStatut();
            fillListPriorite();
            fill_Statut();
            fill_Liste_Statut_Basculable((eStatutTache)m_drv_tache.id_statut_tache);
        }
    }

    /// <summary>
    /// Recopie le modèle saisi dans la tâche avant son enregistrement (une tâche datée est planifiée).
    /// </summary>
    private void Fill_DS_From_Model() {
        // Null model strings are stored as empty strings.
        m_drv_tache.titre = m_Model.titre ?? "";
        m_drv_tache.description = m_Model.Description ?? "";
        m_drv_tache.note = m_Model.Note ?? "";
        m_drv_tache.id_type_tache = m_Model.id_type_tache;
        m_drv_tache.id_user_agenda = m_Model.id_user_agenda;
        m_drv_tache.id_priorite = m_Model.id_priorite;
        m_drv_tache.id_statut_tache = m_Model.id_statut;
        m_drv_tache.id_societe = m_Model.id_societe;
        m_drv_tache.id_opport = m_Model.id_opport;
        m_drv_complement.lib_societe = m_Model.lib_societe ?? "";
        m_drv_complement.objet_opport = m_Model.lib_opport ?? "";

        m_drv_tache.date_echeance = m_Model.date_echeance;
        m_drv_tache.journee_entiere = m_Model.chk_journee_entiere;
        m_drv_tache.date_planif = m_Model.date_planif;
        m_drv_tache.date_fin_planif = m_Model.date_fin_planif;
        // planifie is derived rather than edited: any planning date after ctDATE_MIN marks the
        // task as planned.
        m_drv_tache.planifie = (m_Model.date_planif > Constantes.ctDATE_MIN);

        // La tâche introuvable dans l'agenda externe y sera recréée : elle perd son identifiant
        if (m_Model.chk_recreer_agenda_externe) {
            m_drv_tache.agenda_uid = "";
            m_drv_tache.sync_uid_non_trouve = false;
        }
    }

    //--------------------------------------------
    private void InitializeModel() {
        // Runs only for a new task, right after New_Detail_Tache, and fills the rows before
        // Fill_Model reads them.
        m_drv_tache.id_user_agenda = m_Id_User;

        // First cannot throw here because Nouveau has already returned false for an empty type
        // table; the default type is the first row in table order.
        m_drv_tache.id_type_tache = System.Linq.Enumerable.First<ReflexClient.Common.dsTypeTache0.crmp_type_tacheRow>(_oBaseCliente.Cache.ds_TypeTache.crmp_type_tache).id_type_tache;

        m_drv_tache.id_societe = Societe.Id;
        m_drv_tache.id_opport = Opport.Id;

        m_drv_tache.date_echeance = Constantes.ctDATE_MIN;

        m_drv_complement.objet_opport = Opport.Libelle;

        // Priority 3 is the id that Get_Image_From_Id_Priorite maps to the normal image.
        m_drv_tache.id_priorite = 3;
        //normal
        m_drv_complement.lib_societe = Societe.Libelle;

        // The creator is always the logged-in user, even when a different agenda user was passed
        // to the constructor.
        m_drv_tache.id_user_creation = _oBag.UserInfo.Id_User;

        // No planning requested: the dates go back to ctDATE_MIN, full day and not planned, and
        // the method returns before journee_entiere is overwritten below.
        if (DateDeb_DateFin.Item1 <= Constantes.ctDATE_MIN) {
            m_drv_tache.date_planif = Constantes.ctDATE_MIN;
            m_drv_tache.date_fin_planif = Constantes.ctDATE_MIN;
            m_drv_tache.journee_entiere = true;
            m_drv_tache.planifie = false;
            return;
        }

        //Attention, pas la même logique pour planification à la journée entière ou non
        if (chk_journee_entiere) {
            //Si l'inverse, on met en ordre
            if (DateDeb_DateFin.Item2 >= DateDeb_DateFin.Item1) {
                // Only the date parts are kept. For example, Item1 on day D+2 and Item2 on day D
                // give planif D and fin D+2.
                m_drv_tache.date_planif = DateDeb_DateFin.Item1.Date;
                m_drv_tache.date_fin_planif = DateDeb_DateFin.Item2.Date;
            } else {
                m_drv_tache.date_planif = DateDeb_DateFin.Item2.Date;
                m_drv_tache.date_fin_planif = DateDeb_DateFin.Item1.Date;
            }

            // A single-day range, such as D to D, becomes D to D+1, so the end falls after the
            // start.
            if (m_drv_tache.date_planif == m_drv_tache.date_fin_planif) {
                //Si égales, à la fin, on met +1 jour
                m_drv_tache.date_fin_planif = m_drv_tache.date_fin_planif.AddDays(1);
            }

            m_drv_tache.planifie = true;
        } else {
            // A timed task ignores Item2 and Item1's time of day. The start is Item1's date plus
            // the user's work start time, and the end is IntervalleMinutes later. With 08:30 and
            // 60 minutes, the task runs 08:30 to 09:30 local time.
            System.TimeSpan HeureDebutTravail = _oBaseCliente.UserBaseSettings.Pref_Agenda_Heure_Debut_Travail;
            DateTime DateTemp;

            DateTemp = DateDeb_DateFin.Item1.Date;
            //Date saisie
            var dateSelectLocal = DateTemp.Add(HeureDebutTravail);
            // ConvertTimeToUtc treats a Local or Unspecified value as local time, so timed starts
            // are stored in UTC, while the full-day branch stores plain dates.
            m_drv_tache.date_planif = TimeZoneInfo.ConvertTimeToUtc(dateSelectLocal);

            m_drv_tache.date_fin_planif = m_drv_tache.date_planif.AddMinutes(IntervalleMinutes);

            m_drv_tache.planifie = true;
        }

        // Reached by both planned branches; the unplanned branch has already set true and
        // returned.
        m_drv_tache.journee_entiere = chk_journee_entiere;
    }

    //--------------------------------------------
    private bool Save_InsertNew() {
        // On failure the error is shown and the rows keep their pending changes.
        if ((m_oAppTache.Add_Detail_Tache(m_DS_Tache) ? 1 : 0) == 0) {
            MessageBox_Show_Error(m_oAppTache.ErrorMsg, ReflexClient.Localizer.ERR_ID_Caption);
            return false;
        }

        //Les changements sont acceptés
        m_DS_Tache.AcceptChanges();

        // Accepting both after a successful insert makes Confirmer's later HasChanges check start
        // from the saved state.
        m_Model.AcceptChanges();

        //Voir s'il y a des PJ
        RfxPJ.Add_Liste_PJ(m_drv_tache.id_tache, 0);

        // An insert sends both the status-changed and the create message; Save_Update, Anonymiser
        // and ReactivateTache send the same pair.
        setOrderTacheStatutChanged(m_drv_tache.id_tache);

        //SendMessage pour actialisation liste associée (VM_TabTaches)
        setOrderTacheCreate(m_drv_tache.id_tache);

        Toaster_Send_Success(string.Format(ReflexClient.Localizer.VM_DetailTache_Message_tacheSauvegardee, m_drv_tache.titre), "");

        return true;
    }

    //--------------------------------------------
    private bool Save_Update() {
        // Same sequence as Save_InsertNew, except that attachment changes go through
        // Update_Liste_PJ, which takes no task id.
        if ((m_oAppTache.Update_Detail_Tache(m_DS_Tache) ? 1 : 0) == 0) {
            MessageBox_Show_Error(m_oAppTache.ErrorMsg, ReflexClient.Localizer.ERR_ID_Caption);
            return false;
        }

        //Les changements sont acceptés
        m_DS_Tache.AcceptChanges();

        m_Model.AcceptChanges();

        //Modif PJ
        RfxPJ.Update_Liste_PJ();

        setOrderTacheStatutChanged(m_drv_tache.id_tache);

        setOrderTacheCreate(m_drv_tache.id_tache);

        Toaster_Send_Success(ReflexClient.Localizer.VM_DetailTache_Message_tacheMiseAjour, "");

        return true;
    }

    /// <summary>
    /// Remove_Tache is the call behind anonymisation here; on success the same two list messages as
    /// a save are sent.
    /// </summary>
    private bool Anonymiser(int id_tache) {
        if ((m_oAppTache.Remove_Tache(id_tache, false) ? 1 : 0) == 0) {
            MessageBox_Show_Error(m_oAppTache.ErrorMsg, ReflexClient.Localizer.VM_DetailTache_Message_TacheAnonymiserImpossible_Caption);
            return false;
        }

        setOrderTacheStatutChanged(id_tache);

        setOrderTacheCreate(id_tache);

        Toaster_Send_Success(ReflexClient.Localizer.VM_DetailTache_Message_TacheAnonymisee, "");

        return true;
    }

    /// <summary>
    /// Mirrors the private Anonymiser using Reactivate_Tache; the public ReActivate does not reload
    /// the task afterwards.
    /// </summary>
    private bool ReactivateTache(int id_tache) {
        if ((m_oAppTache.Reactivate_Tache(id_tache, false) ? 1 : 0) == 0) {
            MessageBox_Show_Error(m_oAppTache.ErrorMsg, ReflexClient.Localizer.VM_DetailTache_Message_TacheReactiverImpossible_Caption);
            return false;
        }

        setOrderTacheStatutChanged(id_tache);

        setOrderTacheCreate(id_tache);

        Toaster_Send_Success(ReflexClient.Localizer.VM_DetailTache_Message_TacheReactivee, "");

        return true;
    }

    /// <summary>
    /// Adds one entry per cached status, in the dictionary's enumeration order, appending to
    /// List_Statut.
    /// </summary>
    private void fillListStatut() {
        {
            var withBlock = m_Model;
            foreach (System.Collections.Generic.KeyValuePair<eStatutTache, string> oKPair in _oBaseCliente.Cache.LibFix_StatutTache) {
                System.Windows.Media.Imaging.BitmapImage oImg = Get_Image_From_Id_Statut(oKPair.Key);

                withBlock.List_Statut.Add(new modelItemCboImg((int)oKPair.Key, oImg, oKPair.Value));
            }
        }
    }

    /// <summary>
    /// Priorities are listed by key from highest to lowest, for example 5, 3, 1.
    /// </summary>
    private void fillListPriorite() {
        {
            var withBlock = m_Model;
            foreach (System.Collections.Generic.KeyValuePair<int, string> oKPair in System.Linq.Enumerable.OrderByDescending<System.Collections.Generic.KeyValuePair<int, string>, int>(_oBaseCliente.Cache.LibFix_Priorite, (System.Func<System.Collections.Generic.KeyValuePair<int, string>, int>)(a => a.Key))) {
                System.Windows.Media.Imaging.BitmapImage oImg = Get_Image_From_Id_Priorite(oKPair.Key);

                withBlock.List_Priorite.Add(new modelItemCboImg(oKPair.Key, oImg, oKPair.Value));
            }
        }
    }

    /// <summary>
    /// An unknown status id gets a label formatted with the id, and its icon falls back to the
    /// Ouvert icon.
    /// </summary>
    private void fill_Statut() {
        string Libelle_Statut = "";

        if (_oBaseCliente.Cache.LibFix_StatutTache.TryGetValue((eStatutTache)m_drv_tache.id_statut_tache, out Libelle_Statut)) {
            Model.lib_statut = Libelle_Statut;
        } else {
            Model.lib_statut = string.Format(ReflexClient.Localizer.VM_DetailTache_Statut, m_drv_tache.id_statut_tache);
        }

        Model.kind_img_statut = Get_PackIcon_From_Id_Statut((eStatutTache)m_drv_tache.id_statut_tache);
    }

    /// <summary>
    /// Each of the four main statuses can switch to the other three, and Anonymise to Commence,
    /// Termine and Annule. Any other value leaves an empty list, never null.
    /// </summary>
    private void fill_Liste_Statut_Basculable(eStatutTache Id_Statut) {
        Model.list_statut_basculable = new System.Collections.Generic.List<eStatutTache>();

        switch (Id_Statut) {
            case eStatutTache.Ouvert:
                Model.list_statut_basculable.Add(eStatutTache.Commence);
                Model.list_statut_basculable.Add(eStatutTache.Termine);
                Model.list_statut_basculable.Add(eStatutTache.Annule);
                break;
            case eStatutTache.Commence:
                Model.list_statut_basculable.Add(eStatutTache.Ouvert);
                Model.list_statut_basculable.Add(eStatutTache.Termine);
                Model.list_statut_basculable.Add(eStatutTache.Annule);
                break;
            case eStatutTache.Termine:
                Model.list_statut_basculable.Add(eStatutTache.Ouvert);
                Model.list_statut_basculable.Add(eStatutTache.Commence);
                Model.list_statut_basculable.Add(eStatutTache.Annule);
                break;
            case eStatutTache.Annule:
                Model.list_statut_basculable.Add(eStatutTache.Ouvert);
                Model.list_statut_basculable.Add(eStatutTache.Commence);
                Model.list_statut_basculable.Add(eStatutTache.Termine);
                break;
            case eStatutTache.Anonymise:
                Model.list_statut_basculable.Add(eStatutTache.Commence);
                Model.list_statut_basculable.Add(eStatutTache.Termine);
                Model.list_statut_basculable.Add(eStatutTache.Annule);
                break;
            default:
                break;
        }
    }

    /// <summary>
    /// Builds a WPF pack URI to an application resource image, with the Ouvert image for unknown
    /// statuses. A new BitmapImage is created on every call.
    /// </summary>
    public static System.Windows.Media.Imaging.BitmapImage Get_Image_From_Id_Statut(eStatutTache Id_Statut) {
        string CheminImage = "";

        switch (Id_Statut) {
            case eStatutTache.Ouvert:
                CheminImage = "/img/statut/etat_nouveau.png";
                break;
            case eStatutTache.Commence:
                CheminImage = "/img/statut/etat_commence.png";
                break;
            case eStatutTache.Termine:
                CheminImage = "/img/statut/etat_termine.png";
                break;
            case eStatutTache.Annule:
                CheminImage = "/img/statut/etat_annule.png";
                break;
            case eStatutTache.Anonymise:
                CheminImage = "/img/statut/etat_anonymise.png";
                break;
            default:
                CheminImage = "/img/statut/etat_nouveau.png";
                break;
        }

        return new System.Windows.Media.Imaging.BitmapImage(new System.Uri("pack://application:,,," + CheminImage, System.UriKind.RelativeOrAbsolute));
    }

    /// <summary>
    /// Unknown statuses get the same icon as Ouvert.
    /// </summary>
    public MahApps.Metro.IconPacks.PackIconMaterialKind Get_PackIcon_From_Id_Statut(eStatutTache Id_Statut) {
        MahApps.Metro.IconPacks.PackIconMaterialKind oKind = MahApps.Metro.IconPacks.PackIconMaterialKind.None;

        switch (Id_Statut) {
            case eStatutTache.Ouvert:
                oKind = PackIconMaterialKind.CheckboxBlankCircle;
                break;
            case eStatutTache.Commence:
                oKind = PackIconMaterialKind.CheckboxBlankCircleOutline;
                break;
            case eStatutTache.Termine:
                oKind = PackIconMaterialKind.Check;
                break;
            case eStatutTache.Annule:
                oKind = PackIconMaterialKind.Cancel;
                break;
            case eStatutTache.Anonymise:
                oKind = PackIconMaterialKind.Account;
                break;
            default:
                oKind = PackIconMaterialKind.CheckboxBlankCircle;
                break;
        }

        return oKind;
    }

    /// <summary>
    /// Only ids 1, 3 and 5 have their own image; any other id, such as 2 or 4, gets the id 1 image.
    /// </summary>
    public static System.Windows.Media.Imaging.BitmapImage Get_Image_From_Id_Priorite(int Id_Priorite) {
        string CheminImage = "";

        switch (Id_Priorite) {
            case 1:
                CheminImage = "/img/tache/tache_basse.png";
                break;
            case 3:
                CheminImage = "/img/tache/tache_normal.png";
                break;
            case 5:
                CheminImage = "/img/tache/tache_haute.png";
                break;
            default:
                CheminImage = "/img/tache/tache_basse.png";
                break;
        }

        return new System.Windows.Media.Imaging.BitmapImage(new System.Uri("pack://application:,,," + CheminImage, System.UriKind.RelativeOrAbsolute));
    }

    /// <summary>
    /// Recomputes every edit, delete and reactivate flag from the row and the user's rights. Each
    /// flag is first reset to false, so a previous task's rights do not carry over.
    /// </summary>
    private void Visualiser_ControlesModifiables() {
        //Reset
        Modification_est_autorisee = false;
        //Cliquer bouton Editer
        Is_Modification = false;
        //Est en modification (pour sauvegarde)
        Description_est_modifiable = false;
        Suppression_est_autorisee = false;
        //Bouton suppression
        Reactivation_est_autorisee = false;
        //Bouton Ré-activation
        Opport_Est_Visible = _oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.Tache);

        // A cancelled task (annule) allows only reactivation, by its agenda user or a superuser,
        // and returns before the attachment flags are updated.
        if (m_drv_tache.annule == true) {
            if (m_drv_tache.id_user_agenda == _oBag.UserInfo.Id_User
                || _oBag.UserInfo.SuperUser == true) {
                Reactivation_est_autorisee = true;
            }
            return;
        }

        // Without Modification_CRM_Autorisee no edit flag is set in any mode, though the
        // attachment loop below still runs.
        if (_oBag.UserInfo.Modification_CRM_Autorisee == true) {
            if (ModeSaisie == eModeSaisie.Edition
            || ModeSaisie == eModeSaisie.Creation) {
                Modification_est_autorisee = true;
                Is_Modification = true;

                Description_est_modifiable = true;
            }

            // In Visualisation the agenda user or a superuser gets full rights, including
            // anonymisation. The creator alone gets Is_Modification and an editable description,
            // without Modification_est_autorisee or deletion.
            if (ModeSaisie == eModeSaisie.Visualisation) {
                if (m_drv_tache.id_user_agenda == _oBag.UserInfo.Id_User
                    || _oBag.UserInfo.SuperUser == true) {
                    Modification_est_autorisee = true;
                    Is_Modification = true;
                    Description_est_modifiable = true;

                    //Anonymisation
                    Suppression_est_autorisee = true;
                } else if (m_drv_tache.id_user_creation == _oBag.UserInfo.Id_User) {
                    Is_Modification = true;
                    Description_est_modifiable = true;
                }
            }
        }

        // Attachments are always viewable here. Only the agenda user or a superuser may delete
        // them, whatever the mode or Modification_CRM_Autorisee.
        foreach (ReflexClient.Models.modelPJ item in Model.List_PJ) {
            {
                var withBlock = item;
                withBlock.Est_Consultable = true;
                withBlock.Bouton_Menu_est_visible = true;
                withBlock.Est_Supprimable = false;

                //Supprimable
                if (m_drv_tache.id_user_agenda == _oBag.UserInfo.Id_User) {
                    withBlock.Est_Supprimable = true;
                } else {
                    if (_oBag.UserInfo.SuperUser == true) {
                        withBlock.Est_Supprimable = true;
                    }
                }
            }
        }
    }

    /// <summary>
    /// The command parameter is unboxed to int, so it must be a boxed attachment id.
    /// </summary>
    private void visualiserDocPJ_Executed(object oPJ) {
        RfxPJ.Action_Visualiser_PJ((int)oPJ);
    }

    private void synchroniserDocPJ_Executed(object oPJ) {
        RfxPJ.Action_Synchro_Ponctuelle_PJ((int)oPJ);
    }

    /// <summary>
    /// The parameter is either a modelPJ, whose Id_doc is used, or a boxed int id. Any other value,
    /// including null, throws on the unboxing cast.
    /// </summary>
    private void supprimerDocPJ_Executed(object oPJ) {
        int Id_Entity = -1;

        if (oPJ is ReflexClient.Models.modelPJ) {
            Id_Entity = ((ReflexClient.Models.modelPJ)oPJ).Id_doc;
        } else {
            Id_Entity = (int)oPJ;
        }

        RfxPJ.Action_Supprimer_PJ(Id_Entity);
    }

#endregion

#region "Actions (ViewModel)"

    /// <summary>
  /// Demande à l'utilisateur de confirmer la création ou la modification de la tâche
  /// </summary>
    public bool Confirmer(bool MessageBoxSuccess = true) {
        // With no active edit mode there is nothing to save, so the call succeeds without touching
        // the dataset.
        if (ModeSaisie == eModeSaisie.Inactif
            || ModeSaisie == eModeSaisie.Aucun) {
            return true;
        }

        if (Valider() == false) {
            return false;
        }

        // The model is copied into the rows before the change check below, so that check sees the
        // user's edits.
        Fill_DS_From_Model();

        string MessageContent = "";

        // Creation skips the change check: a new task is inserted once confirmed.
        if (ModeSaisie == eModeSaisie.Creation) {
            if (MessageBoxSuccess == true) {
                string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationCreation;

                MessageContent = string.Format(ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationCreationCorps, m_drv_tache.titre);

                System.Windows.MessageBoxResult MessageBoxResult = MessageBox_Show(MessageContent, MessageTitle, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None);
                // Answering No saves nothing yet still returns true; only a failed validation or a
                // failed save returns false.
                if (MessageBoxResult == System.Windows.MessageBoxResult.No) {
                    return true;
                }
            }

            return Save_InsertNew();
        }

        // An edit with no row changes and no attachment changes saves nothing; the success toast
        // appears only when no confirmation dialog was requested.
        if (CalreVo.Kernel.DatasetTools.HasChanges(m_DS_Tache) == false) {
            //Uniquement les changement de PJ ?
            if (RfxPJ.HasChanges == false) {
                if (MessageBoxSuccess == false) {
                    Toaster_Send_Success(ReflexClient.Localizer.VM_DetailTache_Message_tacheMiseAjour, "");
                }

                return true;
            }
        }

        if (MessageBoxSuccess == true) {
            string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationModification;
            MessageContent = string.Format(ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationModificationCorps, m_drv_tache.titre);

            System.Windows.MessageBoxResult MessageBoxResult = MessageBox_Show(MessageContent, MessageTitle, System.Windows.MessageBoxImage.Question, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None);
            if (MessageBoxResult == System.Windows.MessageBoxResult.No) {
                return true;
            }
        }

        return Save_Update();
    }

    public bool Anonymiser() {
        string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationAnonymisation;
        string MessageContent;

        // Suppression_est_autorisee is true only for a task that is not cancelled, viewed by its
        // agenda user or a superuser who holds CRM modification rights.
        if (Suppression_est_autorisee == false) {
            MessageContent = ReflexClient.Localizer.VM_DetailTache_Message_AnonymisationNonAutorisee;
            MessageBox_Show_Error(MessageContent, MessageTitle);
            return false;
        }

        MessageContent = ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationAnonymisationCorps;
        MessageContent = string.Concat(MessageContent, System.Environment.NewLine, ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationAnonymisationDetail);
        // The dialog defaults to No; any answer other than No goes ahead.
        if (MessageBox_Show(MessageContent, MessageTitle, System.Windows.MessageBoxImage.Exclamation, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None) == System.Windows.MessageBoxResult.No)
        {
            return false;
        }

        if (!Anonymiser(m_drv_tache.id_tache))
        {
            return false;
        }

        // Reloading after success recomputes the rights from the anonymised row.
        VisualiserApresEdition(m_drv_tache.id_tache);

        return true;
    }

    public bool ReActivate() {
        string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationReactivation;
        string MessageContent;

        // Reactivation_est_autorisee is set only for a cancelled task viewed by its agenda user or
        // a superuser.
        if (Reactivation_est_autorisee == false) {
            MessageContent = ReflexClient.Localizer.VM_DetailTache_Message_ReactivationNonAutorisee;
            MessageBox_Show_Error(MessageContent, MessageTitle);
            return false;
        }

        MessageContent = string.Format(ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationReactivationCorps, m_drv_tache.titre);
        MessageContent = string.Concat(MessageContent, System.Environment.NewLine, ReflexClient.Localizer.VM_DetailTache_Message_ConfirmationReactivationDetail);
        if (MessageBox_Show(MessageContent, MessageTitle, System.Windows.MessageBoxImage.Exclamation, System.Windows.MessageBoxButton.YesNo, System.Windows.MessageBoxResult.No, System.Windows.MessageBoxOptions.None) == System.Windows.MessageBoxResult.No)
        {
            return false;
        }

        if (!ReactivateTache(m_drv_tache.id_tache))
        {
            return false;
        }

        return true;
    }

#endregion

#region "Validation"

    /// <summary>
  /// Validation du titre et du technicien
  /// </summary>
  /// <returns>True si la validation est un succès</returns>
    protected bool Valider() {
        // Checks stop at the first failure, which has already shown its own message.
        if ((ValiderTitre() == false)) {
            return false;
        }

        if ((ValiderMandatoryId_User_Id_type_tache() == false)) {
            return false;
        }

        return true;
    }

    /// <summary>
  /// Validation du titre de la tâche
  /// </summary>
  /// <returns>True si la validation est un succès</returns>
    private bool ValiderTitre() {
        // A null or empty title fails; a title made only of spaces passes.
        if ((string.IsNullOrEmpty(Model.titre))) {
            string MessageContent = ReflexClient.Localizer.VM_DetailTache_Message_Mandatory;
            string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_Mandatory_Caption;
            MessageBox_Show_Error(MessageContent, MessageTitle);
            return false;
        }

        return true;
    }

    /// <summary>
  /// Validation du technicien
  /// </summary>
  /// <returns>True si la validation est un succès</returns>
    private bool ValiderMandatoryId_User_Id_type_tache() {
        // A zero or negative agenda user id fails.
        if ((Model.id_user_agenda <= 0)) {
            string MessageContent = ReflexClient.Localizer.VM_DetailTache_Message_MandatoryTechnicien;
            string MessageTitle = ReflexClient.Localizer.VM_DetailTache_Message_Mandatory_Caption;
            MessageBox_Show_Error(MessageContent, MessageTitle);
            return false;
        }

        return true;
    }
#endregion
}
