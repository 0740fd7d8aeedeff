using ReflexClient.Common;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.Models;
using System.Windows;
using ReflexClient.AppLayer;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// Classe représentant un sous modèle de vue
    /// </summary>
    public abstract class SubViewModelBase : ObservableObject
    {
        /// <summary>
        /// Sac de variables globales d'utilisation
        /// </summary>
        protected claBag _oBag;

        /// <summary>
        /// Référence à la classe portant les termes pour action localisées
        /// </summary>
        protected ClaLocalisation _oLocal;
        
        protected ClaAppLayer _oBaseCliente;

        /// <summary>
        /// Indique si la vue subordonnée est active
        /// </summary>
        protected bool _Vue_est_active = false;

        /// <summary>
        /// Constructeur
        /// </summary>
        /// <param name="p_oBag">Sac de variables globales d'utilisation</param>
        public SubViewModelBase(claBag p_oBag, ClaAppLayer p_oBaseCliente = null)
        {
            _oBag = p_oBag;
            _oLocal = p_oBag != null ? p_oBag.Local : null;
            _oBaseCliente = p_oBaseCliente;
        }

        public claBag Bag
        {
            get { return _oBag; }
            set { _oBag = value; }
        }

        public ClaAppLayer BaseCliente
        {
            get { return _oBaseCliente; }
            set { _oBaseCliente = value; }
        }

        public bool Vue_est_active
        {
            get { return _Vue_est_active; }
        }

        public void Activer_vue()
        {
            _Vue_est_active = true;
        }

        /// <summary>
        /// Indique que la vue subordonnée n'est plus active
        /// </summary>
        public virtual void Terminer()
        {
            _Vue_est_active = false;
        }
    }
}
