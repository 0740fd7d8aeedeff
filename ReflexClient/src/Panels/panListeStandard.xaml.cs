/*
 * A WPF list panel that shows the rows of a DataSet in a grid and turns toolbar clicks,
 * double-clicks and popup actions into requests for its host. Initialiser must run first: it binds
 * the panel to a schema table, builds the export menu, wires the popup commands, fills in the key
 * and label column names, and only then sets the flag that lets filter and selection changes be
 * forwarded. Grid columns are built from the dt_ChampRef field rows by Grille_Generer_Colonnes,
 * and Grille_Memoriser_Colonnes writes order, width and filter back into those same rows. Refresh,
 * edition and popup edit requests leave through the Demande_Action_Liste event, while selection,
 * favourite and popup delete messages go out through Messenger. Exports either write a file
 * straight from the grid or stream title, headers and values to a spreadsheet server client, and
 * printing paginates the grid into an XPS preview.
 */
using System;
using System.Data;
using System.IO;
using System.Diagnostics;
using MahApps.Metro;
using MahApps.Metro.IconPacks;
using System.Windows;
using System.Windows.Media;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Collections.Generic;
using System.Linq;
using System.Printing;
using System.Windows.Controls.Primitives;
using System.Windows.Xps.Packaging;
using System.Windows.Xps;
using CalreVo.Kernel;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Classes;
using ReflexClient.Views;
using ReflexClient.ViewModels;
using ReflexClient.Panels;
using ReflexClient.Fenetres;
using ReflexClient.Models;


namespace ReflexClient.Panels
{
public partial class panListeStandard : PanelBase
{
  #region "Constantes"
  /// <summary>
  /// Resource key of the ContextMenu that Toolbar_Export_Initialiser fills with one item per export
  /// format; it must match the key declared in the XAML resources, otherwise the `as` cast yields
  /// null and the following Clear call throws.
  /// </summary>
  public const string key_btn_menu_export = "btn_menu_export";
  #endregion

  #region "Propriétés - liaison Model-Vue"
  /// <summary>
  /// Backing field of Id_Table; Initialiser uses it to find _Table_Ref in the client schema, and
  /// the popup code uses it to choose the tooltip panel, the favourite button visibility and the
  /// parent lookup.
  /// </summary>
  private eSchemaTable _Id_Table;
  public eSchemaTable Id_Table
  {
    get { return _Id_Table; }
    set { _Id_Table = value; }
  }

  /// <summary>
  /// Field configuration rows (FieldName, Checked, Fixe, Order, Width, FilterText, style and format
  /// data) that drive column generation and receive the memorised layout; while it is null, column
  /// generation, layout memorisation and the dynamic export all return early.
  /// </summary>
  public dsListeConfig.dtListeChampDataTable dt_ChampRef { get; set; }

  /// <summary>
  /// Data behind the list; only Tables[0] is consulted when checking whether a configured field
  /// exists as a column.
  /// </summary>
  public DataSet ds_Liste { get; set; }

  /// <summary>
  /// When true, opening a single selected row puts every row of the grid's Items into the request,
  /// in displayed order, so the receiver can step through the whole list.
  /// </summary>
  public bool Flag_Contexte_Navigation_Selection { get; set; }
  #endregion

  #region "Champs privés"
  protected bool _flag_Afficher_rang;

  /// <summary>
  /// Schema entry for Id_Table, set by Initialiser; while it is null, edition and selection
  /// requests do nothing.
  /// </summary>
  private claSchemaTable _Table_Ref;
  /// <summary>
  /// Export formats built by Toolbar_Export_Initialiser; its current selection decides the branch
  /// taken by Export_TableurDefini, which is why RunWhith_ExportTableur selects a format before
  /// exporting.
  /// </summary>
  protected dicTypeExportFichier _dicTypeExportFichier;

  /// <summary>
  /// Empty by default; Initialiser replaces a blank key or label name with the schema table's own
  /// columns, so a caller that sets Nom_col_Cle or Nom_col_Libelle before Initialiser keeps its own
  /// choice.
  /// </summary>
  private string _col_Cle_Name = "";
  private string _col_Lib_Name = "";
  /// <summary>
  /// Key of the row whose popup is open; EventToolTip_Cancel resets it to -1 whenever the popup
  /// closes.
  /// </summary>
  private int _Id_Row_Enter;
  private CalreVo.Wpf.vswDataGridTemplateColumn _col_rang;
  /// <summary>
  /// Name of the dynamic export step currently running; when a step fails it is appended to the
  /// error message so the user sees where the export stopped.
  /// </summary>
  private string _Erreur_Demande_Action = "";
  #endregion

  #region "Propriétés tableau"
  public string Nom_col_Cle
  {
    get { return _col_Cle_Name; }
    set { _col_Cle_Name = value; }
  }
  public string Nom_col_Libelle
  {
    get { return _col_Lib_Name; }
    set { _col_Lib_Name = value; }
  }
  public CalreVo.Wpf.vswDataGridTemplateColumn col_rang
  {
    get { return _col_rang; }
    set { _col_rang = value; }
  }
  #endregion

  #region "DP - Liste"
  public static readonly DependencyProperty Nom_ListeProperty;
  public static readonly DependencyProperty btn_Dupliquer_est_visibleProperty;
  public static readonly DependencyProperty btn_Visualiser_est_visibleProperty;
  public static readonly DependencyProperty btn_Favori_est_visibleProperty;
  public static readonly DependencyProperty btn_MarquerLu_est_visibleProperty;
  public static readonly DependencyProperty btn_Colonnes_est_visibleProperty;
  /// <summary>
  /// DisableMultiSelection is rewritten on every grid selection change: true as soon as more than
  /// one row is selected, false otherwise.
  /// </summary>
  public static readonly DependencyProperty DisableMultiSelectionProperty;

