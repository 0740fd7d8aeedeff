using System;
using System.Reflection;
using System.Windows;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Classes
{
    public partial class claRfxSession
    {
        /// <summary>
        /// Start of the application, before the login: the command line, the texts of the
        /// controls, the user's global settings, the licence check (claRfxLN, which refuses here
        /// without a licence) and the choice of the database.
        /// </summary>
        public bool Initialiser_Application(claBag p_Bag, ClaAppLayer p_BaseCliente)
        {
            mBag = p_Bag;
            mAppLayer = p_BaseCliente;

            mBag.AddTraceIn("Initialiser_Application()");

            Variable_Argument();
            Question_Localisation();

            Version v_Version = Assembly.GetExecutingAssembly().GetName().Version;
            claGlobalInfo.Version_Produit = string.Format("{0}.{1}{2} V{3}", v_Version.Major, v_Version.Minor, ReflexClient.Properties.Resources.e, v_Version.Build);
            mBag.UserGlobalSettings.Load(mBag.Local.Language);

            // The user is not known before the login.
            mLN = new claRfxLN(mBag, mAppLayer, mMainVM.WinUser);
            if (!mLN.Controler_Licence())
            {
                mMainVM.Application_Fermer_SplashScreen();
                return false;
            }

            // Choice of the database (the cubes the licence allows, then the base).
            if (!Controler_Licence())
            {
                return false;
            }

            mBag.AddTraceOut("Initialiser_Application()");
            return true;
        }

        /// <summary>
        /// Some databases are older than the program: after the user's agreement the server bases,
        /// then the client bases are brought up to date, with a progress window.
        /// </summary>
        private bool Mettre_A_Jour_Bases()
        {
            string str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_MAJ_Bases", "Mise à jour des bases", new string[] { });
            string str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Proposer_MAJ_Bases", "Des bases de données doivent être mises à jour. Lancer la mise à jour ?", new string[] { });

            mMainVM.Application_Fermer_SplashScreen();
            if (Demander_Message(str_Message, str_Titre, MessageBoxButton.YesNo, MessageBoxImage.Question) != MessageBoxResult.Yes)
            {
                return false;
            }

            mBag.AddTraceIn("Mettre_A_Jour_Bases()");
            mMainVM.frmProg_Ouvrir(str_Titre);
            try
            {
                Controler_Synchronisation_CRM();
                Tuple<int, int> v_Resultat = Controler_Synchronisation_CRM_Client();
                mAppLayer.Ajouter_Info_Journal(string.Format("Mise à jour des bases : {0} sur {1}", v_Resultat.Item1, v_Resultat.Item2));
            }
            finally
            {
                mMainVM.frmProg_Fermer();
            }
            mBag.AddTraceOut("Mettre_A_Jour_Bases()");
            return true;
        }

        /// <summary>The error window opens on the interface thread, whatever thread failed.</summary>
        private void Ouvrir_Fenetre_Erreur_Grave(Exception ex, string p_source)
        {
            Application.Current.Dispatcher.Invoke(new Action(() => Ouvrir_Fenetre_Erreur_Grave_Thread_Principal(ex, p_source)));
        }
    }
}
