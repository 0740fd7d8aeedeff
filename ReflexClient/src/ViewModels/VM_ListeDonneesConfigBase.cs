/*
 * Abstract view-model base that carries a data list's configuration: it builds the SQL filter and
 * sort clauses for the owning document view model and fills the sharing and identifier labels
 * shown in the view. Filter building has two paths. In normal mode it asks a subscriber of
 * Demande_Expression_Filtres for an expression, and in silent mode it builds one from the document
 * model's stored filter list with FilterHelper; both append to App_ListeParam.Filtre_DataBase.
 * Model_Decharger pulls the edited filters back from the view through Demande_Liste_Filtres. The
 * document view model is set by the constructor, but Model must be assigned before the sort
 * methods or Model_Decharger are called.
 */
namespace ReflexClient.ViewModels
{
    using Asy = ReflexClient.Asy;
    using ReflexClient.AppLayer;
    using ReflexClient.Common;
    using ReflexClient.Models;
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.Data;
    using System.Linq;
    using System.Runtime.CompilerServices;
    using System.Windows;
    using System.Windows.Controls;
    using CalreVo.Kernel;
    using CalreVo.Wpf;

    public abstract class VM_ListeDonneesConfigBase : SubViewModelBase
    {
        /// <summary>
        /// Owning document view model; every method reads its mode, model, field table or list
        /// parameters from it, and it can be replaced later through VM_Document.
        /// </summary>
        protected VM_ListeDonneesBase _VM_Document;
        private bool _back_Voir_sans_Societe;
        /// <summary>
        /// List configuration that supplies sort fields, sort directions and filters; the
        /// constructor does not set it, so it is null until Model is assigned.
        /// </summary>
        protected modelListeConfigBase _back_Model;
        private bool _back_Partage_est_visible;
        private eNiveauPartageXusers _back_Niveau_part_Xusers;
        private string _back_Lib_partage1 = "";
        private string _back_Lib_partage2 = "";
        private string _back_Lib_Id_model = "";

        /// <summary>
        /// Raised only in normal mode; a handler reports success through Completed and may return
        /// the SQL filter text as a string in Result.
        /// </summary>
        public event RequestEventHandler Demande_Expression_Filtres;

        /// <summary>
        /// Raised by Model_Decharger; a handler is expected to return the edited filters as a List
        /// of claXMLListeFiltre in Result.
        /// </summary>
        public event RequestEventHandler Demande_Liste_Filtres;

        public VM_ListeDonneesConfigBase(claBag p_oBag, ClaAppLayer p_oBaseCliente, VM_ListeDonneesBase p_VM_Liste) : base(p_oBag, p_oBaseCliente)
        {
            this._VM_Document = p_VM_Liste;
        }

        public virtual void Agencer_vue()
        {
            // In silent mode the method returns at once, so the labels and sharing values keep
            // whatever they held before.
            if (this._VM_Document.ModeSilencieux)
            {
                return;
            }
            // An Id_liste above -1 produces a localized prefix followed by the id, for example
            // "_12" appended for id 12; any other value clears the label.
            if (this._VM_Document.Model.Id_liste > -1)
            {
                this.Lib_Id_model = this._oLocal.GetText(Asy.IdRes, 0x48bb, 0x2e46, new string[0]) + string.Format("_{0}", this._VM_Document.Model.Id_liste);
            }
            else
            {
                this.Lib_Id_model = "";
            }
            // The owner's user id is cast to short before the document decides whether the share
            // button is shown.
            this.Partage_est_visible = this._VM_Document.App_Doc.Bouton_partage_est_visible((short) this._VM_Document.Model.Id_user_prop, this._VM_Document.Model.niveau_part);
            eNiveauPartageDoc _niveau_part = this._VM_Document.Model.niveau_part;
            // Societe splits on ownership: the owner sees company sharing, while others see
            // owner-access texts that include the owner's name; Prive maps to Prive, and every
            // other level falls to Acces_libre.
            switch (_niveau_part)
            {
                case eNiveauPartageDoc.Societe:
                    if (this._VM_Document.Model.EstProprietaire)
                    {
                        this.Niveau_part_Xusers = eNiveauPartageXusers.Societe;
                        this.Lib_partage1 = this._oLocal.GetText(Asy.IdRes, 0x4821, 0x3014, new string[0]);
                        this.Lib_partage2 = this._oLocal.GetText(Asy.IdRes, 0x41bd, 0x3168, new string[0]);
                    }
                    else
                    {
                        this.Niveau_part_Xusers = eNiveauPartageXusers.Acces_utilisateur_proprietaire;
                        this.Lib_partage1 = this._oLocal.GetText(Asy.IdRes, 0x3f56, 0x3ef1, new string[] { this._VM_Document.Model.Nom_user_prop });
                        this.Lib_partage2 = this._oLocal.GetText(Asy.IdRes, 0x3f30, 0x315f, new string[0]);
                    }
                    break;

                case eNiveauPartageDoc.Prive:
                    this.Niveau_part_Xusers = eNiveauPartageXusers.Prive;
                    this.Lib_partage1 = this._oLocal.GetText(Asy.IdRes, 0x4177, 0x41a6, new string[0]);
                    this.Lib_partage2 = this._oLocal.GetText(Asy.IdRes, 0x3152, 0x31e8, new string[0]);
                    break;

                default:
                    this.Niveau_part_Xusers = eNiveauPartageXusers.Acces_libre;
                    this.Lib_partage1 = this._oLocal.GetText(Asy.IdRes, 0x2f9f, 0x38cd, new string[0]);
                    this.Lib_partage2 = this._oLocal.GetText(Asy.IdRes, 0x3162, 0x425d, new string[0]);
                    break;
            }
        }

