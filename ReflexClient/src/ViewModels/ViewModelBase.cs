using ReflexClient.AppLayer;
using ReflexClient.Common;
using CalreVo.Kernel;
using System;
using System.Runtime.ExceptionServices;
using System.Windows;
using CalreVo.Wpf;

namespace ReflexClient.ViewModels
{
    public abstract class ViewModelBase : ObservableObject
    {
        #region Variables

        // Le ViewModel est il initialisé ?
        protected bool _ViewModel_est_Initialise;

        // La couche bag
        protected claBag _oBag;

        // La localisation provenant du claBag
        protected ClaLocalisation _oLocal;

        // La couche d'acces aux données 
        protected ClaAppLayer _oBaseCliente;

        // Le mode de saisie actif
        protected eModeSaisie _ModeSaisie;

        // Le mode silencieux (pas de question posée a l'utilisateur)
        protected bool _ModeAutonome;

        // Désigne si le viewmodel est sur la vue active
        protected bool _Vue_est_active;

        // La modèle est il actuellement chargé ?
        protected bool _back_Model_est_Charge;

        // La configuration est elle modifiée?
        private readonly bool _back_Configuration_est_Modifiee;

        // Titre affiché en haut du VM
        private string _back_View_Title;

        // L'utilisateur est il autorisé a modifier les fiches ouvertes en mode Lecture ?
        private bool _back_editionEnLigneEstAutorisee;

        // Suppression autorisés en mode lecture
        private bool _back_Suppression_est_autorisee;

        // Réactivation autorisés en mode actif
        private bool _back_Reactivation_est_autorisee;

        // Duplication autorisée en mode lecture
        private bool _back_Duplication_est_autorisee;

        // Désigne si le mode de saisie est actuellement en création
        private bool _back_Mode_saisie_est_en_creation;


        #endregion

        #region Constructeurs & Destructeurs

        // Constructeur
        public ViewModelBase(claBag p_oBag, ClaAppLayer p_oBaseCliente = null)
        {
            // Le claBag
            _oBag = p_oBag;
            _oLocal = p_oBag?.Local;

            // La couche de donnée
            _oBaseCliente = p_oBaseCliente;

            // Le ViewModel n'est pas initialisé par défaut
            _ViewModel_est_Initialise = false;

            // Le mode de saisie par défaut
            _ModeSaisie = eModeSaisie.Lecture;

            // Le mode complémentaire
            _ModeAutonome = false;

            // La vue n'est pas active
            _Vue_est_active = false;

            // Le titre de la vue
            ViewTitle = string.Empty;
        }
        #endregion

        #region Propriétés

        public claBag Bag
        {
            get { return _oBag; }
            set
            {
                _oBag = value;
            }
        }

        public ClaAppLayer BaseCliente
        {
            get { return _oBaseCliente; }
            set
            {
                _oBaseCliente = value;
            }
        }


        // Renvoyer le mode de saisie en cours
        public eModeSaisie ModeSaisie
        {
            get { return _ModeSaisie; }
        }

        // Le mode Silencieux
        public bool ModeSilencieux
        {
            get { return _ModeAutonome; }
        }

        public bool Vue_est_active
        {
            get { return _Vue_est_active; }
        }

        // Retourne vrai si la configuration est modifiée
        public virtual bool Configuration_est_Modifiee
        {
            get { return _back_Configuration_est_Modifiee; }
        }

        // Titre de la page entre les logs et la barre d'état
        public string ViewTitle
        {
            get { return _back_View_Title; }
            set
            {
                SetProperty(ref _back_View_Title, value);
            }
        }

        // Vrai si le model est actuellement chargé en mémoire
        public bool Model_est_Charge
        {
            get { return _back_Model_est_Charge; }
            set
            {
                SetProperty(ref _back_Model_est_Charge, value);
            }
        }

        // L'utilisateur est il autorisé a modifier l'objet en mode lecture
        public bool Modification_est_autorisee
        {
            get { return _back_editionEnLigneEstAutorisee; }
            set
            {
                SetProperty(ref _back_editionEnLigneEstAutorisee, value);
            }
        }


        // L'utilisateur est il autorisé a supprimer en mode lecture
        public bool Suppression_est_autorisee
        {
            get { return _back_Suppression_est_autorisee; }
            set
            {
                SetProperty(ref _back_Suppression_est_autorisee, value);
            }
        }

        // L'utilisateur est il autorisé a réactiver un objet
        public bool Reactivation_est_autorisee
        {
            get { return _back_Reactivation_est_autorisee; }
            set
            {
                SetProperty(ref _back_Reactivation_est_autorisee, value);
            }
        }


