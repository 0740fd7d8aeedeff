/*
 * Backs a CRM list page by pairing a document list with the data-list view model that fits the
 * page. The constructor picks that inner list view model from the page id, subscribes to its three
 * events and builds the document-access object and an empty detail dataset. The inner list drives
 * the page through those events: when it is initialised, the saved selection is reopened; when its
 * documents change, the list reloads; and when creation mode flips, a placeholder row with id -1
 * is added or removed. Document actions are delegated to the inner list, while sharing works on
 * the rows loaded into `_ds_Xmldoc` by `Action_Charger_Detail_Document`.
 */
using System.Collections.Generic;
using System.Data;
using System;
using System.Windows;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using ReflexClient.WinForm;
using ReflexClient.Fenetres;
using CalreVo.Wpf;

namespace ReflexClient
{
    // --------------------------------------------------------------
    internal partial class VM_ListeCRM : ReflexClient.ViewModels.VM_ListeDocsBase, ReflexClient.IViewModelPage
    {
        /// <summary>
        /// Built in the constructor with the CRM domain and the page id narrowed to a byte; it
        /// reads the document list and details and writes sharing changes.
        /// </summary>
        private ReflexClient.AppLayer.claAppXmldoc _oAppXmldoc;
        /// <summary>
        /// Detail rows of the documents passed to `Action_Charger_Detail_Document`;
        /// `Peut_Etre_Partage`, `Partager` and `Partager_plusieurs` act on whatever rows it holds
        /// at the time.
        /// </summary>
        private dsXmldoc0 _ds_Xmldoc;
        /// <summary>
        /// Inner list view model for this page's kind of record, chosen once in the constructor and
        /// exposed as `VM_Document`.
        /// </summary>
        private ReflexClient.ViewModels.VM_ListeDonneesBase _VM_ListeDonnees;
        // --------------------------------------------------------------
        protected bool _Page_doit_etre_raffraichie;
        // --------------------------------------------------------------
        public Boolean Page_doit_etre_raffraichie
        {
            // When true, the next `Reafficher_vue` reloads the list instead of only raising the
            // refresh events; reloads clear it.
            get { return _Page_doit_etre_raffraichie; }
            set { _Page_doit_etre_raffraichie = value; }
        }
        // --------------------------------------------------------------
        public dsXmldoc0 DsXmldoc
        {
            get { return _ds_Xmldoc; }
        }
        // --------------------------------------------------------------
        public VM_ListeCRM(
            ReflexClient.Common.claBag oBag,
            ReflexClient.AppLayer.ClaAppLayer oAppLayer,
            ReflexClient.WinForm.claWinUser oWinUser,
            global::ePage idPage) : base(oBag, oAppLayer, oWinUser, idPage)
        {
            // Each known list page gets its own inner view model; any other page id throws here,
            // before any event subscription or dataset is created.
            switch (_Id_Page)
            {
                case ePage.Societes_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeSocietes(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Contacts_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeContacts(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Groupes_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeGroupes(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Opportunites_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeOpportunites(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Notes_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeNotes(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Rdv_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeRdv(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Taches_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeTaches(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Absences_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeAbsences(_oBag, _oBaseCliente);
                        break;
                    }
                case ePage.Annonces_liste:
                    {
                        _VM_ListeDonnees = new ReflexClient.ViewModels.VM_ListeAnnonces(_oBag, _oBaseCliente);
                        break;
                    }
                default:
                    {
                        throw new Exception("CRM Page unknown");
                    }
            }
            // These subscriptions are made only after the switch, so every page that gets past the
            // constructor has an inner list wired to this page.
            _VM_ListeDonnees.ViewModel_Initialise += VM_ListeDonnees_ViewModel_Initialise;
            _VM_ListeDonnees.ListeDocuments_Modifiee += VM_ListeDonnees_ListeDocuments_Modifiee;
            _VM_ListeDonnees.ModeCreation_Change += VM_ListeDonnees_ModeCreation_Change;
            // ----------------------
            _oAppXmldoc = new ReflexClient.AppLayer.claAppXmldoc(
                _oBag,
                global::eDomaineDoc.CRM,
                (byte)(Int32)_Id_Page);
            // ----------------------
            _ds_Xmldoc = new dsXmldoc0();
            // Both detail tables are prepared here, so later fills and sharing updates start from
            // a dataset whose columns are identified.
            _ds_Xmldoc.crmd_xmldoc.IdentifyColumns();
            _ds_Xmldoc.crmd_xmldoc_part.IdentifyColumns();
            // --------------------- 
            Titre_Liste = _oBag.Local.GetText(
                ReflexClient.Asy.IdRes,
                "cscCrmxmldoc:Titre",
                "Fiches CRM");
            // --------------------- 
            Nom_Ressource_Menu = "cscCrmxmldoc:Menu";
            // ---------------------
            if (_oBag.UserInfo.Modification_CRM_Autorisee)
            {
                // Users without the CRM modification right see neither the menu nor the add
                // button.
                Menu_est_visible = true;
                btn_Ajouter_est_visible = true;
            }
            else
            {
                Menu_est_visible = false;
                btn_Ajouter_est_visible = false;
            }
        }
        // --------------------------------------------------------------
        private void VM_ListeDonnees_ViewModel_Initialise(object sender, EventArgs e)
        {
            // Once the inner list is ready, the document saved as selected for this page is
            // reopened, or else the first one is.
            fb_Controle_Doc_Selection();
        }
        // --------------------------------------------------------------
        private void VM_ListeDonnees_ListeDocuments_Modifiee(object sender, GenericEventArgs<bool> e)
        {
            // The list is always reloaded first; the first row is opened only when the event asks
            // for it, so the row it opens comes from the fresh list.
            Action_Charger_Liste_Documents();
            if (e.value)
            {
                fb_Liste_Selectionner_reent_Tout();
            }
        }
        // --------------------------------------------------------------
        private void VM_ListeDonnees_ModeCreation_Change(object sender, GenericEventArgs<bool> e)
        {
            // The placeholder row must be added before it is selected: `fb_Liste_Ouvrir_Document`
            // ignores id -1, so selecting it opens nothing. Leaving creation removes it and falls
            // back to the first document.
            bool lo_creationen_cours = e.value;
            fb_Liste_ModeCreation_Change(lo_creationen_cours);
            if (lo_creationen_cours)
            {
                fb_Liste_Selectionner_document(-1);
            }
            else
            {
                fb_Liste_Selectionner_reent_Tout();
            }
        }
        #region Implémentation interface IViewModelPage
        // --------------------------------------------------------------
        public void Charger_vue()
        {
            // The first call initialises the view model; later calls only redisplay it.
            if (!_ViewModel_est_Initialise)
            {
                Initialiser_VM();
            }
            else
            {
                Reafficher_vue();
            }
        }
        // --------------------------------------------------------------
        public void Reafficher_vue()
        {
            // A page flagged for refresh reloads from the server; otherwise only the two list
            // events are raised, so the view redraws from data it already has.
            if (_Page_doit_etre_raffraichie)
            {
                ViewModel_Reafficher();
                return;
            }
            Raise_ListeDocuments_Actualisation();
            // ----------------
            Raise_ListeDocuments_Actualisee();
        }
        // --------------------------------------------------------------
        public void Raffraichir_page_courante()
        {
            // This reloads the inner list at once, unlike `ViewModel_Reafficher`, which only flags
            // it for a later reload. Nothing happens before initialisation.
            if (_ViewModel_est_Initialise)
            {
                Action_Charger_Liste_Documents();
                // -----------------
                _VM_ListeDonnees.Action_Recharger_Liste();
                _Page_doit_etre_raffraichie = false;
            }
        }
        // --------------------------------------------------------------
        private void ViewModel_Reafficher()
        {
            // Reloads the document list now but only marks the inner list, so its own data is
            // fetched when it is next shown.
            if (!_ViewModel_est_Initialise) return;
            // -----------------------
            Action_Charger_Liste_Documents();
            // -----------------
            _VM_ListeDonnees.Liste_doit_etre_raffraichie = true;
            _Page_doit_etre_raffraichie = false;
        }
        // --------------------------------------------------------------
        #endregion
        public override void Terminer()
        {
            // The base view model is finished first, then the inner list it delegates to.
            base.Terminer();
            _VM_ListeDonnees.Terminer();
        }
        // --------------------------------------------------------------
        public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
        {
            // The converter depends on the record kind, so it comes from the inner list view
            // model.
            return _VM_ListeDonnees.Get_New_Convertisseur_XmlDoc();
        }
        // --------------------------------------------------------------
        public ReflexClient.ViewModels.VM_ListeDonneesBase VM_Document
        {
            get { return _VM_ListeDonnees; }
            set { base.SetProperty(ref _VM_ListeDonnees, value, "VM_Document"); }
        }
        // --------------------------------------------------------------
        private void fb_Controle_Doc_Selection()
        {
            try
            {
                // Any exception inside this block ends the method quietly with nothing opened. An
                // id still present in the current list is reopened; otherwise the first row is
                // chosen.
                Int32 lo_id_xmldoc = _oBaseCliente.UserBaseSettings.Page_Selection[_Id_Page];
                if (_ds_ListeDoc.dtDoc.Rows.Contains(lo_id_xmldoc))
                {
                    Action_Ouvrir_Document(lo_id_xmldoc);
                }
                else
                {
                    fb_Liste_Selectionner_reent_Tout();
                }
            }
            catch
            {
                return;
            }
        }
        // --------------------------------------------------------------
        private void fb_Liste_Selectionner_reent_Tout()
        {
            // -----------------
            if (_dv_ListeDoc.Count <= 0)
            {
                return;
            }
            // -------------
            try
            {
                // -----------------
                Int32 lo_idcrmxmldoc_select = (Int32)_dv_ListeDoc[0]["id_xmldoc"];
                // -----------------
                if (fb_Liste_Selectionner_document(lo_idcrmxmldoc_select))
                {
                    // The document is opened only when the row could be selected; any exception is
                    // swallowed and leaves the selection unchanged.
                    Action_Ouvrir_Document(lo_idcrmxmldoc_select);
                }
            }
            catch
            {
                return;
            }
        }
        // --------------------------------------------------------------
        private void fb_Liste_ModeCreation_Change(Boolean abo_creationen_cours)
        {
            // The -1 row is looked up first, so entering creation twice adds only one placeholder
            // and leaving it removes only an existing one. The placeholder is labelled with the
            // inner model's list name.
            Raise_ListeDocuments_Actualisation();
            // ------------
            System.Data.DataRowView lr_selected_row = fb_Find_Datarowview(-1);
            // ------------
            if (abo_creationen_cours && lr_selected_row == null)
            {
                _ds_ListeDoc.dtDoc.AddNewRow(-1).libelle_doc = _VM_ListeDonnees.Model.Nom_liste;
            }
            else
            {
                if (abo_creationen_cours == false && lr_selected_row != null)
                {
                    _ds_ListeDoc.dtDoc.RemovedtDocRow(
                        (dsListeDoc.dtDocRow)lr_selected_row.Row);
                }
            }
            // -----------------
            Raise_ListeDocuments_Actualisee();
            // ------------
        }
        // --------------------------------------------------------------
        #region Gestion des actions sur les documents (aka fiches)
        // -----------------
        public override void Action_Nouveau_Document() { _VM_ListeDonnees.Action_Nouveau_Document(); return; }
        public override void Action_Ouvrir_Document(Int32 id_Document)
        {
            // The creation placeholder carries id -1 and has no stored document, so it is never
            // opened.
            if (id_Document != -1)
            {
                _VM_ListeDonnees.Action_Ouvrir_Document(id_Document);
            }
        }
        public override void Action_Dupliquer_Document() { _VM_ListeDonnees.Action_Dupliquer_Document(); return; }
        public override void Action_Supprimer_Document() { _VM_ListeDonnees.Action_Supprimer_Document(); return; }
        // -----------------
        #endregion
        // --------------------------------------------------------------
        public override void Action_Charger_Liste_Documents()
        {
            // The view is detached from its table before the dataset is replaced and then bound to
            // the new first table. The saved selection is reselected after sorting, and the
            // refresh events bracket the whole reload.
            Raise_ListeDocuments_Actualisation();
            // ----------------------
            _dv_ListeDoc.Table = null;
            _ds_ListeDoc = _oAppXmldoc.Fill_Liste_Documents();
            _dv_ListeDoc.Table = _ds_ListeDoc.Tables[0];
            // ----------
            _dv_ListeDoc.Sort = "rech_ref_tri asc";
            // ---------------
            fb_Liste_Selectionner_document(_oBaseCliente.UserBaseSettings.Page_Selection[_Id_Page]);
            // ---------------
            Raise_ListeDocuments_Actualisee();
        }
        // --------------------------------------------------------------
        public void Action_Charger_Detail_Document(List<Int32> ai_id_xmldocs)
        {
            // Loads the given ids into `_ds_Xmldoc`; the sharing methods below then work on those
            // rows.
            _oAppXmldoc.Fill_Detail_Documents(_ds_Xmldoc, ai_id_xmldocs);
        }
        // ------------------------
        public Boolean Peut_Etre_Partage()
        {
            // Sharing is refused as soon as one row fails. A row fails when its owner and share
            // level do not allow editing, or when the page is not the opportunities list and the
            // user lacks the CUBE modification right. Example: two rows, both editable, on the
            // contacts page with the CUBE right off gives false. An empty detail table gives true.
            Boolean lb_refus = false;
            // -----------------------
            if (_ds_Xmldoc == null)
            {
                return false;
            }
            // ------------------------
            foreach (dsXmldoc0.crmd_xmldocRow lk_crmd_xmldoc in _ds_Xmldoc.crmd_xmldoc)
            {
                if (_oAppXmldoc.Peut_modifier_document(
                    lk_crmd_xmldoc.id_user_prop,
                    (eNiveauPartageDoc)lk_crmd_xmldoc.niveau_part_enum) == false ||
                    !(_Id_Page == ePage.Opportunites_liste ||
                    _oBag.UserInfo.Modification_CUBE_Autorisee))
                {
                    lb_refus = true;
                    break;
                }
            }
            // ------------------------
            return !lb_refus;
        }
        // ------------------------
        public Boolean Partager(
            eNiveauPartageDoc ae_niveau_partNew,
            List<Tuple<Int16, Int32>> al_part)
        {
            // -----------------------
            dsXmldoc0.crmd_xmldocRow xmldoc = (dsXmldoc0.crmd_xmldocRow)_ds_Xmldoc.crmd_xmldoc.Rows[0];
            // Only the first detail row gets the new level; the detail is then written, reopened
            // and the page flagged for reload. The method returns true even when the write fails,
            // and that failure is shown only in a message box.
            if (xmldoc == null)
                return false;
            xmldoc.niveau_part = ((byte)ae_niveau_partNew);
            _oAppXmldoc.Update_Datatable_Detail_Partage(_ds_Xmldoc, al_part);
            Action_Actualiser_document_detail();
            Action_Ouvrir_Document(xmldoc.id_xmldoc);
            ViewModel_Reafficher();
            return true;
            // -----------------------
        }
        // ------------------------
        public Boolean Partager_plusieurs(eNiveauPartageDoc ae_niveau_partNew,
            List<Tuple<Int16, Int32>> al_part)
        {
            // -----------------------
            Int32 li_ind = 0;
            dsXmldoc0.crmd_xmldocRow lk_crmd_xmldoc = null;
            // Every loaded row gets the same new level before the share lists are updated and the
            // whole list is saved in one call.
            while (li_ind < _ds_Xmldoc.crmd_xmldoc.Count)
            {
                lk_crmd_xmldoc = (dsXmldoc0.crmd_xmldocRow)_ds_Xmldoc.crmd_xmldoc.Rows[li_ind];
                lk_crmd_xmldoc.niveau_part = ((byte)ae_niveau_partNew);
                li_ind += 1;
            }
            // ----
            _oAppXmldoc.Update_Datatable_List_Detail_Partage(_ds_Xmldoc, al_part);
            // ----
            Action_Sauvegarder_document_detail();
            // -----------------------
            if (_ds_Xmldoc.crmd_xmldoc.Rows.Count >= 1)
            {
                // After saving, the first document is reopened and the page is flagged so its list
                // is refreshed.
                Action_Ouvrir_Document(
                    ((dsXmldoc0.crmd_xmldocRow)_ds_Xmldoc.crmd_xmldoc.Rows[0]).id_xmldoc);
                ViewModel_Reafficher();
            }
            return true;
        }
        // --------------------------------------------------------------
        #region Actions sur document courant
        // -----------------
        private void Action_Sauvegarder_document_detail()
        {
            // -----------------
            if (_ds_Xmldoc == null)
            {
                // Unlike the single-document update, this save joins the error text to the server
                // message with a line break.
                return;
            }
            // ------------
            Boolean lb_doc_trouve = _oAppXmldoc.Update_List_Detail_Document(_ds_Xmldoc);
            // ------------
            if (lb_doc_trouve == false)
            {
                string st_message = _oLocal.GetText(
                        Asy.IdRes,
                        "cscDocBase:Mse_Error_AjouterDoc",
                        "Erreur à l'ajout du plan") + "\n" + _oAppXmldoc.ErrorMsg;
                string st_titre = _oLocal.GetText(
                    Asy.IdRes,
                    "cscDocBase:Mse_Error_AjouterDoc_Titre",
                    "Echec d'ajout du plan");
                MessageBox_Show_Error(st_message, st_titre);
            }
            // ------------
        }
        // --------------------------------------------------------------

        private void Action_Actualiser_document_detail()
        {
            // -----------------
            if (_ds_Xmldoc == null)
            {
                // A failed update shows the server error after a space; callers still continue
                // with reopening the document.
                return;
            }
            // ------------
            if (_oAppXmldoc.Update_Detail_Document(_ds_Xmldoc) == false)
            {
                string st_titre = _oLocal.GetText(
                    Asy.IdRes,
                    "cscDocBase:Mse_Error_UpdateDoc_Titre",
                    "Echec de mise à jour du plan");
                string st_message = _oLocal.GetText(
                        Asy.IdRes,
                        "cscDocBase:Mse_Error_UpdateDoc",
                        "Erreur à la mise à jour du plan") + " " +
                        _oAppXmldoc.ErrorMsg;
                MessageBox_Show_Error(st_message, st_titre);
            }
        }
        #endregion
        // --------------------------------------------------------------
    }
}
