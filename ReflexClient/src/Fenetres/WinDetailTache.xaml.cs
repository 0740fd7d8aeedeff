/*
 * The task version of the detail window, built the same way around VM_DetailTache. The constructor
 * creates and initialises the view model, makes it the DataContext, registers the window in
 * DefInstance and clears that reference on close. The Init_* properties forward to view-model
 * members with other names (Societe, Contact, Opport, DateDeb_DateFin) and must be set before
 * Charger, which chooses between creating, copying or opening a task.
 */
using System;
using System.Windows;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Détail d'une tâche : création, lecture, copie ; confirmer, supprimer (anonymiser), réactiver.
    /// </summary>
    public partial class WinDetailTache : WindowBase
    {
        private VM_DetailTache _oVM;

        public WinDetailTache(claBag p_oBag, ClaAppLayer p_oBaseCliente, short p_id_user_agenda)
            : base(p_oBag, p_oBaseCliente)
        {
            InitializeComponent();

            DefInstance = this;
            _oVM = new VM_DetailTache(p_oBag, p_oBaseCliente, p_id_user_agenda);
            _oVM.Initialiser();
            DataContext = _oVM;
            DialogService_Abonner(_oVM);
            Closed += (sender, args) => { if (DefInstance == this) DefInstance = null; };
        }

        /// <summary>La fenêtre de tâche ouverte (une seule à la fois).</summary>
        public static WinDetailTache DefInstance { get; private set; }

        /// <summary>
        /// These properties store nothing themselves: reading or writing one reads or writes the
        /// view model directly.
        /// </summary>
        public claElementSociete Init_societe { get => _oVM.Societe; set => _oVM.Societe = value; }
        public claElement Init_contact { get => _oVM.Contact; set => _oVM.Contact = value; }
        public claElement Init_opport { get => _oVM.Opport; set => _oVM.Opport = value; }
        public Tuple<DateTime, DateTime> Init_dates { get => _oVM.DateDeb_DateFin; set => _oVM.DateDeb_DateFin = value; }

        /// <summary>Charge la tâche demandée (nouvelle, existante ou copie).</summary>
        public bool Charger(ActionRequestEventArgs e)
        {
            switch (e.Action)
            {
                case eActionRequest.Add:
                    return _oVM.NouveauCreer();
                case eActionRequest.Duplicate:
                    return _oVM.CreerCopie(e.Id_Selected);
                // Any action other than Add or Duplicate opens the existing task Id_Selected.
                default:
                    return _oVM.NouveauVisualiser(e.Id_Selected);
            }
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            if (_oVM.Confirmer(false)) Close();
        }

        private void btn_Cancel_Click(object sender, RoutedEventArgs e)
        {
            Close();
        }

        private void btn_Delete_Click(object sender, RoutedEventArgs e)
        {
            // Delete anonymises the task through the view model, and the window closes only if
            // that call returns true.
            if (_oVM.Anonymiser()) Close();
        }

        private void btn_Restore_Click(object sender, RoutedEventArgs e)
        {
            if (_oVM.ReActivate()) Close();
        }
    }
}