        // L'utilisateur est il autorisé a dupliquer l'objet affiché en mode lecture
        public bool Duplication_est_autorisee
        {
            get { return _back_Duplication_est_autorisee; }
            set
            {
                SetProperty(ref _back_Duplication_est_autorisee, value);
            }
        }

        // Le mode de saisie est il en création
        public bool Mode_saisie_est_en_creation
        {
            get { return _back_Mode_saisie_est_en_creation; }
            set
            {
                SetProperty(ref _back_Mode_saisie_est_en_creation, value);
            }
        }
        #endregion

        #region Events

        // Event a la fin du chargement de la vue
        event EventHandler _ViewModel_Initialise;
        public event EventHandler ViewModel_Initialise
        {
            add
            {
                EventHandler temp;
                EventHandler comparand;
                do
                {
                    comparand = _ViewModel_Initialise;
                    temp = comparand + value;
                } while (System.Threading.Interlocked.CompareExchange(ref _ViewModel_Initialise, temp, comparand) != comparand);
            }
            remove
            {
                EventHandler temp;
                EventHandler comparand;
                do
                {
                    comparand = _ViewModel_Initialise;
                    temp = comparand - value;
                }
                while (System.Threading.Interlocked.CompareExchange(ref _ViewModel_Initialise, temp, comparand) != comparand);
            }
        }

        protected void Raise_ViewModel_Initialise(EventArgs e)
        {
            if (_ViewModel_Initialise != null)
            {
                _ViewModel_Initialise(this, e);
            }
        }
        // Event au rechargement des paramètres statiques
        event EventHandler _Model_Charge;
        public event EventHandler Model_Charge
        {
            add
            {
                EventHandler temp;
                EventHandler comparand;
                do
                {
                    comparand = _Model_Charge;
                    temp = comparand + value;
                } while (System.Threading.Interlocked.CompareExchange(ref _Model_Charge, temp, comparand) != comparand);
            }
            remove
            {
                EventHandler temp;
                EventHandler comparand;
                do
                {
                    comparand = _Model_Charge;
                    temp = comparand - value;
                }
                while (System.Threading.Interlocked.CompareExchange(ref _Model_Charge, temp, comparand) != comparand);
            }
        }
        protected void Raise_Model_Charge(EventArgs e)
        {
            if (_Model_Charge != null)
            {
                _Model_Charge(this, e);
            }
        }

        // Event de demande de réaffichage d'infos
        event EventHandler _Model_ReAffiche;
        public event EventHandler Model_ReAffiche
        {
            add
            {
                EventHandler temp;
                EventHandler comparand;
                do
                {
                    comparand = _Model_ReAffiche;
                    temp = comparand + value;
                } while (System.Threading.Interlocked.CompareExchange(ref _Model_ReAffiche, temp, comparand) != comparand);
            }
            remove
            {
                EventHandler temp;
                EventHandler comparand;
                do
                {
                    comparand = _Model_ReAffiche;
                    temp = comparand - value;
                }
                while (System.Threading.Interlocked.CompareExchange(ref _Model_ReAffiche, temp, comparand) != comparand);
            }
        }
        protected void Raise_Model_ReAffiche(EventArgs e)
        {
            if (_Model_ReAffiche != null)
            {
                _Model_ReAffiche(this, e);
            }
        }

        // Event au déchargement des paramètres statiques
        event RequestEventHandler _Model_Dechargement;
        public event RequestEventHandler Model_Dechargement
        {
            add
            {
                RequestEventHandler temp;
                RequestEventHandler comparand;
                do
                {
                    comparand = _Model_Dechargement;
                    temp = comparand + value;
                } while (System.Threading.Interlocked.CompareExchange(ref _Model_Dechargement, temp, comparand) != comparand);
            }
            remove
            {
                RequestEventHandler temp;
                RequestEventHandler comparand;
                do
                {
                    comparand = _Model_Dechargement;
                    temp = comparand - value;
                }
                while (System.Threading.Interlocked.CompareExchange(ref _Model_Dechargement, temp, comparand) != comparand);
            }
        }
        protected void Raise_Model_Dechargement(RequestEventArgs e)
        {
            if (_Model_Dechargement != null)
            {
                _Model_Dechargement(this, e);
            }
        }
        #endregion

        #region Méthodes

