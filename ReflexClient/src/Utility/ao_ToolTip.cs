/*
 * Drives a single reusable popup bubble that shows details for an opportunity, a professional, a
 * participant or the data of the open form. Start closes the popup and calls the loader for the
 * requested type. The loader builds the panel and header text and sets which actions the shared
 * view shows. Start then stores the type, table, id and favourite flag in a claToolTipData, sets
 * it as the view's DataRow, wires the view's commands and reopens the popup under the sender. The
 * Edit and Favoris commands call Vue_Consult and Action_Favoris, which act only when their
 * parameter is a claToolTipData: the first posts a navigation request on the Main channel, the
 * second a favourite selection on the Favoris channel.
 */
using System;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.Models;
using ReflexClient.Models.CRM;
using ReflexClient.Panels;
using ReflexClient.Views;
using ReflexClient.Fenetres;

namespace ReflexClient.Utility
{
    /// <summary>Action du tooltip</summary>
    class claToolTipAction
    {

        #region Déclarations

        /// <summary>
        /// Its Local provides the localisation used for every header text.
        /// </summary>
        private claBag cBag;
        private ClaAppLayer cAppLayer;
        private ClaLocalisation cLoc;

        /// <summary>
        /// Entity handed only to the form-data panel built in Loaded_Annex_Data.
        /// </summary>
        private modelEntiteBase mEntity_ToolTip;
        /// <summary>
        /// The same popup is reused for every bubble: Start closes it, rebuilds its content and
        /// reopens it.
        /// </summary>
        private System.Windows.Controls.Primitives.Popup cToopTip;
        /// <summary>
        /// View whose title, data, panel, commands and action visibilities are overwritten on each
        /// Start.
        /// </summary>
        private vswToolTip cVue_ToolTip;
        /// <summary>
        /// Window passed to every panel, and in Loaded_Annex_Data its concrete type selects the
        /// header.
        /// </summary>
        private WindowBase cWBase;

        #endregion

        #region Constructeur - Destructeur 

        public claToolTipAction(claBag Br, ClaAppLayer AppLayer, WindowBase AppWBase, modelEntiteBase AppEntity_ToolTip, vswToolTip AppToolTip, System.Windows.Controls.Primitives.Popup AppPopUp)
        {
            cBag = Br;
            // cLoc stays null when no bag is given, and each loader reads it without a check, so
            // Start needs a bag with localisation.
            cLoc = cBag?.Local;

            cWBase = AppWBase;
            cAppLayer = AppLayer;
            mEntity_ToolTip = AppEntity_ToolTip;
            cVue_ToolTip = AppToolTip;
            cToopTip = AppPopUp;
        }        

        #endregion

        #region Template du ToolTip

        /// <summary>Consulter une fiche</summary>
        public void Vue_Consult(object sender)
        {
            // Request that is completed with a schema table before it is sent.
            ActionRequestEventArgs cActionArgs;
            int IdRequest;

            // Any parameter that is not a claToolTipData is ignored, and the popup stays as it is.
            if (sender is claToolTipData AppToolTip)
            {
                IdRequest = AppToolTip.IdRequest;
                // The request starts with the id only; the switch below supplies the table or
                // returns.
                cActionArgs = new ActionRequestEventArgs(eActionRequest.Navigate, IdRequest, "");

                switch (AppToolTip.TypeToolTip)
                {
                    case eTypeToolTip.RDV:
                        cActionArgs.Id_SchemaTable = eSchemaTable.RV;
                        break;
                    case eTypeToolTip.Opportunity:
                        cActionArgs.Id_SchemaTable = eSchemaTable.OP;
                        break;
                    // A contact navigates to the table stored in the data object, for example
                    // IdTable (int)PP and IdRequest 42 opens PP record 42; a zero or negative id
                    // returns without sending or closing.
                    case eTypeToolTip.Contact:
                        if (AppToolTip.IdTable > 0 && IdRequest > 0)
                            cActionArgs.Id_SchemaTable = (eSchemaTable)AppToolTip.IdTable;
                        else
                            return;
                        break;
                    // Professionals, sessions and any other type have no record to open here, so
                    // nothing is sent and the popup stays open.
                    case eTypeToolTip.Professionnel:
                    case eTypeToolTip.Session:
                        return;
                    default:
                        return;
                }

                // The bubble is closed before the navigation message is posted.
                cToopTip.IsOpen = false;
                Messenger.Default.Send(cActionArgs, eMessengerContext.Main);
            }
        }

