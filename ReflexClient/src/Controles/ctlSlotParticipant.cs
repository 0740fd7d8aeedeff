/*
 * A WPF user control that holds one participant slot's data in dependency properties and turns two
 * private button-click handlers into public events. The data is image bytes, two strings, a
 * response value of type eReponseRdv, two visibility flags and two integer identifiers. Every
 * property is registered with AffectsRender and BindsTwoWayByDefault, so a binding with no
 * explicit Mode writes changes back to its source. The click handlers raise MenuButtonClick or
 * AddButtonClick with the control as sender. Subscribers can then read the slot's properties from
 * that sender.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Animation;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlSlotParticipant.xaml
    /// </summary>
    public partial class ctlSlotParticipant : UserControl
    {
        #region Properties
        #region Image_personne
        /// <summary>
        /// Registered with a null default, so code that reads Image_personne must allow for a slot
        /// that has no image. The bytes are typed as IList&lt;byte&gt;, so an array, a
        /// List&lt;byte&gt; or any other list can be bound.
        /// </summary>
        public static readonly DependencyProperty Image_personneProperty =
          DependencyProperty.Register(
            "Image_personne",
            typeof(IList<byte>),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(null,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        /// <summary>
        /// These attributes list the property in the designer's property grid under the "Controle"
        /// category. They have no effect on how the property behaves at runtime.
        /// </summary>
        [Description("Image_personne")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public IList<byte> Image_personne
        {
            // The CLR wrapper only forwards to GetValue and SetValue. Bindings and styles go
            // through the dependency property system directly, so any logic added to this getter
            // or setter would be skipped in those cases.
            get { return (IList<byte>)GetValue(Image_personneProperty); }
            set { SetValue(Image_personneProperty, value); }
        }
        #endregion
        #region Nom_prenom
        /// <summary>
        /// The default is string.Empty rather than null, so a freshly created slot renders an empty
        /// name instead of a null value.
        /// </summary>
        public static readonly DependencyProperty Nom_prenomProperty =
          DependencyProperty.Register(
            "Nom_prenom",
            typeof(string),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(string.Empty,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("Nom_prenom")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Nom_prenom
        {
            get { return (string)GetValue(Nom_prenomProperty); }
            set { SetValue(Nom_prenomProperty, value); }
        }
        #endregion
        #region Email
        /// <summary>
        /// Email uses the same string.Empty default and the same two-way binding behaviour as
        /// Nom_prenom.
        /// </summary>
        public static readonly DependencyProperty EmailProperty =
          DependencyProperty.Register(
            "Email",
            typeof(string),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(string.Empty,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("Email")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Email
        {
            get { return (string)GetValue(EmailProperty); }
            set { SetValue(EmailProperty, value); }
        }
        #endregion
        #region Reponse
        /// <summary>
        /// The default is default(eReponseRdv), which is the enum's zero value, so a slot that has
        /// not been bound shows whichever member has the value zero.
        /// </summary>
        public static readonly DependencyProperty ReponseProperty =
          DependencyProperty.Register(
            "Reponse",
            typeof(eReponseRdv),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(default(eReponseRdv),
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("Reponse")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public eReponseRdv Reponse
        {
            get { return (eReponseRdv)GetValue(ReponseProperty); }
            set { SetValue(ReponseProperty, value); }
        }
        #endregion
        #region btnMenuIsVisible
        /// <summary>
        /// The default is true, so the flag starts set on every new slot.
        /// </summary>
        public static readonly DependencyProperty btnMenuIsVisibleProperty =
          DependencyProperty.Register(
            "btnMenuIsVisible",
            typeof(bool),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(true,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("btnMenuIsVisible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btnMenuIsVisible
        {
            get { return (bool)GetValue(btnMenuIsVisibleProperty); }
            set { SetValue(btnMenuIsVisibleProperty, value); }
        }
        #endregion
        #region btnAddIsVisible
        /// <summary>
        /// The default is false, which is the opposite of btnMenuIsVisible, so a new slot starts
        /// with only the other flag set.
        /// </summary>
        public static readonly DependencyProperty btnAddIsVisibleProperty =
          DependencyProperty.Register(
            "btnAddIsVisible",
            typeof(bool),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(false,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("btnAddIsVisible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool btnAddIsVisible
        {
            get { return (bool)GetValue(btnAddIsVisibleProperty); }
            set { SetValue(btnAddIsVisibleProperty, value); }
        }
        #endregion
        #region IdTable
        /// <summary>
        /// IdTable defaults to 0. Because the property binds two-way, a value entered here also
        /// flows back to the bound source.
        /// </summary>
        public static readonly DependencyProperty IdTableProperty =
          DependencyProperty.Register(
            "IdTable",
            typeof(int),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(0,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("IdTable")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int IdTable
        {
            get { return (int)GetValue(IdTableProperty); }
            set { SetValue(IdTableProperty, value); }
        }
        #endregion
        #region IdEnreg
        /// <summary>
        /// IdEnreg also defaults to 0, so a slot whose IdEnreg was never set cannot be told apart
        /// from one that was set to 0.
        /// </summary>
        public static readonly DependencyProperty IdEnregProperty =
          DependencyProperty.Register(
            "IdEnreg",
            typeof(int),
            typeof(ctlSlotParticipant),
            new FrameworkPropertyMetadata(0,
              FrameworkPropertyMetadataOptions.AffectsRender |
              FrameworkPropertyMetadataOptions.BindsTwoWayByDefault)
            );
        [Description("IdEnreg")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int IdEnreg
        {
            get { return (int)GetValue(IdEnregProperty); }
            set { SetValue(IdEnregProperty, value); }
        }
        #endregion
        #endregion
        #region Evénements
        /// <summary>
        /// The events are declared as plain EventHandler, so subscribers receive the
        /// RoutedEventArgs typed only as EventArgs.
        /// </summary>
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event EventHandler MenuButtonClick;
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public event EventHandler AddButtonClick;
        #endregion
        #region Constructeur
        public ctlSlotParticipant()
        {
            // InitializeComponent loads the control's XAML. It must run before any named child
            // element is used, because until then those elements are null.
            InitializeComponent();
        }
        #endregion
        #region Méthodes
        private void OnButtonMenuClick(object sender, RoutedEventArgs e)
        {
            // The null-conditional call does nothing when no handler is subscribed. Passing this
            // instead of the original sender gives handlers the slot control itself, not the inner
            // button.
            MenuButtonClick?.Invoke(this, e);
        }
        private void OnButtonAddClick(object sender, RoutedEventArgs e)
        {
            // This is the same forwarding as the menu handler, but for AddButtonClick, and it also
            // passes the control as sender.
            AddButtonClick?.Invoke(this, e);
        }
        #endregion
    }
}