  [System.ComponentModel.Description("Nom_Liste")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public string Nom_Liste
  {
    get { return (string)GetValue(Nom_ListeProperty); }
    set { SetValue(Nom_ListeProperty, value); }
  }

  [System.ComponentModel.Description("btn_Dupliquer_est_visible")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public bool btn_Dupliquer_est_visible
  {
    get { return (bool)GetValue(btn_Dupliquer_est_visibleProperty); }
    set { SetValue(btn_Dupliquer_est_visibleProperty, value); }
  }

  [System.ComponentModel.Description("btn_Visualiser_est_visible")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public bool btn_Visualiser_est_visible
  {
    get { return (bool)GetValue(btn_Visualiser_est_visibleProperty); }
    set { SetValue(btn_Visualiser_est_visibleProperty, value); }
  }

  [System.ComponentModel.Description("btn_Favori_est_visible")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public bool btn_Favori_est_visible
  {
    get { return (bool)GetValue(btn_Favori_est_visibleProperty); }
    set { SetValue(btn_Favori_est_visibleProperty, value); }
  }

  [System.ComponentModel.Description("btn_MarquerLu_est_visible")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public bool btn_MarquerLu_est_visible
  {
    get { return (bool)GetValue(btn_MarquerLu_est_visibleProperty); }
    set { SetValue(btn_MarquerLu_est_visibleProperty, value); }
  }

  [System.ComponentModel.Description("btn_Colonnes_est_visible")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public bool btn_Colonnes_est_visible
  {
    get { return (bool)GetValue(btn_Colonnes_est_visibleProperty); }
    set { SetValue(btn_Colonnes_est_visibleProperty, value); }
  }

  [System.ComponentModel.Description("DisableMultiSelection")]
  [System.ComponentModel.Category("Controle")]
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public bool DisableMultiSelection
  {
    get { return (bool)GetValue(DisableMultiSelectionProperty); }
    set { SetValue(DisableMultiSelectionProperty, value); }
  }
  #endregion

  #region "Commandes"
  /// <summary>
  /// The three popup commands are created once on first access and reused; Initialiser hands them
  /// to tooltip_list, and each receives the popup's claSelecteurData as parameter, which the
  /// handlers ignore when it is of any other type.
  /// </summary>
  private ICommand _cmdEditEvtToolTip = null;
  public ICommand EditEventToolTip
  {
    get
    {
      if (_cmdEditEvtToolTip == null)
      {
        _cmdEditEvtToolTip = new RelayCommand(p => this.EventToolTip_Edit(ref p));
      }
      return _cmdEditEvtToolTip;
    }
  }

  private ICommand _cmdDeleteEvtToolTip = null;
  public ICommand DeleteEventToolTip
  {
    get
    {
      if (_cmdDeleteEvtToolTip == null)
      {
        _cmdDeleteEvtToolTip = new RelayCommand(p => this.EventToolTip_Delete(ref p));
      }
      return _cmdDeleteEvtToolTip;
    }
  }

  private ICommand _cmdFavorisEvtToolTip = null;
  public ICommand FavorisToolTip
  {
    get
    {
      if (_cmdFavorisEvtToolTip == null)
      {
        _cmdFavorisEvtToolTip = new RelayCommand(p => this.EventToolTip_ToogleFavori(ref p));
      }
      return _cmdFavorisEvtToolTip;
    }
  }
  #endregion

  #region "Evènements"
  [System.ComponentModel.Browsable(true)]
  [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
  public event ActionRequestEventHandler Demande_Action_Liste;

  /// <summary>
  /// The delegate is copied to a local before the null test so a handler removed between the test
  /// and the call cannot lead to invoking null.
  /// </summary>
  protected void Raise_Demande_Action_Liste(ActionRequestEventArgs e)
  {
    var handler = Demande_Action_Liste;
    if (handler == null) return;
    handler(this, e);
  }

  public event EventHandler Filter_Changed;

  /// <summary>
  /// Raised only by Grid_FilterChanged, and only once the panel is initialised.
  /// </summary>
  protected void Raise_Filter_Changed(EventArgs e) 
  {
    var handler = Filter_Changed;
    if (handler == null) return;
    handler(this, e);
  }

  public event EventHandler Selection_Changed;

  /// <summary>
  /// Raised by Grid_SelectionChanged after initialisation, carrying the grid's own
  /// SelectionChangedEventArgs.
  /// </summary>
  protected void Raise_Selection_Changed(EventArgs e) 
  {
    var handler = Selection_Changed;
    if (handler == null) return;
    handler(this, e);
  }

  /// <summary>
  /// Carries a window-relative point where the host should open its column chooser; raised by the
  /// column toolbar button and by a right click on the grid body.
  /// </summary>
  public event GenericLocationEventHandler OpenPickerButtonClick;

  protected void Raise_OpenPickerButtonClick(GenericEventArgs<Point> e)
  {
    var handler = OpenPickerButtonClick;
    if (handler == null) return;
    handler(this, e);
  }
  #endregion  

  #region "Constructeur"
  public panListeStandard()
    : base()
  {
    InitializeComponent();
    return;
  }
  #endregion

  #region "Initialisation"
  /// <summary>
  /// Base initialisation must come first because it provides _oBaseCliente, whose Schema is read
  /// further down; with no parent view the shorter base overload is used.
  /// </summary>
  public void Initialiser(claBag p_oBag, ClaAppLayer p_oBaseCliente, eSchemaTable p_Id_Table, viewBase p_parentView = null)
  {
    if (p_parentView == null)
    {
      base.Initialiser(p_oBaseCliente);
    }
    else
    {
      base.Initialiser(p_parentView, p_oBaseCliente);
    }

    Id_Table = p_Id_Table;

    #region "Contrôles - Controler les propriétés"
    // Hook run before the toolbar and popup are set up so a derived panel can adjust inherited
    // settings first; the base version does nothing.
    Controle_Initialiser_Heritage();

    Toolbar_Export_Initialiser();

    // Actions de la bulle de la liste
    tooltip_list.CloseCommand = new RelayCommand(p => tooltip_list_Fermer(tooltip_list, EventArgs.Empty));
    tooltip_list.EditCommand = EditEventToolTip;
    tooltip_list.DeleteCommand = DeleteEventToolTip;
    tooltip_list.FavorisCommand = FavorisToolTip;

    Localiser();

    // The schema entry gives the default key and label column names used by every request built
    // from grid rows.
    _Table_Ref = _oBaseCliente.Schema.Tables[Id_Table];

    if (string.IsNullOrWhiteSpace(Nom_col_Cle) == true)
    {
      Nom_col_Cle = _Table_Ref.Col_Cle;
    }
    if (string.IsNullOrWhiteSpace(Nom_col_Libelle) == true)
    {
      Nom_col_Libelle = _Table_Ref.Col_Libelle;
    }
    #endregion

    #region "Fin d'initialisation"
    // Set last so filter and selection changes fired while the grid is being set up are not
    // forwarded to listeners.
    _Panel_est_Initialise = true;
    return;
    #endregion
  }

  protected virtual void Controle_Initialiser_Heritage() { return; }

  /// <summary>
  /// Les boutons de la barre n'ont pas de texte dans les sources ; les formats d'export prennent
  /// leur description de dicTypeExportFichier (Toolbar_Export_Initialiser).
  /// </summary>
  public override void Localiser()
  {
    return;
  }
  /// <summary>
  /// Nothing to load here: the list data is supplied through ds_Liste and the columns through
  /// Grille_Generer_Colonnes.
  /// </summary>
  public override void Charger()
  {
    return;
  }
  #endregion

  #region "Toolbar"
  /// <summary>
  /// Rebuilds the export menu: each format becomes a MenuItem whose header is its description and
  /// whose Tag holds its id, read back by the click handler; the spreadsheet format gets one icon
  /// and every other format another.
  /// </summary>
  private void Toolbar_Export_Initialiser()
  {
    _dicTypeExportFichier = new dicTypeExportFichier(_oBag, dicTypeExportFichier.eProfilExportFichier.ALL);

    ContextMenu oCtx_Menu = Resources[key_btn_menu_export] as ContextMenu;
    // Cleared first so calling Initialiser again does not duplicate the format entries.
    oCtx_Menu.Items.Clear();
    // Liste des formats d'export
    Brush oBrush = Application.Current.Resources[Constantes.ckeyGridAccentBrush] as Brush;
    foreach (dicTypeExportFichier.claTypeExportFichier oTypeExport in _dicTypeExportFichier.Values)
    {
      var oItem = new MenuItem()
      {
        Header = oTypeExport.Description,
        Name = oTypeExport.GetName(),
        Tag = oTypeExport.Id,
      };
      var oCanvas = new Canvas() { Width = 16, Height = 16 };
      if (oTypeExport.Id == dicTypeExportFichier.eTypeExportFichier.Tableur)
      {
        oCanvas.Children.Add(new PackIconSimpleIcons() { Kind = (PackIconSimpleIconsKind)212, Foreground = oBrush });
      }
      else
      {
        oCanvas.Children.Add(new PackIconEntypo() { Kind = (PackIconEntypoKind)150, Foreground = oBrush });
      }

      oItem.Icon = oCanvas;
      // Every format item shares one handler, which casts the item's Tag back to the format enum.
      oItem.Click += _methode_execution_requete_ToolbarExportClick_fichier;
      oCtx_Menu.Items.Add(oItem);
    }

    // initialiser le tableur première option
    _dicTypeExportFichier.Select(dicTypeExportFichier.eTypeExportFichier.Tableur);

  }
  #endregion

  #region "Evènements et raise Evts"
  #region "Contrôle"
  /// <summary>
  /// Escape only closes the list popup when it is open; marking the key handled stops the
  /// tunnelling event so no other element reacts to that Escape.
  /// </summary>
  private void UserControl_PreviewKeyDown(object sender, KeyEventArgs e)
  {
    if (e.Key != Key.Escape)
    {
      return;
    }
    if (pop_liste.IsOpen == false)
    {
      return;
    }
    pop_liste.IsOpen = false;
    e.Handled = true;
  }

  private void UserControl_PreviewMouseDown(object sender, MouseButtonEventArgs e)
  {
  }
  #endregion

  #region "Bouton"
  private void _methode_execution_requete_ToolbarClick(object sender, RoutedEventArgs e)
  {
  }

  /// <summary>
  /// Refresh goes straight to the host without reading the selection.
  /// </summary>
  private void _methode_execution_requete_ToolbarRefreshClick(object sender, RoutedEventArgs e)
  {
    Demander_Action_refresh();
    return;
  }

  private void _methode_execution_requete_ToolbarAddClick(object sender, RoutedEventArgs e)
  {
    Demandes_Action_Edition(eActionRequest.add);
    return;
  }

  private void _methode_execution_requete_ToolbarOpenClick(object sender, RoutedEventArgs e)
  {
    Demandes_Action_Edition(eActionRequest.open_existing);
    return;
  }

  /// <summary>
  /// Edit and Open send the same open_existing request.
  /// </summary>
  private void _methode_execution_requete_ToolbarEditClick(object sender, RoutedEventArgs e)
  {
    Demandes_Action_Edition(eActionRequest.open_existing);
    return;
  }

  /// <summary>
  /// Delete sends the selection to Demandes_Action_Edition, which leaves out rows flagged as
  /// individual lists.
  /// </summary>
  private void _methode_execution_requete_ToolbarDeleteClick(object sender, RoutedEventArgs e)
  {
    Demandes_Action_Edition(eActionRequest.delete);
    return;
  }

  /// <summary>
  /// Works on the current selection only, through Demander_action_Selectionenr_tous.
  /// </summary>
  private void _methode_execution_requete_ToolbarSelectAllClick(object sender, RoutedEventArgs e)
  {
    Demander_action_Selectionenr_tous();
    return;
  }

  private void _methode_execution_requete_ToolbarSelectNoneClick(object sender, RoutedEventArgs e)
  {
    Demander_action_Selectionenr_Aucun();
    return;
  }

  /// <summary>
  /// The main export button always uses the Tableur format; RunWhith_ExportTableur then decides
  /// between the local file and the spreadsheet server.
  /// </summary>
  private void _methode_execution_requete_ToolbarExportClick(object sender, RoutedEventArgs e)
  {
    RunWhith_ExportTableur(dicTypeExportFichier.eTypeExportFichier.Tableur);
    return;
  }

  private void _methode_execution_requete_ToolbarExportClick_fichier(object sender, RoutedEventArgs e)
  {
    RunWhith_ExportTableur((dicTypeExportFichier.eTypeExportFichier)((MenuItem)sender).Tag);
    return;
  }

  /// <summary>
  /// The preferences menu opens below its button, shifted 300 units to the left, only while the
  /// toggle is checked; closing the menu unchecks the button again.
  /// </summary>
  private void _methode_execution_requete_ToolbaretPrefAttributionClick(object sender, RoutedEventArgs e)
  {
    if (ToolBar.IsChecked("Btn_Preferences_Attribution"))
    {
      ContextMenu pctxm_parametre = FindResource("Btn_Preferences_Attribution") as ContextMenu;
      var m = sender as MetroToolButton;
      if (m == null)
      {
        return;
      }
      pctxm_parametre.PlacementTarget = m;
      pctxm_parametre.Placement = PlacementMode.Bottom;
      pctxm_parametre.HorizontalOffset = -300;
      pctxm_parametre.IsOpen = true;
    }
  }

  private void _methode_execution_requete_ToolbarPrefAttributionClosed(object sender, RoutedEventArgs e)
  {
    ToolBar.UncheckButton("Btn_Preferences_Attribution");
  }

  private void _methode_execution_requete_ToolbarPrintClick(object sender, RoutedEventArgs e)
  {
    // Printing an empty grid is skipped.
    if (Grid.Items.Count > 0)
    {
      this.Imprimer_Liste();
    }
    return;
  }

  private void _methode_execution_requete_ToolbarFilterClick(object sender, RoutedEventArgs e)
  {
    // Toggles the grid's filter row on and off.
    Grid.IsFilterVisible = !Grid.IsFilterVisible;
    return;
  }

  /// <summary>
  /// The point sent to the host is the button's window location moved down by the toolbar height
  /// (truncated to an int), e.g. a button at (120, 5) under a 36.6-high toolbar gives (120, 41);
  /// the button is unchecked afterwards so it behaves like a push button.
  /// </summary>
  private void _methode_execution_requete_ToolbarColumnChooserClick(object sender, RoutedEventArgs e)
  {
    var oSrc = sender as MetroToolButton;
    if (oSrc == null)
    {
      return;
    }

    var oContentControl = sender as ContentControl;
    if (oContentControl != null)
    {
      Point oPoint_Position = ParentWindow.GetLocation(oContentControl);

      // Ajuster le point en fonction du Toolbar
      oPoint_Position = new Point(oPoint_Position.X, oPoint_Position.Y + (int)ToolBar.ActualHeight);

      // Evènement
      Raise_OpenPickerButtonClick(new GenericEventArgs<Point>(oPoint_Position));
    }

    oSrc.IsChecked = false;
  }

  /// <summary>
  /// Only a double click on a row opens the element; the popup is closed first so it does not stay
  /// over the editor.
  /// </summary>
  protected virtual void Grid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
  {
    if (Grid.IsMouseOverRow(e) == false)
    {
      return;
    }
    EventToolTip_Cancel();
    Demandes_Action_Edition(eActionRequest.open_existing);
  }

  /// <summary>
  /// Right clicking the grid body opens the column chooser only when the column button is allowed,
  /// the click is not on a header and the panel sits in a WindowBase.
  /// </summary>
  private void _methode_execution_requete_ReadGridMouseRightButtonUp(object sender, MouseButtonEventArgs e)
  {
    if (btn_Colonnes_est_visible == false)
    {
      return;
    }

    // pour ne pas ouvrir la fenetre si on clic sur les titres colonnes
    if (Grid.IsMouseOverColumnHeader(e) == true)
    {
      return;
    }

    // pas ouvrir la fenetre si elle n'a pas le focus (bug mode cumulatf)
    if ((Window.GetWindow(this) is WindowBase) == false)
    {
      return;
    }

    Point oPoint_Position = ParentWindow.GetLocation(e);
    Raise_OpenPickerButtonClick(new GenericEventArgs<Point>(oPoint_Position));
    return;
  }

  /// <summary>
  /// Any left click closes the popup; a click on a row is marked handled so it does not travel
  /// further.
  /// </summary>
  private void _methode_execution_requete_ReadGridMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
  {
    EventToolTip_Cancel();
    if (Grid.IsMouseOverRow(e) == true)
    {
      e.Handled = true;
    }
    return;
  }

  private void Grid_FilterChanged(object sender, EventArgs e)
  {
    if (_Panel_est_Initialise == false)
    {
      return;
    }
    Raise_Filter_Changed(e);
    return;
  }

  private void Grid_SelectionChanged(object sender, SelectionChangedEventArgs e)
  {
    if (_Panel_est_Initialise == true)
    {
      Raise_Selection_Changed(e);
    }

    // Keeps DisableMultiSelection in step with the selection size, whatever the initialisation
    // state.
    if (Grid.SelectedItems.Count > 1)
    {
      DisableMultiSelection = true;
    }
    else
    {
      DisableMultiSelection = false;
    }
    return;
  }

  private void Grid_Sorting(object sender, DataGridSortingEventArgs e)
  {
  }
  #endregion
  #endregion

  #region "Méthodes privées"

  #region "Demande Action Ouvrir/Ajouter/Editer/Refresh"
  /// <summary>
  /// demandes actions refresh
  /// </summary>
  private void Demander_Action_refresh()
  {
    // A refresh request carries no element: id -1 and an empty name.
    var e = new ActionRequestEventArgs(eActionRequest.refresh, -1, "");
    Raise_Demande_Action_Liste(e);
    return;
  }

  /// <summary>
  /// Demandes action édition
  /// </summary>
  /// <param name="p_ActionType"></param>
  private void Demandes_Action_Edition(eActionRequest p_ActionType)
  {
    string v_nom = "";

    if (_Table_Ref == null)
    {
      return;
    }
    DataRow oRow_sel = Grid.GetSelectedRow();
    if (oRow_sel == null || oRow_sel.RowState == DataRowState.Deleted)
    {
      return;
    }

    int pav_Id_Row = Convert.ToInt32(oRow_sel[Nom_col_Cle]);
    bool v_Avec_Libelle = oRow_sel.Table.Columns.Contains(Nom_col_Libelle);
    if (v_Avec_Libelle == true)
    {
      v_nom = (string)oRow_sel[Nom_col_Libelle];
    }

    var oArg_Request = new ActionRequestEventArgs(p_ActionType, pav_Id_Row, v_nom);

    // en supp et dupli peut être des listes
    if (Grid.SelectedItems.Count == 1)
    {
      if (p_ActionType == eActionRequest.open_existing && Flag_Contexte_Navigation_Selection == true)
      {
        // en navigation, toute la liste est transmise
        foreach (DataRowView rowview in Grid.Items)
        {
          int v_Id_Row = Convert.ToInt32(rowview.Row[Nom_col_Cle]);
          string v_Row_Name;
          if (v_Avec_Libelle == true)
          {
            v_Row_Name = (string)rowview.Row[Nom_col_Libelle];
          }
          else
          {
            v_Row_Name = string.Empty;
          }
          oArg_Request.ItemList.Add(v_Id_Row, v_Row_Name, false);
        }
      }
      else
      {
        // A single row flagged as an individual list cannot be deleted, so no request is raised at
        // all.
        if (p_ActionType == eActionRequest.delete
          && oRow_sel.Table.Columns.Contains(Constantes.ctChampListIndividu)
          && (bool)oRow_sel[Constantes.ctChampListIndividu])
        {
          // ne pas supprimer les listes individus d'un lot (pas vraiment de liste)
          return;
        }
        oArg_Request.ItemList.Add(pav_Id_Row, v_nom, false);
      }
    }
    else
    {
      // Example: three rows selected for deletion, two flagged as individual lists, give a
      // one-item list; if all three are flagged the list stays empty and nothing is raised.
      foreach (DataRowView rowview in Grid.SelectedItems)
      {
        if (p_ActionType == eActionRequest.delete
          && rowview.Row.Table.Columns.Contains(Constantes.ctChampListIndividu)
          && (bool)rowview.Row[Constantes.ctChampListIndividu])
        {
          // ne pas supprimer les listes individus d'un lot (pas vraiment de liste)
          continue;
        }

        int v_Id_Row = Convert.ToInt32(rowview.Row[Nom_col_Cle]);
        string v_Row_Name;
        if (v_Avec_Libelle == true)
        {
          v_Row_Name = (string)rowview.Row[Nom_col_Libelle];
        }
        else
        {
          v_Row_Name = string.Empty;
        }
        oArg_Request.ItemList.Add(v_Id_Row, v_Row_Name, false);
      }
      //
      // la liste est vide car toutes sont des listes individus
      if (oArg_Request.ItemList.Count == 0)
      {
        return;
      }
    }

    Raise_Demande_Action_Liste(oArg_Request);
    return;
  }
  #endregion

  #region "Gestion de la Sélection - Messenger"

  /// <summary>
  /// Envoyer message pour executer une demande de change flag lu sur tous les messagers
  /// </summary>
  private void Demander_action_Selectionenr_tous()
  {
    if (_Table_Ref == null)
    {
      return;
    }
    if (!ds_Liste.Tables[0].Columns.Contains(Constantes.ctChampListIndividu))
    {
      return;
    }

    var oMessenger = new claMessengerSelection(eSchemaTable.inconnu, -1);
    oMessenger.Id_Table = _Table_Ref.Id_SchemaTable;
    oMessenger.Checked = false;

    foreach (DataRowView rowview in Grid.SelectedItems)
    {
      bool est_lu;
      try
      {
        // Example: selected values true and 0 convert to 1 and 0, so both rows are listed and
        // Checked ends true.
        est_lu = (Convert.ToByte(rowview.Row[Constantes.ctChampListIndividu]) == 1);
      }
      catch
      {
        continue;
      }
      // The key is unboxed with a direct (int) cast, so here the key column must hold Int32
      // values, unlike Demandes_Action_Edition, which converts.
      oMessenger.ItemList.Add((int)rowview.Row[Nom_col_Cle], "", est_lu);
      if (!est_lu)
      {
        oMessenger.Checked = true;
      }
    }
    if (oMessenger.ItemList.Count == 0)
    {
      return;
    }

    // The message goes out under the change_favori context; listeners registered for that context
    // receive it.
    Messenger.Default.Send<claMessengerSelection>(oMessenger, eMessengerContext.change_favori);

    // Ajouter dans la sélection
    foreach (DataRowView rowview in Grid.Items)
    {
      if (oMessenger.ItemList.Contains((int)rowview.Row[Nom_col_Cle]))
      {
        Grid.SelectedItems.Add(rowview);
      }
    }
    return;
  }

  /// <summary>
  /// Envoyer message pour executer une demande de change flag lu sur tous les messagers
  /// </summary>
  private void Demander_action_Selectionenr_Aucun()
  {
    if (_Table_Ref == null)
    {
      return;
    }

    var oMessenger = new claMessengerSelection(eSchemaTable.inconnu, -1);
    oMessenger.Id_Table = _Table_Ref.Id_SchemaTable;
    oMessenger.Checked = false;

    foreach (DataRowView rowview in Grid.SelectedItems)
    {
      oMessenger.ItemList.Add((int)rowview.Row[Nom_col_Cle], "", false);
    }
    if (oMessenger.ItemList.Count == 0)
    {
      return;
    }

    Messenger.Default.Send<claMessengerSelection>(oMessenger, eMessengerContext.no_select);

    // Ajouter dans la sélection
    foreach (DataRowView rowview in Grid.Items)
    {
      if (oMessenger.ItemList.Contains((int)rowview.Row[Nom_col_Cle]))
      {
        Grid.SelectedItems.Add(rowview);
      }
    }
    return;
  }

  #endregion

  #region "Gestion de la Sélection - export fichiers"
  /// <summary>
  /// Exporter la selection de la liste
  /// </summary>
  /// <param name="p_Type_Export"></param>
  private void RunWhith_ExportTableur(dicTypeExportFichier.eTypeExportFichier p_Type_Export)
  {
    _dicTypeExportFichier.Select(p_Type_Export);

    // export vmc via le serveur tableur
    if (p_Type_Export == dicTypeExportFichier.eTypeExportFichier.Tableur && _oBag.UserGlobalSettings.Tableur.Relais)
    {
      Export_TableurDynamique();
      return;
    }

    // Exports classiques .xls, .csv etc
    Export_TableurDefini();
    return;
  }

  /// <summary>
  /// construit un fichier xls que l'on peut ouvrir dans excel
  /// </summary>
  private void Export_TableurDefini()
  {
    bool v_EstOK;
    
    string v_nomDossierTemp = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Constantes.ctRepertoireTemporaireExport);

    string nomFichierExport = string.Empty;

    #region "Vérifier/creér le dossier de rangement de l'export"
    // Stays false unless a writer reports success, so the launch or toast at the end is skipped.
    v_EstOK = false;
    if (_dicTypeExportFichier.SelectedItem.Id == dicTypeExportFichier.eTypeExportFichier.Tableur)
    {
      // The temporary export folder is created on first use; a creation failure is reported with
      // the system message and stops the export.
      if (System.IO.Directory.Exists(v_nomDossierTemp) == false)
      {
        try
        {
          System.IO.Directory.CreateDirectory(v_nomDossierTemp);
        }
        catch (Exception p_err_Serveur)
        {
          string v_Mess_Err = _oLocal.GetText(Asy.IdRes,
                ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression),
                ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression, Inv.IdRes.AtwLig.ExportImpress))
               + Constantes.ctSaut_De_Ligne
               + System.Environment.NewLine + p_err_Serveur.Message;

          DialogService.MessageBox_Show(v_Mess_Err, "", System.Windows.MessageBoxImage.Error);
          return;
        }
      }
      // The name is the converted list name, an underscore, a timestamp string and ".xls", so
      // repeated exports of one list do not overwrite each other.
      nomFichierExport = System.IO.Path.Combine(v_nomDossierTemp, FileTools.Convert_String_to_FileName(Nom_Liste) + @"_" + DateTimeTools.NowToFileNameString() + @".xls");
    }

    else if (this.ExportClickDialogBox(_dicTypeExportFichier.SelectedItem, out nomFichierExport) == false)
    {
      return;
    }
    #endregion

    #region "Entête du document tableur"
    // The grid caption takes the list name before exporting, as the document heading.
    Grid.CaptionText = Nom_Liste;
    #endregion

    #region "Remplissage du contenu"
    try
    {
      // Tableur and XLSX share the OpenXML writer; the three delimited formats share the CSV
      // writer with the format's own separator; any other id yields false and the method ends
      // without a message.
      switch (_dicTypeExportFichier.SelectedItem.Id)
      {
        case dicTypeExportFichier.eTypeExportFichier.Tableur:
        case dicTypeExportFichier.eTypeExportFichier.XLSX:
          v_EstOK = Grid.ExportOpenXML(nomFichierExport);
          break;
        case dicTypeExportFichier.eTypeExportFichier.CSV_pointvirgule:
        case dicTypeExportFichier.eTypeExportFichier.CSV_virgule:
        case dicTypeExportFichier.eTypeExportFichier.TXT_tab:
          v_EstOK = Grid.ExportCSV(nomFichierExport, "csv_ansi", _dicTypeExportFichier.SelectedItem.Separator);
          break;
        default:
          v_EstOK = false;
          break;
      }
    }
    catch (Exception ex)
    {
      string v_Mess_Err = _oLocal.GetText(Asy.IdRes,
                ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression),
                ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression, Inv.IdRes.AtwLig.ExportImpress))
               + Constantes.ctSaut_De_Ligne
               + System.Environment.NewLine + ex.Message;

      DialogService.MessageBox_Show(v_Mess_Err, "", System.Windows.MessageBoxImage.Error);
      return;
    }
    #endregion

    #region "Fin - Message et lancements"
    if (v_EstOK == false)
    {
      return;
    }

    // Only the spreadsheet written to the temporary folder is launched, by starting the file
    // itself rather than a program.
    if (_dicTypeExportFichier.SelectedItem.Id == dicTypeExportFichier.eTypeExportFichier.Tableur)
    {
      var v_pileProcess = new Process();
      v_pileProcess.StartInfo = new ProcessStartInfo();
      v_pileProcess.StartInfo.FileName = nomFichierExport;
      v_pileProcess.Start();
      return;
    }

    DialogService.Toaster_Send_Success(_oLocal.GetText(Asy.IdRes,
      ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression),
      ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression, Inv.IdRes.AtwLig.ExportImpressReussi))
      , "");
    return;
    #endregion
  }