        /// <summary>Utilisation de Favoris</summary>
        public void Action_Favoris(ref object sender)
        {
            // Id of the record whose favourite state is toggled.
            int IdRequest;

            if (sender is claToolTipData AppToolTip)
            {
                claMessengerSelection cFavoriSelection;
                bool bolAjout = true;

                IdRequest = AppToolTip.IdRequest;
                // The selection starts with no table and id -1, and the switch sets the real table
                // when the type allows it.
                cFavoriSelection = new claMessengerSelection(eSchemaTable.NONE, -1);

                switch (AppToolTip.TypeToolTip)
                {
                    case eTypeToolTip.RDV:
                        cFavoriSelection.Id_Table = eSchemaTable.RV;
                        break;
                    case eTypeToolTip.Opportunity:
                        cFavoriSelection.Id_Table = eSchemaTable.OP;
                        break;
                    case eTypeToolTip.Contact:
                        // Only a contact stored with table PP can be a favourite; for any other
                        // table the message is still sent, but with table NONE and no item.
                        if ((eSchemaTable)AppToolTip.IdTable == eSchemaTable.PP)
                            cFavoriSelection.Id_Table = eSchemaTable.PP;
                        else
                            bolAjout = false;

                        break;
                    case eTypeToolTip.Professionnel:
                    case eTypeToolTip.Session:
                        // Professionals, sessions and other types return before any message is
                        // sent or the flag is flipped.
                        return;

                    default:
                        return;
                }
                if (bolAjout)
                {
                    // Checked asks for the opposite of the current state, so a record that is not
                    // yet a favourite is sent with Checked true.
                    cFavoriSelection.Checked = !AppToolTip.EstFavoris;
                    cFavoriSelection.ItemList.Add(IdRequest, "", false);
                }
                Messenger.Default.Send(cFavoriSelection, eMessengerContext.Favoris);
                // The local flag is flipped right after the send and is not read back, so the next
                // click toggles it again.
                AppToolTip.EstFavoris = !AppToolTip.EstFavoris;
            }
        }

        #endregion

        #region Affichage du ToolTip

