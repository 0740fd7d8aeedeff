/*
 * Checks the licence at start-up and turns the result into the option flags of the bag's
 * UserLicence. Controler_Licence builds and configures a new licence manager. In batch mode it
 * then either writes a refusal to the journal or grants every option. Interactively it shows the
 * About dialog on a refusal or an evaluation, then applies evaluation, named-licence or
 * activation-key options. Eval_Activee, Modifiee and the windows read the manager field, so
 * Controler_Licence must have run before them.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows;
using Microsoft.Win32;
using CalreVo.Wpf;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.WinForm;

namespace ReflexClient.Classes
{
    public partial class claRfxLN
    {
        private claBag mykBags;
        private ClaAppLayer mykBaseClient;
        private claWinUser mykLoginForm;
        /// <summary>
        /// Assigned only in Controler_Licence, so it stays null until that call, and each call
        /// replaces it.
        /// </summary>
        private CalreVo.Kernel.claLicenceManager mykLicenceManager;
        /// <summary>
        /// Set only by Verifier_Licence_Nommee when the user's named licence is loaded;
        /// Appliquer_Options_Licence_Nommee reads it afterwards.
        /// </summary>
        private CalreVo.Kernel.claUserLN mykUserLicenceManager;
        private VoClaFenSpool mykFenSpool;
        public claRfxLN(claBag p_Bag, ClaAppLayer p_BaseCliente, claWinUser p_User)
        {
            mykBags = p_Bag;
            mykLoginForm = p_User;
            mykBaseClient = p_BaseCliente;
            mykFenSpool = new VoClaFenSpool(mykBags, mykBaseClient);
        }

        public bool Eval_Activee { get { return mykLicenceManager.Eval.Activee; } }

        public bool Modifiee { get { return mykLicenceManager.LicenceModifiee; } }

        /// <summary>
        /// Returns false without opening any window when the manager reports that the CA file can't
        /// be written; otherwise it returns true only when the window closes with OK.
        /// </summary>
        public bool Afficher_Fenetre_Config_Licence_Nommee()
        {
            mykLicenceManager.Verifier_Droits_Ecriture_Fichier_CA();
            if (mykLicenceManager.Ecriture_Fichier_CA_possible == false) return false;

            // The field is passed by ref, so the window may replace the manager instance this
            // class holds.
            CalreVo.Kernel.frmConfigLicenceNommee _Fenetre = new CalreVo.Kernel.frmConfigLicenceNommee(ref mykLicenceManager, "");
            _Fenetre.Formulaire_Configurer();
            // The result is kept before Dispose, so disposing the window doesn't affect the
            // returned value.
            System.Windows.Forms.DialogResult status = _Fenetre.ShowDialog();
            _Fenetre.Dispose();
            return status == System.Windows.Forms.DialogResult.OK;
        }

        public bool Controler_Licence()
        {
            bool _Reponse = false;
            mykBags.AddTraceIn("Lecture licence");
            // A fresh manager on each call, so no state from an earlier check carries over.
            mykLicenceManager = new CalreVo.Kernel.claLicenceManager();
            mykLicenceManager.LIC_IL = 1;
            mykLicenceManager.LIC_VL = 1;
            mykLicenceManager.LIC_CLV = "Q$dgk%;s4-]s>322'fd]";
            mykLicenceManager.LIC_NbParties = 1;
            mykLicenceManager.LIC_AvecCRCE = false;
            mykLicenceManager.Nom_Produit = "Reflex";
            mykLicenceManager.Nom_Version = claGlobalInfo.Version_Produit;
            mykLicenceManager.LIC_CEV = "QMd#dsy3]=2";
            mykLicenceManager.Texte_Application = "Reflex";
            // The icon is built from the embedded application resource while the stream is open,
            // and the stream is disposed right after; the About dialog draws its logo from this
            // icon.
            using (Stream stream = Application.GetResourceStream(new Uri("/ReflexClient;component/resources/Favicon.ico", UriKind.Relative)).Stream)
            {
                mykLicenceManager.Icon = new Icon(stream);

            }
            mykLicenceManager.Version_Application = claGlobalInfo.Version_Produit;

            mykLicenceManager.SLN_Actif = true;
            mykLicenceManager.SLN_DAC = 6;
            // Batch mode opens no window: a refusal goes to the batch journal as a warning, and an
            // accepted licence grants every option whatever the licence holds.
            if (mykBags.GlobalInfo.ModeBatch)
            {
                // Mode batch : la licence est contrôlée comme en mode interactif (sans fenêtre),
                // puis option consolidation automatique
                if (!mykLicenceManager.VL("q"))
                {
                    // Sans fenêtre : le refus est écrit dans le journal du batch
                    mykBags.Batch.Journal.AjouterWarning(mykLicenceManager.Texte_Etat_Licence());
                    mykBags.AddTraceOut("Lecture licence");
                    return false;
                }
                Appliquer_Options_Batch();
                _Reponse = true;
            }
            else
            {
                // On a refusal the About dialog lets the user enter a licence, but the start still
                // fails and nothing is checked again.
                if (!mykLicenceManager.VL("q"))
                {
                    Afficher_Fenetre_Apropos(true);
                    return false;
                }
                // During an evaluation the About dialog is shown at start; if the user changed the
                // licence there and VL now fails, one more dialog is shown and the start is
                // refused.
                if (mykLicenceManager.Eval.Activee)
                {
                    Afficher_Fenetre_Apropos(true);
                    if (mykLicenceManager.LicenceModifiee && !mykLicenceManager.VL("q"))
                    {
                        Afficher_Fenetre_Apropos(true);
                        return false;
                    }
                }
                // Evaluation is tested again because the dialog may have turned the evaluation
                // into a real licence; otherwise SLN_Client picks the named-licence path over the
                // activation key.
                if (mykLicenceManager.Eval.Activee)
                {
                    Appliquer_Options_Evaluation();
                    _Reponse = true;
                }
                else if (mykLicenceManager.SLN_Client)
                {
                    _Reponse = Verifier_Licence_Nommee();
                }
                else
                {
                    Appliquer_Options_Cle_Activation();
                    _Reponse = true;
                }
            }
            mykBags.AddTraceOut("Lecture licence");
            return _Reponse;
        }

        /// <summary>
        /// An empty SLN path opens the configuration window first; a CA file that can't be written
        /// or a cancelled window refuses the licence after the About dialog.
        /// </summary>
        private bool Verifier_Licence_Nommee()
        {

            if (string.IsNullOrWhiteSpace(mykLicenceManager.SLN_Path) && !Afficher_Fenetre_Config_Licence_Nommee())
            {
                Afficher_Fenetre_Apropos(true);
                return false;
            }
            mykUserLicenceManager = mykLicenceManager.Charger_User_Licence_Nommee();
            if (mykUserLicenceManager.Valide == false)
            {
                Afficher_Fenetre_Apropos(true);
                return false;
            }
            // Going over the limit only shows an error, which is also journalled; the options are
            // still applied and true is returned.
            if (mykUserLicenceManager.EnDepassement_DFA)
            {
                Afficher_Message(mykUserLicenceManager.Texte_Depassement, "Erreur de licence", MessageBoxImage.Error);
            }
            Appliquer_Options_Licence_Nommee();
            return true;
        }

        /// <summary>
        /// Evaluation grants external measures, CRM and every cube option, but leaves consolidation
        /// off.
        /// </summary>
        private void Appliquer_Options_Evaluation()
        {
            mykBags.UserLicence.Option_Consolidation = false;
            mykBags.UserLicence.Option_Mesures_Externes = true;
            mykBags.UserLicence.Option_CRM = true;
            ReflexCube.claAppCubeProvider.Autoriser_Toutes_Options_Cube(mykBags);
        }

        private void Appliquer_Options_Batch()
        {
            mykBags.UserLicence.Option_Consolidation = true;
            mykBags.UserLicence.Option_Mesures_Externes = true;
            mykBags.UserLicence.Option_CRM = true;
            ReflexCube.claAppCubeProvider.Autoriser_Toutes_Options_Cube(mykBags);
            return;
        }

        /// <summary>
        /// Each flag is read from the activation-key options; CRM is on when GetOptionJeton(3) is
        /// above zero, so 2 gives true and 0 gives false.
        /// </summary>
        private void Appliquer_Options_Cle_Activation()
        {
            mykBags.UserLicence.Option_Consolidation = mykLicenceManager.Options.GetOptionBool(1, 2);
            mykBags.UserLicence.Option_Mesures_Externes = mykLicenceManager.Options.GetOptionBool(1, 3);
            mykBags.UserLicence.Option_CRM = mykLicenceManager.Options.GetOptionJeton(3) > 0;
            ReflexCube.claAppCubeProvider.Definir_Options_Cle_Activation(mykBags, mykLicenceManager.Options);

        }

        /// <summary>
        /// Same three flags and the same option arguments as the activation-key path, but read from
        /// the loaded named licence, with Possede_Jeton(3) in place of the count test.
        /// </summary>
        private void Appliquer_Options_Licence_Nommee()
        {
            mykBags.UserLicence.Option_Consolidation = mykUserLicenceManager.Get_OptionBool(1, 2);
            mykBags.UserLicence.Option_Mesures_Externes = mykUserLicenceManager.Get_OptionBool(1, 3);
            mykBags.UserLicence.Option_CRM = mykUserLicenceManager.Possede_Jeton((byte)3);
            ReflexCube.claAppCubeProvider.Definir_Options_Cle_Activation(mykBags, mykUserLicenceManager);
            return;
        }

        private void Afficher_Message(string p_Message, string p_Titre, MessageBoxImage p_Icone)
        {
            // A blank message is replaced by the current stack trace, so the box is never empty.
            if (string.IsNullOrWhiteSpace(p_Message)) { p_Message = CalreVo.Kernel.SystemTools.GetStacktrace(false, true); }
            if (p_Icone == MessageBoxImage.Error)
            {
                // Only errors are written to the base's journal, and a failure while writing is
                // swallowed so that the message box still appears.
                try
                {
                    mykBaseClient.Ajouter_Info_Journal(p_Message);
                }
                catch { }
            }

            WpfHelper.Afficher_Message(p_Message, p_Titre, p_Icone);
        }
    }
}
