using System.Windows;
using System.Windows.Controls;

using ReflexClient.Fenetres;
using ReflexClient.Panels;

using WebModuleParameters = ReflexClient.Asy.WebResParametersDico;

namespace ReflexClient.Views
{
    /// <summary>
    /// Classe correspondante à la vue liste des rendez-vous
    /// </summary>
    public class viewListeRdv : viewListeDonnees
    {
        /// <summary>
        /// Surcharge pour le chargement de la vue des rendez-vous
        /// </summary>
        protected override void Controle_Initialiser_Heritage()
        {
            pan_ListeStandard.btn_Favori_est_visible = false;
            //Les RDV ne sont pas associés au favoris
            chk_favoris.Visibility = Visibility.Collapsed;
            //Filtre de la case à cocher des RDV
            chk_filtre1.Content = _oLocal.GetText(Asy.IdRes, WebModuleParameters.Get("WDMWGZB")/*FILTER_RDV_DANS_DOSSIER_12584517968*/, WebModuleParameters.Get("ZBMWFFB")/*VALUE_RDV_DANS_DOSSIER*/);
            //Filtre de la case à cocher à Mes sociétés
            fa_Initialiser_filtre_Mes_societes(chk_filtre2, _oLocal.GetText(Asy.IdRes, WebModuleParameters.Get("ZBMWSUD")/*FILTER_RDV_MES_SOCIETES_123252223*/, WebModuleParameters.Get("ZBLUWSA")/*VALUE_RDV_MES_SOCIETES*/), false);
        }
    }

    /// <summary>
    /// Classe correspondante à la vue liste des taches
    /// </summary>
    public class viewListeTaches : viewListeDonnees
    {
        /// <summary>
        /// Surcharge pour le chargement de la vue des taches
        /// </summary>
        protected override void Controle_Initialiser_Heritage()
        {
            pan_ListeStandard.btn_Favori_est_visible = false;
            //Les taches ne sont pas associées au favoris
            chk_favoris.Visibility = Visibility.Collapsed;
            //Filtre de la case à cocher des taches
            chk_filtre1.Content = _oLocal.GetText(Asy.IdRes, WebModuleParameters.Get("ZBMWLPA")/*FILTER_TACHE_DANS_DOSSIER_123429238*/, WebModuleParameters.Get("ZBMWLSA")/*VALUE_TACHE_DANS_DOSSIER*/);
            //Filtre de la case à cocher à Mes sociétés
            fa_Initialiser_filtre_Mes_societes(chk_filtre2, _oLocal.GetText(Asy.IdRes, WebModuleParameters.Get("WBMWAZB")/*FILTER_TACHE_MES_SOCIETES_134590000*/, WebModuleParameters.Get("ZBMWSAA")/*VALUE_TACHE_MES_SOCIETES*/), false);
        }
    }

    /// <summary>
    /// Classe correspondante à la vue liste des absences
    /// </summary>
    public class viewListeAbsences : viewListeDonnees
    {
    }

    /// <summary>
    /// Classe correspondante à la vue liste des annonces
    /// </summary>
    public class viewListeAnnonces : viewListeDonnees
    {
        /// <summary>
        /// Surcharge pour le chargement de la vue des annonces
        /// </summary>
        protected override void Controle_Initialiser_Heritage()
        {
            pan_ListeStandard.btn_Favori_est_visible = false;
            //Les annonces ne sont pas associées au favoris
            chk_favoris.Visibility = Visibility.Collapsed;
            //Filtre de la case à cocher des annonces
            chk_filtre1.Content = _oLocal.GetText(Asy.IdRes, WebModuleParameters.Get("ZBMWWQB")/*FILTER_ANNONCE_POUR_SOCIETES_123252227*/, WebModuleParameters.Get("ZBMWWFB")/*VALUE_ANNONCE_POUR_SOCIETES*/);
            //Pas de filtre pour les annonces, on rend la case à cocher à Mes sociétés invisible
            chk_filtre2.Visibility = Visibility.Collapsed;
        }
    }
}