  /// <summary>
  /// Ouvre la boite de dialogue du système pour saisir le path et le nom du fichier
  /// </summary>
  /// <param name="p_Type_Export"></param>
  /// <param name="p_FileName"></param>
  /// <returns></returns>
  private bool ExportClickDialogBox(dicTypeExportFichier.claTypeExportFichier p_Type_Export, out string p_FileName)
  {
    string pav_FileName = string.Empty;
    p_FileName = string.Empty;

    Microsoft.Win32.SaveFileDialog oSaveDlg = new Microsoft.Win32.SaveFileDialog();

    if (_oBaseCliente.UserBaseSettings.Pref_Echange_Dossier == "")
    {
      oSaveDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
    }
    else
    {
      oSaveDlg.InitialDirectory = _oBaseCliente.UserBaseSettings.Pref_Echange_Dossier;
    }

    oSaveDlg.Title = _oLocal.GetText(Asy.IdRes,
        ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression),
        ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.impression, Inv.IdRes.AtwLig.ExportImpress));
    oSaveDlg.Filter = p_Type_Export.Description + @"|" + p_Type_Export.Extension + @";*.*|" + _oLocal.GetText(Asy.IdRes,
        ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.menu),
        ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.menu, Inv.IdRes.AtwLig.Option)) + "|*.*";
    oSaveDlg.FilterIndex = 1;
    oSaveDlg.RestoreDirectory = true;
    // Default name is the converted list name followed by an underscore and the format's Extension
    // value.
    oSaveDlg.FileName = FileTools.Convert_String_to_FileName(Nom_Liste) + @"_" + p_Type_Export.Extension;

    oSaveDlg.DefaultExt = p_Type_Export.Extension;

    bool? rslt = oSaveDlg.ShowDialog();
    // ShowDialog returns a nullable bool; cancelling (false) or null both return false with
    // p_FileName left empty.
    if ((rslt == null) || (rslt != true))
    {
      return false;
    }

    pav_FileName = oSaveDlg.FileName;
    p_FileName = pav_FileName;

    return true;
  }

  /// <summary>
  /// exporte vers excel en passant par le service calreVo pour excel
  /// </summary>
  private void Export_TableurDynamique()
  {
    #region "Contrôles"
    // The client targets the default server constant; the port comes from the user's spreadsheet
    // settings at connection time.
    var oClient_VMC = new claClientVMCTableur(Constantes.ctServeurDefautExcel);
    bool v_EstOK = true;

    string nomFichierExport = "";
    string v_nomFichierCible = "";
    string v_message_err = "";

    // Caption used for every error box shown by this export.
    string v_Texte_Contr = _oLocal.GetText(Asy.IdRes,
      ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Erreurs),
      ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.AnnoncesLabels, Inv.IdRes.AtwLig.MessErreurs),
      new string[] { "Excel" });

    _Erreur_Demande_Action = "";

    var oFSM = new ClaFileSystemManager();

    // Pas de liste, pas d'export
    if (ds_Liste == null || ds_Liste.Tables.Count == 0 || dt_ChampRef == null)
    {
      return;
    }
    #endregion

    #region "1 - Préparation"
    // export xls
    var oTypesExport = new dicTypeExportFichier(_oBag, dicTypeExportFichier.eProfilExportFichier.FichierXLSX);
    oTypesExport.Select(dicTypeExportFichier.eTypeExportFichier.XLSX);
    if (this.ExportClickDialogBox(oTypesExport.SelectedItem, out nomFichierExport) == false)
    {
      return;
    }

    // Tentative de convertir le chemin local en unc : hack pour cacher le vrai emplacement utile pour citrix par exemple.
    if (oFSM.TryConvertToUNC(nomFichierExport, ref v_nomFichierCible) == false)
    {
      if (string.IsNullOrEmpty(oFSM.ErrorMsg) == false)
      {
        v_message_err = _oLocal.GetText(0,
          ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Archives),
          ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Question, Inv.IdRes.AtwLig.QuestionPreparation));
        v_message_err = v_message_err + Constantes.ctSaut_De_Ligne + oFSM.ErrorMsg;
      }
      else if (Directory.Exists(Path.GetDirectoryName(nomFichierExport)) == true)
      {
        v_message_err = _oLocal.GetText(0,
          ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Archives),
          ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Question, Inv.IdRes.AtwLig.QuestionLesquels));
      }
      else
      {
        v_message_err = _oLocal.GetText(0,
          ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Archives),
          ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Question, Inv.IdRes.AtwLig.Question));
      }

      DialogService.MessageBox_Show(v_message_err, "", System.Windows.MessageBoxImage.Error);
      return;
    }

    // The wait cursor is set only after the dialog, and every exit below resets it to null.
    System.Windows.Input.Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
    #endregion

    #region "1 - Préparation client VMC - Connexion"
    // A failed connection shows the client's own error text.
    if (oClient_VMC.Connexion_Serveur(_oBag.UserGlobalSettings.Tableur.Numero_Port) == false)
    {
      System.Windows.Input.Mouse.OverrideCursor = null;
      DialogService.MessageBox_Show(oClient_VMC.Message_Erreur, v_Texte_Contr, System.Windows.MessageBoxImage.Error);
      return;
    }

    // An incompatible server is disconnected before the message is built; the reported version is
    // appended unless the client reports "(null)".
    if (oClient_VMC.Version_VMC_Compatible == false)
    {
      oClient_VMC.Deconnexion_Serveur();
      System.Windows.Input.Mouse.OverrideCursor = null;
      #region "Manque des éléments dans le serveur tableur"
      v_message_err = _oLocal.GetText(Asy.IdRes,
        ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Info),
        ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Info, Inv.IdRes.AtwLig.ExoAchatGereActif));
      if (oClient_VMC.Version_VMC != "(null)")
      {
        v_message_err = v_message_err + _oLocal.GetText(Asy.IdRes,
          ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Inconnu),
          ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.Inconnu, Inv.IdRes.AtwLig.ErrInValid)) + oClient_VMC.Version_VMC + ".";
      }
      v_message_err = v_message_err + System.Environment.NewLine + _oLocal.GetText(Asy.IdRes,
        ResDef.AtwItemKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.PassePartout),
        ResDef.AtwLigKey(Inv.IdRes.EnumPages.StrDef, Inv.IdRes.AtwNo.PassePartout, Inv.IdRes.AtwLig.BatchVersion));

      DialogService.MessageBox_Show(v_message_err, v_Texte_Contr, System.Windows.MessageBoxImage.Error);
      #endregion
      return;
    }
    #endregion

    #region "2.1 - (étape 1) Initialisation du document"
    // From here each step stores its name before running so a failure can be located.
    _Erreur_Demande_Action = Constantes.ctMessageBoiteExportInitialisation;

    // A document that cannot be created stops the export with a warning asking to check the
    // server.
    if (oClient_VMC.Initialiser_Nouveau_Document() == false)
    {
      oClient_VMC.Deconnexion_Serveur();
      System.Windows.Input.Mouse.OverrideCursor = null;
      v_message_err = _oLocal.GetText(Asy.IdRes, "Tableur", "Tableur.Initialisation");
      v_message_err = v_message_err + System.Environment.NewLine + _oLocal.GetText(Asy.IdRes, "Tableur", "Tableur.Verification");
      DialogService.MessageBox_Show(v_message_err, v_Texte_Contr, System.Windows.MessageBoxImage.Exclamation);
      return;
    }

    if (v_EstOK == true)
    {
      if (oClient_VMC.Ajouter_Ligne_Titre(Nom_Liste) == false)
      {
        v_EstOK = false;
      }
    }
    #endregion

    #region "2.2 - (étape 2) Headers"
    if (v_EstOK == true)
    {
      _Erreur_Demande_Action = Constantes.ctMessageBoiteExportHeaders;

      // One header per exported grid column, sent in order; the first refused header stops the
      // loop.
      foreach (string v_libelle_header in Grid.ExportVMCColumns())
      {
        if (oClient_VMC.Ajouter_Entete_Colonne(v_libelle_header) == false)
        {
          v_EstOK = false;
          break;
        }
      }
    }
    #endregion

    #region "2.3 - (étape 3) Lignes de détail"
    if (v_EstOK == true)
    {
      _Erreur_Demande_Action = Constantes.ctMessageBoiteExportDetail;
      if (oClient_VMC.Ajouter_Type_Ligne_Detail() == false)
      {
        v_EstOK = false;
      }
    }

    if (v_EstOK == true)
    {
      _Erreur_Demande_Action = Constantes.ctMessageBoiteExportDetailValeurs;
      // Values are sent one call each as strings; the first refusal stops the loop and leaves the
      // step name on the detail-values message.
      foreach (string v_valeur in Grid.ExportVMCData())
      {
        if (oClient_VMC.Ajouter_Donnees_Detail(v_valeur) == false)
        {
          v_EstOK = false;
          break;
        }
      }
    }
    #endregion

    #region "2.4 - (étape 4) Génération du fichier"
    if (v_EstOK == true)
    {
      _Erreur_Demande_Action = Constantes.ctMessageBoiteExportGeneration;
      // The output goes to the converted path with the default sheet name.
      if (oClient_VMC.Ajouter_Sortie_Fichier(v_nomFichierCible, Constantes.ctNomFeuilleExcelDefaut) == false)
      {
        v_EstOK = false;
      }
    }

    if (v_EstOK == true)
    {
      _Erreur_Demande_Action = Constantes.ctMessageBoiteExportFin;
      if (oClient_VMC.Finaliser_Document() == false)
      {
        v_EstOK = false;
      }
    }

    // déconnexion
    oClient_VMC.Deconnexion_Serveur();

    System.Windows.Input.Mouse.OverrideCursor = null;
    #endregion

    #region "3 - Fin"
    // Success shows nothing.
    if (v_EstOK == true)
    {
      return;
    }
    #endregion

    #region "4 - Erreur - Affichage du message"
    // Error text is the export error prefix, the failing step's name, then the client's error on a
    // new line.
    v_message_err = Constantes.ctMessageBoiteExportError + _Erreur_Demande_Action;
    v_message_err = v_message_err + System.Environment.NewLine + oClient_VMC.Message_Erreur;

    DialogService.MessageBox_Show(v_message_err, v_Texte_Contr, System.Windows.MessageBoxImage.Error);
    #endregion
  }

  private void g_PopupToolTipMenu_Closed(object sender, EventArgs e)
  {
    // Detaches the tooltip panel when the popup closes so tooltip_list stops holding it.
    this.tooltip_list.MainPanel = null;
    return;
  }
  #endregion

  #region "Impression"
  /// <summary>
  /// Aperçu avant impression de la liste (A4 paysage)
  /// </summary>
  private void Imprimer_Liste()
  {
    var oPrintDlg = new PrintDialog();
    oPrintDlg.PrintTicket.PageMediaSize = new PageMediaSize(PageMediaSizeName.ISOA4);
    oPrintDlg.PrintTicket.PageOrientation = PageOrientation.Landscape;

    var v_Taille = new Size(oPrintDlg.PrintableAreaWidth, oPrintDlg.PrintableAreaHeight);
    var v_Marges = new Thickness(30, 40, 30, 40);
    var oPaginator = new vswDataGridDocumentPaginator(Grid, Nom_Liste, v_Taille, v_Marges);

    // The alternating row border style is optional; without the resource the paginator keeps its
    // default.
    var oStyle = Application.Current.FindResource("DataGridPrintAlternatingRowBorderStyle") as Style;
    if (oStyle != null)
    {
      oPaginator.AlternatingRowBorderStyle = oStyle;
    }

    // GetTempFileName creates an empty file; it is deleted so XpsDocument can create its package
    // at that path.
    string v_Fichier = System.IO.Path.GetTempFileName();
    File.Delete(v_Fichier);
    using (var oXpsDocument = new XpsDocument(v_Fichier, FileAccess.ReadWrite))
    {
      XpsDocumentWriter oWriter = XpsDocument.CreateXpsDocumentWriter(oXpsDocument);
      oWriter.Write(oPaginator);

      // The preview is shown modally inside the using block so the XPS package stays open while
      // its pages are displayed.
      var oPreview = new vswPrintPreview()
      {
        Owner = ParentWindow,
        Document = oXpsDocument.GetFixedDocumentSequence()
      };
      oPreview.ShowDialog();
    }
  }
  #endregion

  #region "Popup personnalisé"
  /// <summary>
  /// Construire et afficher le menu contextuel (tooltip, popup gérable...)
  /// </summary>
  /// <param name="p_Row"></param>
  /// <param name="p_Position"></param>
  private void EventToolTip_Init(System.Data.DataRow p_Row, Point p_Position)
  {
    if (string.IsNullOrEmpty(Nom_col_Cle) == true)
    {
      return;
    }
    int p_Id_Element = Convert.ToInt32(p_Row[Nom_col_Cle]);

    #region "1 - Récupération des éléments"
    // Any open popup is closed first, which also resets _Id_Row_Enter before it gets the new key.
    EventToolTip_Cancel();

    // ne pas ouvrir le même
    _Id_Row_Enter = p_Id_Element;

    // le titre
    tooltip_list.Title = p_Get_ResumeTitre(Id_Table, p_Id_Element);

    string v_Resume = p_Get_Libelle(Id_Table, p_Row);
    int v_Id_Parent = p_Get_Id_Parent(Id_Table, p_Row);
    #endregion

    #region "2 - Ajout des boutons et des valeurs"
    // The favourite button is offered only for the annonce, diffusion, envois and email tables.
    tooltip_list.FavorisActionVisible = (Id_Table == eSchemaTable.annonce
      || Id_Table == eSchemaTable.diffusion
      || Id_Table == eSchemaTable.envois
      || Id_Table == eSchemaTable.email);

    bool v_Est_Favori = false;
    try
    {
      // Field<bool> throws when the column is missing or holds DBNull; both cases are caught and
      // the row counts as not favourite.
      v_Est_Favori = p_Row.Field<bool>(Constantes.ctChampEstListeFavorisable);
    }
    catch (System.Exception)
    {
      v_Est_Favori = false;
    }

    // This object is what the popup commands receive as parameter; the table id is narrowed to
    // short for it.
    var oRow = new claSelecteurData { Id_Table = (short)Id_Table, Id_Element = p_Id_Element, Libelle = v_Resume, Est_Favori = v_Est_Favori, Id_Parent = v_Id_Parent };
    tooltip_list.DataRow = oRow;

    // update
    tooltip_list.DeleteActionVisible = p_Est_Supprimable(Id_Table, p_Row);
    tooltip_list.EditActionVisible = true;

    // user panel
    PanelBase oPan = p_Get_PanelView(Id_Table, p_Id_Element);
    if (oPan == null)
    {
      return;
    }
    #endregion

    #region "3 - Mettre le menu dans le panel"
    tooltip_list.MainPanel = oPan;
    #endregion

    #region "4 - Affichage du menu"
    // A zero-size rectangle at the given point anchors the popup at that point.
    pop_liste.PlacementRectangle = new System.Windows.Rect(p_Position.X, p_Position.Y, 0, 0);
    pop_liste.IsOpen = true;
    #endregion
  }

  /// <summary>
  /// Cacher le popup gérable sur la liste (toolTip, popup...)
  /// </summary>
  private void EventToolTip_Cancel()
  {
    // Closing the popup and clearing the row key always go together so the next row hovered opens
    // fresh.
    pop_liste.IsOpen = false;
    _Id_Row_Enter = -1;
    return;
  }

  private void On_ExecutedRoutedEvent_EventToolTip_Cancel(object sender, ExecutedRoutedEventArgs e)
  {
    EventToolTip_Cancel();
    return;
  }

  private void tooltip_list_Fermer(object sender, EventArgs e)
  {
    // The cancel handler ignores its arguments, so nulls are passed.
    On_ExecutedRoutedEvent_EventToolTip_Cancel(null, null);
  }
  #endregion

  #region "Gestion popup : Evènements"
  /// <summary>
  /// ouvrir la fenetre de l'info
  /// </summary>
  /// <param name="p_row"></param>
  private void EventToolTip_Edit(ref object p_row)
  {
    #region "Contrôles"
    claSelecteurData oRow = p_row as claSelecteurData;
    if (oRow == null)
    {
      return;
    }

    eSchemaTable v_tb = (eSchemaTable)oRow.Id_Table;
    #endregion

    #region "Envoyer la demande"
    var e = new AgendaRequestEventArgs(eActionRequest.open_existing, v_tb, oRow.Id_Element);
    e.Id_Parent = 0;
    // les tâches attendent l'élément auquel elles sont liées
    if (v_tb == eSchemaTable.tache)
    {
      e.Id_Cle_Table = oRow.Id_Parent;
    }
    #endregion

    #region "Fin - fermer le popup"
    // The popup is closed before the host handles the request.
    EventToolTip_Cancel();
    Raise_Demande_Action_Liste(e);
    #endregion
  }

  /// <summary>
  /// Demander la suppression de l'élément
  /// </summary>
  /// <param name="p_row"></param>
  private void EventToolTip_Delete(ref object p_row)
  {
    #region "Contrôles"
    claSelecteurData oRow = p_row as claSelecteurData;
    if (oRow == null)
    {
      return;
    }

    var oArgs = new ActionRequestEventArgs(eActionRequest.delete, -1, "");
    oArgs.Id_Parent = 0;
    oArgs.Id_SchemaTable = (eSchemaTable)oRow.Id_Table;
    oArgs.ItemList.Add(new claElement(oRow.Id_Element, oRow.Libelle, false));
    #endregion

    #region "Evènement"
    EventToolTip_Cancel();
    Messenger.Default.Send<ActionRequestEventArgs>(oArgs, eMessengerContext.delete_element);
    #endregion
  }

  /// <summary>
  /// Inverser l'état favori de l'élément
  /// </summary>
  /// <param name="p_row"></param>
  private void EventToolTip_ToogleFavori(ref object p_row)
  {
    #region "Contrôles"
    claSelecteurData oRow = p_row as claSelecteurData;
    if (oRow == null)
    {
      return;
    }

    var oSelection = new claMessengerSelection(eSchemaTable.inconnu, -1);
    oSelection.Id_Table = (eSchemaTable)oRow.Id_Table;
    oSelection.Checked = !oRow.Est_Favori;
    oSelection.ItemList.Add(oRow.Id_Element, "", false);
    #endregion

    #region "Evènement"
    Messenger.Default.Send<claMessengerSelection>(oSelection, eMessengerContext.change_favori);
    #endregion

    #region "Fin"
    oRow.Est_Favori = !oRow.Est_Favori;
    #endregion

    return;
  }
  #endregion

  #region "Élément liste"
  /// <summary>
  /// Titre de la bulle : le nom de la liste et l'identifiant de l'élément
  /// </summary>
  private string p_Get_ResumeTitre(eSchemaTable p_Id_Table, int p_Id_Element)
  {
    // Example: list name "Contacts" and element 42 give "Contacts (42)".
    return Nom_Liste + " (" + p_Id_Element + ")";
  }

  /// <summary>
  /// Libellé de l'élément : la colonne libellé de la liste, s'il y en a une
  /// </summary>
  private string p_Get_Libelle(eSchemaTable p_Id_Table, System.Data.DataRow p_Row)
  {
    // Missing label column gives an empty label; Convert.ToString also turns a DBNull value into
    // an empty string.
    if (string.IsNullOrEmpty(Nom_col_Libelle) || !p_Row.Table.Columns.Contains(Nom_col_Libelle))
    {
      return string.Empty;
    }
    return Convert.ToString(p_Row[Nom_col_Libelle]);
  }

  /// <summary>
  /// Suppression possible, sauf les listes individus d'un lot (comme Demandes_Action_Edition)
  /// </summary>
  private bool p_Est_Supprimable(eSchemaTable p_Id_Table, System.Data.DataRow p_Row)
  {
    // Only a genuine bool value can block deletion; DBNull or another type leaves the row
    // deletable.
    if (p_Row.Table.Columns.Contains(Constantes.ctChampListIndividu) && p_Row[Constantes.ctChampListIndividu] is bool)
    {
      return !(bool)p_Row[Constantes.ctChampListIndividu];
    }
    return true;
  }

  /// <summary>
  /// Panneau de bulle de l'élément selon sa table ; null pour une table sans bulle
  /// </summary>
  private PanelBase p_Get_PanelView(eSchemaTable p_Id_Table, int p_Id_Element)
  {
    var oArgs = new ToolTipRequestEventArgs(eActionRequest.DisplayToolTip, p_Id_Table, p_Id_Element);
    switch (p_Id_Table)
    {
      case eSchemaTable.crmd_societe:
        return new panToolTipSociete(_ParentView, _oBaseCliente, oArgs);
      case eSchemaTable.crmd_contact:
        return new panToolTipParticip(_ParentView, _oBaseCliente, oArgs);
      case eSchemaTable.crmd_groupe:
        return new panToolTipGroupe(_ParentView, _oBaseCliente, oArgs);
      case eSchemaTable.crmd_opport:
        return new panToolTipOpport(_ParentView, _oBaseCliente, oArgs);
      case eSchemaTable.crmd_memo:
        return new panToolTipMemo(_ParentView, _oBaseCliente, oArgs);
      case eSchemaTable.crmd_tache:
        return new panToolTipTache(_ParentView, _oBaseCliente, oArgs);
      default:
        return null;
    }
  }

  /// <summary>
  /// Retourner l'Id du parent
  /// </summary>
  /// <param name="p_Id_Table"></param>
  /// <param name="p_Row"></param>
  /// <returns></returns>
  private int p_Get_Id_Parent(eSchemaTable p_Id_Table, System.Data.DataRow p_Row)
  {
    int v_Rslt = 0;

    if (p_Id_Table != eSchemaTable.tache)
    {
      return v_Rslt;
    }

    #region "Déterminer à quoi est lié la tâche"
    try
    {
      v_Rslt = (int)p_Row[Constantes.ctChampIdCtTacheLie];
    }
    catch
    {
      v_Rslt = 0;
    }
    #endregion

    return v_Rslt;
  }
  #endregion
  #endregion

  #region "Grille - Colonnes"
  /// <summary>
  /// Retourner les lignes sélectionnées dans la grille
  /// </summary>
  /// <returns></returns>
  public List<DataRow> Get_Liste_Datarow_Selectionnes()
  {
    // Rows come back in the order of the grid's SelectedItems, taken from each DataRowView.
    var oListe = new List<DataRow>();
    foreach (DataRowView rowview in Grid.SelectedItems)
    {
      oListe.Add(rowview.Row);
    }
    return oListe;
  }

  /// <summary>
  /// Construire les colonnes de la grille à partir de la configuration des champs
  /// </summary>
  public void Grille_Generer_Colonnes()
  {
    short v_Ordre = 0;

    if (ds_Liste == null || ds_Liste.Tables.Count == 0 || dt_ChampRef == null)
    {
      return;
    }

    Grid.Columns.Clear();

    #region "Colonne rang"
    col_rang = new vswDataGridTemplateColumn("Rang") { CanUserReorder = false, CanUserSort = true, Width = 80 };
    col_rang.Header = _oLocal.GetText(Asy.IdRes, "Liste", "Liste.Rang");
    col_rang.SortMemberPath = "Rang";
    col_rang.CellTemplate = (DataTemplate)Grid.TryFindResource("Rang");
    col_rang.Visibility = Visibility.Collapsed;
    Grid.Columns.Add(col_rang);
    #endregion

    #region "Colonne icône"
    var oCol_Icone = new vswDataGridTemplateColumn("Icone") { CanUserReorder = false, CanUserSort = true, Width = 30 };
    oCol_Icone.Header = "";
    oCol_Icone.SortMemberPath = "Icone_Tri";
    oCol_Icone.CellTemplateSelector = new TemplateSelector_Datagrid_Icone_ligne_Donnees();
    Grid.Columns.Add(oCol_Icone);
    #endregion

    if (dt_ChampRef == null)
    {
      return;
    }

    #region "Colonnes configurées"
    // Numbering starts at 2, matching the display indexes once the rank (0) and icon (1) columns
    // are in place. Example: non-fixed A checked, B unchecked, C checked, plus fixed F, give A 2,
    // B -1, C 3, F 4.
    v_Ordre = 1;
    // Select returns an array snapshot sorted by Order, so rewriting Order inside the loop does
    // not disturb the iteration.
    var oChamps = (dsListeConfig.dtListeChampRow[])dt_ChampRef.Select("Fixe = false", "Order");
    for (int i = 0; i < oChamps.Count(); i++)
    {
      dsListeConfig.dtListeChampRow oChamp = dt_ChampRef.FindByFieldName(oChamps[i].FieldName);
      if (oChamp.Checked)
      {
        v_Ordre++;
        oChamp.Order = v_Ordre;
        Grille_Ajouter_Colonne(oChamp);
      }
      else
      {
        // Unchecked fields get -1 so they count as hidden.
        oChamp.Order = -1;
      }
    }
    #endregion

    #region "Colonnes fixes"
    // Fixed fields are added whatever their Checked value, after all configured ones.
    oChamps = (dsListeConfig.dtListeChampRow[])dt_ChampRef.Select("Fixe = true");
    for (int j = 0; j < oChamps.Count(); j++)
    {
      dsListeConfig.dtListeChampRow oChamp = dt_ChampRef.FindByFieldName(oChamps[j].FieldName);
      v_Ordre++;
      oChamp.Order = v_Ordre;
      Grille_Ajouter_Colonne(oChamp);
    }
    #endregion
  }

  /// <summary>
  /// Retourner le sélecteur de template d'une colonne modèle
  /// </summary>
  /// <param name="p_FieldName"></param>
  /// <param name="p_col"></param>
  /// <returns></returns>
  protected DataTemplateSelector Grille_Get_TemplateSelector(string p_FieldName, ref DataGridColumn p_col)
  {
    DataTemplateSelector oSelector = null;
    var oCol = (vswDataGridTemplateColumn)p_col;
    oCol.CanUserSort = false;

    if (p_FieldName == "Statut")
    {
      oSelector = new TemplateSelector_Datagrid_Statut_Tache();
      oCol.CanUserSort = true;
      oCol.SortMemberPath = "Statut_Tri";
    }
    else if (p_FieldName == "Priorite")
    {
      oSelector = new TemplateSelector_Datagrid_Prio_Tache();
      oCol.CanUserSort = true;
      oCol.SortMemberPath = "Priorite_Tri";
    }
    else if (p_FieldName == "Retard")
    {
      oSelector = new TemplateSelector_Datagrid_Retard_Tache();
      oCol.CanUserSort = false;
    }
    else if (p_FieldName == "Id_Table")
    {
      oSelector = new TemplateSelector_Datagrid_SchemaTable();
      oCol.CanUserSort = true;
      oCol.SortMemberPath = "Id_Table_Tri";
    }
    else if (p_FieldName == "PJ")
    {
      oSelector = new TemplateSelector_Datagrid_PJ();
      oCol.CanUserSort = false;
    }
    else if (p_FieldName == "Couleur_Categorie")
    {
      oSelector = new TemplateSelector_Datagrid_Couleur_Categorie_Memo();
      oCol.CanUserSort = false;
    }

    return oSelector;
  }

  /// <summary>
  /// Mémoriser l'ordre, la largeur et le filtre des colonnes dans la configuration
  /// </summary>
  public void Grille_Memoriser_Colonnes()
  {
    if (Grid.ItemsSource == null || Grid.Columns.Count == 0 || dt_ChampRef == null)
    {
      return;
    }

    foreach (dsListeConfig.dtListeChampRow oChamp in dt_ChampRef.Rows)
    {
      oChamp.Order = -1;
    }

    foreach (IvswDataGridColumn oCol in Grid.Columns.OfType<IvswDataGridColumn>())
    {
      if (string.IsNullOrWhiteSpace(oCol.FieldName))
      {
        continue;
      }
      dsListeConfig.dtListeChampRow oChamp = dt_ChampRef.FindByFieldName(oCol.FieldName);
      if (oChamp == null)
      {
        continue;
      }
      // Example: a column at display index 3 with actual width 120.7 is stored as Order 3 and
      // Width 120.
      oChamp.Order = (short)oCol.DisplayIndex;
      oChamp.Width = (short)oCol.ActualWidth;
      oChamp.FilterText = oCol.FilterText;
    }
  }

  /// <summary>
  /// Ajouter une colonne à la grille selon le style du champ
  /// </summary>
  /// <param name="p_Champ"></param>
  private void Grille_Ajouter_Colonne(dsListeConfig.dtListeChampRow p_Champ)
  {
    DataGridColumn oCol = null;

    if (ds_Liste == null || ds_Liste.Tables.Count == 0)
    {
      return;
    }

    eSchemaStyleChampListe v_Style = eSchemaStyleChampListe.standard;
    // A style byte that is not a defined value falls back to standard, which the default case
    // shows as plain text; Enum.IsDefined needs the byte type to match the enum's underlying type.
    if (Enum.IsDefined(v_Style.GetType(), (byte)p_Champ.id_Style))
    {
      v_Style = (eSchemaStyleChampListe)(byte)p_Champ.id_Style;
    }
    eVswDataType v_Type = Grille_Get_DataType(v_Style);

    if (v_Style != eSchemaStyleChampListe.modele && !ds_Liste.Tables[0].Columns.Contains(p_Champ.FieldName))
    {
      return;
    }

    switch (v_Style)
    {
      case eSchemaStyleChampListe.date:
        {
          oCol = Grid.AddDateTimeColumn(p_Champ.FieldName);
          var oColDate = (vswDataGridDateTimeColumn)oCol;
          oColDate.MinDate = Constantes.ctDATE_MIN;
          oColDate.SetFormat(v_Type, "", "");
          oColDate.ExportFormat = string.Empty;
          oColDate.CanUserSort = true;
          oColDate.SortMemberPath = p_Champ.FieldName;
        }
        break;
      case eSchemaStyleChampListe.date_heure:
        {
          oCol = Grid.AddDateTimeColumn(p_Champ.FieldName);
          var oColDate = (vswDataGridDateTimeColumn)oCol;
          oColDate.AllDayColumn = Constantes.ctAgendaColJourneeEntiere;
          // Agenda start and end flags come from the field's DateTimeKind, which also decides UTC
          // handling through Est_Heure_Utc.
          oColDate.IsCalendarStart = p_Champ.DateTimeKind == (int)eSchemaDateTimeKind.debut_agenda;
          oColDate.IsCalendarEnd = p_Champ.DateTimeKind == (int)eSchemaDateTimeKind.fin_agenda;
          oColDate.IsUtcTime = Est_Heure_Utc((eSchemaDateTimeKind)p_Champ.DateTimeKind);
          oColDate.MinDate = Constantes.ctDATE_MIN;
          oColDate.SetFormat(v_Type, "", "");
          oColDate.ExportFormat = string.Empty;
          oColDate.CanUserSort = true;
          oColDate.SortMemberPath = p_Champ.FieldName;
        }
        break;
      case eSchemaStyleChampListe.date_heure_format:
        {
          oCol = Grid.AddDateTimeColumn(p_Champ.FieldName);
          var oColDate = (vswDataGridDateTimeColumn)oCol;
          oColDate.AllDayColumn = Constantes.ctAgendaColJourneeEntiere;
          oColDate.IsCalendarStart = p_Champ.DateTimeKind == (int)eSchemaDateTimeKind.debut_agenda;
          oColDate.IsCalendarEnd = p_Champ.DateTimeKind == (int)eSchemaDateTimeKind.fin_agenda;
          oColDate.IsUtcTime = Est_Heure_Utc((eSchemaDateTimeKind)p_Champ.DateTimeKind);
          oColDate.MinDate = Constantes.ctDATE_MIN;
          // This style uses one fixed day/month/year hour:minute pattern for display and export
          // alike.
          oColDate.SetFormat(v_Type, "dd/MM/yyyy HH:mm", "dd/MM/yyyy HH:mm");
          oColDate.ExportFormat = "dd/MM/yyyy HH:mm";
        }
        break;
      case eSchemaStyleChampListe.entier:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.SetFormat(v_Type, "");
          // Count fields whose name starts with "nb_" in any case show an empty cell instead of
          // zero.
          if (p_Champ.FieldName.ToLower().StartsWith("nb_"))
          {
            oColTexte.ZeroValueVisible = false;
          }
        }
        break;
      case eSchemaStyleChampListe.decimale:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.montant:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = _oBaseCliente.Pref_Serveur.Symb_Devise;
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.montant_2_decimales:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          // Two decimals are forced here whatever the configured DecimalDigits.
          oColTexte.DecimalDigits = 2;
          oColTexte.RightUnit = _oBaseCliente.Pref_Serveur.Symb_Devise;
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.surface:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = "m²";
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.distance:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = "km";
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.poids:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = "kg";
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.pourcentage:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = "%";
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.heure:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.duree_heures:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = "h";
          // The unit is copied to ExportRightUnit so exported values keep their suffix.
          oColTexte.ExportRightUnit = oColTexte.RightUnit;
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.duree_jours:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.ThousandsVisible = true;
          oColTexte.DecimalDigits = p_Champ.DecimalDigits;
          oColTexte.RightUnit = _oBag.Local.GetText(Asy.IdRes, "Unites", "Unites.Jours");
          oColTexte.ExportRightUnit = oColTexte.RightUnit;
          oColTexte.SetFormat(v_Type, "");
        }
        break;
      case eSchemaStyleChampListe.duree_calendrier:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          // The displayed unit joins the localised hour, minute and second labels in lower case
          // with " / ", while exports carry only the hour label.
          oColTexte.RightUnit = string.Concat(new string[]
          {
            _oBag.Local.GetText(Asy.IdRes, "Unites", "h").ToLower(),
            " / ",
            _oBag.Local.GetText(Asy.IdRes, "Unites", "Unites.Minutes").ToLower(),
            " / ",
            _oBag.Local.GetText(Asy.IdRes, "Unites", "Unites.Secondes").ToLower()
          });
          oColTexte.ExportRightUnit = _oBag.Local.GetText(Asy.IdRes, "Unites", "h");
          oColTexte.SetFormat_DureeCal();
        }
        break;
      case eSchemaStyleChampListe.case_a_cocher:
        {
          oCol = Grid.AddCheckBoxColumn(p_Champ.FieldName);
          var oColCase = (vswDataGridCheckBoxColumn)oCol;
          // The checkbox reads its value according to the field's ColumnCast.
          oColCase.SetFormat(p_Champ.ColumnCast);
        }
        break;
      case eSchemaStyleChampListe.memo:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.SetFormat(v_Type, "");
          // Memo columns export their full text.
          oColTexte.ExportFullText = true;
        }
        break;
      case eSchemaStyleChampListe.modele:
        oCol = Grid.AddTemplateColumn(p_Champ.FieldName);
        ((DataGridTemplateColumn)oCol).CellTemplateSelector = Grille_Get_TemplateSelector(p_Champ.FieldName, ref oCol);
        break;
      default:
        {
          oCol = Grid.AddTextColumn(p_Champ.FieldName);
          var oColTexte = (vswDataGridTextColumn)oCol;
          oColTexte.SetFormat(eVswDataType.Text, "");
        }
        break;
    }

    // Header, width and saved filter are applied to every column type.
    oCol.Header = p_Champ.HeaderText;
    oCol.Width = (double)p_Champ.Width;
    (oCol as IvswDataGridColumn).FilterText = p_Champ.FilterText;
  }

  /// <summary>
  /// Retourner le type de donnée de la grille selon le style du champ
  /// </summary>
  /// <param name="p_Style"></param>
  /// <returns></returns>
  private eVswDataType Grille_Get_DataType(eSchemaStyleChampListe p_Style)
  {
    // Day and calendar durations map to Integer while hour durations map to Decimal; unlisted
    // styles, including standard and modele, map to Text.
    switch (p_Style)
    {
      case eSchemaStyleChampListe.date:
        return eVswDataType.Date;
      case eSchemaStyleChampListe.date_heure:
      case eSchemaStyleChampListe.date_heure_format:
        return eVswDataType.DateTime;
      case eSchemaStyleChampListe.entier:
      case eSchemaStyleChampListe.duree_jours:
      case eSchemaStyleChampListe.duree_calendrier:
        return eVswDataType.Integer;
      case eSchemaStyleChampListe.montant:
      case eSchemaStyleChampListe.surface:
      case eSchemaStyleChampListe.poids:
      case eSchemaStyleChampListe.distance:
      case eSchemaStyleChampListe.decimale:
      case eSchemaStyleChampListe.montant_2_decimales:
      case eSchemaStyleChampListe.duree_heures:
        return eVswDataType.Decimal;
      case eSchemaStyleChampListe.case_a_cocher:
        return eVswDataType.Boolean;
      case eSchemaStyleChampListe.pourcentage:
        return eVswDataType.Percent;
      case eSchemaStyleChampListe.heure:
        return eVswDataType.Time;
      case eSchemaStyleChampListe.memo:
        return eVswDataType.Memo;
      default:
        return eVswDataType.Text;
    }
  }

  /// <summary>
  /// Retourner vrai si la date est stockée en heure universelle
  /// </summary>
  /// <param name="p_Kind"></param>
  /// <returns></returns>
  private bool Est_Heure_Utc(eSchemaDateTimeKind p_Kind)
  {
    // UTC storage is assumed for the utc kind and for both agenda start and end kinds; every other
    // kind is local.
    if (p_Kind == eSchemaDateTimeKind.utc || p_Kind == eSchemaDateTimeKind.debut_agenda)
    {
      return true;
    }
    return p_Kind == eSchemaDateTimeKind.fin_agenda;
  }

  /// <summary>
  /// Effacer les tris de la grille
  /// </summary>
  public void HeaderColumnSortClear()
  {
    Grid.Items.SortDescriptions.Clear();
    foreach (DataGridColumn oCol in Grid.Columns)
    {
      oCol.SortDirection = null;
    }
  }
  #endregion
}
}
