/*
 * Drives the administration form for a single user account: it loads the account and its lookup
 * lists, maps the row onto an editable model, and writes the model back for saving. Initialiser
 * must run first, because it builds the environment, profile, salesperson, restriction and group
 * lists that every Action_ method relies on. Opening, creating or duplicating an account copies
 * the dsU0 row into Model, so that Model holds the form's live state. Saisie_Enregistrer validates
 * the form, writes Model back into the row, rebuilds the role bit masks and sharing rows, then
 * inserts or updates through apUser. Cube rights travel through dtCube, one row per cube on the
 * server, between the stored masks and the check boxes.
 */
namespace ReflexClient.ViewModels
{
    using Asy = ReflexClient.Asy;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Linq;
    using System.Threading;
    using System.Windows;
    using MahApps.Metro.IconPacks;
    using ReflexClient.AppLayer;
    using ReflexClient.Common;
    using ReflexClient.Models;
    using ReflexCube;
    using CalreVo.Kernel;
    using CalreVo.Wpf;

// ------------------------------------------------------------------------
public class VM_AdminDetailUser : ViewModelBase, INotifyDataErrorInfo
{
    // Colonnes de la liste des droits sur les cubes (dtCube) : nom du cube, cube autorisé, cube confidentiel
    public const string ColNom = "cubeLabel";
    /// <summary>
    /// These names match the columns that Charger_Commercial_Commun adds to dtCube.
    /// </summary>
    public const string ColCheck = "v";
    public const string ColLibelle = "m";

    // déclarations
    // ------------
        claAppUser              apUser;
        /// <summary>
        /// Both application-layer objects are built once in the constructor and are shared by every
        /// load, list fill and save in this view model.
        /// </summary>
        claAppProfil            apProf;

    /// <summary>
    /// Replaced by a fresh instance at the start of each Action_*_Utilisateur, then filled from
    /// drUser by Charger_Detail_Utilisateur.
    /// </summary>
    protected modelAdminDetailUser   _Model;

    // DataSet
    // -------
        dsUser0                 dsU0;
        /// <summary>
        /// Always row 0 of dsU0.crmp_user. It is set by the Charger_Fiche_* methods and set to null
        /// by Saisie_Abandonner, so any method that uses it needs a loaded form.
        /// </summary>
        dsUser0.crmp_userRow    drUser;
        dsEnv0                  dsEnv;
        dsProfil1               _dsProfil;
        dsCommercial0           _dsCommercial;
        dsRestriction0          _dsRestrictionSociete;
        dsRestriction0          _dsRestrictionEtablis;
        dsGroupeUser2           _dsGroupeUser_Agenda;
        dsGroupeUser2           _dsGroupeUser_Opport;

        /// <summary>
        /// Each tuple is (id_table, id_enreg) of a shared group or user. The lists mirror the
        /// crmp_user_part rows of dsU0 with id_module 1 (agenda) and 3 (opportunities).
        /// </summary>
        List<Tuple<Int16, int>> _list_users_agenda;
        List<Tuple<Int16, int>> _list_users_opport;

        // DATA À AFFICHER
        DataTable dtCube;  // ajouté crm 4.0
        /// <summary>
        /// Created empty in Initialiser. Its Table is re-pointed to a new dtCube every time the
        /// user details are loaded, so the view object bound to the screen stays the same.
        /// </summary>
        DataView  _dvCub;   // ajouté crm 4.0

        // Propriétés
        // ----------
        bool _user_n_est_pas_admin;
        /// <summary>
        /// The three flags below are exposed for binding. They are recomputed on every load and
        /// environment change, never saved.
        /// </summary>
        bool _modification_admin_est_autorisee;
        bool _modification_env_est_autorisee;
        bool _exp_CRM_est_visible;
        bool _exp_Cubes_est_visible;
        bool _contexte_base_consolidee = false;

        // Validation
        // ----------
        private RequestEventHandler RequestEventSend;

        /// <summary>
        /// Backs HasErrors. Only CheckCredentials sets it, and GetErrors reads it.
        /// </summary>
        bool                       _errrorsContains;

        /// <summary>
        /// Backing delegate for ErrorsChanged. It is kept in a field so that CheckCredentials can
        /// raise the event directly.
        /// </summary>
        private EventHandler<DataErrorsChangedEventArgs> _errorsChanged;


    /// <summary>
    /// Only the application-layer helpers are created here. The datasets stay null until
    /// Initialiser runs.
    /// </summary>
    public VM_AdminDetailUser(claBag p_oBag, ClaAppLayer p_oBaseCliente = null) : base(p_oBag, p_oBaseCliente)
    {
        this.apUser = new ReflexClient.AppLayer.claAppUser(this._oBag);
        this.apProf = new ReflexClient.AppLayer.claAppProfil(this._oBag);
    }
    // ------------------------------------------------------------------------

    public void Initialiser()
    {
        // Must run before any Action_ call or list property. Charger_Parametres_Listes creates the
        // datasets that dv_Liste*, Charger_Environnement_Serveur and Charger_Detail_Utilisateur
        // dereference.
        this.dsU0 = new dsUser0();
        this._dvCub = new DataView();

        this.list_users_agenda = new List<Tuple<Int16, int>>();
        this.list_users_opport = new List<Tuple<Int16, int>>();

        Charger_Parametres_Listes();
    }


    // ------------------------------------------------------------------------
    
    #region  PRINCIPAUX DATASET

    public dsUser0 ds_DetailUser
    {
        get {
            return this.dsU0;
        }
    }

    /// <summary>
    /// Each of these views reads a dataset built by Initialiser. The RowFilter set in
    /// Charger_Environnement_Serveur controls which rows the bound lists show.
    /// </summary>
    public DataView dv_ListeEnv
    {
        get { 
            return this.dsEnv.crmp_env.DefaultView;
        }
    }

    public DataView dv_ListeProfil
    {
        get {
            return this._dsProfil.crmp_profil.DefaultView;
        }
    }

    public DataView dv_ListeCommercial
    {
        get {
            return this._dsCommercial.crmp_commercial.DefaultView;
        }
    }

    public DataView dv_ListeRestriction_Societe
    {
        get {
            return this._dsRestrictionSociete.crmp_restriction.DefaultView;
        }
    }

    public DataView dv_ListeRestriction_Etablis
    {
        get {
            return this._dsRestrictionEtablis.crmp_restriction.DefaultView;
        }
    }