        // Changer le mode de saisie actuel
        public void Changer_ModeSaisie(eModeSaisie p_ModeSaisie)
        {
            _ModeSaisie = p_ModeSaisie;
            Mode_saisie_est_en_creation = false;
            switch (p_ModeSaisie)
            {
                case eModeSaisie.Inactif:
                    {
                        Modification_est_autorisee
                            = Duplication_est_autorisee
                            = Suppression_est_autorisee
                            = Mode_saisie_est_en_creation
                            = false;
                        break;
                    }
                case eModeSaisie.Creation:
                    {
                        Modification_est_autorisee = true;
                        Duplication_est_autorisee = false;
                        Suppression_est_autorisee = false;
                        Mode_saisie_est_en_creation = true;
                        break;
                    }
                case eModeSaisie.Modification:
                    {
                        Modification_est_autorisee = true;
                        Duplication_est_autorisee = true;
                        Suppression_est_autorisee = true;
                        break;
                    }
                case eModeSaisie.ModificationRefusee:
                    {
                        Modification_est_autorisee = true;
                        Suppression_est_autorisee = false;
                        Duplication_est_autorisee = false;
                        break;
                    }
                case eModeSaisie.Duplication:
                    {
                        Modification_est_autorisee = false;
                        Duplication_est_autorisee = true;
                        Suppression_est_autorisee = false;
                        break;
                    }
                default:
                    {
                        // Le other
                        Modification_est_autorisee = false;
                        Duplication_est_autorisee = false;
                        Suppression_est_autorisee = false;
                        break;
                    }
            }
        }

        // Méthodes par défaut

        // Activation de la vue
        public void Activer_vue()
        {
            _Vue_est_active = true;
        }

        // Déchargement des services / messenger
        public virtual void Terminer()
        {
            _Vue_est_active = false;
        }

        // Ne pas appeler le traitement messenger pour cette vue
        public void Messenger_Desabonner()
        {
            Messenger.Default.Unregister<claMessengerSelection>(this);
        }

