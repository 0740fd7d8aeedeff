/*
 * A window for one appointment that hands all the work to its VM_DetailRdv. The constructor builds
 * and initialises the view model, binds it as the DataContext and records the window in the static
 * DefInstance. Callers set the Init_* values, which pass straight through to the view model, and
 * then call Charger with the requested action. Each button closes the window only when the view
 * model reports success.
 */
using System;
using System.Windows;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Détail d'un rendez-vous : création, lecture, duplication ; enregistrer, supprimer, réactiver.
    /// </summary>
    public partial class WinDetailRdv : WindowBase
    {
        private VM_DetailRdv _oVM;

        public WinDetailRdv(claBag p_oBag, ClaAppLayer p_oBaseCliente, short p_id_user_agenda)
            : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            DefInstance = this;
            _oVM = new VM_DetailRdv(p_oBag, p_oBaseCliente, p_id_user_agenda);
            _oVM.Initialiser();
            DataContext = _oVM;
            DialogService_Abonner(_oVM);
            // DefInstance is cleared only if it still points to this window, so when an older
            // window closes after a newer one has opened, the newer reference is kept.
            Closed += (sender, args) => { if (DefInstance == this) DefInstance = null; };
        }

        /// <summary>La fenêtre de rendez-vous ouverte (une seule à la fois).</summary>
        public static WinDetailRdv DefInstance { get; private set; }

        public claElementSociete Init_societe { get => _oVM.Init_societe; set => _oVM.Init_societe = value; }
        public claElement Init_contact { get => _oVM.Init_contact; set => _oVM.Init_contact = value; }
        public claElement Init_opport { get => _oVM.Init_opport; set => _oVM.Init_opport = value; }
        public Tuple<DateTime, DateTime> Init_dates { get => _oVM.Init_dates; set => _oVM.Init_dates = value; }

        /// <summary>Charge le rendez-vous demandé (nouveau, existant ou copie).</summary>
        public bool Charger(ActionRequestEventArgs e)
        {
            // Add and Duplicate are handled explicitly; every other action, including unexpected
            // ones, opens the existing appointment Id_Selected.
            switch (e.Action)
            {
                case eActionRequest.Add:
                    return _oVM.Action_Nouveau_Rendezvous();
                case eActionRequest.Duplicate:
                    return _oVM.Action_Dupliquer_Rendezvous(e.Id_Selected);
                default:
                    return _oVM.Action_Ouvrir_Rendezvous(e.Id_Selected);
            }
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            // When the save returns false the window stays open with the user's input, so it can
            // be corrected.
            if (_oVM.Saisie_Enregistrer(false)) Close();
        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void btn_Delete_Click(object sender, RoutedEventArgs e)
        {
            if (_oVM.Saisie_Supprimer()) Close();
        }

        private void btn_Restore_Click(object sender, RoutedEventArgs e)
        {
            if (_oVM.Saisie_Reactiver()) Close();
        }
    }
}
