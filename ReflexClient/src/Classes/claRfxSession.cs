/*
 * Runs the client's session life cycle: login, choosing and opening a database, checking licence
 * options, setting the local CRM lock, then releasing everything on exit. Initialiser_Session and
 * Controler_Licence call the private helpers in a fixed order. The listing and opening helpers
 * leave their results in shared flags (mProposerMajBase, mAucuneBase, mDetectionErreurBase), and
 * Controler_Licence reads them to decide whether to run a database update and retry. The
 * synchronisation methods connect to each registered base in turn and update it, reporting
 * progress through the main view model. The error handlers log unexpected exceptions, suppress
 * repeats of the same message, show a grave-error window and close the main window.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows;
using System.Windows.Threading;
using CalreVo.Kernel;
using CalreVo.Controls;
using CalreVo.Wpf;
using ReflexCube;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.WinForm;
using ReflexClient.Fenetres;

namespace ReflexClient.Classes
{
    public partial class claRfxSession
    {
        private claRfxLN mLN = null;
        /// <summary>
        /// Shared context used throughout for tracing, localized texts, user info, licence and user
        /// settings. Local.GetText returns the given fallback text when the resource lacks the key.
        /// </summary>
        private claBag mBag = null;
        /// <summary>
        /// Set only by the constructor. Gives access to WinUser, BaseCliente, the splash screen,
        /// the timer and the progress display.
        /// </summary>
        private MainViewModel mMainVM;

        /// <summary>
        /// Connection to the client base. Initialize opens it and Terminer closes it, and most
        /// failure paths call Terminer before returning false.
        /// </summary>
        private ClaAppLayer mAppLayer;
        /// <summary>
        /// Master registry connection, created by Charger_Liste_Bases and
        /// Controler_Synchronisation_CRM_Client and set back to null before they return, so it
        /// holds nothing between those calls.
        /// </summary>
        private claAppBaseMaster mAppBase = null;
        /// <summary>
        /// Set while listing bases or by Initialiser_Base when a base needs the update path. Each
        /// attempt resets it first, and Controler_Licence reads it right after a failed attempt to
        /// decide whether to run Mettre_A_Jour_Bases and retry.
        /// </summary>
        private bool mProposerMajBase;
        /// <summary>
        /// Stays true only when the master registry lists no base key at all. It is passed to
        /// Lancer_Configurateur to choose the tool's argument.
        /// </summary>
        private bool mAucuneBase;
        /// <summary>
        /// True when a registered base was left out because the owner check refused it. This tells
        /// "bases exist but are not allowed" apart from "no base at all".
        /// </summary>
        private bool mDetectionErreurBase;
        private bool mArgument_Supervision;
        /// <summary>
        /// Turned on by a "/ls" command-line argument and exposed read-only through
        /// Argument_SansSynchro.
        /// </summary>
        private bool mArgument_SansSynchro;
        /// <summary>
        /// An empty value makes Controler_Licence show the base choice. Otherwise Variable_Argument
        /// has filled it and that base is opened directly.
        /// </summary>
        private string mArgument_Id = "";
        /// <summary>
        /// Message of the last exception shown in the grave-error window, so the same message twice
        /// in a row opens the window only once.
        /// </summary>
        private string mDerniereErreurGrave = "";
        /// <summary>
        /// Last message shown by Afficher_Erreur_Unique or traced by OnApplicationDispatcherError.
        /// Only the latest one is remembered, so only consecutive repeats are suppressed.
        /// </summary>
        private string mPreviousErrorMessage = "";

        /// <summary>
        /// DateTime.MinValue means the login step of Initialiser_Session has not completed. While
        /// it holds, both duration methods log nothing.
        /// </summary>
        private DateTime mDebutSession = DateTime.MinValue;

        public claRfxSession(MainViewModel p_MainVM)
        {
            // Only the view model is stored here; the session's other collaborators are read from
            // fields when each method runs.
            mMainVM = p_MainVM;
        }

        /// <summary>
        /// Get or set the global Language Network object
        /// </summary>
        public claRfxLN LN
        {
            set
            {
                mLN = value;
            }

            get
            {
                return mLN;
            }
        }

        //=====================================================================
        public bool Argument_SansSynchro => mArgument_SansSynchro;

        //=====================================================================
        public bool Initialiser_Session()
        {
            // The steps run in this order: login, session start time, cube/server options and user
            // options, user interface settings, option check, then the local lock. Each failed
            // step writes a journal line and returns false, and true comes back only after all of
            // them pass. Controler_Options and Poser_Verrouillage already close mAppLayer on their
            // own failures.
            claBag v_Bag = mBag;

            v_Bag.AddTraceIn("Connectiondavant()");

            // Connexion WinUser avec le login défini dans le XML, sinon saisie du login
            if (!mMainVM.WinUser.Charger_User_Login_Automatique())
            {
                // The dialog is used only when automatic login from the XML fails. Demander_Login
                // returns false on cancel or after three wrong attempts, and both cases abort the
                // session.
                if (!Demander_Login())
                {
                    mAppLayer.Ajouter_Info_Journal("Connexion serveur abandonnée par l'utilisateur");
                    return false;
                }
            }

            // Taken after the login, so dialog time is left out of the durations that
            // Calculer_Duree_Demarrage and Calculer_Duree_Session write to the journal.
            mDebutSession = DateTime.Now;

            // Définir les options des serveurs SQL et CUBE
            mAppLayer.Definir_Options_Cube_Serveur();
            mMainVM.WinUser.Definir_Options();

            // Charger l'interface utilisateur
            mAppLayer.UserBaseSettings.Load_User(mBag.UserInfo.Profil_CRM_Acceder);

            // Vérifier les options
            if (!Controler_Options())
            {
                mAppLayer.Ajouter_Info_Journal("Controler_License() : Contrôle licence utilisateur échoué");
                return false;
            }

            // Poser le verrou d'accès local
            if (!Poser_Verrouillage())
            {
                mAppLayer.Ajouter_Info_Journal("Controler_License() : vérification licence échouée");
                return false;
            }

            // Démarrage réussi
            mAppLayer.Ajouter_Info_Journal(string.Format("Ouverture session de travail du {0}, base « {1} », ReflexClient V{2}", mBag.UserInfo.Login, mAppLayer.Registry_Id_base, ReflexClient.Common.claGlobalInfo.Version_Produit));
            mBag.AddTraceOut("Connectiondavant()");
            return true;
        }

        //=====================================================================
        private bool Controler_Licence()
        {
            // Publishes the licensed cube list on BaseCliente, then opens a base: through the
            // choice dialog when there is no command-line id, otherwise directly. If the attempt
            // fails and left mProposerMajBase true, Mettre_A_Jour_Bases runs once and the same
            // step is retried a single time.
            claBag v_Bag = mBag;

            v_Bag.AddTrace("Controler_License()", 0);

            // Charger la liste des cubes autorisés par la licence
            ClaAppLayer v_BaseCliente = mMainVM.BaseCliente;
            v_BaseCliente.Liste_Cube_Licence = claAppCubeProvider.Liste_Cube_Licence;

            if (string.IsNullOrEmpty(mArgument_Id))
            {
                if (Proposer_Choix_Base())
                {
                    return true;
                }

                if (mProposerMajBase)
                {
                    // && short-circuits, so the choice is offered again only after the update
                    // succeeded. The second call resets the flags, so a failure there does not
                    // lead to another update.
                    return Mettre_A_Jour_Bases() && Proposer_Choix_Base();
                }

                return false;
            }

            // Base imposée par la ligne de commande
            if (Initialiser_Base(mArgument_Id))
            {
                return true;
            }

            if (mProposerMajBase)
            {
                if (Mettre_A_Jour_Bases())
                {
                    // The retry uses the same command-line id. If the update fails, the method
                    // falls through to false.
                    return Initialiser_Base(mArgument_Id);
                }
            }

            return false;
        }

        /// <summary>
        /// Demande le login à l'utilisateur, trois essais au maximum
        /// </summary>
        private bool Demander_Login()
        {
            // Loops over the dialog. Cancel stops at once with false, and a valid login stops with
            // true. Each invalid login is counted, so wrong, wrong, wrong returns false without
            // opening a fourth dialog.
            bool v_Result = false;
            int v_NbEchecs = 0;

            mBag.AddTraceIn("Demander_Login()");

            while (true)
            {
                // En cas d'annulation
                if (!Saisir_Login())
                {
                    break;
                }

                // Saisir_Login has just run Controler_Login_Apres_Saisie on the new input, and
                // this flag is its result.
                if (mMainVM.WinUser.LoginPassword_Valide)
                {
                    v_Result = true;
                    break;
                }

                v_NbEchecs++;
                if (v_NbEchecs == 3)
                {
                    break;
                }
            }

            mBag.AddTraceOut("Demander_Login()");

            return v_Result;
        }

        /// <summary>
        /// Affiche la boîte de dialogue WinDialogLogin et contrôle la saisie
        /// </summary>
        private bool Saisir_Login()
        {
            claWinUser v_WinUser = mMainVM.WinUser;
            // Runs before the dialog is filled. The failure flag and the previous inputs are read
            // after it, so the dialog shows the state this call leaves.
            v_WinUser.Initialiser_Login_Avant_Saisie();

            WinDialogLogin v_Form = new WinDialogLogin(mBag);

            // The warning appears only after a previous attempt failed; otherwise the message is
            // cleared, so a first dialog never shows a stale warning.
            if (mMainVM.WinUser.LoginPassword_Echec)
            {
                // Actualiser texte avertissement
                v_Form.Message = mBag.Local.GetText(Asy.IdRes, "Login_Echec", "Identifiant ou mot de passe incorrect.", new string[] { });
            }
            else
            {
                v_Form.Message = "";
            }

            v_Form.Login = mMainVM.WinUser.SaisieLogin_Login;
            v_Form.Password = mMainVM.WinUser.SaisieLogin_Password;
            v_Form.SansSynchro = mMainVM.WinUser.SaisieLogin_SansSynchro;
            v_Form.Charger();

            // Afficher la boîte de dialogue WinDialogLogin
            bool? v_result = v_Form.ShowDialog();

            // En cas d'annulation
            if (!v_result.HasValue || !v_result.Value)
            {
                // ShowDialog returns null or false when the dialog closes without confirmation.
                // Both count as cancel and leave the WinUser inputs untouched.
                return false;
            }

            // The inputs are copied back before the check, so Controler_Login_Apres_Saisie
            // validates what was just typed. The next dialog is also pre-filled with them.
            mMainVM.WinUser.SaisieLogin_Login = v_Form.Login;
            mMainVM.WinUser.SaisieLogin_Password = v_Form.Password;
            mMainVM.WinUser.SaisieLogin_SansSynchro = v_Form.SansSynchro;

            mMainVM.WinUser.Controler_Login_Apres_Saisie();

            return true;
        }

        /// <summary>
        /// Fonction privée appelée pour assurer le choix de la base de données
        /// </summary>
        private bool Proposer_Choix_Base()
        {
            string v_Base;
            string str_Titre;
            string str_Message;
            DataTable v_DtBase = new DataTable();

            str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_ChoixBase", "Choix de la base", new string[] { });
            // These flags are reset here and then set by Charger_Liste_Bases, so after this method
            // they describe only this listing.
            mProposerMajBase = false;
            mAucuneBase = true;
            mDetectionErreurBase = false;

            mBag.AddTraceIn("Proposer_Choix_Base()");

            // A failed master connection has already shown its own error. The splash screen is
            // closed on both paths, before any dialog can appear behind it.
            if (!Charger_Liste_Bases(ref v_DtBase))
            {
                mMainVM.Application_Fermer_SplashScreen();
                return false;
            }

            mMainVM.Application_Fermer_SplashScreen();

            // With no usable base there are three outcomes. An owner refusal shows a "not allowed"
            // message. With no update pending, a message is shown and the configuration tool is
            // started. With an update pending, false is returned silently so Controler_Licence can
            // update and retry.
            if (v_DtBase.Rows.Count == 0)
            {
                if (mDetectionErreurBase)
                {
                    // Des bases existent mais ne sont pas autorisées pour cet utilisateur
                    str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_AucuneBase", "Aucune base de données n'est disponible.", new string[] { });
                    str_Message = str_Message + Environment.NewLine + mBag.Local.GetText(Asy.IdRes, "Msg_BaseNonAutorisee", "Erreur", new string[] { });
                    Afficher_Message(str_Message, str_Titre, MessageBoxImage.Asterisk);
                    mProposerMajBase = false;
                    return false;
                }

                if (!mProposerMajBase)
                {
                    // Proposer de créer une base avec l'outil de configuration
                    str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_AucuneBase", "Aucune base de données n'est disponible.", new string[] { });
                    str_Message = str_Message + Environment.NewLine + mBag.Local.GetText(Asy.IdRes, "Msg_LancerConfiguration", "Utilisez {0} pour créer une base.", new string[] { "ReflexClient Configuration" });
                    Afficher_Message(str_Message, str_Titre, MessageBoxImage.Asterisk);
                    Lancer_Configurateur(mAucuneBase);
                    return false;
                }

                return false;
            }

            // A single base opens without a dialog. The prefix that Charger_Liste_Bases stripped
            // from the Id is added back, so v_Base has the same form as the registry key.
            if (v_DtBase.Rows.Count == 1)
            {
                // Cleared so that a failure of Initialize below does not make Controler_Licence
                // start an update.
                mProposerMajBase = false;
                v_Base = @"Pour la base courante :" + v_DtBase.Rows[0]["Id"].ToString();
            }
            else
            {
                mProposerMajBase = false;
                WinDialogChoixBase v_frm = new WinDialogChoixBase(mBag);
                v_frm.Charger(v_DtBase);
                bool? v_Result = v_frm.ShowDialog();

                // Annulation utilisateur
                if (!v_Result.HasValue || !v_Result.Value)
                {
                    return false;
                }

                v_Base = v_frm.Nom_base;
                // The last chosen base is saved only when it differs from the stored one, which
                // avoids rewriting the same setting.
                if (v_Base != mBag.UserGlobalSettings.Lastbase)
                {
                    mBag.UserGlobalSettings.Save_LastBase(v_Base);
                }
            }

            // A failure shows ErrorMsg with the Hand icon, so Afficher_Message also writes it to
            // the journal.
            if (!mAppLayer.Initialize(v_Base))
            {
                Afficher_Message(mAppLayer.ErrorMsg, str_Titre, MessageBoxImage.Hand);
                return false;
            }

            mBag.AddTraceOut("Proposer_Choix_Base()");
            return true;
        }

        /// <summary>
        /// Remplit la table des bases enregistrées, à jour et accessibles à l'utilisateur
        /// </summary>
        private bool Charger_Liste_Bases(ref DataTable p_Table)
        {
            // Fills p_Table with the columns Id, Commentaire, Nom and Serveur from the master
            // registry. A base is listed when it passes the owner check and both its SQL and cube
            // versions compare equal to the current ones. Returns false only when the master
            // connection fails; an empty table still returns true. As side effects it sets
            // mProposerMajBase, mDetectionErreurBase and mAucuneBase.
            DataRow v_Row;
            bool v_Ok;
            string v_BaseVers = "";
            string v_BaseCubeVers = "";
            string v_Owner = "";
            string v_Serveur = "";

            p_Table.Columns.Add("Id", Type.GetType("System.String"));
            p_Table.Columns.Add("Commentaire", Type.GetType("System.String"));
            p_Table.Columns.Add("Nom", Type.GetType("System.String"));
            p_Table.Columns.Add("Serveur", Type.GetType("System.String"));

            mAppBase = new claAppBaseMaster(mBag);
            if (!mAppBase.Connexion())
            {
                Afficher_Message(mAppBase.ErrorMsg, mBag.Local.GetText(Asy.IdRes, "Titre_Erreur", "Erreur", new string[] { }), MessageBoxImage.Hand);
                mAppBase = null;
                return false;
            }

            foreach (string v_Cle in mAppBase.Get_Liste_Bases_Registre())
            {
                // Loads this key's values into the registry dictionary that the following
                // Get_Valeur_Dico calls read, so it must come first for each key.
                mAppBase.RegistreMaster.Fill_Dico_SousChapitre("Base", v_Cle);
                v_BaseVers = mAppBase.RegistreMaster.Get_Valeur_Dico("Version_Base_SQL", "");
                v_BaseCubeVers = mAppBase.RegistreMaster.Get_Valeur_Dico("Version_Base_Cube", "");

                // The owner check applies only to keys marked Disabled, with the owner taken from
                // Cube_Nom_Base. Keys without that mark are always allowed.
                if (mAppBase.RegistreMaster.Get_Valeur_Dico_Bool("Disabled", false))
                {
                    v_Owner = mAppBase.RegistreMaster.Get_Valeur_Dico("Cube_Nom_Base", "");
                    v_Ok = Controler_Owner(v_Owner);
                }
                else
                {
                    v_Ok = true;
                }

                if (v_Ok)
                {
                    // Both comparisons run, but the SQL version decides first and the cube version
                    // is looked at only when the SQL one is equal. A result of 1 on the deciding
                    // one sets mProposerMajBase; any other non-zero result just hides the base.
                    sbyte v_CompareResultBase = StringTools.Comparer_Versions(v_BaseVers, claDataBaseScripts.VersionBaseActuelle, 0);
                    sbyte v_CompareResultBaseCube = StringTools.Comparer_Versions(v_BaseCubeVers, claDataBaseScripts.VersionBaseCubeActuelle, 0);

                    // Une base qui n'est pas à la version courante n'est pas proposée
                    if (v_CompareResultBase != 0)
                    {
                        v_Ok = false;
                        if (v_CompareResultBase == 1)
                        {
                            mProposerMajBase = true;
                        }
                    }
                    else if (v_CompareResultBaseCube != 0)
                    {
                        v_Ok = false;
                        if (v_CompareResultBaseCube == 1)
                        {
                            mProposerMajBase = true;
                        }
                    }
                }
                else
                {
                    // A refused owner is what later produces the "not allowed" message in
                    // Proposer_Choix_Base.
                    mDetectionErreurBase = true;
                }

                if (v_Ok)
                {
                    v_Row = p_Table.NewRow();
                    // Drops as many leading characters as the literal prefix is long. For example,
                    // a key made of the prefix followed by "Compta" yields the Id "Compta".
                    v_Row["Id"] = v_Cle.Substring(@"Pour la base courante :".Length);
                    v_Row["Commentaire"] = mAppBase.RegistreMaster.Get_Valeur_Dico("Commentaire", "");
                    v_Row["Nom"] = mAppBase.RegistreMaster.Get_Valeur_Dico("Nom_Base", "");
                    v_Serveur = mAppBase.RegistreMaster.Get_Valeur_Dico("Nom_Serveur", "");
                    // Keeps only the machine part of a SQL Server name, so "SRV01\SQLEXPRESS"
                    // becomes "SRV01". It is then compared case-insensitively with this machine's
                    // name, and a match shows the local-station label instead.
                    v_Serveur = v_Serveur.Split(new char[] { '\\' })[0];

                    if (string.Compare(v_Serveur, Environment.MachineName, true) == 0)
                    {
                        v_Row["Serveur"] = mBag.Local.GetText(Asy.IdRes, "Serveur_Local", "Poste local", new string[] { });
                    }
                    else
                    {
                        v_Row["Serveur"] = v_Serveur;
                    }

                    p_Table.Rows.Add(v_Row);
                }

                // Cleared for every key visited, including excluded ones, so it stays true only
                // when the registry lists no base at all.
                mAucuneBase = false;
            }

            // The master connection is closed and the field cleared, because the opened base is
            // then handled only through mAppLayer.
            mAppBase.Terminer();
            mAppBase = null;
            return true;
        }

        //=====================================================================
        private bool Initialiser_Base(string p_Base)
        {
            // Opens the named base. On failure it either sets mProposerMajBase silently, when the
            // app layer proposes an update, or shows the error. After a successful open, a base
            // reserved to its owner is closed again if the owner check refuses the current Windows
            // user.
            string str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_OuvertureBase", "Ouverture de la base", new string[] { });
            string str_Message;

            mProposerMajBase = false;

            if (!mAppLayer.Initialize(p_Base))
            {
                mMainVM.Application_Fermer_SplashScreen();

                if (mAppLayer.Proposer_MAJ_base)
                {
                    mProposerMajBase = true;
                }
                else
                {
                    Afficher_Message(mAppLayer.ErrorMsg, str_Titre, MessageBoxImage.Hand);
                }
                return false;
            }

            mMainVM.Application_Fermer_SplashScreen();

            // The owner check runs only when the base is restricted to its owner, because ||
            // short-circuits.
            if (!mAppLayer.Registry_Cli_OwnerOnly || Controler_Owner(mAppLayer.Registry_Cli_Owner))
            {
                return true;
            }

            // La base est réservée à un autre utilisateur
            mAppLayer.Terminer();

            str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_BaseReservee", "La base {0} est réservée à un autre utilisateur.", new string[] { p_Base });
            str_Message = str_Message + Environment.NewLine + mBag.Local.GetText(Asy.IdRes, "Msg_ContacterAdmin", "Contactez votre administrateur.", new string[] { });
            Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
            return false;
        }

        //=====================================================================
        private void Question_Localisation()
        {
            // Writes localized texts into the status array and into static message fields of the
            // VS controls. Being static, they apply to every control instance that reads them from
            // then on. Each GetText falls back to the literal shown when the resource lacks the
            // key.
            mBag.GlobalInfo.Texte_Statut[0] = mBag.Local.GetText(Asy.IdRes, "Statut_0", "Prêt", new string[] { });

            mBag.GlobalInfo.Texte_Statut[1] = mBag.Local.GetText(Asy.IdRes, "Statut_1", "En cours", new string[] { });

            mBag.GlobalInfo.Texte_Statut[2] = mBag.Local.GetText(Asy.IdRes, "Statut_2", "Terminé", new string[] { });

            VSTextBox.Msg_IncorrectValue = mBag.Local.GetText(Asy.IdRes, "TextBox_ValeurIncorrecte", "Valeur incorrecte", new string[] { });

            VSTextBox.Msg_MinMax = mBag.Local.GetText(Asy.IdRes, "TextBox_MinMax", "La valeur doit être comprise entre {0} et {1}", new string[] { });

            VSTextBox.Msg_Copy = mBag.Local.GetText(Asy.IdRes, "TextBox_Copier", "Copier", new string[] { });

            VSEmailTextBox.Msg_IncorrectEmail = mBag.Local.GetText(Asy.IdRes, "Email_Incorrect", "Adresse e-mail incorrecte", new string[] { });

            VSDateTimeBox.Txt_Minute_Singulier = mBag.Local.GetText(Asy.IdRes, "Minute", "minute", new string[] { });
            VSDateTimeBox.Txt_Minute_Pluriel = mBag.Local.GetText(Asy.IdRes, "Minutes", "minutes", new string[] { });

            VSDateTimeBox.Txt_Heure_Singulier = mBag.Local.GetText(Asy.IdRes, "Heure", "heure", new string[] { });
            // Only the plural hours text is lowercased, so a capitalized resource still reads as
            // "heures".
            VSDateTimeBox.Txt_Heure_Pluriel = mBag.Local.GetText(Asy.IdRes, "Heures", "heures", new string[] { }).ToLower();

            VSDateTimeBox.Msg_IncorrectValue = mBag.Local.GetText(Asy.IdRes, "DateTime_ValeurIncorrecte", "Date incorrecte", new string[] { });
            VSDateTimeBox.Msg_MinMax = mBag.Local.GetText(Asy.IdRes, "DateTime_MinMax", "La date doit être comprise entre {0} et {1}", new string[] { });

            VSPhoneTextBox.Txt_Indicatifs = mBag.Local.GetText(Asy.IdRes, "Telephone_Indicatifs", "Indicatifs", new string[] { });
        }

        /// <summary>
        /// Initialisation des messages textuels du NotePad
        /// </summary>
        /// <param name="p_NotePad"></param>
        public void Localiser_NotePad(VSNotePad p_NotePad)
        {
            // Sets the tooltips of eight edit and format buttons, then the captions of the font
            // and style groups. Because these go to the given NotePad instance, this is called
            // once for each NotePad.
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditCut,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Couper", "Couper", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditCopy,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Copier", "Copier", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditPast,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Coller", "Coller", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.EditDelete,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Supprimer", "Supprimer", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatBold,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Gras", "Gras", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatList,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Puces", "Puces", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatUnderline,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Souligne", "Souligné", new string[] { }));
            p_NotePad.SetToolTip(VSNotePad.eVSNotePadControl.FormatItalic,
                                 mBag.Local.GetText(Asy.IdRes, "NotePad_Italique", "Italique", new string[] { }));
            p_NotePad.SetFontText(mBag.Local.GetText(Asy.IdRes, "NotePad_Police", "Police", new string[] { }),
                                  mBag.Local.GetText(Asy.IdRes, "NotePad_Taille", "Taille", new string[] { }),
                                  mBag.Local.GetText(Asy.IdRes, "NotePad_Couleur", "Couleur", new string[] { }));
            p_NotePad.SetStyleText(mBag.Local.GetText(Asy.IdRes, "NotePad_Style", "Style", new string[] { }),
                                   mBag.Local.GetText(Asy.IdRes, "NotePad_Titre", "Titre", new string[] { }),
                                   mBag.Local.GetText(Asy.IdRes, "NotePad_Normal", "Normal", new string[] { }));
        }

        //=====================================================================
        private void Variable_Argument()
        {
            string str_item;

            mBag.AddTraceIn("Variable_Argument()");

            // Every argument is scanned in lowercase, including index 0, which is the executable
            // path. "/dl" sets mArgument_Id, and a later one overwrites an earlier one. "/ls"
            // turns on the start without synchronisation, so "/LS" matches as well. Other
            // arguments are ignored.
            string[] v_Split = Environment.GetCommandLineArgs();

            for (int i = 0; i <= v_Split.Length - 1; i++)
            {
                str_item = v_Split[i].ToLower();

                if (str_item.StartsWith(@"/dl"))
                {
                    // The id is a fixed label plus whatever follows the first three characters.
                    // Since str_item is lowercased, that remainder is lowercase too.
                    mArgument_Id = @"Code déblocage : " + str_item.Substring(3);
                }
                else
                {
                    if (str_item.StartsWith(@"/ls"))
                    {
                        // Démarrage sans synchronisation
                        mArgument_SansSynchro = true;
                    }
                }
            }

            mBag.AddTraceOut("Variable_Argument()");
        }

        /// <summary>
        /// Fermer les ressources utilisées par l'objet FrmPrincipal
        /// </summary>
        public void Terminer()
        {
            // The lock is removed first, while mAppLayer is still open. Then the app layer is
            // closed, the temporary folder is emptied and the session length is written to the
            // journal.
            Contrôler_Verrouillage();

            mAppLayer.Terminer();

            // Vider le dossier temporaire
            f_Purger_Dossier_Temp();

            // Stocker la durée de la session
            Calculer_Duree_Session();
        }
        /// <summary>
        /// Calcul la durée de démarrage de ReflexClient
        /// </summary>
        public void Calculer_Duree_Demarrage()
        {
            // Logs the time from the end of login to now. Nothing is logged when there is no app
            // layer or the session never started.
            if (mAppLayer != null)
            {
                if (mDebutSession != DateTime.MinValue)
                {
                    TimeSpan v_TpsLancement = DateTime.Now - mDebutSession;
                    mAppLayer.Ajouter_Info_Journal(string.Format("Temps mise en place de la base : {0}", v_TpsLancement));
                }
            }
        }
        /// <summary>
        /// En fin de session cette fonction ajoute une ligne dans le journal avec la durée de la session
        /// </summary>
        public void Calculer_Duree_Session()
        {
            if (mAppLayer != null)
            {
                if (mDebutSession != DateTime.MinValue)
                {
                    //tester temps écoulé pour affichage différent
                    TimeSpan v_ts = DateTime.Now - mDebutSession;

                    // Days are shown only for sessions of one day or more: 1 day 2 h 3 min 4 s
                    // gives "1:02:03:04". A shorter session gives "02:03:04"; hh is the hours
                    // part, so the else branch loses no days.
                    if (v_ts.Days > 0)
                    {
                        mAppLayer.Ajouter_Info_Journal(String.Format(@"La session a duré : {0:d\:hh\:mm\:ss}", v_ts));
                    }
                    else
                    {
                        mAppLayer.Ajouter_Info_Journal(String.Format(@"La session a duré : {0:hh\:mm\:ss}", v_ts));
                    }
                }
            }
        }

        //=====================================================================
        private void Controler_Synchronisation_CRM()
        {
            // Lists the server's bases through an admin connection and copies the names, then
            // closes the connection. Each base is then updated by Miseajouer_Une_Base, which opens
            // its own connections. A connection or listing failure returns here without a message.
            List<string> v_List = new List<string>();

            // Connexion ADMIN_USER
            //---------------------
            if (!mAppLayer.Connexion_Admin_User_ReflexClient("(Connexion)"))
            {
                return;
            }

            // Remplir la liste des bases à mettre à jour
            //--------------------------------
            if (!mAppLayer.Fill_Liste_SQLServer_Bases())
            {
                return;
            }

            for (int i = 0; i <= mAppLayer.ListeBasesServeur.Count - 1; i++)
            {
                v_List.Add(mAppLayer.ListeBasesServeur[i]);
            }

            // Closed before the loop because Miseajouer_Une_Base reuses mAppLayer for each base it
            // connects to.
            mAppLayer.Terminer();

            int v_Taux;
            for (int i = 0; i <= v_List.Count - 1; i++)
            {
                // Progress runs from 10 to just under 50. 40 * i / Count is integer division done
                // before the cast, so Math.Floor changes nothing; with 3 bases, i = 0, 1, 2 gives
                // 10, 23, 36.
                v_Taux = 10 + (int)Math.Floor((decimal)(40 * i / v_List.Count));
                mMainVM.frmProg_ModifierProgression1(v_Taux, mBag.Local.GetText(Asy.IdRes, "Progression_MAJ_Base", "Mise à jour de la base {0}", new string[] { v_List[i] }));

                Miseajouer_Une_Base(v_List[i]);
            }
        }
        private Tuple<int, int> Controler_Synchronisation_CRM_Client()
        {
            // Selects the registered bases the user may use whose SQL or cube version compares as
            // 1, and updates each with ControlerVersionEtMiseAJourUneBase. If any update
            // succeeded, it refreshes the client's base list. Returns (updated count, selected
            // count); a failed master connection gives (0, 0).
            List<string> v_List;
            List<string> v_ListBase = new List<string>();
            string v_Owner = "";
            string v_BaseVers = "";
            string v_BaseCubeVers = "";

            int nbBasesAMettreAJour = 0;

            mAppBase = new claAppBaseMaster(mBag);
            if (!mAppBase.Connexion())
            {
                Afficher_Message(mAppBase.ErrorMsg, mBag.Local.GetText(Asy.IdRes, "Titre_Synchronisation", "Synchronisation des bases", new string[] { }), MessageBoxImage.Hand);
                mAppBase = null;
                return new Tuple<int, int>(0, 0);
            }

            // Remplir la liste des bases à mettre à jour
            //--------------------------------
            v_List = mAppBase.Get_Liste_Bases_Registre();

            for (int i = 0; i <= v_List.Count - 1; i++)
            {
                bool v_Ok = false;
                bool v_Autorisee;

                mAppBase.RegistreMaster.Fill_Dico_SousChapitre("Base", v_List[i]);
                v_BaseVers = mAppBase.RegistreMaster.Get_Valeur_Dico("Version_Base_SQL", "");
                v_BaseCubeVers = mAppBase.RegistreMaster.Get_Valeur_Dico("Version_Base_Cube", "");

                if (mAppBase.RegistreMaster.Get_Valeur_Dico_Bool("Disabled", false))
                {
                    v_Owner = mAppBase.RegistreMaster.Get_Valeur_Dico("Cube_Nom_Base", "");
                    v_Autorisee = Controler_Owner(v_Owner);
                }
                else
                {
                    v_Autorisee = true;
                }

                if (v_Autorisee)
                {
                    sbyte v_CompareResultBase = StringTools.Comparer_Versions(v_BaseVers, claDataBaseScripts.VersionBaseActuelle, 0);
                    sbyte v_CompareResultBaseCube = StringTools.Comparer_Versions(v_BaseCubeVers, claDataBaseScripts.VersionBaseCubeActuelle, 0);

                    // Unlike Charger_Liste_Bases, either version alone can select the base, and
                    // non-zero results other than 1 are ignored.
                    v_Ok = v_CompareResultBase == 1 || v_CompareResultBaseCube == 1;
                }

                if (v_Ok)
                {
                    v_ListBase.Add(v_List[i]);
                }
            }

            mAppLayer.Terminer();

            int v_Taux;
            for (int i = 0; i <= v_ListBase.Count - 1; i++)
            {
                // Same integer-division progress, here from 50 to just under 90: with 4 bases it
                // shows 50, 60, 70, 80, and then 100 after the loop.
                v_Taux = 50 + (int)Math.Floor((decimal)(40 * i / v_ListBase.Count));
                mMainVM.frmProg_ModifierProgression1(v_Taux, mBag.Local.GetText(Asy.IdRes, "Progression_Synchro_Base", "Synchronisation de la base {0}", new string[] { v_ListBase[i] }));
                // Waits two seconds on the calling thread before each base, so the message for
                // that base stays visible.
                Thread.Sleep(2000);

                if (ControlerVersionEtMiseAJourUneBase(v_ListBase[i]))
                {
                    nbBasesAMettreAJour++;
                }
            }

            // Rafraichir la liste des bases synchronisées
            if (nbBasesAMettreAJour > 0)
            {
                if (!mAppBase.Connexion())
                {
                    Afficher_Message(mAppBase.ErrorMsg, mBag.Local.GetText(Asy.IdRes, "Titre_Synchronisation", "Synchronisation des bases", new string[] { }), MessageBoxImage.Hand);
                }

                if (!mAppBase.MAJ_Liste_Bases_Client())
                {
                    Afficher_Message(mAppBase.ErrorMsg, mBag.Local.GetText(Asy.IdRes, "Titre_Synchronisation", "Synchronisation des bases", new string[] { }), MessageBoxImage.Hand);
                }
            }
            // The master connection field is cleared on this path as well, so mAppBase is null
            // again after the call.
            mAppBase = null;

            mMainVM.frmProg_ModifierProgression1(100, mBag.Local.GetText(Asy.IdRes, "Progression_Synchro_Terminee", "Synchronisation terminée", new string[] { }));

            return new Tuple<int, int>(nbBasesAMettreAJour, v_ListBase.Count);
        }
        private bool ControlerVersionEtMiseAJourUneBase(string p_Id)
        {
            string str_Message;

            // Runs the admin connection, the server version check and the database update in that
            // order. Returns true only when the update ran. Every path after a successful
            // connection closes mAppLayer before returning.
            string str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_MAJ_Base", "Mise à jour de la base", new string[] { });

            if (!mAppLayer.Connexion_Admin_User_ReflexClient(p_Id))
            {
                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Connexion_Base_Impossible", "Connexion à la base {0} impossible.", new string[] { p_Id }) + Environment.NewLine + mAppLayer.ErrorMsg;
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                return false;
            }

            claAppSynchroCRM v_App = new claAppSynchroCRM(mBag, true);

            if (!v_App.Controler_Version_Serveur())
            {
                mAppLayer.Terminer();

                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Version_Serveur_Incorrecte", "La version du serveur de la base {0} est incorrecte.", new string[] { p_Id }) + " :" + Environment.NewLine + v_App.ErrorMsg;
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Exclamation);
                return false;
            }

            if (!mAppLayer.MiseAJourDataBase())
            {
                mAppLayer.Terminer();

                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_MAJ_Base_Echec", "La mise à jour de la base {0} a échoué.", new string[] { p_Id }) + " :" + Environment.NewLine + mAppLayer.ErrorMsg;
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                return false;
            }

            // A non-empty ErrorMsg after a successful update is shown and journaled, but the base
            // still counts as updated.
            if (mAppLayer.ErrorMsg.Length > 0)
            {
                Afficher_Message(mAppLayer.ErrorMsg, str_Titre, MessageBoxImage.Hand);
            }

            mAppLayer.Terminer();

            return true;
        }
        private void Miseajouer_Une_Base(string p_Id)
        {
            string str_Message;
            string str_Titre;
            claAppBaseServeur v_BaseA;
            // Uses two connections in turn: the local server, to read the version and the list of
            // bases, then the admin connection, to run the update. It returns silently when the
            // version needs no update or the base is active on another machine. Messages appear
            // only on connection or update failures.
            dsBase0 v_Ds = new dsBase0();

            str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_MAJ_Serveur", "Mise à jour du serveur", new string[] { });
            v_BaseA = new claAppBaseServeur(mBag);

            // Se connecter sur la base Serveur
            //--------------------------------------------------------------------
            if (!v_BaseA.Initialize_ServeurLocal(p_Id))
            {
                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Connexion_Serveur_Impossible", "Connexion au serveur de la base {0} impossible.", new string[] { p_Id });
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                return;
            }

            // Only a comparison result of 1 or more goes on to the update; 0 and negative results
            // stop here and close the server connection.
            if (StringTools.Comparer_Versions(v_BaseA.Version_Base, claDataBaseScripts.VersionBaseActuelle, 0) < 1)
            {
                v_BaseA.Terminate();
                return;
            }

            // Lecture de la liste des bases du serveur
            //--------------------------------------------
            v_BaseA.Fill_Liste_Base(v_Ds);

            // The server connection is closed before the admin connection opens. v_Ds keeps the
            // rows that were read.
            v_BaseA.Terminate();

            // Connexion ADMIN_USER
            //---------------------
            if (!mAppLayer.Connexion_Admin_User_ReflexClient(p_Id))
            {
                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Connexion_Serveur_Impossible", "Connexion au serveur de la base {0} impossible.", new string[] { p_Id });
                str_Message += Environment.NewLine + mAppLayer.ErrorMsg;
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                return;
            }

            // Hors base de démonstration, ne pas mettre à jour si la base est active sur un autre poste
            //-----------------------------------------------------------------
            if (!mAppLayer.Base_DEMO_CRM)
            {
                // Outside the demo base, any active row whose machine name differs from this
                // machine, compared case-insensitively, stops the update without a message.
                foreach (dsBase0.crmx_baseRow v_base in v_Ds.crmx_base.Rows)
                {
                    if (v_base.actif)
                    {
                        if (v_base.nom_machine.ToLower() != System.Environment.MachineName.ToLower())
                        {
                            mAppLayer.Terminer();
                            return;
                        }
                    }
                }
            }

            if (!mAppLayer.MiseAJourDataBase())
            {
                mAppLayer.Terminer();

                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_MAJ_Serveur_Echec", "La mise à jour de la base {0} a échoué.", new string[] { p_Id }) + Environment.NewLine + mAppLayer.ErrorMsg;
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                return;
            }

            if (mAppLayer.ErrorMsg.Length > 0)
            {
                Afficher_Message(mAppLayer.ErrorMsg, str_Titre, MessageBoxImage.Hand);
            }
            mAppLayer.Terminer();
        }

        /// <summary>
        /// Contrôle que le propriétaire indiqué correspond à l'utilisateur Windows courant
        /// </summary>
        private bool Controler_Owner(string p_Owner)
        {
            // The comparison ignores case. It accepts an empty owner, an exact match, an owner of
            // the form user\anything, or a user of the form owner\anything. For the user "user1",
            // the owners "", "USER1" and "user1\poste" pass, but "user10" fails because the
            // backslash is required.
            string v_User = Environment.UserName.ToLower();
            p_Owner = p_Owner.ToLower();

            // Aucun propriétaire : accès libre
            if (p_Owner.Trim() == "")
            {
                return true;
            }

            if (p_Owner == v_User)
            {
                return true;
            }

            if (p_Owner.StartsWith(v_User + "\\"))
            {
                return true;
            }

            if (v_User.StartsWith(p_Owner + "\\"))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Contrôle des options de consolidation de la licence
        /// </summary>
        private bool Controler_Options()
        {
            string str_Message;
            string str_Titre;

            // Always passes when the server does not enable consolidation.
            if (!mAppLayer.Registry_Srv_Option_Consolidation)
            {
                return true;
            }

            if (!mBag.UserLicence.Option_Consolidation)
            {
                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Option_Consolidation_Absente", "La licence ne comprend pas l'option consolidation.", new string[] { });
                str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_Licence", "Licence", new string[] { });
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                mAppLayer.Terminer();
                return false;
            }

            // A user with Id_Env above 1 who is not a super user is refused on a base of type
            // Consolidee; Id_Env 1 passes without being a super user. Both refusals close
            // mAppLayer before returning false.
            if (mBag.UserInfo.Id_Env > 1 && !mBag.UserInfo.SuperUser && mAppLayer.Type_Base_Consolidation == eTypeBaseConsolidation.Consolidee)
            {
                str_Message = mBag.Local.GetText(Asy.IdRes, "Msg_Base_Consolidation_Interdite", "Seul un super utilisateur peut accéder à la base de consolidation.", new string[] { });
                str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_Licence", "Licence", new string[] { });
                Afficher_Message(str_Message, str_Titre, MessageBoxImage.Hand);
                mAppLayer.Terminer();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Lance l'outil de configuration des bases s'il est présent
        /// </summary>
        private void Lancer_Configurateur(bool p_AucuneBase)
        {
            // The tool is looked for in the application's own folder. If the file is missing,
            // nothing happens.
            string v_Chemin = AppDomain.CurrentDomain.BaseDirectory + "ReflexConfig.exe";
            string v_Arguments;

            // "/nouvelle" is passed only when the registry listed no base at all, as opposed to
            // bases that were excluded.
            if (p_AucuneBase)
            {
                v_Arguments = "/nouvelle";
            }
            else
            {
                v_Arguments = "";
            }

            if (!File.Exists(v_Chemin))
            {
                return;
            }

            try
            {
                // Close frees only this Process object and leaves the tool running. Start errors
                // are swallowed, so the caller still returns false as usual.
                Process v_Process = new Process() { StartInfo = { FileName = v_Chemin, Arguments = v_Arguments, CreateNoWindow = true } };
                v_Process.Start();
                v_Process.Close();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Pose le verrou d'accès local au CRM si le profil le demande
        /// </summary>
        private bool Poser_Verrouillage()
        {
            bool v_Verrouiller = false;
            string str_Titre;

            mBag.AddTraceIn("Poser_Verrouillage()");

            // Only profiles with CRM access take the lock; the others pass with true and no lock.
            if (mBag.UserInfo.Profil_CRM_Acceder)
            {
                v_Verrouiller = true;
            }

            // && short-circuits, so the lock is attempted only when it is needed. On failure the
            // lock's own error is shown, and mAppLayer is closed before returning false.
            if (v_Verrouiller && !mAppLayer.Lock.Poser_Lock_Acces_CRM_Local())
            {
                str_Titre = mBag.Local.GetText(Asy.IdRes, "Titre_Verrouillage", "Accès au CRM", new string[] { });
                Afficher_Message(mAppLayer.Lock.ErrorMsg, str_Titre, MessageBoxImage.Hand);
                mAppLayer.Terminer();
                return false;
            }

            mBag.AddTraceOut("Poser_Verrouillage()");
            return true;
        }

        /// <summary>
        /// Supprime le verrou d'accès local au CRM s'il a été posé
        /// </summary>
        private void Contrôler_Verrouillage()
        {
            // Each test guards the next. With no app layer, no client connection or no lock set,
            // nothing happens, so Terminer and OnApplicationError can both call it.
            if (mAppLayer != null)
            {
                if (mAppLayer.Base_Client_Connectee)
                {
                    if (mAppLayer.Lock.Lock_Local_Acces_CRM_Pose)
                    {
                        mAppLayer.Lock.Supprimer_Lock_Acces_CRM_Local();
                    }
                }
            }
        }

        /// <summary>
        /// Affiche un message d'erreur sauf s'il vient d'être affiché
        /// </summary>
        private void Afficher_Erreur_Unique(string p_Message)
        {
            // Only repeats of the latest message are suppressed: A, A, B, A shows A, B, A. The
            // title is fixed as "Erreur".
            if (p_Message != mPreviousErrorMessage)
            {
                Afficher_Message(p_Message, "Erreur", MessageBoxImage.Hand);
                mPreviousErrorMessage = p_Message;
            }
        }

        /// <summary>
        /// Affiche un message, les erreurs sont aussi ajoutées au journal
        /// </summary>
        private void Afficher_Message(string p_Message, string p_Titre, MessageBoxImage p_Image)
        {
            // A blank message is replaced by the current stack trace text, so the dialog is never
            // empty. OnApplicationError's fallback relies on this by passing an empty string.
            if (string.IsNullOrWhiteSpace(p_Message))
            {
                p_Message = SystemTools.GetStacktrace(false, true);
            }

            // Only Hand messages are journaled. Journal failures, including a null mAppLayer, are
            // swallowed so the message is still displayed.
            if (p_Image == MessageBoxImage.Hand)
            {
                try
                {
                    mAppLayer.Ajouter_Info_Journal(p_Message);
                }
                catch
                {
                }
            }

            WpfHelper.Afficher_Message(p_Message, p_Titre, p_Image);
        }

        private MessageBoxResult Demander_Message(string p_Message, string p_Titre, MessageBoxButton p_Boutons, MessageBoxImage p_Image)
        {
            // Unlike Afficher_Message, nothing goes to the journal, and the button the user
            // pressed is returned.
            return MessageBox.Show(p_Message, p_Titre, p_Boutons, p_Image);
        }

        /// <summary>
        /// Vide le dossier temporaire de l'application
        /// </summary>
        public void f_Purger_Dossier_Temp()
        {
            string v_Dossier = string.Empty;
            // Path.GetTempPath ends with a separator, so plain concatenation gives the
            // ReflexClient folder inside the user's temporary folder.
            v_Dossier = Path.GetTempPath() + "ReflexClient";

            if (!Directory.Exists(v_Dossier))
            {
                return;
            }

            // Every file in every subfolder is deleted; the folders themselves remain.
            string[] v_Fichiers = Directory.GetFiles(v_Dossier, "*.*", SearchOption.AllDirectories);

            for (int i = 0; i < v_Fichiers.Length; i++)
            {
                FileTools.Delete_Permanently(v_Fichiers[i]);
            }
        }

        public void OnApplicationDispatcherError(DispatcherUnhandledExceptionEventArgs args, string source)
        {
            // Three outcomes. Binding errors are only traced and marked handled. Exceptions whose
            // Source is PresentationFramework are also traced and handled. Anything else goes to
            // OnApplicationError, which closes the main window. The traces share
            // mPreviousErrorMessage, so a repeat in a row is written once.
            BindingErrorException v_BindingError = args.Exception as BindingErrorException;

            // Les erreurs de binding sont seulement tracées
            if (v_BindingError != null)
            {
                string v_Message = "Erreur de binding : " + v_BindingError.TargetElement + "." + v_BindingError.TargetProperty + " -> " + v_BindingError.SourceObject + "." + v_BindingError.SourceProperty;

                if (v_Message != mPreviousErrorMessage)
                {
                    mBag.AddTrace(v_Message, 0);
                    mPreviousErrorMessage = v_Message;
                }

                // Setting Handled tells WPF the exception was dealt with, so the application keeps
                // running instead of terminating.
                args.Handled = true;
                return;
            }

            Exception v_Exception = args.Exception;
            if (v_Exception != null)
            {
                // ?. yields null when Source is null, and the comparison with
                // "PresentationFramework" is then false.
                string v_Source = v_Exception.Source?.ToString();

                if (v_Source == "PresentationFramework")
                {
                    string v_Message = "Erreur ignorée : " + v_Exception.Message;

                    if (v_Message != mPreviousErrorMessage)
                    {
                        mBag.AddTrace(v_Message, 0);
                        mPreviousErrorMessage = v_Message;
                    }

                    args.Handled = true;
                    return;
                }
            }

            OnApplicationError(args.Exception, source);
        }

        public void OnApplicationError(Exception ex, string p_source)
        {
            bool v_Fermer = false;
            string str_Message = string.Empty;

            try
            {
                // Stopping the timer and removing the lock are best effort; their failures are
                // swallowed so the error window still opens.
                mMainVM.Action_Arreter_Timer();
                Contrôler_Verrouillage();
            }
            catch
            {
            }

            try
            {
                Ouvrir_Fenetre_Erreur_Grave(ex, p_source);
                // v_Fermer becomes true on every path that reaches the outer finally, whether the
                // window opened or the fallback message ran, so the main window is always closed
                // afterwards.
                v_Fermer = true;
            }
            catch
            {
                try
                {
                    // str_Message is still empty here, so Afficher_Message shows the stack trace
                    // in its place.
                    Afficher_Message(str_Message, "Erreur", MessageBoxImage.Hand);
                }
                finally
                {
                    v_Fermer = true;
                }
            }
            finally
            {
                if (v_Fermer)
                {
                    Application.Current.MainWindow.Close();
                }
            }
        }

        public void OnTaskError(Exception ex)
        {
            // Only one level is unwrapped; task failures usually arrive wrapped in an
            // AggregateException. Errors while showing the window are swallowed, and the
            // application is not closed here.
            if (ex.InnerException != null)
            {
                ex = ex.InnerException;
            }

            try
            {
                Ouvrir_Fenetre_Erreur_Grave(ex, "OnTaskError");
            }
            catch
            {
            }
        }

        public void Ouvrir_Fenetre_Erreur_Grave_Thread_Principal(Exception ex, string p_source)
        {
            // Ne pas afficher deux fois la même erreur
            if (ex.Message == mDerniereErreurGrave)
            {
                return;
            }

            mDerniereErreurGrave = ex.Message;

            // Trace and journal failures are swallowed, so the window is still shown.
            try
            {
                string v_Trace = p_source + " : " + ex.ToString();
                mBag.AddTrace(v_Trace, 0);

                if (mAppLayer != null)
                {
                    mAppLayer.Ajouter_Info_Journal(v_Trace);
                }
            }
            catch
            {
            }

            frmErreur v_Frm = new frmErreur();
            v_Frm.AppName = "ReflexClient";
            v_Frm.Version = ReflexClient.Common.claGlobalInfo.Version_Produit;
            v_Frm.Organisation = mAppLayer.Registry_Srv_Organisation;
            v_Frm.AdminName = mAppLayer.Pref_Serveur.AdminName;
            v_Frm.AdminEmail = mAppLayer.Pref_Serveur.AdminEmail;
            v_Frm.SupportEmail = "support@editeur.example";
            v_Frm.Source_Exception = p_source;

            // The name and email come from mBag.UserInfo, and they are filled only when WinUser
            // exists.
            if (mMainVM.WinUser == null)
            {
                v_Frm.UserName = "";
                v_Frm.UserEmail = "";
            }
            else
            {
                v_Frm.UserName = mBag.UserInfo.Nom_Prenom;
                v_Frm.UserEmail = mBag.UserInfo.Email;
            }

            // The form is configured from the exception before it is shown modally, and the call
            // blocks until the user closes it.
            v_Frm.Formulaire_Configurer(ex);
            v_Frm.ShowDialog();
        }
    }
}