    /// <summary>
    /// The setter replaces the view object itself, whereas Charger_Commercial_Commun only swaps the
    /// Table under the current view.
    /// </summary>
    public DataView dv_ListeCube
    {
        get { return this._dvCub; }
        set { this._dvCub = value; }
    }

    public dsGroupeUser2 ds_ListeGroupeUser_Agenda
    {
        get {
            return this._dsGroupeUser_Agenda;
        }
    }

    public dsGroupeUser2 ds_ListeGroupeUser_Opport
    {
        get {
            return this._dsGroupeUser_Opport;
        }
    }
    
    /// <summary>
    /// Assigning a new list through the setter drops the link to the rows loaded by
    /// Charger_Utilisateur_Groupe, because Partage_Decharger_Liste later reads whatever list is
    /// assigned here at save time.
    /// </summary>
    public List<Tuple<Int16, int>> list_users_agenda
    {
        get { return _list_users_agenda; }
        set { this._list_users_agenda = value; }
    }

    public List<Tuple<Int16, int>> list_users_opport
    {
        get { return _list_users_opport; }
        set { this._list_users_opport = value; }
    }

    /// <summary>
    /// SetProperty raises change notification so bindings pick up the new Model instance that each
    /// Action_*_Utilisateur creates.
    /// </summary>
    public modelAdminDetailUser Model
    {
        get { return this._Model; }
        set { 
            SetProperty(ref this._Model, value); 
        }
    }

    /// <summary>
    /// False only for the account with id_user -7, as set in Charger_Detail_Utilisateur.
    /// Charger_Fiche_Ouvrir appends the numeric id to the title when this is true.
    /// </summary>
    public bool user_n_est_pas_admin
    {
        get { return this._user_n_est_pas_admin; }
        set {
            SetProperty(ref this._user_n_est_pas_admin, value); 
        }
    }

    public bool modification_admin_est_autorisee
    {
        get { return this._modification_admin_est_autorisee; }
        set {
            SetProperty(ref this._modification_admin_est_autorisee, value); 
        }
    }

    public bool modification_env_est_autorisee
    {
        get { return this._modification_env_est_autorisee; }
        set {
            SetProperty(ref this._modification_env_est_autorisee, value); 
        }
    }

    public bool exp_CRM_est_visible
    {
        get { return this._exp_CRM_est_visible; }
        set {
            SetProperty(ref this._exp_CRM_est_visible, value); 
        }
    }

    public bool exp_Cubes_est_visible
    {
        get { return this._exp_Cubes_est_visible; }
        set {
            SetProperty(ref this._exp_Cubes_est_visible, value); 
        }
    }
    
    public bool contexte_base_consolidee
    {
        get { return this._contexte_base_consolidee; }
        set {
            SetProperty(ref this._contexte_base_consolidee, value); 
        }
    }


    #endregion
    // ------------------------------------------------------------------------
    #region  Validation

    public event RequestEventHandler Demande_Listes_Partage
    {
        // Subscription is lock-free. The loop builds the combined delegate and publishes it with
        // CompareExchange, then retries if another thread changed RequestEventSend in between, so
        // concurrent add or remove calls do not lose handlers.
        add
        {
            RequestEventHandler previousHandler;
            RequestEventHandler currentHandler = this.RequestEventSend;
            do
            {
                previousHandler = currentHandler;
                RequestEventHandler newHandler = (RequestEventHandler)Delegate.Combine(previousHandler, value);
                currentHandler = System.Threading.Interlocked.CompareExchange(ref this.RequestEventSend, newHandler, previousHandler);
            } while ((object)currentHandler != (object)previousHandler);
        } 
        remove
        {
            RequestEventHandler previousHandler;
            RequestEventHandler currentHandler = this.RequestEventSend;
            do
            {
                previousHandler = currentHandler;
                RequestEventHandler newHandler = (RequestEventHandler)Delegate.Remove(previousHandler, value);
                currentHandler = System.Threading.Interlocked.CompareExchange(ref this.RequestEventSend, newHandler, previousHandler);
            } while ((object)currentHandler != (object)previousHandler);
        }
    }

    /// <summary>
    /// Copying the field to a local first means a handler removed on another thread between the
    /// null test and the call cannot cause a null invocation.
    /// </summary>
    private void OnRequestEvent(RequestEventArgs e)
    {
        RequestEventHandler handler = this.RequestEventSend;
        if (handler != null)
        {
            handler(this, e);
        }
    }


    #endregion
    // ------------------------------------------------------------------------
    #region  APPELS DE MODELE

    public bool Action_Nouveau_Utilisateur()
    {
        // Each action starts from a new model so that no value from a previously shown account
        // carries over. The return value is whatever the matching Charger_Fiche_* reports.
        Model = new modelAdminDetailUser();

        if ( Charger_Fiche_Nouveau() == false) return false;

        return true;
    }

    public bool Action_Ouvrir_Utilisateur(int p_id_user)
    {
        Model = new modelAdminDetailUser();

        if ( Charger_Fiche_Ouvrir(p_id_user) == false) return false;

        return true;
    }

    public bool Action_Dupliquer_Utilisateur(int p_id_user)
    {
        // Duplication loads the source account normally in OPERATION mode, then
        // Charger_Fiche_Dupliquer turns the loaded row into a new one. The return value of
        // Charger_Fiche_Dupliquer is not checked.
        Model = new modelAdminDetailUser();

        if ( Charger_Fiche_Ouvrir(p_id_user) == false) 
        {
            return false;
        }
        else 
        {
            Charger_Fiche_Dupliquer();

            return true;
        }
    }


    /* ------------------------------------------------------------------------ */

    public void Action_Changer_Environnement()
    {
        // Called when the selected environment changes. After the lists are refiltered, the
        // re-display event lets the view refresh bindings that depend on them.
        Charger_Environnement_Serveur();
        Raise_Model_ReAffiche(new EventArgs());
    }

