/*
 * Base class for module views. It holds the bag, localisation and client-layer references, which
 * subclasses fill through Initialiser or directly. It finds the enclosing WindowBase lazily and
 * sends both view-model dialog requests and the view's own message boxes through that window's
 * dialog service. It also posts status-bar messages through Messenger and exposes a Title
 * dependency property, used as the default message box title.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;

using ReflexClient.Common;
using ReflexClient.Classes;
using ReflexClient.AppLayer;
using CalreVo.Wpf;
using CalreVo.Kernel;
using ReflexClient.ViewModels;

namespace ReflexClient.Views
{
    public class viewBase : UserControl
    {

        #region Fields

        //Variables de stockage des informations générales et de localisation
        protected claBag _oBag;
        /// <summary>
        /// Derived from the bag; Initialiser sets it to null when no bag is given.
        /// </summary>
        protected ClaLocalisation _oLocal;

        //Stockage lien objet AppLayer IHM
        protected ClaAppLayer _oBaseCliente;

        /// <summary>
        /// Cache filled on the first read of ParentWindow.
        /// </summary>
        protected WindowBase _ParentWindow;

        protected bool _View_est_Initialisee;
        #endregion

        /// <summary>
        /// Defaults to an empty string, binds two-way unless a binding says otherwise, and forces a
        /// re-render when it changes.
        /// </summary>
        public static readonly DependencyProperty TitleProperty =
       DependencyProperty.Register("Title", typeof(string),
       typeof(viewBase), new FrameworkPropertyMetadata(string.Empty,
           FrameworkPropertyMetadataOptions.AffectsRender |
               FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public claBag Bag
        {
            get
            {
                return _oBag;
            }
            set
            {
                // Only the bag is replaced here; _oLocal keeps its old value, unlike in
                // Initialiser.
                _oBag = value;
            }
        }

        // XAML properties
        [Browsable(true)]
        [Category("Controle")]
        
        [Description("Titre Module")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]

        public string Title
        {
            get
            {
                return (string)GetValue(TitleProperty);
            }
            set
            {
                SetValue(TitleProperty, value);
            }
        }

        #region Methodes


        public virtual void Initialiser(claBag p_oBag, ClaAppLayer p_oBaseCliente = null)
        {
            _oBaseCliente = p_oBaseCliente;
            _oBag = p_oBag;
            _oLocal = (p_oBag != null) ? p_oBag.Local : null;

            
        }

        public WindowBase ParentWindow
        {
            get
            {
                // The cast gives null when the control is not yet in a window or the host is not a
                // WindowBase; a null result is not cached, so the lookup runs again on the next
                // read.
                if (_ParentWindow == null)
                    _ParentWindow = Window.GetWindow(this) as WindowBase;    // Corriger le bug d'enregistrement DialogService pendant la conception

                return _ParentWindow;
            }
            set
            {
                _ParentWindow = value;
            }
        }

        public claRfxDialogService DialogService
        {
            get
            {
                // Without a parent window the getter returns null and the setter does nothing.
                if (ParentWindow == null)
                    return null;

                return ParentWindow.DialogService;
            }

            set
            {
                if (ParentWindow != null)
                    ParentWindow.DialogService = value;
            }
        }


        // Abonnement pour l'affichage des boites de dialogue (lancées depuis les ViewModels)
        protected void DialogService_Abonner(ViewModelBase p_ViewModel)
        {
            // The getter resolves and caches the window, and the handlers are then bound on
            // _ParentWindow; the window's DialogService must be set, since binding a delegate to a
            // null target throws.
            if (ParentWindow != null)
            {
                p_ViewModel.MessageBoxRequest += new EventHandler<MvvmMessageBoxEventArgs>(_ParentWindow.DialogService.ev_MessageBoxRequest);
                p_ViewModel.InputBoxRequest += new EventHandler<MvvmInputBoxEventArgs>(_ParentWindow.DialogService.ev_InputBoxRequest);
            }
        }

        protected void DialogService_Desabonner(ViewModelBase p_ViewModel)
        {
            if (ParentWindow != null)
            {
                try
                {
                    // New delegates with the same target and method compare equal to the ones
                    // added, so -= removes them; errors such as a DialogService now null are
                    // swallowed.
                    p_ViewModel.MessageBoxRequest -= new EventHandler<MvvmMessageBoxEventArgs>(_ParentWindow.DialogService.ev_MessageBoxRequest);
                    p_ViewModel.InputBoxRequest -= new EventHandler<MvvmInputBoxEventArgs>(_ParentWindow.DialogService.ev_InputBoxRequest);
                }
                catch { }
            }
        }


        public void MAJ_Barre_Statut(string p_message_1, string p_message_2)
        {
            // Sends the two texts as one array on the StatutBarre channel of the default
            // Messenger.
            Messenger.Default.Send(new string[] { p_message_1, p_message_2 }, eMessengerContext.StatutBarre);
        }

        public void RAZ_Barre_Statut()
        {
            // Sending two empty strings clears the status bar.
            Messenger.Default.Send(new string[] { "", "" }, eMessengerContext.StatutBarre);
        }


        // Méthodes d'affichage de boite de dialogues
        protected MessageBoxResult MessageBox_Show_Error(string p_msg, string p_title = "")
        {
            // Ajout systématique du message d'erreur dans le journal
            if (_oBaseCliente != null)
                _oBaseCliente.Ajouter_Info_Journal(p_msg);

            // Error and Stop both show the Hand icon with OK; Error differs only by writing to the
            // journal first.
            return MessageBox_Show(p_msg, p_title, MessageBoxImage.Hand, MessageBoxButton.OK);
        }

        protected MessageBoxResult MessageBox_Show_Stop(string p_msg, string p_title = "")
        {
            return MessageBox_Show(p_msg, p_title, MessageBoxImage.Hand, MessageBoxButton.OK);
        }

        protected MessageBoxResult MessageBox_Show_Exclamation(string p_msg, string p_title = "")
        {
            return MessageBox_Show(p_msg, p_title, MessageBoxImage.Exclamation, MessageBoxButton.OK);
        }

        protected MessageBoxResult MessageBox_Show(string p_msg, string p_title = "", MessageBoxImage p_image = MessageBoxImage.None, MessageBoxButton p_button = MessageBoxButton.OK,
                                                  MessageBoxResult p_defaultResult = MessageBoxResult.None, MessageBoxOptions p_options = MessageBoxOptions.None)
        {

            // An empty or whitespace title falls back to the view's Title property.
            if (string.IsNullOrWhiteSpace(p_title))
                p_title = this.Title;

            // Requires a parent WindowBase: without one DialogService is null and this call fails.
            return DialogService.MessageBox_Show(p_msg, p_title, p_image, p_button, p_defaultResult, p_options);

        }


        #endregion
    }
}
