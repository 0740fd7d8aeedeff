/*
 * Routes dialog requests from view models to WPF: message boxes, input boxes, opening external
 * files, toast notifications and file selection. Each instance keeps a parent window, an optional
 * user control and an optional claBag. Before each message box, input box or toast,
 * Actualiser_Fenetre_Parent fills in the parent window from the user control. When the caller is
 * not on that window's dispatcher thread, the call is re-run there synchronously. The claBag
 * supplies localized button labels and texts. Toasts appear only after Initialiser_Toaster has
 * created the notifiers.
 */
using ReflexClient.Toaster;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using ToastNotifications;
using ToastNotifications.Lifetime;
using ToastNotifications.Position;
using CalreVo.Kernel;

using ReflexClient.Classes;
using ReflexClient.Fenetres;

using ReflexCube;
using ReflexClient.Common;

namespace ReflexClient.Classes
{
    public partial class claRfxDialogService
    {
        // ReflexXML:1023
        //  Culture du fichier de ressources utilisé
        private claBag moBag;
        // ReflexXML:1023
        //  Fenêtre parente
        private Window moWindow;
        // RFX-85223 : Ajout de UserControl comme parent
        private UserControl moUserControl;
        // ReflexXML:1023
        public claBag Bag
        {
            get
            {
                return moBag;
            }
            set
            {
                moBag = value;
            }
        }
        // ReflexXML:1023
        //  Boîte de notification
        private Notifier moNotifier_Toaster;
        /// <summary>
        /// Second notifier, built by Configurer_Toaster_JSon in Initialiser_Toaster; Toaster_Send
        /// uses it only for Error notifications.
        /// </summary>
        private Notifier moNotifier_Toaster_JSon;

        // RFX-12412 : Nouveau gestionnaire de dialogue
        public claRfxDialogService(Window p_Window, claBag p_oBag)
        {
            this.moWindow = p_Window;
            this.moBag = p_oBag;
        }

        public claRfxDialogService(Window p_Window)
        {
            this.moWindow = p_Window;
            // Without a bag the dialogs keep the default button labels defined by their windows.
            this.moBag = null;
        }

        // RFX-85223
        public claRfxDialogService(UserControl p_UserControl)
        {
            // moWindow stays null here until Actualiser_Fenetre_Parent resolves it from the
            // control's hosting window at the first dialog or toast call.
            this.moUserControl = p_UserControl;
        }

        /// <summary>
        /// With no window and no control, MessageBox_Show falls back to the system MessageBox,
        /// InputBox_Show throws and toasts are dropped.
        /// </summary>
        public claRfxDialogService()
        {
        }

        //RFX-05924 : Ouvrir des fichier Excel ou autre extension format Windows
        public class StartProcessEventArgs : EventArgs
        {
            public string FileName { get; protected set; }
            public bool Translated { get; protected set; }
            /// <summary>
            /// When p_Translated is true, FileName is a format pattern containing {0}, which
            /// Start_Process_File replaces with a language code.
            /// </summary>
            public StartProcessEventArgs(string p_FileName, bool p_Translated = false)
            {
                this.FileName = p_FileName;
                this.Translated = p_Translated;
            }
        }

        //-----------------------------------------------------------------------------//
        // MESSAGEBOX
        //-----------------------------------------------------------------------------//
        
        /// <summary>
        /// Evenement pour afficher une messagebox de type CalreVo
        /// </summary>
        public void ev_MessageBoxRequest(object sender, CalreVo.Wpf.MvvmMessageBoxEventArgs e)
        {
            // The result is written back onto the event args, so the code that raised the event
            // can read it once this handler returns; the dialog is modal, so that happens only
            // after it closes.
            e.Result = MessageBox_Show(e.Msg, e.Title, e.Image, e.Button, e.DefaultResult, e.Options);

            if (e.Action != null)
            {
                // The optional callback receives the same result after the dialog has closed.
                e.Action(e.Result);
            }
        }
        
