/*
 * Defines a tooltip control whose content, flags and actions are all supplied from outside through
 * dependency properties. Callers bind a title, a PanelBase, the data row being shown, three bool
 * flags and four ICommand values. The button click handlers wired in the XAML only forward to
 * those commands. Close passes null, while edit, delete and favourites pass the current DataRow.
 * So the control holds no logic of its own about the row, and whoever sets the commands decides
 * what each button does.
 */
using ReflexClient.Common;
using ReflexClient.Panels;
using System.Windows;
using System.Windows.Input;

namespace ReflexClient.Views
{
    /// <summary>
    /// Logique d'interaction pour vswToolTip.xaml
    /// </summary>
    public partial class vswToolTip
    {
        #region propriétés
        /// <summary>
        /// Title is registered without metadata, so it defaults to null. The CLR wrapper only
        /// forwards to GetValue and SetValue, so bindings that bypass it behave the same way.
        /// </summary>
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register($"Title", typeof(string), typeof(vswToolTip));
        /// <summary>
        /// titre du panel
        /// </summary>
        [System.ComponentModel.Description("Title")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        /// <summary>
        /// MainPanel stores a PanelBase reference and shares the common change callback.
        /// </summary>
        public static readonly DependencyProperty MainPanelProperty = DependencyProperty.Register($"MainPanel", typeof(PanelBase), typeof(vswToolTip), new PropertyMetadata(vswToolTipPropertyChangedCallback));
        [System.ComponentModel.Description("MainPanel")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public PanelBase MainPanel
        {
            get { return (PanelBase)GetValue(MainPanelProperty); }
            set { SetValue(MainPanelProperty, value); }
        }

        /// <summary>
        /// DataRow is typed object, so any row representation can be bound. Its value at click time
        /// is the parameter given to the edit, delete and favourites commands.
        /// </summary>
        public static readonly DependencyProperty DataRowProperty = DependencyProperty.Register($"DataRow", typeof(object), typeof(vswToolTip), new PropertyMetadata(vswToolTipPropertyChangedCallback));
        [System.ComponentModel.Description("DataRow")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public object DataRow
        {
            get { return GetValue(DataRowProperty); }
            set { SetValue(DataRowProperty, value); }
        }

        /// <summary>
        /// The three bool flags are registered with metadata that carries only a callback and no
        /// default, so WPF gives each of them the default bool value false until a caller sets it.
        /// </summary>
        public static readonly DependencyProperty DeleteActionVisibleProperty = DependencyProperty.Register($"DeleteActionVisible", typeof(bool), typeof(vswToolTip), new PropertyMetadata(vswToolTipPropertyChangedCallback));
        [System.ComponentModel.Description("DeleteActionVisible")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool DeleteActionVisible
        {
            get { return (bool)GetValue(DeleteActionVisibleProperty); }
            set { SetValue(DeleteActionVisibleProperty, value); }
        }

        public static readonly DependencyProperty FavorisActionVisibleProperty = DependencyProperty.Register($"FavorisActionVisible", typeof(bool), typeof(vswToolTip), new PropertyMetadata(vswToolTipPropertyChangedCallback));
        [System.ComponentModel.Description("FavorisActionVisible")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool FavorisActionVisible
        {
            get { return (bool)GetValue(FavorisActionVisibleProperty); }
            set { SetValue(FavorisActionVisibleProperty, value); }
        }

        public static readonly DependencyProperty EditActionVisibleProperty = DependencyProperty.Register($"EditActionVisible", typeof(bool), typeof(vswToolTip), new PropertyMetadata(vswToolTipPropertyChangedCallback));
        [System.ComponentModel.Description("EditActionVisible")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool EditActionVisible
        {
            get { return (bool)GetValue(EditActionVisibleProperty); }
            set { SetValue(EditActionVisibleProperty, value); }
        }

        /// <summary>
        /// The four command properties have no metadata and default to null. Each one must be
        /// assigned before its button is clicked, because the handlers call Execute directly,
        /// without a null check or a CanExecute query.
        /// </summary>
        public static DependencyProperty CloseCommandProperty = DependencyProperty.Register("CloseCommand", typeof(ICommand), typeof(vswToolTip));
        public ICommand CloseCommand
        {
            get { return (ICommand)GetValue(CloseCommandProperty); }
            set { SetValue(CloseCommandProperty, value); }
        }

        public static DependencyProperty EditCommandProperty = DependencyProperty.Register("EditCommand", typeof(ICommand), typeof(vswToolTip));
        public ICommand EditCommand
        {
            get { return (ICommand)GetValue(EditCommandProperty); }
            set { SetValue(EditCommandProperty, value); }
        }

        public static DependencyProperty DeleteCommandProperty = DependencyProperty.Register("DeleteCommand", typeof(ICommand), typeof(vswToolTip));
        public ICommand DeleteCommand
        {
            get { return (ICommand)GetValue(DeleteCommandProperty); }
            set { SetValue(DeleteCommandProperty, value); }
        }

        public static DependencyProperty FavorisCommandProperty = DependencyProperty.Register("FavorisCommand", typeof(ICommand), typeof(vswToolTip));
        public ICommand FavorisCommand
        {
            get { return (ICommand)GetValue(FavorisCommandProperty); }
            set { SetValue(FavorisCommandProperty, value); }
        }

        /// <summary>
        /// This is the shared change callback for MainPanel, DataRow and the bool flags. Its body
        /// is empty, so a change only updates the stored property value.
        /// </summary>
        private static void vswToolTipPropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }
        #endregion propriétés


        public vswToolTip()
        {
            // InitializeComponent loads the XAML, which connects the fb_ click handlers below. It
            // has to run before any button can raise them.
            InitializeComponent();
        }

        private void fb_buttonclose_click(object pobj_sender, RoutedEventArgs e) // from XAML
        {
            // Close carries no row, so the command receives null as its parameter.
            CloseCommand.Execute(null);
        }

        private void fb_buttonedit_click(object pobj_sender, RoutedEventArgs e) // from XAML
        {
            // The row is read when the click happens, so the command gets whatever DataRow is
            // bound at that moment.
            EditCommand.Execute(this.DataRow);
        }

        private void fb_buttondelete_click(object pobj_sender, RoutedEventArgs e) // from XAML
        {
            // Delete receives the same DataRow parameter as edit. Whether to confirm is left to
            // the bound command.
            DeleteCommand.Execute(this.DataRow);
        }

        private void fb_buttonfavoris_Click(object pobj_sender, RoutedEventArgs e) // from XAML
        {
            // Favourites also forwards the current DataRow, in the same way as the edit and delete
            // buttons.
            FavorisCommand.Execute(this.DataRow);
        }
    }
}