    private void Charger_Environnement_Serveur()
    {
        // The CRM visibility is recomputed first because it also depends on Model.id_env.
        // Everything after it resets the selections that belong to the environment, so any caller
        // wanting to keep loaded values must set them again after this call, as
        // Charger_Detail_Utilisateur does.
        Charger_Environnement_Profil();

        // pas d'environnement techniques
        if ( Model.id_env <= 0)
        { 
            exp_Cubes_est_visible       = false;    // pas de cube si pas d'environnement
        }
        else {
            // Cubes are shown only for a real environment (id_env above 0) and when the server
            // lists at least one cube.
            exp_Cubes_est_visible       = _oBaseCliente.Liste_Cube_Serveur.Count > 0;
        }

        // Remise à zéro des commerciaux
        this.Model.id_commercial = 0;

        // Filtre la liste des commerciaux
        this._dsCommercial.crmp_commercial.DefaultView.RowFilter = string.Format("id_env = {0:d}", this.Model.id_env);

        // Réinit sélections
        this.Model.id_rest_societe  = 0;   
        this.Model.id_rest_etablis  = 0;

        // Filtre la liste des restriction
        this._dsRestrictionSociete.crmp_restriction.DefaultView.RowFilter = string.Format("id_enreg_structure = 0 AND id_env = {0:d}" , this.Model.id_env );
        // Both restriction lists are limited to entries with id_enreg_structure 0 in the chosen
        // environment. With id_env 7, for example, the filter reads "id_enreg_structure = 0 AND
        // id_env = 7".
        this._dsRestrictionEtablis.crmp_restriction.DefaultView.RowFilter = string.Format("id_enreg_structure = 0 AND id_env = {0:d}" , this.Model.id_env );

        // The sharing lists are emptied here, so Charger_Detail_Utilisateur must reload them
        // through Charger_Utilisateur_Groupe after this call.
        this.list_users_agenda.Clear();
        this.list_users_opport.Clear();

        // When the session user holds crmp_admin_user and has Id_Env 0, the agenda groups are
        // filled with -1 as the environment argument instead of the edited account's environment.
        // The opportunity list below always uses Model.id_env.
        if (this._oBag.UserInfo.Privilege.Get(ePrivilege.crmp_admin_user) == true && this._oBag.UserInfo.Id_Env == 0) {
            this.apUser.Fill_Liste_Groupe_ET_User(this._dsGroupeUser_Agenda        , -1, true, true);
        }
        else {
            this.apUser.Fill_Liste_Groupe_ET_User(this._dsGroupeUser_Agenda        , (Int32)Model.id_env, true, true);
        }

        this.apUser.Fill_Liste_Groupe_ET_User(this._dsGroupeUser_Opport        , (Int32)Model.id_env, true, true);
    }
    /* ------------------------------------------------------------------------ */

    public void Action_Changer_Profil()
    {
        Charger_Environnement_Profil();
    }

    private void Charger_Environnement_Profil()
    {
        // Test si le profil à des privilèges CRM
        dsProfil1 dsP = new dsProfil1
        ();
        // The CRM tabs need all three conditions: the server CRM option flag, the CRM registry
        // entry tested through apProf, and an environment above 0.
        this.apProf.Fill_Detail_Profil( ref dsP, this._Model.id_profil );

        // Activation des onglets CRM
        exp_CRM_est_visible = (     this._oBaseCliente.Registry_Srv_Option_CRM 
                                &&  this.apProf.TestRegistre("SERVER\\0\\OPTION\\CRM" )
                                &&  this.Model.id_env > 0 
                              );
    }

    /* ------------------------------------------------------------------------ */

    public void Action_Changer_Commercial()
    {
        // on ne décoche pas la case si le commercial a changé
        if (this.Model.id_commercial == 0 )
        {
            // When no salesperson is selected, the "only my companies" box is cleared. With a
            // salesperson selected, the box keeps its state.
            this.Model.chk_CRM_voir_mes_societes = false;
        }
    }

    #endregion
    // ------------------------------------------------------------------------
    #region  APPELS D'ETATS

    private bool Charger_Fiche_Nouveau()
    {
        // The mode is set before the row is built, so Charger_Detail_Utilisateur sees NOUVEAU and
        // lets the environment be edited.
        this.Changer_ModeSaisie(eModeSaisie.NOUVEAU);

        // New_Detail_User creates the blank row in dsU0 that the next line reads as crmp_user[0].
        this.apUser.New_Detail_User(this.dsU0);

        this.drUser = this.dsU0.crmp_user[0];

        // Dupliquer writes default values (environment, profile, roles) into the blank row before
        // Charger_Detail_Utilisateur copies the row into Model, so the form opens with those
        // defaults.
        this.Dupliquer();
        this.Charger_Detail_Utilisateur();

        this.Raise_Model_Charge(new System.EventArgs());

        this.ViewTitle = this._oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","WIN_AdminDetailUser_Title");

        return true;
    }

    private bool Charger_Fiche_Ouvrir(int p_id_user)
    {
        // Fill_Detail_User is expected to put the account in crmp_user[0] and its sharing rows in
        // crmp_user_part. Both are read right after.
        this.Changer_ModeSaisie(eModeSaisie.OPERATION);

        this.apUser.Fill_Detail_User(this.dsU0, p_id_user);

        this.drUser = this.dsU0.crmp_user[0];

        this.Charger_Detail_Utilisateur();

        this.Raise_Model_Charge(new System.EventArgs());

        this.ViewTitle = this._oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","MOD_AdminDetailUser_Title") 
                        + this.drUser.nom
                        + " " 
                        + this.drUser.prenom;

        // The account with id_user -7 gets no id suffix in its title.
        if ( this.user_n_est_pas_admin)
        {
            this.ViewTitle = this.ViewTitle
                            + " : utilisateur (" + this.drUser.id_user.ToString() + ")";
        }

        return true;
    }

    private bool Charger_Fiche_Dupliquer()
    {
        // Only a form just loaded by Charger_Fiche_Ouvrir (OPERATION mode) can be turned into a
        // copy. In any other mode nothing changes and false is returned.
        if (this.ModeSaisie != eModeSaisie.OPERATION)
        {
            return false;
        }

        this.Changer_ModeSaisie(eModeSaisie.NOUVEAU);

        this.modification_env_est_autorisee = true;

        // Calling this resets the salesperson, both restrictions and both sharing lists, so the
        // copy keeps the source's identity fields, profile, environment and roles but none of
        // those selections.
        this.Charger_Environnement_Serveur();

        // Marking the row as Added makes Add_Detail_User insert it as a new account when it is
        // saved, instead of updating the source.
        this.drUser.Change_status_to_Added();

        // The localized copy suffix is added in parentheses to the login. For a login "jdoe" with
        // suffix "copie", the result is "jdoe(copie)", which must still pass the 3 to 15 character
        // check in Saisie_Valider.
        this.Model.Login = this.Model.Login + "(" + this._oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","LIB_Copie") + ")";

        this.ViewTitle = this._oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","DUP_AdminDetailUser_Title")
                        + this.drUser.nom
                        + " "
                        + this.drUser.prenom;