        /// <summary>
        /// Ouvre la bulle d'information sur p_Sender : le panneau du type demandé (opportunité,
        /// professionnel, participant ou données de la fiche ouverte), son titre et ses actions.
        /// </summary>
        /// <param name="p_Type">Type de bulle</param>
        /// <param name="p_Sender">Contrôle sous lequel la bulle s'ouvre</param>
        /// <param name="p_IdTable">Table de l'élément (participants, professionnels), -1 sinon</param>
        /// <param name="p_IdRequest">Identifiant de l'élément</param>
        /// <param name="p_Model">Modèle de l'élément (professionnel : sa pièce jointe)</param>
        /// <param name="p_cmdAction">Commande d'ouverture (professionnel)</param>
        /// <param name="p_cmdDelAction">Commande de suppression (professionnel)</param>
        /// <param name="p_Contexte">Texte des données de la fiche</param>
        /// <param name="p_Accroche">Accroche des données de la fiche</param>
        public void Start(eTypeToolTip p_Type, System.Windows.FrameworkElement p_Sender, int p_IdTable, int p_IdRequest, object p_Model, ICommand p_cmdAction, ICommand p_cmdDelAction, string p_Contexte, string p_Accroche)
        {
            // Default that only matters if no loader sets it; each loader called here assigns it,
            // or the method returns first.
            eSchemaTable eSchTabRequest = eSchemaTable.Aucun;
            ToolTipRequestEventArgs cToolTipRequestArgs;
            bool bolIsFavoris = false;
            string strTooltipHeader;
            PanelBase Pan_CtrlLoaded;
            bool bolLoaded;

            // Without a popup or a view there is nothing to show, so the call does nothing.
            if (cToopTip == null || cVue_ToolTip == null) return;

            // Any bubble already open is closed first, so a failed load below leaves nothing on
            // screen.
            cToopTip.IsOpen = false;

            // Contact and Personne share the participant loader, and Info_Agenda and Date share
            // the form-data loader; any other type returns with the popup closed.
            switch (p_Type)
            {
                case eTypeToolTip.Opportunity:
                    bolLoaded = Loaded_Opport(p_IdRequest, out eSchTabRequest, out cToolTipRequestArgs, out bolIsFavoris, out strTooltipHeader, out Pan_CtrlLoaded);
                    break;
                case eTypeToolTip.Professionnel:
                    bolLoaded = Loaded_Professionnel(p_IdRequest, p_IdTable, p_Model, p_cmdAction, p_cmdDelAction, out eSchTabRequest, out cToolTipRequestArgs, out bolIsFavoris, out strTooltipHeader, out Pan_CtrlLoaded);
                    break;
                case eTypeToolTip.Contact:
                case eTypeToolTip.Personne:
                    bolLoaded = Loaded_Participant(p_IdRequest, p_IdTable, out eSchTabRequest, out cToolTipRequestArgs, out bolIsFavoris, out strTooltipHeader, out Pan_CtrlLoaded);
                    break;
                case eTypeToolTip.Info_Agenda:
                case eTypeToolTip.Date:
                    bolLoaded = Loaded_Annex_Data(p_Contexte, p_Accroche, out strTooltipHeader, out Pan_CtrlLoaded);
                    break;
                default:
                    return;
            }

            // A loader that rejects its input returns false with a null panel, and the popup then
            // stays closed.
            if (!bolLoaded || Pan_CtrlLoaded == null) return;

            // IdTable takes the caller's table when it is positive, otherwise the loader's schema;
            // an opportunity opened with p_IdTable -1 stores (int)OP, while a participant opened
            // with (int)PP keeps PP.
            claToolTipData AppToolTipData = new claToolTipData()
            {
                TypeToolTip = p_Type,
                IdTable = (p_IdTable > 0) ? p_IdTable : (int)eSchTabRequest,
                IdRequest = p_IdRequest,
                EstFavoris = bolIsFavoris
            };

            cVue_ToolTip.Title = strTooltipHeader;
            cVue_ToolTip.DataRow = AppToolTipData;
            cVue_ToolTip.MainPanel = Pan_CtrlLoaded;
            // All three commands are rebuilt on every Start and call back into this instance, so
            // they act on this popup.
            cVue_ToolTip.CloseCommand = new RelayCommand(o => cToopTip.IsOpen = false);
            cVue_ToolTip.EditCommand = new RelayCommand(o => Vue_Consult(o));
            cVue_ToolTip.FavorisCommand = new RelayCommand(o => Action_Favoris(ref o));

            // The popup opens directly below the control that asked for it.
            cToopTip.PlacementTarget = p_Sender;
            cToopTip.Placement = PlacementMode.Bottom;
            cToopTip.IsOpen = true;
        }

        #endregion

        #region Chargement des paramètres du ToolTip

        /// <summary>Chargement des PopUp des opportunity</summary>
        /// <returns>Renvoi True, si le chargement se passe correctement</returns>
        bool Loaded_Opport(int IdRequest, out eSchemaTable eSchTabRequest, out ToolTipRequestEventArgs cToolTipRequestArgs, out bool bolIsFavoris, out string strTooltipHeader, out PanelBase Pan_CtrlLoaded)
        {
            // An opportunity always uses table OP, so the caller's table is not needed here.
            eSchTabRequest = eSchemaTable.OP;

            cToolTipRequestArgs = new ToolTipRequestEventArgs(eActionRequest.DisplayToolTip, eSchTabRequest, IdRequest);
            panToolTipOpport Pan_ToolTipOpporturnity = new panToolTipOpport(cWBase, cAppLayer, cToolTipRequestArgs);

            // The favourite state is read from the panel once it has been built from the request.
            bolIsFavoris = Pan_ToolTipOpporturnity.OpportEstFavoris;
            Pan_CtrlLoaded = Pan_ToolTipOpporturnity;
            // The third argument is the text returned when the resource key has no entry.
            strTooltipHeader = cLoc.GetText(Asy.IdRes, "TIP_OPPORT_HEAD", "Consulter la fiche de l'opportunité ");

            // Opportunities can be opened and marked as favourites, but not deleted.
            cVue_ToolTip.DeleteActionVisible = false;
            cVue_ToolTip.FavorisActionVisible = true;
            cVue_ToolTip.EditActionVisible = true;

            // This loader has no failure path and always returns true.
            return true;
        }

