/*
 * A reusable bottom button bar that exposes bindable dependency properties for an identifier text
 * and for showing Delete, Restore, Cancel and OK buttons, and passes each button's click on
 * through a public event of its own. Delete and Restore visibility are kept mutually exclusive by
 * two property-changed callbacks: setting either one to true sets the other to false. Cancel and
 * OK start visible, while Delete, Restore and OK-as-default start false.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlBarreBoutonsBas.xaml
    /// </summary>
    public partial class ctlBarreBoutonsBas : UserControl
    {
        //Permet l'affictae de l'Id texte à gauche de la bare de boutons
        public static readonly DependencyProperty Texte_IdProperty = DependencyProperty.Register("Texte_Id", typeof(string), typeof(ctlBarreBoutonsBas));

        /// <summary>
        /// Registered without metadata, so the text defaults to null; these attributes only affect
        /// how designers list and serialize the property.
        /// </summary>
        [Description("Texte de l'identifiant, affiché à gauche"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Texte_Id
        {
            set { SetValue(Texte_IdProperty, value); }
            get { return (string)GetValue(Texte_IdProperty); }
        }

        //COntrole la visibilité du bouton Delete
        public static readonly DependencyProperty btn_Delete_est_VisibleProperty = DependencyProperty.Register("btn_Delete_est_Visible", typeof(bool), typeof(ctlBarreBoutonsBas),
                                                                                     new PropertyMetadata(ChangeBoolean_Delete));
        [Description("Indique que le bouton Delete est visible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btn_Delete_est_Visible
        {
            // XAML and bindings write through the dependency property system without calling this
            // setter, so the exclusion rule lives in ChangeBoolean_Delete rather than here.
            set { SetValue(btn_Delete_est_VisibleProperty, value); }
            get { return (bool)GetValue(btn_Delete_est_VisibleProperty); }
        }

        /// <summary>
        /// Runs on every change of btn_Delete_est_Visible but acts only when the new value is true.
        /// Example: Restore is true and Delete is set to true, so Restore is set to false;
        /// ChangeBoolean_Restore then runs, sees false and does nothing, so the callbacks cannot
        /// loop. Setting Delete to false leaves Restore unchanged.
        /// </summary>
        private static void ChangeBoolean_Delete(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ctlBarreBoutonsBas MaControle = (ctlBarreBoutonsBas)d;
            if (MaControle.btn_Delete_est_Visible)
                MaControle.btn_Restore_est_Visible = false;
        }

        /// <summary>
        /// Mirror of the Delete property, with a default of false and its own callback enforcing
        /// the same exclusion.
        /// </summary>
        public static readonly DependencyProperty btn_Restore_est_VisibleProperty = DependencyProperty.Register("btn_Restore_est_Visible", typeof(bool), typeof(ctlBarreBoutonsBas),
                                                                                     new PropertyMetadata(ChangeBoolean_Restore));
        [Description("Indique que le bouton Restore est visible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btn_Restore_est_Visible
        {
            set { SetValue(btn_Restore_est_VisibleProperty, value); }
            get { return (bool)GetValue(btn_Restore_est_VisibleProperty); }
        }

        /// <summary>
        /// When Restore becomes true, Delete is forced to false, so whichever of the two was set to
        /// true last stays visible.
        /// </summary>
        private static void ChangeBoolean_Restore(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ctlBarreBoutonsBas MaControle = (ctlBarreBoutonsBas)d;
            if (MaControle.btn_Restore_est_Visible)
                MaControle.btn_Delete_est_Visible = false;
        }

        /// <summary>
        /// Defaults to true, so Cancel shows unless a user of the bar sets it false; no callback
        /// ties it to the other buttons.
        /// </summary>
        public static readonly DependencyProperty btn_Cancel_est_VisibleProperty = DependencyProperty.Register("btn_Cancel_est_Visible", typeof(bool), typeof(ctlBarreBoutonsBas), new PropertyMetadata(true));
        [Description("Indique que le bouton Cancel est visible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btn_Cancel_est_Visible
        {
            set { SetValue(btn_Cancel_est_VisibleProperty, value); }
            get { return (bool)GetValue(btn_Cancel_est_VisibleProperty); }
        }
        //Control la visibilité du bouton OK
        public static readonly DependencyProperty btn_OK_est_VisibleProperty = DependencyProperty.Register("btn_OK_est_Visible", typeof(bool), typeof(ctlBarreBoutonsBas), new PropertyMetadata(true));
        /// <summary>
        /// Defaults to true like Cancel and is independent of the Delete/Restore pair.
        /// </summary>
        [Description("Indique que le bouton OK est visible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btn_OK_est_Visible
        {
            set { SetValue(btn_OK_est_VisibleProperty, value); }
            get { return (bool)GetValue(btn_OK_est_VisibleProperty); }
        }

        //Controle le bouton par défaut sur Enter
        public static readonly DependencyProperty btn_OK_est_DefautProperty = DependencyProperty.Register("btn_OK_est_Defaut", typeof(bool), typeof(ctlBarreBoutonsBas));
        /// <summary>
        /// No metadata, so this flag is false unless it is set explicitly.
        /// </summary>
        [Description("Indique que le bouton OK est déclenché par l'appui sur la touche ENTER")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btn_OK_est_Defaut
        {
            set { SetValue(btn_OK_est_DefautProperty, value); }
            get { return (bool)GetValue(btn_OK_est_DefautProperty); }
        }

        /// <summary>
        /// Consumers subscribe to these four events instead of to the inner buttons; the private
        /// handlers below raise them with the bar as sender.
        /// </summary>
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event RoutedEventHandler btnDeleteClick;
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event RoutedEventHandler btnRestoreClick;
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event RoutedEventHandler btnOKClick;
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event RoutedEventHandler btnCancelClick;

        public ctlBarreBoutonsBas()
        {
            // Builds the child elements from the XAML before any handler or property callback can
            // refer to them.
            InitializeComponent();
        }
        
        
        // ##############################################################################################
        //Evenement Associé aux boutons
        // ##############################################################################################
        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            // The event is null when nobody has subscribed, so the check avoids a
            // NullReferenceException. The original RoutedEventArgs is passed on, so e.Source still
            // identifies the inner button while sender is the bar.
            if ( btnDeleteClick != null)
                btnDeleteClick(this, e);
        }

        private void btnRestore_Click(object sender, RoutedEventArgs e)
        {
            if ( btnRestoreClick != null)
                btnRestoreClick(this, e);
        }

        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            // Same pattern as Delete: does nothing without subscribers.
            if ( btnOKClick != null)
                btnOKClick(this, e);
        }

        private void btnCancel_Click(object sender, RoutedEventArgs e)
        {
            // Same pattern: raises btnCancelClick only when it has subscribers.
            if ( btnCancelClick != null)
                btnCancelClick(this, e);
        }
    }
}