        // RFX-12412 : Nouvelle fenetre de dialog
        public MessageBoxResult MessageBox_Show(string p_msg, string p_title = "", MessageBoxImage p_image = MessageBoxImage.Asterisk, MessageBoxButton p_button = MessageBoxButton.OK, MessageBoxResult p_defaultResult = MessageBoxResult.None, MessageBoxOptions p_options = MessageBoxOptions.None)
        {
			// An empty or whitespace-only message is replaced by the current stack trace, so the
			// box never opens blank.
			if(string.IsNullOrWhiteSpace(p_msg))
			{
				p_msg = CalreVo.Kernel.SystemTools.GetStacktrace(false, true);
			}
            // Récupérer l'ancienne fenêtre cachée derrière
            // RFX-85223
            Actualiser_Fenetre_Parent();

            // A null window at this point means neither a window nor a resolvable user control was
            // given.
            if (this.moWindow != null)
            {
                // WPF windows can only be created and owned on the parent window's dispatcher
                // thread, so other threads take the Invoke branch below.
                if (this.moWindow.Dispatcher.CheckAccess())
                {
                    // Créer la nouvelle fenêtre
                    WinDialogMessage vWin = new WinDialogMessage(p_msg, p_title, p_image, p_button);
                    
                    // RFX-69908 : Pas de message d'erreur sur les infobulles ouvertes durant la fermeture de l'application.
                    try
                    {
                        // Setting Owner can throw while the parent window is closing; the
                        // exception is ignored and the dialog opens without an owner instead of
                        // failing.
                        vWin.Owner = this.moWindow;
                    }
                    catch { }

                    // RFX-37199
                    if (this.moBag != null)
                    {
                        // Button texts are replaced only when a bag is present; FirstLetterToUpper
                        // is applied to the Yes and No texts only.
                        vWin.btn_OK.Content = this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_OK"); // "&OK";
                        vWin.btn_YES.Content = CalreVo.Kernel.StringTools.FirstLetterToUpper(this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_YES")); // "&Oui";
                        vWin.btn_NO.Content = CalreVo.Kernel.StringTools.FirstLetterToUpper(this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_NO")); // "&Non";
                        vWin.btn_Cancel.Content = this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_CANCEL"); // "&Annuler";

                        vWin.btn_Copy.ToolTip = this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_DIALOG_MESSAGE_TIT_DIVDIALOG"); // "Copier dans le presse-papier";
                    }

                    // ShowDialog blocks until the dialog closes, so Result is final when it is
                    // read on the next line.
                    vWin.ShowDialog();
                    
                    MessageBoxResult vResult = vWin.Result;
                    vWin = null;
                    // Retour
                    return vResult;
                }
                else
                {
                    // Invoke blocks the calling thread until the dialog on the UI thread has
                    // closed; the recursive call then passes the CheckAccess test and returns its
                    // result here.
                    return this.moWindow.Dispatcher.Invoke<MessageBoxResult>(() =>
                        {
                            return this.MessageBox_Show(p_msg, p_title, p_image, p_button, p_defaultResult, p_options);
                        });
                }
            }
            else
            {
                // This branch is the only one that passes p_defaultResult and p_options on; the
                // custom window receives only the message, title, image and buttons.
                return MessageBox.Show(p_msg, p_title, p_button, p_image, p_defaultResult, p_options);
            }
        }

        //-----------------------------------------------------------------------------//
        // INPUTBOX
        //-----------------------------------------------------------------------------//

        /// <summary>
        /// Evenement pour afficher un inputbox de type CalreVo
        /// </summary>
        public void ev_InputBoxRequest(object sender, CalreVo.Wpf.MvvmInputBoxEventArgs e)
        {
            object vAnswer = null;
            // The answer comes back through an out parameter and is copied onto the event args
            // next to the bool result.
            e.Result = this.InputBox_Show(e.Question, e.Title, e.ErrorMsg, e.DefaultAnswer, out vAnswer);
            e.Answer = vAnswer;

            if (e.Action != null)
            {
                // The callback receives the answer, null when the dialog was cancelled, rather
                // than the bool result.
                e.Action(e.Answer);
            }
        }

        // RFX-12432
        /// <summary>
        /// Blindage de l'inputbox
        /// </summary>
        public bool InputBox_Show(string p_question, string p_title, string p_errorMsg, object p_defaultAnswer, out object p_Answer)
        {
            // RFX-85223
            Actualiser_Fenetre_Parent();

            // Unlike MessageBox_Show there is no system fallback: without a window the call
            // throws, and the exception message includes the title and the question.
            if (this.moWindow == null)
            {
                var vMsg = "Erreur, aucune fenetre associée à claRfxDialogService dans InputBox_Show";
                vMsg += Environment.NewLine + p_title + Environment.NewLine + p_question;
                throw new Exception(vMsg);
            }

            // The default answer is cast to string when the window is built, so it must be a
            // string or null or the cast throws.
            if (this.moWindow.Dispatcher.CheckAccess())
            {
                // Créer la nouvelle fenêtre
                WinDialogInput vWin = new WinDialogInput(p_question, p_title, p_errorMsg, (string)p_defaultAnswer);
                // Here Owner is set without a try block, so a failure propagates to the caller.
                vWin.Owner = this.moWindow;
                // RFX-37199
                if (this.moBag != null)
                {
                    vWin.btn_OK.Content = this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_OK");
                    vWin.btn_Cancel.Content = this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_GOLBAL_CANCEL");
                }

                bool? vHasAnwser = vWin.ShowDialog();

                // ShowDialog returns a nullable bool; only true counts as an answer, and false or
                // null gives a null answer and false.
                if (vHasAnwser == true)
                {
                    p_Answer = vWin.Answer;
                    return true;
                }
                else
                {
                    p_Answer = null;
                    return false;
                }
            }
            else
            {
                p_Answer = null;
                object vAnswer = null;
                // An out parameter cannot be used inside a lambda, so the nested call writes into
                // the local vAnswer, which is copied out after Invoke returns.
                var vResult = this.moWindow.Dispatcher.Invoke<bool>(() =>
                {
                    return this.InputBox_Show(p_question, p_title, p_errorMsg, p_defaultAnswer, out vAnswer);
                });
                p_Answer = vAnswer;
                return vResult;
            }
        }

        // RFX-05924 : Gestion d'ouverture de fenetre fille, (Excel, Word)
        public void ev_StartProcessRequest(object sender, StartProcessEventArgs e)
        {
            Start_Process_File(e.FileName, e.Translated);
        }

        /// <summary>
        /// Tâche fictive pour pouvoir démarrer une application externe, gère la version localisée, la chaine doit contenir {0} pour la localisation
        /// </summary>
        public void Start_Process_File(string p_FilePath, bool p_with_language_suffix = false)
        {
            // vFile stays null when no candidate file is found; File.Exists(null) returns false,
            // so the method then returns without starting anything.
            string vFile = null;
            // Example: with pattern "Doc\Guide_{0}.xlsx" and Local.Language "eng", the candidate
            // is BaseDirectory + DirRootDos + "Doc\Guide_eng.xlsx".
            if (p_with_language_suffix) // p_FilePath contient {0}
            {
                // Rechercher version localisée avec suffixe
                string vFileWithSuffix = AppDomain.CurrentDomain.BaseDirectory + Pro.Path2.Cons.DirRootDos + string.Format(p_FilePath, this.moBag.Local.Language);
                if (File.Exists(vFileWithSuffix))
                {
                    vFile = vFileWithSuffix;
                }
                else // RFX-44502 : Fail safe si fichier localisé non trouvé
                {
                    // If the localized file is missing, the same pattern is tried again with
                    // "fra"; when that is missing too, vFile stays null.
                    vFileWithSuffix = AppDomain.CurrentDomain.BaseDirectory + Pro.Path2.Cons.DirRootDos + string.Format(p_FilePath, "fra");
                    if (File.Exists(vFileWithSuffix))
                    {
                        vFile = vFileWithSuffix;
                    }
                }
            }
            else
            {
                // A path without the suffix flag is used as given, without the base directory
                // prefix, so a relative path resolves against the current working directory.
                vFile = p_FilePath;
            }

            // Vérifier existence du fichier
            if (!File.Exists(vFile)) return;

            this.Start_Process(vFile);
        }

        public void Start_Process(string p_Command)
        {
            // Any failure to start the process is swallowed and the caller gets no signal.
            try
            {
                System.Diagnostics.Process process = new System.Diagnostics.Process();

                process.StartInfo.FileName = p_Command;
                process.StartInfo.Arguments = "";
                process.StartInfo.CreateNoWindow = true;

                process.Start();
                // Close only releases the Process object's handle; the started application keeps
                // running.
                process.Close();
            }
            catch
            {
            }
        }

        public void Initialiser_Toaster(Window p_ParentWindow)
        {
            // Main toasts expire after 5 seconds, at most 5 are shown at a time, they are anchored
            // to the bottom centre of the parent window and are 350 pixels wide.
            this.moNotifier_Toaster = new Notifier(cfg =>
            {
                cfg.LifetimeSupervisor = new TimeAndCountBasedLifetimeSupervisor(TimeSpan.FromSeconds(5), MaximumNotificationCount.FromCount(5));

                cfg.PositionProvider = new WindowPositionProvider(p_ParentWindow, Corner.BottomCenter, 0, 0);

                cfg.DisplayOptions.Width = 350;
            });

            // The Error notifier is built with the same parent window, but its settings come from
            // Configurer_Toaster_JSon.
            this.moNotifier_Toaster_JSon = new Notifier(cfg => Configurer_Toaster_JSon(cfg, p_ParentWindow));
        }

        /// <summary>
        /// Only the main notifier is disposed and cleared. Afterwards Toaster_Send returns early
        /// for every notification type, because its check tests only moNotifier_Toaster.
        /// </summary>
        public void Toaster_Terminer()
        {
            if (this.moNotifier_Toaster != null)
            {
                this.moNotifier_Toaster.Dispose();
            }
            this.moNotifier_Toaster = null;
        }

        // RFX-12751 - Toaster messenger
        public void Toaster_Send_Success(string p_message, string p_title = "")
        {
            var vToaster = new claMessengerToast(eMessengerNotification.Success, p_message);
            this.Toaster_Send(vToaster);
        }

        public void Toaster_Send_Information(string p_message, string p_title = "")
        {
            var vToaster = new claMessengerToast(eMessengerNotification.Information, p_message);
            this.Toaster_Send(vToaster);
        }

        public void Toaster_Send_Warning(string p_message, string p_title = "")
        {
            var vToaster = new claMessengerToast(eMessengerNotification.Warning, p_message);
            this.Toaster_Send(vToaster);
        }

        public void Toaster_Send_Error(string p_message, string p_title = "")
        {
            var vToaster = new claMessengerToast(eMessengerNotification.Error, p_message);
            this.Toaster_Send(vToaster);
        }

        public void Toaster_Send(claMessengerToast p_Toast)
        {
            // Récupérer l'ancienne fenêtre cachée derrière
            // RFX-85223
            Actualiser_Fenetre_Parent();

            // Without a resolvable window the toast is dropped silently.
            if (this.moWindow == null)
            {
                return;
            }

            // The call is re-run synchronously on the window's dispatcher thread and returns once
            // the toast has been sent there.
            if (!this.moWindow.Dispatcher.CheckAccess()) // Si le moNotifier_Toaster n'est null il sera aussi différent de null l'autre thread
            {
                this.moWindow.Dispatcher.Invoke(() => this.Toaster_Send(p_Toast));
                return;
            }

            // This test runs on the UI thread, so a notifier that was never initialised or was
            // already disposed simply suppresses the toast.
            if (this.moNotifier_Toaster == null)
            {
                return;
            }

            // Success, Information and Warning go to the main notifier and Error goes to the
            // second one; any other value shows nothing.
            switch (p_Toast.Notification)
            {
                case eMessengerNotification.Success:
                    this.moNotifier_Toaster.Send_Toast_Success(p_Toast.Titre, p_Toast.Message);
                    break;
                case eMessengerNotification.Information:
                    this.moNotifier_Toaster.Send_Toast_Information(p_Toast.Titre, p_Toast.Message);
                    break;
                case eMessengerNotification.Warning:
                    this.moNotifier_Toaster.Send_Toast_Warning(p_Toast.Titre, p_Toast.Message);
                    break;
                case eMessengerNotification.Error:
                    this.moNotifier_Toaster_JSon.Send_Toast_Error(p_Toast.Titre, p_Toast.Message);
                    break;
            }
        }

        //-----------------------------------------------------------------------------//
        // PATH
        //-----------------------------------------------------------------------------//

        // ReflexXML:1023
        // RFX-15084 - Mise en place du multiselect
        //  Formulaire permettant de sélectionner un ou plusieurs fichiers
        public static List<string> Ask_File_Path(ClaLocalisation p_local, string p_initDirectory, bool p_multiSelect, int p_maxSizeKo = -1, string p_extensionFilter = "All files (*.*)|*.*")
        {
            // Holds the selected files that exceed the size limit; they are reported together in
            // one message after the dialog closes.
            List<string> vMsgBx = new List<string>();
            List<string> vFilePaths = new List<string>();
            Microsoft.Win32.OpenFileDialog vFileDiag = new Microsoft.Win32.OpenFileDialog();

            string vInitDirectory;
            // A missing or invalid start folder falls back to the user's Documents folder.
            if (Directory.Exists(p_initDirectory))
            {
                vInitDirectory = p_initDirectory;
            }
            else
            {
                vInitDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            vFileDiag.InitialDirectory = vInitDirectory;

            vFileDiag.Multiselect = p_multiSelect;
            try
            {
                // The Filter setter throws ArgumentException on a malformed filter string; the
                // empty filter then lets the dialog list every file.
                vFileDiag.Filter = p_extensionFilter;
            }
            catch (ArgumentException)
            {
                // RFX-48682 : autorise l'utilisateur à choisir un type de fichier differement dans le folder dialog windown
                vFileDiag.Filter = string.Empty; 
            }

            int vMoSizeKo = -1;
            if (p_maxSizeKo != -1)   // Si une taille maximale est spécifiée retransposer la valeur en Mo
            {
                // Integer division converts the limit to megabytes for the message only: 2048
                // gives 2 and 1500 gives 1.
                vMoSizeKo = p_maxSizeKo / 1024;
            }

            var vShowResult = vFileDiag.ShowDialog();
            if (vShowResult == true)
            {
                string[] vFileName2 = vFileDiag.FileNames;
                for (int vi_File = 0; vi_File < vFileName2.Length; vi_File++)
                {
                    string vFileName3 = vFileName2[vi_File];
                    FileInfo vFileInfo = new FileInfo(vFileName3);

                    if (File.Exists(vFileName3))
                    {
                        if (p_maxSizeKo != -1)                                                               // Si une taille maximale est spécifiée
                        {
                            // The limit is in kilobytes and Length is in bytes: with a 500 limit,
                            // a file over 512000 bytes is rejected.
                            if (vFileInfo.Length > p_maxSizeKo * 1024)                                       // Et qu'elle est dépassée par le fichier
                            {
                                vMsgBx.Add(vFileName3);                                                 // Le fichier erroné va alimenter une liste de messages d'erreurs, la liste n'apparaitra qu'à la dernière sélection faite
                            }
                            else
                            {
                                vFilePaths.Add(vFileName3);
                            }
                        }
                        else
                        {
                            vFilePaths.Add(vFileName3);
                        }
                    }
                }
            }

            string vText = null;
            // One rejected file gives a message that names it; two or more give an introduction
            // followed by one file name per line.
            if (vMsgBx.Count == 1)
            {
                vText = p_local.GetText(Asy.IdRes, "WIN_WPF_TXL_MSGBX_FCH_TRO_GRS_INTRO_UNIQUE", Path.GetFileName(vMsgBx[0]), vMoSizeKo.ToString());
            }
            if (vMsgBx.Count > 1)
            {
                vText = p_local.GetText(Asy.IdRes, "WIN_WPF_TXL_MSGBX_FCH_TRO_GRS_INTRO", vMoSizeKo.ToString());
                vText += Environment.NewLine;
                foreach (var item in vMsgBx)
                {
                    vText += Path.GetFileName(item) + Environment.NewLine;
                }
            }
            if (!string.IsNullOrEmpty(vText))
            {
                string vCaption = p_local.GetText(Asy.IdRes, "WIN_WPF_TXL_MSGBX_FCH_TRO_GRS_TITRE");
                // This service has no window, so the message uses the system MessageBox. When the
                // dialog was cancelled, vMsgBx is empty and no message appears.
                claRfxDialogService I_MsgBox = new claRfxDialogService();
                I_MsgBox.MessageBox_Show(vText, vCaption, System.Windows.MessageBoxImage.Hand);
            }

            // Only existing files within the limit are returned; when the dialog is cancelled the
            // list is empty.
            return vFilePaths;
        }

        //-----------------------------------------------------------------------------//
        // AUTRE
        //-----------------------------------------------------------------------------//

        // RFX-14019
        public string Construire_Texte_Nb_Elements(System.Data.DataView p_dv_Liste)
        {
            // Si plusieurs lignes
            if (p_dv_Liste.Count > 1)
            {
                // The "###,###" format inserts the culture's group separators and keeps the
                // trailing space: 1234567 becomes "1,234,567 " in an English culture.
                return this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_TEXTBLOCK_RESSOURCE_DISPO_TITRE_ELEMENTS", p_dv_Liste.Count.ToString("###,### "));
            }
            else
            {
                // Si une ligne
                if (p_dv_Liste.Count == 1)
                {
                    // Exactly one row uses the singular text, with no count in it.
                    return this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_TEXTBLOCK_RESSOURCE_DISPO_TITRE_ELEMENT");
                }
                // Si Aucune
                else
                {
                    // Zero rows use the empty-list text.
                    return this.moBag.Local.GetText(Asy.IdRes, "WIN_WPF_TEXTBLOCK_RESSOURCE_DISPO_TITRE_AUCUN_ELEMENT");
                }
            }
        }

        // RFX-85223 : Gestion de nouvelles fenêtres dans une fenêtre
        private void Actualiser_Fenetre_Parent()
        {
            // The window is resolved only while it is null; once set, it is kept for the lifetime
            // of this instance. A control not yet in a window leaves it null, so the lookup is
            // retried on the next call.
            if (this.moWindow == null)
            {
                if (this.moUserControl != null)
                {
                    // Alimenter la fenêtre parente par la fenêtre du UC
                    this.moWindow = Window.GetWindow(this.moUserControl);
                }
            }
        }
    }
}
