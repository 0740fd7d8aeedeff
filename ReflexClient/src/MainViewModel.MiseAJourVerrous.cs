using System;
using System.Windows;
using CalreVo.Kernel;
using ReflexClient.Classes;
using ReflexClient.Fenetres;
using ReflexClient.Common;

namespace ReflexClient
 {
    /// <summary>
    /// Représente le ViewModel principal.
    /// </summary>
    public partial class MainViewModel : ReflexClient.ViewModels.ViewModelBase
    {
        #region Mise à jour...

        public void Application_Verifier_Maj_App_RFX_Effectuee(WindowBase p_winParent=null)
        {
            int          l_NumVersionActuelle =0;
            int          l_NumVersionAvant;
            string       l_VersionAvantMaj;
            bool         l_MajEffectuee=false;

            switch (0)
            {
                default:

                l_VersionAvantMaj = _oBaseCliente.Registry_Version_App_Avant_Maj;

               // premier run de l'app entière
               if (string.IsNullOrEmpty( l_VersionAvantMaj ))
               {
                   l_MajEffectuee = true;
                   break;
               }

               l_NumVersionAvant = F_Versionner( l_VersionAvantMaj );
               l_NumVersionActuelle = F_Versionner(claGlobalInfo.Version_Produit);

               // on a des pbs de calcul de la version : on ne fait rien
               if ((l_NumVersionActuelle == -1) || (l_NumVersionAvant == -1))
                   break;

               // ok, la version d'avant est plus ancienne : c'est clair que l'utilisateur vient de mettre à jour
               if (l_NumVersionActuelle > l_NumVersionAvant)
               {
                   l_MajEffectuee = true;
                   break;
               }
               break;
            }
               
            // si la version utilisateur est plus ancienne c'est qu'on n'a pas besoin de rafraichir
            if (l_MajEffectuee == false) goto FIN;

            // on sauvegarde la version de l'application auquel correspond le cache utilisateur
            _oBaseCliente.SauvegarderDerniereVersionApp();

            // on affiche une petite notif de bon fonctionnement : informe l'user qu'il a fait une opération réussie
            AfficherNotificationMajEffectuee( p_winParent );

        FIN:;
            
        }

        private void AfficherNotificationMajEffectuee(WindowBase p_winParent = null)
        {        
            this.Toaster_Send_Success(_oLocal.GetText( Asy.IdRes, "Main.Recharger.MesgTitre", "{0} a effectué la mise à jour" , "ReflexClient"), "");
            Fenetres.WinMajPlusInfos wPlus = new Fenetres.WinMajPlusInfos(_oBag, _oBaseCliente);
            wPlus.f_Afficher( false, p_winParent );
        }

        /// <summary>
        /// Retourne les chiffres d'une version String sous format Int32 - plus pratique pour comparer
        /// </summary>
        /// <param name="p_version"></param>
        /// <returns></returns>
        private int F_Versionner(string p_version)
        {
            int          l_NumVersion = -1, l_Erreur=0;
            string[]     l_Parties;

            if (!string.IsNullOrEmpty(p_version)) l_Parties = p_version.Split('.');
            else goto FIN;

            // version X.X.X.X
            if ((l_Parties!=null) && (l_Parties.Length == 4))
            {
                if (int.TryParse(l_Parties[3], out l_NumVersion) == false) l_Erreur=-1;
            }

            if (l_Erreur == -1) l_NumVersion = -1;

        FIN:;
            return l_NumVersion;
        }

        #endregion

        #region Synchro...

        /// <summary>
        /// Contrôler un verrou sur FenetreAgendaCRM : étant donné la nature des appli, pas d'affichage du dlg
        /// </summary>
        /// <param name="p_envoyer_toast"></param>
        /// <returns></returns>
        public bool Synchronisation_Controler_Verrou_CRM(bool p_envoyer_toast = false)
        {
            string       l_Message="";

            // synchro en cours
            if (_synchroCRM.Flag_Synchronisation_en_cours == true)
            {
                l_Message = _oLocal.GetText(Asy.IdRes, "WinCRM.Important.SynchEnCours.Mesg", "Vous êtes moins rapide que la synchronisation en cours de {0}");
                l_Message += Environment.NewLine + _synchroCRM.Message_statut_en_cours;
                if (p_envoyer_toast==true) this.Toaster_Send_Information(l_Message, "");
                goto FIN;
            }

            return true;
        FIN:;
            return false;
        }

        /// <summary>
        /// Contrôler un verrou sur FenetreAgendaCRM : étant donné la nature des appli, pas d'affichage du dlg
        /// </summary>
        /// <param name="p_envoyer_toast"></param>
        /// <returns></returns>
        public bool Synchronisation_Controler_Verrou_Agenda(bool p_envoyer_toast = false)
        {
            string l_Message = "";

            // synchro en cours
            if ((_synchroAgenda.Flag_Synchronisation_en_cours == true) || (_synchroAgenda.Flag_Operation_en_cours == true) )
            {
                l_Message = _oLocal.GetText(Asy.IdRes, "WinAgenda.Important.SynchEnCours.Mesg", "Vous êtes moins rapide que la synchronisation en cours de {0}");
                l_Message += Environment.NewLine + _synchroAgenda.Message_statut_en_cours;
                if (p_envoyer_toast == true) this.Toaster_Send_Information(l_Message, "");
                goto FIN;
            }

            return true;
        FIN:;
            return false;
        }

        /// <summary>
        /// Contrôler un verrou sur FenetreContactCRM : étant donné la nature des appli, pas d'affichage du dlg
        /// </summary>
        /// <param name="p_envoyer_toast"></param>
        /// <returns></returns>
        public bool Synchronisation_Controler_Verrou_Contact(bool p_envoyer_toast = false)
        {
            string l_Message = "";

            // synchro en cours
            if ((_synchroContact.Flag_Synchronisation_en_cours == true) || (_synchroContact.Flag_Operation_en_cours == true))
            {
                l_Message = _oLocal.GetText(Asy.IdRes, "WinContact.Important.SynchEnCours.Mesg", "Vous êtes moins rapide que la synchronisation en cours de {0}");
                l_Message += Environment.NewLine + _synchroContact.Message_statut_en_cours;
                if (p_envoyer_toast == true) this.Toaster_Send_Information(l_Message, "");
                goto FIN;
            }

            return true;
        FIN:;
            return false;
        }

        /// <summary>
        /// Sauvegarde tous les paramètres qui concernent la synchro
        /// - les synchros en cours sont ignorées
        /// </summary>
        public void Synchronisation_Sauver_Configuration()
        {
            _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CRM_Active    = Model.Synchronisation_Auto_CRM_Active;

            switch (0)
            {
                default:

                    Model.Synchronisation_Auto_CRM_Active_SESSION       = Model.Synchronisation_Auto_CRM_Active;

                    Model.Synchronisation_Auto_Agenda_Active_SESSION    = Model.Synchronisation_Auto_Agenda_Active;
                    _oBaseCliente.UserBaseSettings.Pref_Synchronisation_AGENDA_Active   = Model.Synchronisation_Auto_Agenda_Active;
                    f_Synchronisation_Raffraichir_Acces_Agenda_SESSION();

                    Model.Synchronisation_Auto_Contact_Active_SESSION   = Model.Synchronisation_Auto_Contact_Active;
                    _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CONTACTS_Active = Model.Synchronisation_Auto_Contact_Active;
                    f_Synchronisation_Raffraichir_Acces_Contact_SESSION();

                    _oBaseCliente.UserBaseSettings.Pref_Synchronisation_CUBE_Auto_Start_Disabled = !Model.Synchronisation_Auto_Cubes_Active;
                    _oBaseCliente.UserBaseSettings.Save_SynchroConfig();
                break;
            }

            return;
        }

        /// <summary>
        /// une intégration est-elle paramétrée pour l'agenda?
        /// - s'il faut ouvrir un accès outlook avant d'utiliser la synchro
        /// </summary>
        public void f_Synchronisation_Raffraichir_Acces_Agenda_SESSION()
        {
            switch (_oBaseCliente.Config_Synchro_Agenda.Source)
            {
                case eAgendaSource.Aucune:
                    this.Model.Acces_Synchro_Agenda = false;
                    break;

                default:
                    if (_oBaseCliente.Config_Synchro_Agenda.Id_User != _oBag.UserInfo.Id_User)
                    {
                        this.Model.Acces_Synchro_Agenda = false;
                        break;
                    }

                    this.Model.Acces_Synchro_Agenda = true;
                    break;
            }

            return;
        }

        /// <summary>
        /// une intégration est-elle paramétrée pour les contacts?
        /// - s'il faut ouvrir un accès outlook avant d'utiliser la synchro
        /// </summary>
        public void f_Synchronisation_Raffraichir_Acces_Contact_SESSION()
        {
            switch (_oBaseCliente.Config_Synchro_Contacts.Source)
            {
                case eContactSource.Aucune:
                    this.Model.Acces_Synchro_Contacts = false;
                    break;

                default:
                    if (_oBaseCliente.Config_Synchro_Contacts.Id_User != _oBag.UserInfo.Id_User)
                    {
                        this.Model.Acces_Synchro_Contacts = false;
                        break;
                    }

                    this.Model.Acces_Synchro_Contacts = true;
                    break;
            }

            return;
        }

        #endregion


        /// <summary>
        /// Raffiner les infos de la différence de temps et renvoyer la phrase que p_date="02/08/2019 09:00" p_reference="06/08/2019 10:00" donne -> il y a 4 jours
        /// </summary>
        private string F_TimeSpanToString(DateTime p_date, DateTime p_reference)
        {
            int          l_Duree=0;
            int          l_Heures=0;
            string       l_Texte = _oLocal.GetText(Asy.IdRes, "Common.il-y-a", "Il y a {0}") + " ";

            // si une date est 0 / vide
            if (p_date <= Constantes.ctDATE_MIN)
                return "";

            // même jour
            if (p_date.Date == p_reference.Date)
            {
                l_Duree = DateTimeTools.DateDiffInMinutes(p_date, p_reference);
                l_Heures = DateTimeTools.DateDiffInHours(p_date, p_reference);

                // plusieurs heures et plusieurs minutes
                if ((l_Heures > 0) && (l_Duree > 1))
                {
                    l_Duree -= l_Heures * 60;
                    l_Texte += _oLocal.GetText(Asy.IdRes,"Common.plusieurs-heures.Minutes", "{0}h et {1}m"   , l_Heures.ToString(), l_Duree.ToString());
                    goto FIN;
                }

                if (l_Heures>0) l_Texte += _oLocal.GetText(Asy.IdRes, "Common.plusieurs-heures" , "{0} heures"  , l_Heures.ToString());
                else
                if (l_Duree>1) l_Texte += _oLocal.GetText(Asy.IdRes, "Common.plusieurs-minutes", "{0} minutes" , l_Duree.ToString());
                else      l_Texte  = _oLocal.GetText(Asy.IdRes, "Common.Instant"          , "Instant");

                goto FIN;
            }

            // jour d'avant : afficher l'heure
            if (p_date.Date == p_reference.Date.AddDays(-1))
            {
                l_Texte += _oLocal.GetText(Asy.IdRes, "Common.il-y-a.Date", "{0} h {1}", p_date.Hour.ToString(), p_date.Minute.ToString("00"));
                goto FIN;
            }

            // plusieurs jours
            l_Duree = DateTimeTools.DateDiffInDays(p_date, p_reference);
            l_Texte += _oLocal.GetText(Asy.IdRes, "Common.jours" , "{0} jours"  , l_Duree.ToString());

        FIN:;
            return l_Texte;
        }
   
    }
}
