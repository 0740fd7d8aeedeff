/*
 * Abstract base for the WPF user-control panels: each Initialiser overload stores the shared
 * context (bag, localisation, application layer and parent view) in protected fields, and derived
 * panels must implement Localiser and Charger. Localiser reads _oLocal, so an Initialiser overload
 * has to run first. ParentWindow finds the hosting WindowBase through the visual tree and caches
 * it. DialogService and DialogService_Abonner pass through that window, so they only work once the
 * panel is inside a WindowBase.
 */
using System.Windows;
using System.Windows.Controls;
using ReflexClient.Common;
using ReflexClient.Classes;
using ReflexClient.Views;
using ReflexClient.AppLayer;
using CalreVo.Kernel;
using ReflexClient.Fenetres;
using ReflexClient.Controles;
using Control = System.Windows.Controls.UserControl;
using Cursors = System.Windows.Input.Cursors;
using ReflexClient.ViewModels;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Base pour tous les user controls (panels)
    /// </summary>
    public abstract class PanelBase : Control
    {
        #region Variables privées

        /// <summary>
        /// Every Initialiser overload sets _oBag and _oLocal together, and _oLocal is always taken
        /// from that same bag's Local.
        /// </summary>
        protected Common.claBag _oBag;
        protected ClaLocalisation _oLocal;
        protected ClaAppLayer _oBaseCliente;
        protected viewBase _ParentView;
        /// <summary>
        /// Nothing here sets this flag to true; the derived panels set it after calling
        /// base.Initialiser.
        /// </summary>
        protected bool _Panel_est_Initialise = false;
        /// <summary>
        /// Cache behind ParentWindow, filled either by the first successful lookup or by the
        /// setter.
        /// </summary>
        private WindowBase _ParentFenetreBase;
        /// <summary>
        /// Only the overload without a view clears this message.
        /// </summary>
        protected string _ErrorMsg = string.Empty;

        // Clés des textes des bulles d'information ; leur texte n'est pas dans les sources, la clé en
        // tient lieu. L'écran de la police des bulles ne donne pas de texte.
        protected const string CST_ID_SCREEN__POLICE_POPUP = "";
        protected const string CST_ID_RES__CREE_PAR = "CST_ID_RES__CREE_PAR";
        protected const string CST_ID_RES__MODIF_PAR = "CST_ID_RES__MODIF_PAR";
        protected const string CST_ID_RES__SITE_RATTACHE_SINGULIER = "CST_ID_RES__SITE_RATTACHE_SINGULIER";
        protected const string CST_ID_RES__SITE_RATTACHE_PLURIEL = "CST_ID_RES__SITE_RATTACHE_PLURIEL";
        protected const string CST_ID_RES__SALARIE_RATTACHE_SINGULIER = "CST_ID_RES__SALARIE_RATTACHE_SINGULIER";
        protected const string CST_ID_RES__SALARIE_RATTACHE_PLURIEL = "CST_ID_RES__SALARIE_RATTACHE_PLURIEL";
        #endregion

        public PanelBase()
        {

        }

        #region Méthodes virtuelles
        /// <summary>
        /// The bag comes from ParentWindow, so the panel must already sit in a WindowBase or have
        /// ParentWindow assigned; otherwise ParentWindow is null and reading Bag throws a
        /// NullReferenceException.
        /// </summary>
        public virtual void Initialiser(ClaAppLayer p_oBaseCliente = null)
        {
            _ParentView = null;
            _oBaseCliente = p_oBaseCliente;
            _oBag = ParentWindow.Bag;
            _oLocal = ParentWindow.Bag.Local;
            _ErrorMsg = string.Empty;
        }
        /// <summary>
        /// The bag comes from the view here, so p_ParentView must not be null; the error message is
        /// left as it was.
        /// </summary>
        public virtual void Initialiser(viewBase p_ParentView, ClaAppLayer p_oBaseCliente)
        {
            _ParentView = p_ParentView;
            _oBaseCliente = p_oBaseCliente;
            _oBag = p_ParentView.Bag;
            _oLocal = p_ParentView.Bag.Local;
        }
        /// <summary>
        /// _oBaseCliente keeps whatever an earlier call stored, or null if none did.
        /// </summary>
        public virtual void Initialiser(viewBase p_ParentView)
        {
            _ParentView = p_ParentView;
            _oBag = p_ParentView.Bag;
            _oLocal = p_ParentView.Bag.Local;
        }
        /// <summary>
        /// devrait etre implanter
        /// </summary>
        public abstract void Localiser();
        /// <summary>
        /// devrait etre implanter
        /// </summary>
        public abstract void Charger();
        #endregion

        #region Propriétés

        /// <summary>
        /// renvoi la fenêtre mère cad Window ou WindowBase
        /// </summary>
        public WindowBase ParentWindow
        {
            // The 'as' cast gives null when the host is not a WindowBase or the panel has no
            // window yet; a null result is not cached, so the lookup runs again on the next get.
            get
            {
                if (_ParentFenetreBase == null)
                    _ParentFenetreBase = System.Windows.Window.GetWindow(this) as WindowBase;
                return _ParentFenetreBase;
            }

            // Assigning a window here skips the visual-tree lookup altogether.
            set { _ParentFenetreBase = value; }
        }

        /// <summary>
        /// renvoi le service dialogue de fenêtre mère
        /// </summary>
        public claRfxDialogService DialogService
        {
            // Gives null when no parent window is found.
            get
            {
                if (ParentWindow != null)
                    return ParentWindow.DialogService;
                return null;
            }

            // When no parent window is found, the assignment is silently dropped.
            set { if (ParentWindow != null) ParentWindow.DialogService = value; }
        }

        public string ErrorMsg { get => _ErrorMsg; }

        #endregion
        #region Méthodes de service

        /// <summary>
        /// Needs a parent window whose dialog service is set, or reading its handlers throws; each
        /// call adds the handlers again, so subscribing twice shows each request twice.
        /// </summary>
        public void DialogService_Abonner(ViewModelBase p_ViewModel)
        {
            p_ViewModel.MessageBoxRequest += DialogService.ev_MessageBoxRequest;
            p_ViewModel.InputBoxRequest += DialogService.ev_InputBoxRequest;
        }
        #endregion
    }
}