        /// <summary>Chargement des PopUp des professionnels</summary>
        /// <returns>Renvoi True, si le chargement se passe correctement</returns>
        bool Loaded_Professionnel(int IdRequest, int Id_SchTable, object sender, ICommand aICommand, ICommand cmdDelAction, out eSchemaTable eSchTabRequest, out ToolTipRequestEventArgs cToolTipRequestArgs, out bool bolIsFavoris, out string strTooltipHeader, out PanelBase Pan_CtrlLoaded)
        {
            // Every out value gets a default first, so a rejected call still leaves all of them
            // assigned.
            eSchTabRequest = eSchemaTable.PJ;
            cToolTipRequestArgs = null;
            bolIsFavoris = false;
            strTooltipHeader = string.Empty;
            Pan_CtrlLoaded = null;

            // The bubble is shown only with positive table and id, a modelPJ model and both
            // commands; otherwise the method returns false.
            if (Id_SchTable > 0 && IdRequest > 0 && sender != null && (sender is modelPJ) && aICommand != null && cmdDelAction != null)
            {
                modelPJ cNewModel_Prof = (modelPJ)sender;

                // The request uses the caller's table rather than PJ, and since that table is
                // positive Start stores it in IdTable.
                cToolTipRequestArgs = new ToolTipRequestEventArgs(eActionRequest.DisplayToolTip, (eSchemaTable)Id_SchTable, IdRequest);
                panToolTipPJ Pan_ToolTipPJ = new panToolTipPJ(cWBase, cAppLayer, cToolTipRequestArgs, (eSchemaTable)Id_SchTable);
                
                Pan_CtrlLoaded = Pan_ToolTipPJ;
                strTooltipHeader = cLoc.GetText(Asy.IdRes, "TIP_PJ_HEAD", "Consulter la fiche du professionnel");

                // The open command is attached only when the model allows consultation.
                if (cNewModel_Prof.Est_Consultable)
                    Pan_ToolTipPJ.OpenPJCommand = aICommand;

                // The delete action is shown and wired only when the model allows deletion.
                if (cNewModel_Prof.Est_Supprimable)
                {
                    cVue_ToolTip.DeleteActionVisible = cNewModel_Prof.Est_Supprimable;
                    cVue_ToolTip.DeleteCommand = cmdDelAction;
                }
                // Professionals have no edit or favourite action in the bubble.
                cVue_ToolTip.EditActionVisible = false;
                cVue_ToolTip.FavorisActionVisible = false;

                return true;
            }
            
            return false;
        }