        private void OnDemande_Expression_Filtres(RequestEventArgs e)
        {
            // Copying the delegate to a local before the null check keeps a handler removed
            // between the check and the call from causing a null invocation.
            RequestEventHandler demande_Expression_Filtres = this.Demande_Expression_Filtres;
            if (demande_Expression_Filtres != null)
            {
                demande_Expression_Filtres(this, e);
            }
        }

        private void OnDemande_Liste_Filtres(RequestEventArgs e)
        {
            RequestEventHandler demande_Liste_Filtres = this.Demande_Liste_Filtres;
            if (demande_Liste_Filtres != null)
            {
                demande_Liste_Filtres(this, e);
            }
        }

        /// <summary>
        /// Slots 0 to 2 are read unconditionally, so sort_field needs at least three entries; each
        /// non-blank name is passed to dt_ChampRef.RequireField.
        /// </summary>
        public void Selectionner_Colonnes_Tri()
        {
            for (int i = 0; i < 3; i++)
            {
                if (!string.IsNullOrWhiteSpace(this._back_Model.sort_field[i]))
                {
                    this._VM_Document.dt_ChampRef.RequireField(this._back_Model.sort_field[i]);
                }
            }
        }

        public bool Filtres_Construire_SQL_Filtres()
        {
            // Both paths leave Filtre_DataBase as the existing clause combined with the new one on
            // success, and reset it to an empty string and return false on failure.
            return (this._VM_Document.ModeSilencieux ? this.Filtres_Construire_SQL_Filtres_ModeSilencieux() : this.Filtres_Construire_SQL_Filtres_ModeNormal());
        }

        private bool Filtres_Construire_SQL_Filtres_ModeNormal()
        {
            RequestEventArgs e = new RequestEventArgs();
            this.OnDemande_Expression_Filtres(e);
            // A handler that does not complete clears the database filter and makes the build
            // fail.
            if (!e.Completed)
            {
                this._VM_Document.App_ListeParam.Filtre_DataBase = "";
                return false;
            }
            string str = e.Result as string;
            // A completed request whose Result is not a string, including null, succeeds without
            // changing the existing filter.
            if (str == null)
            {
                return true;
            }
            string filtre_DataBase = string.Empty;
            filtre_DataBase = this._VM_Document.App_ListeParam.Filtre_DataBase;
            // The current filter is passed by ref so SqlTools.addAnd can return the combined
            // clause, which is then written back.
            SqlTools.addAnd(ref filtre_DataBase, str);
            this._VM_Document.App_ListeParam.Filtre_DataBase = filtre_DataBase;
            return true;
        }

        private bool Filtres_Construire_SQL_Filtres_ModeSilencieux()
        {
            string filtresFinal = string.Empty;
            string formattedfilter = string.Empty;
            // The expression comes from the document model's ConfigBase.list_filtres and
            // dt_ChampRef, not from this object's Model, with the schema's table alias; a false
            // result clears the filter.
            if (!ReflexClient.Common.FilterHelper.BuildFilterExpression_List(this._VM_Document.Model.ConfigBase.list_filtres.ToList<claXMLListeFiltre>(), this._VM_Document.dt_ChampRef, this._VM_Document.SchemaTable.Alias_Table, out formattedfilter))
            {
                this._VM_Document.App_ListeParam.Filtre_DataBase = "";
                return false;
            }
            filtresFinal = this._VM_Document.App_ListeParam.Filtre_DataBase;
            SqlTools.addAnd(ref filtresFinal, formattedfilter);
            this._VM_Document.App_ListeParam.Filtre_DataBase = filtresFinal;
            return true;
        }