        return true;
    }

    #endregion
    // ------------------------------------------------------------------------
    #region  Format et liens DATA → []

    private void Charger_Parametres_Listes()
    {
        // The environment list is filled once per Initialiser call, and Dupliquer later reads its
        // highest id_env.
        this.dsEnv = new dsEnv0();
        var apEnv = new claAppEnv(this._oBag);
        apEnv.Fill_Liste_Env(this.dsEnv, true);

        this._dsCommercial        = new dsCommercial0();  
        this._dsProfil            = new dsProfil1();              
        this._dsGroupeUser_Agenda = new dsGroupeUser2();               
        this._dsGroupeUser_Opport = new dsGroupeUser2();               
        this.apProf.Fill_Liste_Profil( this._dsProfil, false);  
        this.apUser.Fill_Liste_Commercial( this._dsCommercial);

        // Filtre la liste des profils
        this._dsProfil.crmp_profil.DefaultView.RowFilter = "1=1";

        // Filtre la liste des restriction
        var apRestr = new ReflexClient.AppLayer.claAppRestriction(this._oBag, 3);
        // Two claAppRestriction instances with arguments 3 and 1 fill the establishment list and
        // the company list. Both are filtered per environment in Charger_Environnement_Serveur.
        this._dsRestrictionEtablis = new dsRestriction0();

        apRestr.Fill_Liste_Restriction(this._dsRestrictionEtablis);

        apRestr = new ReflexClient.AppLayer.claAppRestriction(this._oBag, 1);
        this._dsRestrictionSociete = new dsRestriction0();

        apRestr.Fill_Liste_Restriction(this._dsRestrictionSociete);
    }

    private void Charger_Commercial_Commun()
    {
        // dtCube is rebuilt from scratch on each load, with one row per cube on the server. Its
        // rows start with v and m both false until Changer_Droit_Commercial applies the stored
        // masks.
        this.dtCube = new DataTable("cube");

        this.dtCube.Columns.Add("v", System.Type.GetType("System.Boolean"));
        this.dtCube.Columns.Add("m", System.Type.GetType("System.Boolean"));
        this.dtCube.Columns.Add("cubeLabel", System.Type.GetType("System.String"));
        this.dtCube.Columns.Add("cube", typeof(eTypeCube));
        this.dtCube.Columns.Add("id_table", System.Type.GetType("System.Int16"));

        // Keying on the cube enum lets Changer_Droit_Commercial and Prepare_Droit_Commercial find
        // a row with Rows.Find(cube).
        this.dtCube.PrimaryKey = new DataColumn[] { this.dtCube.Columns["cube"] };

        DataRow tmpReflexCubeRow = null;

        foreach (eTypeCube rCube in this._oBaseCliente.Liste_Cube_Serveur)
        { 
            tmpReflexCubeRow = this.dtCube.NewRow();

            tmpReflexCubeRow["cube"] = rCube;

            var cubeInfo = ReflexCube.claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube((Int16)rCube);

            // A cube missing from the licence info table keeps a null label, but its row is still
            // added.
            if (cubeInfo != null)
            {
                tmpReflexCubeRow["cubeLabel"] = "Cube " + cubeInfo.NomCube;
            }

            tmpReflexCubeRow["v"]         = false;
            tmpReflexCubeRow["m"]         = false;
            tmpReflexCubeRow["id_table"] = 1;

            this.dtCube.Rows.Add(tmpReflexCubeRow);
        }

        // Re-pointing the existing view keeps the grid bound to the same DataView while it shows
        // the new table.
        this.dv_ListeCube.Table = this.dtCube;
    }

    private void Changer_Droit_Commercial(long p_roles, long p_roles_confidentiel)
    {
        // Turns the two stored masks into check boxes. For each server cube, v is its bit in
        // p_roles, and m is its bit in p_roles_confidentiel but only when v is true. For example,
        // a cube set in the roles mask but not in the confidential mask shows v true and m false,
        // while a cube absent from the roles mask always shows m false.
        DataRow a_dr = null;

        foreach (eTypeCube ReflexCube in this._oBaseCliente.Liste_Cube_Serveur)
        {
            a_dr = dtCube.Rows.Find(ReflexCube);

            if (a_dr != null)
            {
                a_dr["v"] = (claUserPrivilege.GetFromRole(p_roles, (Int16)ReflexCube));

                if ((System.Convert.ToBoolean(a_dr["v"])))
                {
                    a_dr["m"] = claUserPrivilege.GetFromRole(p_roles_confidentiel, (Int16)ReflexCube);
                }
                else
                {
                    a_dr["m"] = false;
                }
            }
        }
    }

    private Tuple<long, long> Prepare_Droit_Commercial()
    {
        // This is the inverse of Changer_Droit_Commercial and needs dtCube to exist. A cube's
        // confidential bit is set only if its v box is also checked, so an m box checked on an
        // unchecked cube is dropped.
        long    l_roles              = 0;  
        long    l_roles_confidentiel = 0;

        DataRow a_dr = null;

        foreach (eTypeCube ReflexCube in this._oBaseCliente.Liste_Cube_Serveur)
        { 
            a_dr = dtCube.Rows.Find(ReflexCube);

            if (a_dr != null)
            {
                if ((System.Convert.ToBoolean(a_dr["v"])))
                {
                    l_roles = claUserPrivilege.SetToRole(l_roles, (Int16)ReflexCube, true);

                    if ((System.Convert.ToBoolean(a_dr["m"])))
                    {
                        l_roles_confidentiel = claUserPrivilege.SetToRole(l_roles_confidentiel, (Int16)ReflexCube, true);
                    }
                }
            }
        }

        return Tuple.Create(l_roles, l_roles_confidentiel);
    }

    private Tuple<long,long> Prepare_Droit_Commercial_Coche()
    {
        // Sets every server cube's bit without reading dtCube, which is why Dupliquer can call it
        // before Charger_Commercial_Commun has built the table. The same mask is returned as both
        // the normal and the confidential rights.
        long l_roles = 0;  

        foreach (eTypeCube ReflexCube in this._oBaseCliente.Liste_Cube_Serveur)
        { 
            l_roles = claUserPrivilege.SetToRole(l_roles, (Int16)ReflexCube, true);
        }

        return Tuple.Create(l_roles, l_roles);
    }

    #endregion
    // ------------------------------------------------------------------------
    #region  Format et liens [] → DATA

