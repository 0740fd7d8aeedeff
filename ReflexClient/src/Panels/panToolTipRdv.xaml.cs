/*
 * Builds a tooltip panel that shows the details of one appointment. Each constructor sets up the
 * XAML controls and base panel state, then creates a VM_DetailRdv for the parent id in the request
 * and makes it the DataContext. It then fills the fixed labels and asks the view model to show the
 * selected item. Finally, Charger formats the title, participant count and reply label from the
 * view model's Model.
 */
using System;


using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Markup;

using ReflexClient.ViewModels;
using ReflexClient.Common;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Logique d'interaction pour panToolTipRdv.xaml
    /// </summary>
    public partial class panToolTipRdv : PanelBase, IComponentConnector
    {
        //*******************************
        // Vue au format MVVM
        //*******************************
        private ViewModels.VM_DetailRdv _oViewModel;

        //*******************************
        // Constructeurs
        //*******************************
        public panToolTipRdv(Views.viewBase p_viewBase, AppLayer.ClaAppLayer p_baseCliente
            , Common.ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();

            //*******************************
            // Fonction exigée par l'interface
            //*******************************

            Initialiser(p_viewBase, p_baseCliente);

            //*******************************
            // Méthode propres à la classe
            //*******************************
            Traiter_Evt_ToolTip_Request(p_baseCliente, p_args);
        }

        /// <summary>
        /// Variant without a parent view. It calls the Initialiser overload that takes only the
        /// client layer, then runs the same tooltip processing as the first constructor.
        /// </summary>
        public panToolTipRdv(AppLayer.ClaAppLayer p_baseCliente
            , Common.ToolTipRequestEventArgs p_args)
        {
            InitializeComponent();

            //*******************************
            // Fonction exigée par l'interface
            //*******************************

            Initialiser(p_baseCliente);

            //*******************************
            // Méthode propres à la classe
            //*******************************

            Traiter_Evt_ToolTip_Request(p_baseCliente, p_args);
        }

        /// <summary>
        /// The order of steps matters. The view model must exist and be initialised before it
        /// becomes the DataContext. Charger must run after Action_Afficher_ToolTip, because it
        /// reads Model fields that the display call is expected to have filled.
        /// </summary>
        private void Traiter_Evt_ToolTip_Request(AppLayer.ClaAppLayer p_baseCliente
            , Common.ToolTipRequestEventArgs p_args)
        {
            // Id_Parent is narrowed to Int16 before it is handed to the view model constructor.
            Int16 l_Id_Parent = (Int16)p_args.Id_Parent;

            //*******************************
            // Instancier ViewModel
            //*******************************
            _oViewModel = new ViewModels.VM_DetailRdv(_oBag, p_baseCliente, l_Id_Parent);

            //*******************************
            // Initialiser ViewModel
            //*******************************
            _oViewModel.Initialiser();

            //*******************************
            // Mettre à jour DataContext
            //*******************************
            this.DataContext = _oViewModel;

            //*******************************
            // Méthode traduisant interface
            //*******************************
            Localiser();

            // The flag is cleared before Action_Afficher_ToolTip so that this call runs with
            // participant loading for the user's agenda turned off.
            _oViewModel.Charger_Participant_User_Agenda = false;
            _oViewModel.Action_Afficher_ToolTip(p_args.Id_Selected);

            // Styling and participant text depend on the loaded Model, so they come last.
            Charger();
        }

        //*******************************
        // Méthodes héritées exigées
        //*******************************
        public override void Initialiser(Views.viewBase p_ParentView)
        {
            base.Initialiser(p_ParentView);

            // Marks the panel as initialised once the base initialisation has returned.
            _Panel_est_Initialise = true;
        }

        //*******************************
        // Méthodes traduisant l'interface
        //*******************************
        public override void Localiser()
        {
            // Labels are filled from the localisation service by resource id, and a trailing " :"
            // is added to each.
            txt_lib_organise_par.Text = _oLocal.GetText(Asy.IdRes, "62832", "59529") + " :";
            txt_lib_invitation_recue.Text = _oLocal.GetText(Asy.IdRes, "58692", "63283") + " :";
        }

        //*******************************
        // Méthode spécifique
        //*******************************
        public override void Charger()
        {
            //*******************************
            // Charger DataContext
            //*******************************
            if (string.IsNullOrEmpty(_oViewModel.Model.lib_Societe))
            {
                // Only one line is emphasised. With no company name (null or empty), the
                // appointment title gets bold 14pt; otherwise the company name does.
                txt_titre_rdv.FontWeight = FontWeights.Bold;
                txt_titre_rdv.FontSize = 14;
            }
            else
            {
                txt_lib_societe.FontSize = 14;
                txt_lib_societe.FontWeight = FontWeights.Bold;
            }

            //************************************
            // Afficher icone et message participant(s)
            //************************************

            if (_oViewModel.Model.List_Particip.Count > 0)
            {
                // The count chooses between singular and plural text. For example, 3 participants
                // on a non-invitation gives "3 " + the lowercased plural text + ".".
                Int32 l_nb_partic = _oViewModel.Model.List_Particip.Count;
                // Invitations use a different pair of texts from appointments the user organises.
                if (_oViewModel.Model.Est_Invitation == false)
                {
                    if (l_nb_partic > 1)
                    {
                        txt_nb_partic.Text = l_nb_partic.ToString() + " " + _oLocal.GetText(Asy.IdRes, "61799", "61345").ToLower() + ".";
                    }
                    else
                    {
                        txt_nb_partic.Text = l_nb_partic.ToString() + " " + _oLocal.GetText(Asy.IdRes, "62062", "61374") + ".";
                    }
                }
                else
                {
                    if (l_nb_partic > 1)
                    {
                        txt_nb_partic.Text = l_nb_partic.ToString() + " " + _oLocal.GetText(Asy.IdRes, "62847", "62080") + ".";
                    }
                    else
                    {
                        txt_nb_partic.Text = l_nb_partic.ToString() + " " + _oLocal.GetText(Asy.IdRes, "61947", "57868") + ".";
                    }
                }

                // The participant icon and block appear only when the list has at least one entry;
                // otherwise both are collapsed and take no layout space.
                icon_partic.Visibility = Visibility.Visible;
                stkpan_partic.Visibility = Visibility.Visible;
            }
            else
            {
                icon_partic.Visibility = Visibility.Collapsed;
                stkpan_partic.Visibility = Visibility.Collapsed;
            }
            
            //************************************
            // Afficher réponse participant
            //************************************
            if (_oBag.UserInfo.Id_User == _oViewModel.Model.Id_user_agenda)
            {
                // The reply label reads differently when the logged-in user owns the agenda being
                // shown than when they are viewing someone else's agenda.
                txt_lib_reponse_user.Text = _oLocal.GetText(Asy.IdRes, "59234", "61473") + " :";
            }
            else
            {
                txt_lib_reponse_user.Text = _oLocal.GetText(Asy.IdRes, "25144", "59247") + " :";
            }            
        }
    }
}
