using CalreVo.Kernel;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Base des fenêtres d'administration en liste simple (grille + recherche + boutons) : la table listée,
    /// la recherche phonétique et le filtre de la grille que chaque liste construit.
    /// </summary>
    public abstract class WinListeSimple : WindowBase
    {
        protected claSoundex _oSoundex = new claSoundex();
        protected bool _flag_Afficher_rang;

        protected WinListeSimple(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
        }

        /// <summary>Table listée.</summary>
        public eSchemaTable Id_Table { get; set; }

        /// <summary>Filtre la vue de la grille selon la recherche et les filtres de la liste.</summary>
        protected abstract void Grille_Filtrer_Liste();

        /// <summary>Recherche ou case des annulés modifiée : refiltrer la grille.</summary>
        protected void Filtre_Modifie(object sender, System.EventArgs e)
        {
            if (_Fenetre_est_Initialisee) Grille_Filtrer_Liste();
        }
    }
}