    private bool Sauvegarder_Utilisateur()
    {
        // On success both the dataset and the model accept their changes, which clears pending
        // changes before the toast. On failure, apUser.ErrorMsg is shown and false is returned,
        // leaving the row and Model untouched.
        if (this.apUser.Add_Detail_User(this.dsU0) == true)
        {
            this.dsU0.AcceptChanges();
            this._Model.AcceptChanges();

            this.Toaster_Send_Success(_oLocal.GetText(Asy.IdRes,"WTT_AdminDetailUser", "TOAS_UtilisateurCree",
                                        this.drUser.prenom + " " + this.drUser.nom),"");
        }
        else 
        {
            MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser", "MSG_Erreur")
                                        + " " + this.apUser.ErrorMsg, _oLocal.GetText(Asy.IdRes, "WTT_ReflexClient","MSG_DemandeVerif"));
            return false;
        }

        return true;
    }

    private void Charger_Detail_Utilisateur()
    {
        // Copies the row into Model field by field. The order of the later steps matters because
        // Charger_Environnement_Serveur resets several Model fields that are restored after it.
        this.Model.id_user 				= this.drUser.id_user;
        this.Model.Nom                  = this.drUser.nom;
        this.Model.Prenom 		        = this.drUser.prenom;
        this.Model.Email			    = this.drUser.email;
        this.Model.chk_actif			= this.drUser.actif;

        // A profile that is missing from the list or inactive shows as 0, meaning no selection, so
        // saving writes 0 unless another profile is picked.
        var drP = this._dsProfil.crmp_profil.FindByid_profil(this.drUser.id_profil);

        if (drP == null || !drP.actif )
        {
            this.Model.id_profil		= 0;
        }
        else 
        {
            this.Model.id_profil		    = this.drUser.id_profil;
        }

        this.Model.Login			    = this.drUser.login;
        // The model password always starts blank. Decharger_Detail_Utilisateur writes a password
        // only when one was typed, so blank means "keep the current one".
        this.Model.Password			    = String.Empty;
        this.Model.id_env			    = this.drUser.id_env;
        this.Model.Telephone		    = this.drUser.telephone;

        // The three masks are stored as strings in the row and converted to long here. Bits are
        // read by position through claUserPrivilege.GetFromRole.
        long l_roles= Convert.ToInt64(this.drUser.roles);
        long l_roles_cube= Convert.ToInt64(this.drUser.roles_cube);
        long l_roles_confidentiel= Convert.ToInt64(this.drUser.roles_confidentiel);
       
        // For id_user -7, the four admin boxes are forced on regardless of the stored mask.
        // modification_admin_est_autorisee is also forced false below.
        if ( this.drUser.id_user == -7 )
        {
            this.user_n_est_pas_admin         = false;
            this.Model.chk_super_user         = true;
            this.Model.chk_admin_user         = true;
            this.Model.chk_admin_param        = true;
            this.Model.chk_admin_cubes        = true;
        }
        else
        {
            this.user_n_est_pas_admin = true;

            this.Model.chk_super_user         = ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.SuperUser );
            this.Model.chk_admin_user         = ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.ServeurUsersAdministrer );
            this.Model.chk_admin_param        = ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.ServeurParametresAdministrer );

            // Without any cube on the server, the cube-admin box is always off, whatever the
            // stored bit says.
            if ( this._oBaseCliente.Liste_Cube_Serveur.Count > 0 ) 
            {
                this.Model.chk_admin_cubes        = ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.OptionCubesAdministrer);
            } 
            else
            {
                this.Model.chk_admin_cubes = false;
            }
        }
        
        this.Model.chk_CRM_modif_enr  = ReflexClient.Common.claUserPrivilege.GetFromRole( l_roles, (Int16)ePrivilege.OptionModifierCRM);

        // Invertion du chk
        this.Model.chk_CRM_voir_mes_societes      = !ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.OptionVoirToutesLesSocietes);
        this.Model.chk_CRM_voir_enr_annules       =  ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.OptionVoirEnrAnnules);
        this.Model.chk_CRM_reactiver_enr_annules  =  ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.OptionReactiverEnrAnnules);

        // The environment can be edited only for a new account or one whose id_env is 0, and never
        // for id_user -7. This matches the condition Decharger_Detail_Utilisateur uses before
        // writing id_env back.
        this.modification_env_est_autorisee = false;

        if ( this.drUser.id_user == -7 ) this.modification_admin_est_autorisee = false;
        else 
        {
            this.modification_admin_est_autorisee     = this._oBag.UserInfo.Privilege.Get(ePrivilege.crmp_admin);

            if ((ModeSaisie == eModeSaisie.NOUVEAU) || this.drUser.id_env == 0 )
                this.modification_env_est_autorisee = true;
        }

        // The box shows the inverse of the OptionModifierCubes bit. Decharger_Detail_Utilisateur
        // inverts it again when saving.
        this.Model.chk_modif_cubes                = !ReflexClient.Common.claUserPrivilege.GetFromRole( l_roles, (short)ePrivilege.OptionModifierCubes);

        // dtCube must be rebuilt before the stored cube masks are applied to its rows.
        Charger_Commercial_Commun();

        Changer_Droit_Commercial(l_roles_cube, l_roles_confidentiel);

        // The consolidation sync box reflects its bit only on a consolidated server. Otherwise it
        // is forced off.
        this.contexte_base_consolidee               = this._oBaseCliente.Registry_Srv_Option_Consolidation;

        if ( this.contexte_base_consolidee == true )
        {
            this.Model.chk_synchro_sources_conso_cubes  = ReflexClient.Common.claUserPrivilege.GetFromRole(l_roles, (Int16)ePrivilege.OptionCubeConsoSynchroSources);
        }
        else
        {
            this.Model.chk_synchro_sources_conso_cubes = false;
        }
        
        // This call zeroes id_commercial and both restrictions and clears the sharing lists, so
        // the stored values are restored only after it.
        Charger_Environnement_Serveur();

        // The salesperson id is restored as stored, without checking that it exists in the
        // filtered list.
        this.Model.id_commercial = drUser.id_commercial;

        // A stored restriction id is kept only when FindByid_restriction finds it in the list.
        // Otherwise the selection falls back to 0.
        if (this._dsRestrictionSociete.crmp_restriction.FindByid_restriction(drUser.id_rest_societe) == null)
        {
            this.Model.id_rest_societe  = 0;
        }
        else
        {   
            this.Model.id_rest_societe  = drUser.id_rest_societe;
        }

        if (this._dsRestrictionEtablis.crmp_restriction.FindByid_restriction(drUser.id_rest_etablis) != null)
        {
            this.Model.id_rest_etablis  = drUser.id_rest_etablis;
        }
        else
        {   
            this.Model.id_rest_etablis  = 0;
        }

        // Must run last, after Charger_Environnement_Serveur has cleared the lists.
        Charger_Utilisateur_Groupe();
        
    }

    private void Decharger_Detail_Utilisateur()
    {
        // Writes Model back into the row. The id_env, profile and role handling below mirrors the
        // rules Charger_Detail_Utilisateur used to make those fields editable.
        this.drUser.login             = this.Model.Login;
        
        this.drUser.email             = this.Model.Email;
        this.drUser.actif             = this.Model.chk_actif;

        // A blank or whitespace password leaves the stored password and its update time unchanged.
        if (string.IsNullOrWhiteSpace(this.Model.Password) == false)
        {
            this.drUser.password = this.Model.Password;
            this.drUser.date_maj_password = DateTimeTools.NowInSeconds();
        }

        this.drUser.telephone         = this.Model.Telephone;
        this.drUser.nom               = this.Model.Nom;
        this.drUser.prenom            = this.Model.Prenom;
        this.drUser.id_rest_etablis   = this.Model.id_rest_etablis;
        this.drUser.id_rest_societe   = this.Model.id_rest_societe;

        // Same condition as modification_env_est_autorisee, so an environment change shown on an
        // existing account with a non-zero environment is not saved.
        if (ModeSaisie == eModeSaisie.NOUVEAU ||  drUser.id_env == 0  )
        {
            this.drUser.id_env = this.Model.id_env;
        }

        // An account without an environment (id_env 0 or below) is saved with profile 0 and
        // salesperson 0, whatever the form shows.
        if (this.drUser.id_env > 0 )
        {
            this.drUser.id_profil      = this.Model.id_profil;
            this.drUser.id_commercial  = this.Model.id_commercial;
        }
        else 
        {
            this.drUser.id_profil       = 0;
            this.drUser.id_commercial   = 0;
        }

        // The masks are rebuilt from zero, so any bit this method does not set is cleared on save,
        // including bits set elsewhere.
        long l_roles = 0;
        long l_roles_cube = 0;
        long l_roles_cube_confidentiel = 0;

        l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.SuperUser,     this.Model.chk_super_user  );
        l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.ServeurUsersAdministrer,    this.Model.chk_admin_user  );
        l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.ServeurParametresAdministrer,   this.Model.chk_admin_param );

        // The CRM and cube privileges, the sharing rows and the cube rights are written only for
        // an account with an environment. Otherwise roles_cube and roles_confidentiel are saved as
        // 0 and crmp_user_part is left as loaded.
        if ( this.drUser.id_env > 0 )
        {
            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionModifierCRM,       this.Model.chk_CRM_modif_enr          );
            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionVoirEnrAnnules,           this.Model.chk_CRM_voir_enr_annules   );
            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionReactiverEnrAnnules,   this.Model.chk_CRM_reactiver_enr_annules);
            // Invertion du chk
            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionVoirToutesLesSocietes,         !this.Model.chk_CRM_voir_mes_societes );

            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole(l_roles, (Int16)ePrivilege.OptionCubesAdministrer, this.Model.chk_admin_cubes);

            // This is the inverse of the load step, so a checked chk_modif_cubes stores the
            // OptionModifierCubes bit as false.
            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionModifierCubes, !this.Model.chk_modif_cubes );

            l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionCubeConsoSynchroSources, this.Model.chk_synchro_sources_conso_cubes );

            // This call can raise Demande_Listes_Partage, which lets the view push its current
            // selections into the two lists before they are written to crmp_user_part.
            Sauvegarder_Utilisateur_Groupe();

            // Reads dtCube, which Charger_Detail_Utilisateur built during the load.
            var tupDC = this.Prepare_Droit_Commercial();
            l_roles_cube = tupDC.Item1;
            l_roles_cube_confidentiel = tupDC.Item2;
        }

        // The masks are stored back as decimal strings. For example, with only bit positions 0 and
        // 2 set, the string would be "5", assuming SetToRole maps a position to that power of two.
        this.drUser.roles = l_roles.ToString();
        this.drUser.roles_cube = l_roles_cube.ToString();
        this.drUser.roles_confidentiel = l_roles_cube_confidentiel.ToString();
    }

    private void Dupliquer()
    {
        // The environment default is applied only when the list has more than one row: the highest
        // id_env is chosen, converted to byte. With zero or one row, the value New_Detail_User put
        // in the row is kept.
        int v_count = this.dsEnv.crmp_env.Rows.Count;

        if (v_count > 1)
        {
            this.drUser.id_env = Convert.ToByte(this.dsEnv.crmp_env.Compute("MAX(id_env)", ""));
        }

        if (this._dsProfil.crmp_profil.Rows.Count > 0)
        {
            // The default profile is the first by lib_profil in ordinal-free LINQ ordering, and it
            // may be inactive. Charger_Detail_Utilisateur then shows an inactive one as 0.
            var first = this._dsProfil.crmp_profil
                                        .OrderBy(x => x.lib_profil)
                                        .First();

            this.drUser.id_profil = first.id_profil;
        }

        long l_roles = 0;
        long l_roles_cube = 0;
        long l_roles_cube_confidentiel = 0;

        // A new account starts with OptionModifierCRM as its only general privilege, and with
        // every server cube granted in both the normal and the confidential cube masks.
        l_roles = ReflexClient.Common.claUserPrivilege.SetToRole( l_roles, (Int16)ePrivilege.OptionModifierCRM,    true );

        this.drUser.roles = l_roles.ToString();
        
        var tupDCC = this.Prepare_Droit_Commercial_Coche();
        l_roles_cube = tupDCC.Item1;
        l_roles_cube_confidentiel = tupDCC.Item2;  

        this.drUser.roles_cube = l_roles_cube.ToString();
        this.drUser.roles_confidentiel = l_roles_cube_confidentiel.ToString();

    }

    private void Charger_Utilisateur_Groupe()
    {
        // Splits the loaded sharing rows by module: id_module 3 goes to the opportunity list and 1
        // to the agenda list. Rows with any other module are ignored.
        this.list_users_agenda.Clear();
        this.list_users_opport.Clear();

        foreach (ReflexClient.Common.dsUser0.crmp_user_partRow aEntry in this.dsU0.crmp_user_part.Rows)
        {
            if (aEntry.id_module == 3)
            {
                this.list_users_opport.Add(new Tuple<Int16, Int32>(aEntry.id_table, aEntry.id_enreg));
            }
            else if (aEntry.id_module == 1)
            {
                this.list_users_agenda.Add(new Tuple<Int16, Int32>(aEntry.id_table, aEntry.id_enreg));
            }
        }
    }

    private void Sauvegarder_Utilisateur_Groupe()
    {
        // With the CRM tabs hidden, both lists are emptied, so the calls below delete every
        // sharing row of both modules.
        if (exp_CRM_est_visible == false)
        {
            this.list_users_agenda.Clear();
            this.list_users_opport.Clear();
        }
        else
        {
            // With CRM visible, subscribers are asked to fill the lists. If Completed is false
            // afterwards, the method returns and crmp_user_part keeps its current rows.
            RequestEventArgs demande = new RequestEventArgs();
            this.OnRequestEvent(demande);

            if (demande.Completed == false)
            {
                return;
            }
        }

        // Agenda is synced before opportunities. Each call only touches rows of its own module.
        Partage_Decharger_Liste( list_users_agenda, eModuleCRM.Agenda    );
        Partage_Decharger_Liste( list_users_opport, eModuleCRM.Opportunites );
    }

    public void Partage_Decharger_Liste(List<Tuple<Int16, int>> p_list_groupes_et_users, eModuleCRM p_module)
    {
        // Two-way sync between the list and crmp_user_part for one module. Missing pairs are first
        // added as new rows, so a pair that appears twice in the list yields one row.
        foreach (Tuple<Int16, int> aEntry in p_list_groupes_et_users)
        {
            if (
                ! this.dsU0.crmp_user_part.Exists(this.drUser.id_user, aEntry.Item1, aEntry.Item2, (byte)p_module)
            )
            {
                ReflexClient.Common.dsUser0.crmp_user_partRow new_row = this.dsU0.crmp_user_part.AddNewRow();

                new_row.id_user      = this.drUser.id_user;
                new_row.id_module    = (byte)p_module;
                new_row.id_table     = aEntry.Item1;
                new_row.id_enreg     = aEntry.Item2;
            }
        }

        // Rows are selected by module only, which relies on dsU0 holding the sharing rows of a
        // single account.
        var drDL = this.dsU0.crmp_user_part
                    .Select("id_module="+((byte)p_module).ToString());

        foreach (ReflexClient.Common.dsUser0.crmp_user_partRow dr in drDL)
        {
            // Any row whose (id_table, id_enreg) pair is not in the list is deleted. Rows just
            // added in the loop above always match, so they survive.
            if ( 
                p_list_groupes_et_users
                        .FirstOrDefault(a=>a.Item1 == dr.id_table && a.Item2 == dr.id_enreg)
                         == null 
            ) {
                dr.Delete();
            }
        }
    }

    protected bool Model_Modifier()
    {
        bool ret;

        // Only after a successful update are the changes accepted. The login in the session is
        // refreshed when the edited account is the signed-in user, so that a renamed login takes
        // effect in the session.
        if (this.apUser.Update_Detail_User(this.dsU0) == true)
        {
            this.dsU0.AcceptChanges();
            this._Model.AcceptChanges();

            try
            {
                // Mets à jour les infos de connection de l'utilisateur en local.
                ReflexClient.Common.dsUser0.crmp_userRow drU = (ReflexClient.Common.dsUser0.crmp_userRow)this.dsU0.crmp_user.Rows[0];

                if (drU.id_user == this._oBag.UserInfo.Id_User)
                {
                    if (drU.login != this._oBag.UserInfo.Login)
                    {
                        this._oBag.UserInfo.Login = drU.login;
                    }
                }

                this.Toaster_Send_Success(_oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser","TOAS_UtilisateurModifie"),"");
            
                ret = true;
            }
            catch (Exception ex)
            {
                // This branch runs after the server update and AcceptChanges have already
                // happened, so a false result here does not mean the account was left unchanged.
                string username = _oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser", "MSG_Erreur");

                // affiche une erreur
                this.MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "CRM_Text","ERR_SyntaxeSQL") + " " + ex.Message, 
                                username);

                ret = false;
            }
        } 
        else
        {
            string username = _oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser", "MSG_Erreur");

            // affiche une erreur
            this.MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "CRM_Text","ERR_SyntaxeSQL") + " " + this.apUser.ErrorMsg, 
                            username);
            
            ret = false;
        }

        return ret;
    }

    #endregion
    // ------------------------------------------------------------------------
    #region  Validation

    protected bool Saisie_Valider()
    {
        // controle champs obligatoires
        // ----------------------------
        if (this.Model.Login.Length < 3)
        {
            // The checks run in order and stop at the first failure. A login needs 3 to 15
            // characters: "ab" fails, "abc" passes, and 16 characters fail. The name must not be
            // blank.
            string username = _oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser", "MSG_Erreur");

           this.MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser","ERR_Login"), 
                username);

            return false;
        } 
        else if (this.Model.Login.Length > 15)
        {
            string username = _oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser", "MSG_Erreur");

           this.MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser","ERR_Login"), 
                username);

            return false;
        }
        else if (string.IsNullOrWhiteSpace(this.Model.Nom))
        {
            string username = _oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser", "MSG_Erreur");

           this.MessageBox_Show_Error(_oLocal.GetText(Asy.IdRes, "WTT_AdminDetailUser","ERR_Nom"), 
                username);

            return false;
        }
        else if (this.exp_CRM_est_visible == false)
        {
            // Reached only when every check passed. With CRM hidden, the salesperson and both
            // restrictions are zeroed before Decharger_Detail_Utilisateur copies them into the
            // row.
            this.Model.id_commercial = 0;
            this.Model.id_rest_societe = 0;
            this.Model.id_rest_etablis = 0;
        }

        return true;
    }
    #endregion
    // ------------------------------------------------------------------------
    #region enregistrer

    /// <summary>
    /// execution de l'enregistrement et fermeture de fiche
    /// methode propre a chaque entite
    /// </summary>
    /// <returns></returns>
    public bool Saisie_Enregistrer(bool p_Confirmer)
    {
        // Returns true when nothing needs saving or the user declines, and false when validation
        // or the save fails. p_Confirmer decides whether a Yes/No prompt is shown first.
        var message_info_txt = "";
        var message_contexte = "";
        bool ret = false;

        // MODE CONSULTATION, il peut avoir un états en attente
        if ( this.ModeSaisie == eModeSaisie.CONSULTATION )
        {
            // Consultation and selection modes return success without validating or writing
            // anything.
            return true;
        }

        // MODE SELECTION, il peut avoir un états en attente
        if ( this.ModeSaisie == eModeSaisie.SELECTION )
        {
            return true;
        }

        // Model is written into drUser before the prompt. Answering No therefore returns true with
        // the row already holding the form's values, though nothing is sent to the server.
        if ( this.Saisie_Valider() == false )
        {
            return false;
        }

        // Decharge changement dans le model vers
        this.Decharger_Detail_Utilisateur();
        
        // Mode Nouveau
        if ( this.ModeSaisie == eModeSaisie.NOUVEAU )
        {
            // In NOUVEAU mode, the insert goes through Sauvegarder_Utilisateur. Every other mode
            // updates through Model_Modifier.
            if ( p_Confirmer == true )
            {
                message_contexte    = _oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","TOAS_NouvelUtilisateur");
                message_info_txt    = _oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","QUES_CreationUtilisateur",
                                        this.drUser.prenom + " " + this.drUser.nom);

                if ( System.Windows.MessageBoxResult.No == 
                        this.MessageBox_Show (
                            message_info_txt,
                            message_contexte,
                            System.Windows.MessageBoxImage.Question,
                            System.Windows.MessageBoxButton.YesNo,
                            System.Windows.MessageBoxResult.No, 
                            System.Windows.MessageBoxOptions.None
                        ) 
                   )
                {
                    return true;
                }
            } 
            
            // saisie confirmée
            ret = this.Sauvegarder_Utilisateur();
        }
        else	// MODE, MODIFICATION
        { 
            // pas de changement de la ligne
            if ( ! CalreVo.Kernel.DatasetTools.HasChanges(dsU0))
            {
                // HasChanges is tested after the row has been written, so it reflects what the
                // form changed. The "no changes" toast is shown only when no prompt was requested.
                if ( ! p_Confirmer )
                {
                    this.Toaster_Send_Success(
                            _oLocal.GetText( Asy.IdRes, "WIN_ReflexClient","TOAS_AucunDonneeModifierToast"),"");
                }
                
                return true;
            }

            if ( p_Confirmer )
            {
                message_contexte    = _oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","TOAS_MAJUtilisateur");
                message_info_txt    = _oLocal.GetText( Asy.IdRes, "WTT_AdminDetailUser","QUES_ModificationUtilisateur",
                                        this.drUser.prenom + " " + this.drUser.nom);

                if ( System.Windows.MessageBoxResult.No == 
                        this.MessageBox_Show (
                            message_info_txt,
                            message_contexte,
                            System.Windows.MessageBoxImage.Question,
                            System.Windows.MessageBoxButton.YesNo,
                            System.Windows.MessageBoxResult.No, 
                            System.Windows.MessageBoxOptions.None
                        ) 
                )
                { 
                    return true;
                }
            }

            // The update runs when the prompt was accepted or no prompt was requested.
            ret = this.Model_Modifier();
        }

        return ret;
    }

    protected void Saisie_Abandonner()
    {
        // Clears the account row, whose reference was held in drUser, and returns to CONSULTATION,
        // so Saisie_Enregistrer does nothing until another account is loaded.
        this.dsU0.crmp_user.Clear();

        this.drUser = null;

        this.Changer_ModeSaisie(eModeSaisie.CONSULTATION);
        this.Model_est_Charge = false;
    }

    #endregion
    // ------------------------------------------------------------------------
    #region  Validation

    public IEnumerable GetErrors(string propertyName)
    {
        // An empty property name returns null, which is no entity-level error.
        if (string.IsNullOrEmpty(propertyName))
        {
            return null;
        }

        else if (this.HasErrors)
        {
            // While HasErrors is true, every named property gets the same single localized
            // message, whatever the property.
            return new List<string>() { this._oLocal.GetText(Asy.IdRes, "WIN_AdminDetailUser_1" ,"MSG_Erreur") };
        }

        return null;
    }

    public bool HasErrors
    {
        // Public setter: any caller can change this flag without raising ErrorsChanged.
        get { return this._errrorsContains; }
        set { this._errrorsContains = value;}
    }

    public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged
    {
        // Same lock-free CompareExchange retry loop as Demande_Listes_Partage.
        add 
        {
            EventHandler<DataErrorsChangedEventArgs> previousHandler;
            EventHandler<DataErrorsChangedEventArgs> currentHandler = this._errorsChanged;
            do
            {
                previousHandler = currentHandler;
                EventHandler<DataErrorsChangedEventArgs> newHandler = (EventHandler<DataErrorsChangedEventArgs>)Delegate.Combine(previousHandler, value);
                currentHandler = System.Threading.Interlocked.CompareExchange(ref this._errorsChanged, newHandler, previousHandler);
            } while ((object)currentHandler != (object)previousHandler);
        }
        remove
        {
            EventHandler<DataErrorsChangedEventArgs> previousHandler;
            EventHandler<DataErrorsChangedEventArgs> currentHandler = this._errorsChanged;
            do
            {
                previousHandler = currentHandler;
                EventHandler<DataErrorsChangedEventArgs> newHandler = (EventHandler<DataErrorsChangedEventArgs>)Delegate.Remove(previousHandler, value);
                currentHandler = System.Threading.Interlocked.CompareExchange(ref this._errorsChanged, newHandler, previousHandler);
            } while ((object)currentHandler != (object)previousHandler);
        }
    }


    public bool CheckCredentials()
    {
        // This test needs at least 4 characters, one more than Saisie_Valider. For example, "abc"
        // passes Saisie_Valider but makes HasErrors true here.
        this.HasErrors = Model.Login.Length < 4;
        
        if (this.HasErrors)
        {
            var errorsChanged = this._errorsChanged;
            // With no subscriber, the method returns false without raising anything, but HasErrors
            // stays true.
            if (errorsChanged == null)
            {
                return false;
            }

            // The event names ConfirmPassword, so bound controls re-query GetErrors for that
            // property. The method still returns false, and true comes back only when the login is
            // long enough.
            errorsChanged(this, new DataErrorsChangedEventArgs("ConfirmPassword"));
        } 
        else 
            return true;

        return false;
    }

    #endregion
    // ------------------------------------------------------------------------

}
}