        /// <summary>
        /// Builds an ORDER BY list from up to three slots: with fields "Nom", blank, "Date" and
        /// Date descending, only "[Nom]" and "[Date]" are passed to StringTools.Concat with ", ",
        /// and " DESC" is appended right after the descending field; all blank slots give "".
        /// </summary>
        public string Construire_SQL_Tri()
        {
            string str = "";
            for (int i = 0; i < 3; i++)
            {
                if (!string.IsNullOrWhiteSpace(this._back_Model.sort_field[i]))
                {
                    StringTools.Concat(ref str, ", ", "[" + this._back_Model.sort_field[i] + "]");
                    if (!this._back_Model.sort_asc[i])
                    {
                        str = str + " DESC";
                    }
                }
            }
            return str;
        }

        public DataSet Fill_Picker_Generique(string p_Nom_Table, int p_Id_Table, string p_Filtre)
        {
            // A new DataSet is created on each call and filled by the client cache for the given
            // table name, id and filter.
            DataSet ds = new DataSet();
            this._oBaseCliente.Cache.Fill_Liste_CodeLibelle(ref ds, p_Nom_Table, p_Id_Table, p_Filtre);
            return ds;
        }

        /// <summary>
        /// Empty hook that subclasses override to load their own configuration into the model.
        /// </summary>
        public virtual void Model_Charger()
        {
        }

        /// <summary>Les filtres saisis dans la vue reviennent dans le modèle.</summary>
        public virtual void Model_Decharger()
        {
            RequestEventArgs e = new RequestEventArgs();
            this.OnDemande_Liste_Filtres(e);
            // The model's filter list is replaced only when the request completes with the
            // expected list type; otherwise the previous filters are kept.
            if (e.Completed && e.Result is List<claXMLListeFiltre> filtres)
            {
                // The returned items are copied into a new ObservableCollection that replaces the
                // old collection instance.
                this._back_Model.list_filtres = new ObservableCollection<claXMLListeFiltre>(filtres);
            }
        }

        public VM_ListeDonneesBase VM_Document
        {
            get
            {
                return this._VM_Document;
            }
            set
            {
                this._VM_Document = value;
            }
        }

        public DateTime Date_jour_base
        {
            get
            {
                // Read through to the client base's user settings on each access, with no local
                // copy.
                return this._oBaseCliente.UserBaseSettings.Date_jour_base;
            }
        }

        public bool VoirFiltre_Annules
        {
            get
            {
                // Read-only view of the user's setting for showing cancelled records.
                return this._oBag.UserInfo.Voir_Enregistrements_Annules;
            }
        }

        public bool VoirFiltre_SansSociete
        {
            get
            {
                // Plain backing field with no change notification, unlike the properties below
                // that go through SetProperty.
                return this._back_Voir_sans_Societe;
            }
            set
            {
                this._back_Voir_sans_Societe = value;
            }
        }

        public modelListeConfigBase Model
        {
            get
            {
                return this._back_Model;
            }
            set
            {
                // SetProperty raises the "Model" change notification; assigning this is the
                // precondition for the sort methods and Model_Decharger.
                base.SetProperty<modelListeConfigBase>(ref this._back_Model, value, "Model");
            }
        }

        public bool Partage_est_visible
        {
            get
            {
                return this._back_Partage_est_visible;
            }
            set
            {
                // Set by Agencer_vue from the document's share-button check; the bound view is
                // notified through SetProperty.
                base.SetProperty<bool>(ref this._back_Partage_est_visible, value, "Partage_est_visible");
            }
        }

        public eNiveauPartageXusers Niveau_part_Xusers
        {
            get
            {
                return this._back_Niveau_part_Xusers;
            }
            set
            {
                // Holds the sharing level Agencer_vue derives from the document's level and
                // ownership.
                base.SetProperty<eNiveauPartageXusers>(ref this._back_Niveau_part_Xusers, value, "Niveau_part_Xusers");
            }
        }

        public string Lib_partage1
        {
            get
            {
                return this._back_Lib_partage1;
            }
            set
            {
                // First localized sharing text chosen by Agencer_vue; the Societe non-owner case
                // inserts the owner's name.
                base.SetProperty<string>(ref this._back_Lib_partage1, value, "Lib_partage1");
            }
        }

        public string Lib_partage2
        {
            get
            {
                return this._back_Lib_partage2;
            }
            set
            {
                // Second localized sharing text, chosen in the same switch branch as Lib_partage1.
                base.SetProperty<string>(ref this._back_Lib_partage2, value, "Lib_partage2");
            }
        }

        public string Lib_Id_model
        {
            get
            {
                return this._back_Lib_Id_model;
            }
            set
            {
                // Empty until Agencer_vue runs for a list whose Id_liste is above -1.
                base.SetProperty<string>(ref this._back_Lib_Id_model, value, "Lib_Id_model");
            }
        }
    }
}