        /// <summary>Chargement des PopUp des participants</summary>
        /// <returns>Renvoi True, si le chargement se passe correctement</returns>
        bool Loaded_Participant(int IdRequest, int Id_SchTable, out eSchemaTable eSchTabRequest, out ToolTipRequestEventArgs cToolTipRequestArgs, out bool bolIsFavoris, out string strTooltipHeader, out PanelBase Pan_CtrlLoaded)
        {
            // CT is only a default; with positive ids it becomes the caller's table.
            eSchTabRequest = eSchemaTable.CT;
            cToolTipRequestArgs = null;
            bolIsFavoris = false;
            strTooltipHeader = string.Empty;
            Pan_CtrlLoaded = null;
            bool bolIs_CTouPP = false;

            if (Id_SchTable > 0 && IdRequest > 0)
            {
                eSchTabRequest = (eSchemaTable)Id_SchTable;

                // Only tables PT and PP produce a bubble; any other table returns false.
                if (eSchTabRequest == eSchemaTable.PT || eSchTabRequest == eSchemaTable.PP)
                {
                    // The flag is true only for PP.
                    bolIs_CTouPP = (eSchTabRequest == eSchemaTable.PP);

                    cToolTipRequestArgs = new ToolTipRequestEventArgs(eActionRequest.DisplayToolTip, eSchTabRequest, IdRequest);
                    panToolTipParticip Pan_ToolTipPart = new panToolTipParticip(cWBase, cAppLayer, cToolTipRequestArgs);
                    // The favourite state comes from the panel after it has loaded the
                    // participant.
                    bolIsFavoris = Pan_ToolTipPart.ParticipEstFavoris;

                    Pan_CtrlLoaded = Pan_ToolTipPart;

                    // A PP participant gets the consult header with edit and favourite actions; a
                    // PT participant gets a read-only header with neither.
                    if (bolIs_CTouPP)
                    {
                        strTooltipHeader = cLoc.GetText(Asy.IdRes, "TIP_PART_HEAD", "Consulter la fiche du participant");
                        cVue_ToolTip.EditActionVisible = true;
                        cVue_ToolTip.FavorisActionVisible = true;
                    }
                    else
                    {
                        strTooltipHeader = cLoc.GetText(Asy.IdRes, "TIP_PDG_PSY", "Le Président-Directeur/Psychologue participant");
                        cVue_ToolTip.EditActionVisible = false;
                        cVue_ToolTip.FavorisActionVisible = false;
                    }
                    // Participants never show the delete action.
                    cVue_ToolTip.DeleteActionVisible = false;

                    return true;
                }
            }
            
            return false;
        }

        /// <summary>Chargement des données d'un rendez-vous, d'une tâche ou d'une annonce</summary>
        /// <returns>Renvoi True, si le chargement se passe correctement</returns>
        bool Loaded_Annex_Data(string strContexte, string strAccroche, out string strTooltipHeader, out PanelBase Pan_CtrlLoaded)
        {
            strTooltipHeader = string.Empty;
            Pan_CtrlLoaded = null;
            // The header depends on the concrete window type, checked in order: appointment, task,
            // absence, then announcement. The first match wins.
            if ((cWBase as WinDetailRdv) != null)
            {
                //Popup du formulaire des rendez-vous
                strTooltipHeader = cLoc.GetText(Asy.IdRes, "TT_Rdv_Head", "Données du rendez-vous");
            }
            else if ((cWBase as WinDetailTache) != null)
            {
                //Popup du formulaire des tâches
                strTooltipHeader = cLoc.GetText(Asy.IdRes, "TT_Tache_Head", "Données de la tâche");
            }
            else if ((cWBase as WinDetailAbsence) != null)
            {
                //Popup du formulaire des absences
                strTooltipHeader = cLoc.GetText(Asy.IdRes, "TT_Abs_Head", "Données du congés");
            }
            else if ((cWBase as WinDetailAnnonce) != null)
            {
                //Popup du formulaire des annonces
                strTooltipHeader = cLoc.GetText(Asy.IdRes, "TT_Annonce_Head", "Données de l'annonce");
            }
            else
            {
                // Any other window leaves the title empty, but the panel is still built.
                strTooltipHeader = string.Empty;
            }

            // The panel receives the stored entity together with the caller's context and hook
            // texts.
            panToolTipAPropos Pan_ToolTipAbs = new panToolTipAPropos(cWBase, cAppLayer, mEntity_ToolTip, strContexte, strAccroche);
            cVue_ToolTip.DeleteActionVisible = false;
            cVue_ToolTip.EditActionVisible = false;
            cVue_ToolTip.FavorisActionVisible = false;
            Pan_CtrlLoaded = Pan_ToolTipAbs;

            // This loader always returns true, so Start shows the bubble whenever it gets a panel.
            return true;
        }


        #endregion


    }
    /// <summary>Regroupement des données du ToolTip</summary>
    class claToolTipData
    {
        /// <summary>
        /// Type of bubble, used by Vue_Consult and Action_Favoris to choose the schema table.
        /// </summary>
        public eTypeToolTip TypeToolTip { get; set; }
        /// <summary>
        /// Schema table as an int; it is cast back to eSchemaTable for contacts.
        /// </summary>
        public int IdTable { get; set; }
        public int IdRequest { get; set; }
        /// <summary>
        /// Set by Start from the loader and flipped by Action_Favoris after each send.
        /// </summary>
        public bool EstFavoris { get; set; }
    }

}