        // 07/03/2016 : Utilisation de MessageBox_Show_Error
#pragma warning disable 1591
        public MessageBoxResult MessageBox_Show_Error(string p_msg, string p_title = "")
        {
            if (_oBaseCliente != null)
            {
                _oBaseCliente.Ajouter_Info_Journal(p_msg);
            }
            return MessageBox_Show(p_msg, p_title, MessageBoxImage.Hand, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
        }

        // 07/03/2016 : Utilisation de MessageBox_Show_Stop
        public MessageBoxResult MessageBox_Show_Stop(string p_msg, string p_title = "")
        {
            return MessageBox_Show(p_msg, p_title, MessageBoxImage.Hand, MessageBoxButton.OK, MessageBoxResult.None, MessageBoxOptions.None);
        }
#pragma warning restore 1591

        /// <summary>
        /// Demande d'affichage d'une messagebox via l'évènement MessageBoxRequest
        /// </summary>
        /// <param name="p_msg">Le message</param>
        /// <param name="p_title">Titre de la boite de dialogue (par défaut vide)</param>
        /// <param name="p_image">Image affichée (par défaut aucune)</param>
        /// <param name="p_button">Boutons (par défaut Ok)</param>
        /// <param name="p_defaultResult">Valeur par défaut (par défaut None)</param>
        /// <param name="p_options">Options (par défaut aucune)</param>
        public MessageBoxResult MessageBox_Show(string p_msg, string p_title = "", MessageBoxImage p_image = MessageBoxImage.None, MessageBoxButton p_button = MessageBoxButton.OK, MessageBoxResult p_defaultResult = MessageBoxResult.None, MessageBoxOptions p_options = MessageBoxOptions.None)
        {
            return MessageBox_Show_And_Execute(null, p_msg, p_title, p_image, p_button, p_defaultResult, p_options);
        }

        /// <summary>
        /// Demande d'affichage d'une messagebox via l'évènement MessageBoxRequest
        /// </summary>
        /// <param name="p_msg">Le message</param>
        /// <param name="p_title">Titre de la boite de dialogue (par défaut vide)</param>
        /// <param name="p_image">Image affichée (par défaut information)</param>
        /// <param name="p_button">Boutons (par défaut Ok)</param>
        /// <param name="p_defaultResult">Valeur par défaut (par défaut None)</param>
        /// <param name="p_options">Options (par défaut aucune)</param>
        public MessageBoxResult MessageBox_Show_And_Execute(Action<MessageBoxResult> p_action, string p_msg, string p_title = "", MessageBoxImage p_image = MessageBoxImage.Asterisk, MessageBoxButton p_button = MessageBoxButton.OK, MessageBoxResult p_defaultResult = MessageBoxResult.None, MessageBoxOptions p_options = MessageBoxOptions.None)
        {
            var messageBoxEventArgs = new MvvmMessageBoxEventArgs(p_action, p_msg, p_title, p_image, p_button, p_defaultResult, p_options);
#pragma warning disable 1591
            if (string.IsNullOrWhiteSpace(p_msg))
            {
                p_msg = " Message vide !!! " + Environment.NewLine + SystemTools.GetStacktrace(false, true);
            }
#pragma warning restore 1591
            if (
                _oBag.GlobalInfo.ModeBatch
                )
            {
                _oBag.Batch.Journal.AjouterInfo(p_msg)
#pragma warning disable 1591
                    ;
                messageBoxEventArgs.Result = MessageBoxResult.OK;
            }
#pragma warning restore 1591
            else if (MessageBoxRequest != null
                )
            {
                MessageBoxRequest(this, messageBoxEventArgs);
            }
            else
            {
                try
                {
                    // Interception of error if the useractivity service is not available
                    messageBoxEventArgs.Result = MessageBox.Show(p_msg, p_title, p_button, p_image, p_defaultResult, p_options);
                }
                catch
                {
                    // Cannot decide which behavior is the best in this case, so possibility to tweak the viewmodel
                }
            }
            return messageBoxEventArgs.Result;
        }


        // Show a MessageBox and raise an event to listen
        // Events are declared in Behavior
        public event EventHandler<MvvmMessageBoxEventArgs> MessageBoxRequest;

        // Show an input dialog
        public event EventHandler<MvvmInputBoxEventArgs> InputBoxRequest;

        /// <summary>
        /// Demande d'affichage d'une input box via l'évènement InputBoxRequest
        /// </summary>
        /// <param name="p_question">Le message</param>
        /// <param name="p_title">Titre de la boite de dialogue</param>
        /// <param name="p_errorMsg">Message d'erreur associé</param>
        /// <param name="p_defaultAnswer">Valeur par défaut</param>
        /// <param name="p_Answer">Réponse</param>
        public bool InputBox_Show(string p_question, string p_title, string p_errorMsg, object p_defaultAnswer, out object p_Answer)
        {
            return InputBox_Show_And_Execute(null, p_question, p_title, p_errorMsg, p_defaultAnswer, out p_Answer);
        }

        /// <summary>
        /// Demande d'affichage d'une input box via l'évènement InputBoxRequest
        /// </summary>
        /// <param name="p_question">Le message</param>
        /// <param name="p_title">Titre de la boite de dialogue</param>
        /// <param name="p_errorMsg">Message d'erreur associé</param>
        /// <param name="p_defaultAnswer">Valeur par défaut</param>
        /// <param name="p_Answer">Réponse</param>
        public bool InputBox_Show_And_Execute(Action<object> p_action, string p_question, string p_title, string p_errorMsg, object p_defaultAnswer, out object p_Answer)
        {
            var messageInputBoxArgs = new MvvmInputBoxEventArgs(p_action, p_question, p_title, p_errorMsg, p_defaultAnswer);

            if (InputBoxRequest != null)
            {
                InputBoxRequest(this, messageInputBoxArgs);
            }
            p_Answer = messageInputBoxArgs.Answer;

            return messageInputBoxArgs.Result;
        }

        // 05/10/2016 : Ajout des fonctions toaster
        // Toaster de SUCCESS
        public void Toaster_Send_Success(string p_message, string p_title = "")
        {
            Messenger.Default.Send(new claMessengerToast(eMessengerNotification.Success, p_message),
                eMessengerContext.ContextToaster);
            return;
        }
        // Toaster de INFORMATION
        public void Toaster_Send_Information(string p_message, string p_title = "")
        {
            Messenger.Default.Send(new claMessengerToast(eMessengerNotification.Information, p_message),
                eMessengerContext.ContextToaster);
            return;
        }
        // Toaster de Warning
        public void Toaster_Send_Warning(string p_message, string p_title = "")
        {
            Messenger.Default.Send(new claMessengerToast(eMessengerNotification.Warning, p_message),
                eMessengerContext.ContextToaster);
            return;
        }
        // Toaster de Error
        public void Toaster_Send_Error(string p_message, string p_title = "")
        {
            Messenger.Default.Send(new claMessengerToast(eMessengerNotification.Error, p_message),
                eMessengerContext.ContextToaster);
            return;
        }


        /// <summary>
        /// Affiche des messages dans la barre basse d'information
        /// </summary>
        /// <param name="p_message_1">Message gauche</param>
        /// <param name="p_message_2">Message droite</param>
        public void MAJ_Barre_Statut(string p_message_1, string p_message_2)
        {
            string[] infos = new[] { p_message_1, p_message_2 };
            Messenger.Default.Send(infos, eMessengerContext.ContextMainWindow);
        }

        /// <summary>
        /// Réinitialisation de la barre d'info
        /// </summary>
        public void RAZ_Barre_Statut()
        {
            string[] infos = new[] { "", "" };
            Messenger.Default.Send(infos, eMessengerContext.ContextMainWindow);
        }
        #endregion
    }
}
