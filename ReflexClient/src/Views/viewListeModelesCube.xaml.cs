/*
 * Shows a grid of cube or list documents and lets the user filter it and act on the selected rows.
 * The grid can be filtered by typed text, with soundex ranking or a "#n" rank threshold, by
 * favourite, recent and new checkboxes, and by per-column filters. The selected rows can be
 * opened, duplicated, renamed, shared, added to favourites or deleted. Loading takes the view
 * model from DataContext, subscribes to its two list-refresh events, localises the texts and asks
 * the view model to load. When a refresh starts, the name column's filter text is saved for the
 * current cube type and the grid is emptied. When it ends, the columns are rebuilt with that
 * filter restored, the grid is bound to the view model's DataView, and Action_Filtrer composes the
 * RowFilter, sorts by rank or name and updates the status bar. Menu actions read the selected
 * rows' id_xmldoc and either call the view model or open cube or list forms, depending on
 * Switch_vue_cubes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Input;
using MahApps.Metro.Controls;
using ReflexClient.Classes;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.Fenetres.Cube;
using ReflexClient.ViewModels;
using ReflexClient.WinForm;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.Views;
/// <summary>
///    Logique d'interaction pour viewListeModelesCube.xaml
/// </summary>
public partial class viewListeModelesCube : viewBase
{
    /// <summary>
    /// Registered with a default of false, two-way binding by default and the AffectsRender flag;
    /// changes go to NomListe_est_en_Saisie_Changed.
    /// </summary>
    public static readonly DependencyProperty NomListe_est_en_SaisieProperty = 
        DependencyProperty.Register(
            nameof(NomListe_est_en_Saisie),
            typeof(bool), 
            typeof(viewListeModelesCube),
            new FrameworkPropertyMetadata(false,
                FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                NomListe_est_en_Saisie_Changed)
        );

    [Category("Controle")]
    [Browsable(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
    [Description("NomListe_est_en_Saisie")]
    public bool NomListe_est_en_Saisie
    {
        get { return (bool)GetValue(NomListe_est_en_SaisieProperty); }
        set { SetValue(NomListe_est_en_SaisieProperty, value); }
    }

    private static void NomListe_est_en_Saisie_Changed(System.Windows.DependencyObject d, DependencyPropertyChangedEventArgs e)
    {
    }

    #region " -- declarations -- "

    /// <summary>
    /// Taken from DataContext in UserControl_Loaded and null before that, which is why
    /// Action_Filtrer tests it before use.
    /// </summary>
    private VM_ListeModelesCube _ViewModel;
    /// <summary>
    /// Created on load; InitSearchRank is called on it with the search text before each filter
    /// build, and CalcSearchRank and Ref_Exactly are read from it afterwards.
    /// </summary>
    private claSoundex _oSoundex;
    /// <summary>
    /// Recomputed on every filter build from InitSearchRank's result; when true, Action_Filtrer
    /// computes a rank per row, sorts by it descending and shows the rank column.
    /// </summary>
    protected bool _flag_Afficher_rang = false;
    /// <summary>
    /// Recreated on each column rebuild and kept so Action_Filtrer can show or hide it; it is null
    /// until the first rebuild, hence the null checks there.
    /// </summary>
    private vswDataGridTemplateColumn _colonne_Rang;

    #endregion

    #region " public const "

    #region " Boutons entete formulaire "

    public const string key_btn_config = "btn_config";

    #endregion

    #endregion

    public viewListeModelesCube()
    {
        InitializeComponent();
    }

    private void UserControl_Loaded(object sender, RoutedEventArgs e)
    {
        // The DataContext must already be a VM_ListeModelesCube when the control loads, otherwise
        // this cast throws.
        _ViewModel = (VM_ListeModelesCube)this.DataContext;

        // These inherited fields are filled here, before any handler below reads the bag, the
        // localiser or the client base.
        _oBag = _ViewModel.Bag;
        _oSoundex = new claSoundex();
        _oLocal = _oBag.Local;
        _oBaseCliente = _ViewModel.BaseCliente;

        DialogService_Abonner(_ViewModel);

        // Subscribed before Charger_vue so that refresh events raised by the first load already
        // reach this view.
        _ViewModel.ListeDocuments_Actualisation += ListeDocuments_Actualisation;
        _ViewModel.ListeDocuments_Actualisee += ListeDocuments_Actualisee;

        MAJ_Menu();

        _ViewModel.Charger_vue();

        // Read by _Grid_SelectedCellsChanged, so selection changes raised while the control is
        // being set up do not start a filter pass.
        _View_est_Initialisee = true;
    }

    private void ListeDocuments_Actualisation(object sender, EventArgs e)
    {
        // The view model may raise this event off the UI thread; the handler re-invokes itself
        // synchronously through the Dispatcher, because the grid may only be changed on the UI
        // thread.
        if (!Dispatcher.CheckAccess())
        {
            Dispatcher.Invoke((Action)(() => ListeDocuments_Actualisation(sender, e)));
            return;
        }

        // Le filtre de nom saisi est gardé pour le type de cube, puis la liste est vidée
        save_FilterText();
        // The columns are cleared only after the filter was saved, since save_FilterText reads it
        // from the existing name column.
        _Grid.Columns.Clear();
        _Grid.ItemsSource = null;
    }

    private void ListeDocuments_Actualisee(object sender, EventArgs e)
    {
        if (!Dispatcher.CheckAccess())
        {
            Dispatcher.Invoke((Action)(() => ListeDocuments_Actualisee(sender, e)));
            return;
        }

        // Columns are built, with the saved name filter restored, before ItemsSource is bound, so
        // the filter pass that follows already includes that column filter.
        Construire_association_template_colonne_Documents();
        _Grid.ItemsSource = _ViewModel.dv_ListeDoc;
        Action_Filtrer();
    }

    private void MAJ_Menu()
    {
        // Each text is looked up by key in the localisation resources, with the French text as the
        // fallback when the key is missing.
        this._ToolBar1.SetText("btn_rechercher", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonItem_rechercher", "Rechercher"));

        rad_cubes.Content = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_rad_cubes", "Cubes d'analyses");
        rad_listes.Content = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_rad_listes", "Listes");

        TextBoxHelper.SetWatermark(txt_Rechercher, _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_rechercher_watermark", "Rechercher") + "...");

        lbl_favoris.Text = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonItem_filtrageFavoris", "Favoris uniquement");
        lbl_recents.Text = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonItem_filtrageRecents", "Récents uniquement");
        lbl_nouveaux.Text = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonItem_filtrageNouveaux", "Nouveaux uniquement");

        this._ToolBar2.SetText("Filtrage", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_filtrageFavoris", "Filtrer sur les favoris"));
        this._ToolBar2.SetText("Filtrage_recents", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_filtrageRecents", "Filtrer sur les recents"));
        this._ToolBar2.SetText("Filtrage_nouveaux", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_filtrageNouveaux", "Filtrer sur les nouveaux"));
        this._ToolBar2.SetText("btn_nouveau", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_nouveau", "Nouveau"));
        this._ToolBar2.SetText("btn_partager", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_partager", "Partager"));
        this._ToolBar2.SetText("btn_favoris", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_gererFavoris", "Gérer les favoris"));
        this._ToolBar2.SetText("btn_colonnes", _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_txt_boutonBarre_filtresColonnes", "Filtres de colonnes"));

        // Headers are assigned by position 0 to 5 of the ctxm_ITEM resource. Any exception, such
        // as a missing resource or too few items, is swallowed and the XAML headers stay as they
        // are.
        try
        {
            ContextMenu cm = (ContextMenu)this.Resources["ctxm_ITEM"];

            (cm.Items[0] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_voir", "Voir le fiche");
            (cm.Items[1] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_dupliquer", "Dupliquer");
            (cm.Items[2] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_renommer", "Renommer");
            (cm.Items[3] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_editerBox", "Modifier la boite");
            (cm.Items[4] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_choisirCopieDeConfiguration", "Choisir une copie de la configuration");
            (cm.Items[5] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_supprimer", "Supprimer");
        }
        catch
        {
        }
    }

    private void UserControl_KeyDown(object sender, KeyEventArgs e)
    {
        // F5 asks the view model to reload the document list.
        if (e.Key == Key.F5)
        {
            _ViewModel.Action_Recharger_Liste();
        }
    }

    private void _btn_Rechercher_Click(object sender, RoutedEventArgs e)
    {
        Action_Ouvrir_Formulaire_Recherche();
    }

    private void _txt_Rechercher_KeyDown(object sender, KeyEventArgs e)
    {
        // Enter is what applies a non-empty search text.
        if (e.Key == System.Windows.Input.Key.Return)
        {
            Action_Filtrer();
        }
    }

    private void txt_Rechercher_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
    {
        // Non-empty text does not filter on each keystroke. Only when the box becomes empty or
        // whitespace does the filter run at once, so clearing the search restores the full list
        // immediately.
        if (!string.IsNullOrWhiteSpace(this.txt_Rechercher.Text))
        {
            return;
        }
        Action_Filtrer();
    }

    private void chk_favoris_Click(object sender, RoutedEventArgs e)
    {
        Action_Filtrer();
    }

    private void chk_recents_Click(object sender, RoutedEventArgs e)
    {
        Action_Filtrer();
    }

    #region " -- Menu -- "

    /// <summary>
    /// Relabels menu items 7 and 8 before the menu opens. In cube mode item 7 reads "Copie de
    /// config", in list mode "Nouveau cube"; item 8 is "Nouvelle liste" in both. Errors are
    /// swallowed like in MAJ_Menu.
    /// </summary>
    private void MAJ_Menu_Contextuel()
    {
        try
        {
            ContextMenu cm = this.Resources["ctxm_ITEM"] as ContextMenu;

            if (_ViewModel.Switch_vue_cubes)
            {
                (cm.Items[7] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_copieConfig", "Copie de config");
                (cm.Items[8] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_nouvelleListe", "Nouvelle liste");
            }
            else
            {
                (cm.Items[7] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_nouveauCube", "Nouveau cube");
                (cm.Items[8] as MenuItem).Header = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubes_ctxm_nouvelleListe", "Nouvelle liste");
            }
        }
        catch
        {
        }
    }

    /// <summary>
    /// Set when the menu has been opened from a tool button and reset by _Close_Click; while it is
    /// set, further clicks on the button return at once instead of reopening the menu.
    /// </summary>
    private bool _Verouillage;

    private void _Open_Click(object sender, RoutedEventArgs e)
    {
        ContextMenu cm;
        MetroToolButton ite_click;

        if (_Verouillage) return;

        MAJ_Menu_Contextuel();

        // Only a MetroToolButton sender is used as the anchor; any other sender returns before the
        // menu opens and before the lock is set.
        ite_click = sender as MetroToolButton;

        if (ite_click == null)
        {
            return;
        }

        // The shared menu resource is anchored just below the clicked button and opened.
        cm = this.FindResource("ctxm_ITEM") as ContextMenu;
        cm.PlacementTarget = ite_click;
        cm.Placement = PlacementMode.Bottom;
        cm.IsOpen = true;

        _Verouillage = true;
    }

    private void Voir_Nouveau_Click(object sender, RoutedEventArgs e)
    {
        // Opens the selected document and calculates it, without the detail window.
        Action_Ouvrir_Mode_Cube(false, true, false);
    }

    private void Editer_Nouveau_Click(object sender, RoutedEventArgs e)
    {
        // Starts a new document, which is shown without calculation.
        Action_Ouvrir_Mode_Cube(true, false, false);
    }

    private void Editer_Click(object sender, RoutedEventArgs e)
    {
        // Opens the selected document without calculating it.
        Action_Ouvrir_Mode_Cube(false, false, false);
    }

    private void Dupliquer_Click(object sender, RoutedEventArgs e)
    {
        DupliquerDocument();
    }

    private void Renommer_Click(object sender, RoutedEventArgs e)
    {
        Action_Renommer();
    }

    private void Supprimer_Click(object sender, RoutedEventArgs e)
    {
        _Supprimer_Menu_Click(sender, e);
    }

    private void Partage_Click(object sender, RoutedEventArgs e)
    {
        Action_Partager_Documents();
    }

    private void Gestion_favoris_Click(object sender, RoutedEventArgs e)
    {
        Action_Ouvrir_Formulaire_Gestion_Favoris();
    }

    private void _Colum_Chooser_Click(object sender, RoutedEventArgs e)
    {
        // Shows or hides the grid's per-column filter row.
        _Grid.IsFilterVisible = !_Grid.IsFilterVisible;
    }

    private void MAJ_BoiteModele_Click(object sender, RoutedEventArgs e)
    {
        // true is passed as the editable-document flag of the copy dialog; the next handler passes
        // false.
        Action_MenuAfficher_Formulaire_Cube(true);
    }

    private void Formulaire_Copie_Cube_Screen_Click(object sender, RoutedEventArgs e)
    {
        Action_MenuAfficher_Formulaire_Cube(false);
    }

    private void _Close_Click(object sender, RoutedEventArgs e)
    {
        _Verouillage = false;
    }

    private void _Grid_MouseDoubleClick(object sender, MouseButtonEventArgs e)
    {
        // Double-clicks outside a row, for example on the header or empty space, do nothing. On a
        // row, the document is opened and calculated with the detail flag set, which in VSW mode
        // opens the detail cube window.
        if (!_Grid.IsMouseOverRow(e)) return;

        Action_Ouvrir_Mode_Cube(false, true, true);
    }

    #endregion

    #region " -- Grid -- "

    private void _Grid_SelectedCellsChanged(object sender, EventArgs e)
    {
        // Ignored until loading has finished.
        if (!_View_est_Initialisee) return;

        Action_Filtrer();
    }

    private void _Grid_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
        // The view model is told whether more than one row is selected: three selected rows set
        // DisableMultiSelection to true, one or none set it to false.
        if (_Grid.SelectedItems.Count > 1)
        {
            _ViewModel.DisableMultiSelection = true;

            return;
        }

        _ViewModel.DisableMultiSelection = false;
    }

    #endregion

    private void Action_Ouvrir_Formulaire_Recherche()
    {
        // Sends a selection message with the empty table value and id -1 in the
        // AfficherPanneauSelectionDocument context, which asks for the document selection panel.
        var oMessenger = new claMessengerSelection(eSchemaTable._, -1);

        Messenger.Default.Send(oMessenger, eMessengerContext.AfficherPanneauSelectionDocument);
    }

    /// <summary>
    /// p_nouveau starts a blank document, p_calculer calculates before display, and p_detail lets
    /// VSW mode use the detail window. id_enreg_Ouvert is reset to -1 first, so a new document is
    /// opened with id -1. For an existing document, an empty selection stops everything here.
    /// </summary>
    private void Action_Ouvrir_Mode_Cube(bool p_nouveau, bool p_calculer, bool p_detail = false)
    {
        _ViewModel.id_enreg_Ouvert = -1;

        if (p_nouveau)
        {
            // Clears the selection so no row looks like the document being created.
            _Grid.SelectedIndex = -1;
        }
        else
        {
            _ViewModel.id_enreg_Ouvert = this.getIDListe_document_Currentselection();

            if (_ViewModel.id_enreg_Ouvert == -1)
                return;
        }

        if (_ViewModel.Switch_vue_cubes)
        {
            // Both bools are combined with a non-short-circuit &; the result is the same as &&.
            // With ModeVSW on and p_detail set, which only the grid double-click passes, the
            // detail cube window replaces frmCube.
            if (_oBag.GlobalInfo.ModeVSW & p_detail)
            {
                Ouvrir_Mode_Cube();

                return;
            }

            frmCube oCube = new frmCube();

            oCube._Contexte_TypeCube = _ViewModel.Contexte_TypeCube;
            oCube._Contexte_Id_xmldoc = _ViewModel.id_enreg_Ouvert;

            // If configuration fails, the form is closed and nothing is shown.
            if (!oCube.Formulaire_Configurer(_oBag, _ViewModel.User, _ViewModel.BaseCliente))
            {
                oCube.Close();
                return;
            }

            // Either calculates and then shows, or only shows; false is passed to
            // Formulaire_Afficher in cube mode.
            if (p_calculer)
            {
                oCube.Formulaire_CalculerEtAfficher();
            }
            else
            {
                oCube.Formulaire_Afficher(false);
            }

            return;
        }

        // List mode follows the same steps with frmListe, whose table context is set to the empty
        // table value.
        frmListe oForm;
        
        oForm = new frmListe();

        oForm.Contexte_TableListe = eSchemaTable._;
        oForm.Contexte_TypeCube = _ViewModel.Contexte_TypeCube;
        oForm.Contexte_Id_xmldoc = _ViewModel.id_enreg_Ouvert;

        if (!oForm.Formulaire_Configurer(_oBag, _ViewModel.User, _ViewModel.BaseCliente))
        {
            oForm.Close();
            return;
        }

        if (p_calculer)
        {
            oForm.Formulaire_CalculerEtAfficher();
        }
        else
        {
            oForm.Formulaire_Afficher();
        }
    }

    private void Ouvrir_Mode_Cube()
    {
        // Builds a CreateInstance request for the current cube type and opened id. The window is
        // built, shown and activated only if Charger returns true.
        var oLine = new CubeRequestEventArgs(eActionRequest.CreateInstance, _ViewModel.Contexte_TypeCube, _ViewModel.id_enreg_Ouvert);
        var oDetailCube = new WinDetailCube(_oBag, _oBaseCliente, oLine.TypeCube);
        var retour = oDetailCube.Charger(oLine);

        if (!retour) return;

        oDetailCube.Build();
        oDetailCube.Show();
        oDetailCube.Activate();
    }

    private void DupliquerDocument()
    {
        // The document must be loaded into the view model before Action_Dupliquer_Document, which
        // takes no id; no selection or a failed load stops here.
        int lid_enreg = this.getIDListe_document_Currentselection();

        if (lid_enreg == -1) return;
        if (!_ViewModel.Action_Charger_Document(lid_enreg)) return;
        
        _ViewModel.Action_Dupliquer_Document();
    }

    private void Action_Renommer()
    {
        int lid_enreg = this.getIDListe_document_Currentselection();

        if (lid_enreg == -1) return;
        
        // The id is stored as the opened document before the rename call, so the view model's
        // state matches the renamed row.
        _ViewModel.id_enreg_Ouvert = lid_enreg;
        
        _ViewModel.Action_Renommer_Document(lid_enreg);
    }

    private void _Supprimer_Menu_Click(object oSender, RoutedEventArgs e)
    {
        // Every selected id is passed; with nothing selected the view model receives an empty
        // list.
        var lListeDocumentsSuppr = getListeID_Documents_Selectionnes();
        
        _ViewModel.Action_Supprimer_Documents(lListeDocumentsSuppr);
    }

    private void Action_Partager_Documents()
    {
        // One selected row opens the single-document share dialog with that document's current
        // users; two or more open the multi-document dialog; none does nothing.
        int lNombre_selection = _Grid.SelectedItems.Count;

        if (lNombre_selection == 1)
        {
            Action_Ouvrir_Formulaire_Partage();
            return;
        }

        if (_Grid.SelectedItems.Count > 1)
        {
            Action_Ouvrir_Formulaire_Partage_Multi();
        }
    }

    private void Action_Ouvrir_Formulaire_Partage()
    {
        int lid_enreg = this.getIDListe_document_Currentselection();

        if (lid_enreg == -1)
        {
            return;
        }

        // Loading fills row_DetailDoc and ds_DetailDoc, which the rights check and the dialog
        // below read; a failed load stops here.
        bool retour = _ViewModel.Action_Charger_Document(lid_enreg);
        if (!retour) return;

        bool PeutVoir = _ViewModel.Peut_modifier_document();
        if (!PeutVoir)
        {
            MessageBox_Show_Stop(_oLocal.GetText(Asy.IdRes, "ListeModelesCube_ouvrirFormPartage_message_vousNePouvezPasPartager", "Vous ne pouvez pas modifier le partage de ce document"), "");
            return;
        }

        var o_partage = new WinDialogXmldocPartage(_oBag, _oBaseCliente);

        o_partage.Owner = Window.GetWindow(this);
        // The dialog starts from the document's owner, its current share level and the active
        // users of its share table, followed by the flags true and false.
        o_partage.Charger(_ViewModel.row_DetailDoc.id_user_prop, (eNiveauPartageDoc)_ViewModel.row_DetailDoc.niveau_part_enum, _ViewModel.ds_DetailDoc.crmd_xmldoc_part.ToList_active_users(), true, false);

        var retour2 = o_partage.ShowDialog();

        bool retour3 = true;

        // Only a dialog closed with a true result applies the chosen level and users; false or
        // null leaves sharing unchanged.
        if (retour2 == retour3)
        {
            _ViewModel.Action_MAJ_Partage(o_partage.niveau_part, o_partage.list_users_partage);
        }
    }

    private void Action_Ouvrir_Formulaire_Partage_Multi()
    {
        List<Int32> documents = new List<Int32>();

        // Null entries are skipped here, and each id is read from the underlying row.
        foreach (DataRowView row in _Grid.SelectedItems)
        {
            if (row == null) continue;

            int lid_enreg = (Int32)row.Row["id_xmldoc"];
            documents.Add(lid_enreg);
        }

        if (documents.Count <= 0) return;

        bool retour = _ViewModel.Action_Charger_List_Docs(documents);
        if (!retour) return;

        string message = String.Empty;

        // Every loaded document must have the same share level and the same owner as the first
        // one. For example, two documents with different share levels stop with an error before
        // the rights check.
        if (!_ViewModel.ds_ListDetailDoc.crmd_xmldoc.All(el => el.niveau_part == _ViewModel.ds_ListDetailDoc.crmd_xmldoc[0].niveau_part))
        {
            message = _oLocal.GetText(Asy.IdRes, "ListeModelesCube_ouvrirFormPartageMulti_message_niveauxPartage", "Vous ne pouvez pas permettre un partage de plusieure document ayant pas les meme niveaux de partage");

            MessageBox_Show_Error(message, "");

            return;
        }

        if (!_ViewModel.ds_ListDetailDoc.crmd_xmldoc.All(el => el.id_user_prop == _ViewModel.ds_ListDetailDoc.crmd_xmldoc[0].id_user_prop))
        {
            message = _oLocal.GetText(Asy.IdRes, "ListeModelesCube_ouvrirFormPartageMulti_message_proprietaireDocument", "Vous ne pouvez pas permettre un partage de plusieure document ayant pas le meme proprietaire");

            MessageBox_Show_Error(message, "");

            return;
        }

        // Rights are checked across all loaded documents, and the refusal text is singular when
        // only one document was selected.
        bool PeutVoir = _ViewModel.Peut_modifier_les_documents();
        if (!PeutVoir)
        {
            if (documents.Count == 1)
            {
                message = _oLocal.GetText(Asy.IdRes, "ListeModelesCube_ouvrirFormPartage_message_vousNePouvezPasPartager", "Vous ne pouvez pas modifier le partage de ce document");
            }
            else
            {
                message = _oLocal.GetText(Asy.IdRes, "ListeModelesCube_ouvrirFormPartagePlusieurs_message_vousNePouvezPasPartager", "Vous ne pouvez pas modifier le partage de ces documents");
            }

            MessageBox_Show_Error(message, "");

            return;
        }

        var o_partage = new WinDialogXmldocPartage(_oBag, _oBaseCliente);

        o_partage.Owner = Window.GetWindow(this);
        // The dialog starts from the first document's owner and level with an empty user list
        // instead of any document's existing shares; the flags are true and true.
        o_partage.Charger(_ViewModel.ds_ListDetailDoc.crmd_xmldoc[0].id_user_prop, (eNiveauPartageDoc)_ViewModel.ds_ListDetailDoc.crmd_xmldoc[0].niveau_part_enum, new List<Tuple<Int16, Int32>>(), true, true);

        var retour2 = o_partage.ShowDialog();

        bool retour3 = true;

        // As in the single-document case, only a true dialog result applies the level and user
        // list to all loaded documents.
        if (retour2 == retour3)
        {
            _ViewModel.Action_MAJ_Partage_List_Docs(o_partage.niveau_part, o_partage.list_users_partage);
        }
    }

    private void Action_Ouvrir_Formulaire_Gestion_Favoris()
    {
        // Needs a loaded list that has a "favoris" column; otherwise nothing is sent.
        if (_ViewModel.ds_ListeDoc == null) return;

        if (!_ViewModel.ds_ListeDoc.Tables[0].Columns.Contains("favoris"))
        {
            return;
        }

        var Message = new claMessengerSelection(eSchemaTable._, -1);

        Message.Id_Table = eSchemaTable.crmd_xmldoc;
        Message.Checked = false;

        // Each selected row is added with its current favourite state; rows whose favoris value
        // cannot be converted to a byte are skipped. Checked becomes true as soon as one selected
        // row is not a favourite, so selecting a favourite and a non-favourite sends Checked =
        // true.
        foreach (DataRowView ligne_selectionne in _Grid.SelectedItems)
        {
            bool est_favori;

            try
            {
                est_favori = Convert.ToByte(ligne_selectionne.Row["favoris"]) == (byte)1;
            }
            catch
            {
                continue;
            }

            Message.ItemList.Add((int)ligne_selectionne.Row["id_xmldoc"], "", est_favori);

            if (!est_favori) { Message.Checked = true; }
        }

        // Nothing is sent when no selected row could be added.
        if (Message.ItemList.Count == 0) return;

        Messenger.Default.Send(Message, eMessengerContext.FormFavoris);
    }

    private void Ajouter_favoris_Click(object sender, RoutedEventArgs e)
    {
        if (_ViewModel.ds_ListeDoc == null) return;

        var Message = new claMessengerSelection(eSchemaTable._, -1);

        Message.Id_Table = eSchemaTable.crmd_xmldoc;
        Message.Checked = false;

        // Every selected row is added as a non-favourite with an empty label and sent in the
        // CopieFavoris context.
        foreach (DataRowView ligne_selectionne in _Grid.SelectedItems)
        {
            Message.ItemList.Add((int)ligne_selectionne.Row["id_xmldoc"], "", false);
        }

        if (Message.ItemList.Count == 0) return;

        Messenger.Default.Send(Message, eMessengerContext.CopieFavoris);

        // After the message is sent, each grid row whose id_xmldoc is in the sent list is added to
        // the selection.
        foreach (DataRowView lrow in _Grid.Items)
        {
            if (!Message.ItemList.Contains((int)lrow.Row["id_xmldoc"])) continue;

            _Grid.SelectedItems.Add(lrow);
        }
    }

    private void Action_MenuAfficher_Formulaire_Cube(bool p_xmldoceditable)
    {
        // The title starts with the cube or list label for the current mode, followed by a space
        // and the current cube name.
        frmDialogCopieCubeListe dialog = new();

        if (_ViewModel.Switch_vue_cubes)
        {
            dialog.Titre_Fenetre = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubesListes_form_copieCube_titre_cube", "Copie du cube : ");
        }
        else
        {
            dialog.Titre_Fenetre = _oLocal.GetText(Asy.IdRes, "vue_cubes_cubesListes_form_copieCube_titre_liste", "Copie de la liste : ");
        }

        dialog.Titre_Fenetre += " " + _ViewModel.Contexte_NomCube;

        // Configured with the Admin_jeuEssai page, the current cube type, the cube/list mode and
        // the editable flag. An OK result reloads the list, and the form is disposed after it
        // closes.
        dialog.Formulaire_Configurer(_oBag, ePage.Admin_jeuEssai, _ViewModel.Contexte_TypeCube, _ViewModel.Switch_vue_cubes, p_xmldoceditable);
        dialog.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;

        if (dialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
        {
            _ViewModel.Action_Recharger_Liste();
        }

        dialog.Dispose();
    }

    /// <summary>
    /// Combines the search-text filter with one extra condition for each checked box.
    /// InitSearchRank is called with the text before the text filter is built, and its boolean
    /// result decides whether ranking is applied in Action_Filtrer.
    /// </summary>
    private string ConstruireLeFilteDynamique()
    {
        string fullfilter = string.Empty;

        _flag_Afficher_rang = _oSoundex.InitSearchRank(this.txt_Rechercher.Text);

        fullfilter = PanneauFiltre_Construire_Filtre_soundex(_oSoundex, this.txt_Rechercher.Text);

        if (chk_favoris.IsChecked == true)
        {
            // Each checked box adds one condition through SqlTools.addAnd. Column names with
            // spaces or symbols are written in square brackets, as DataView filter syntax
            // requires.
            SqlTools.addAnd(ref fullfilter, "favoris = 1");
        }
        if (chk_recents.IsChecked == true)
        {
            SqlTools.addAnd(ref fullfilter, "[Est récent en cours (national)]='oui'");
        }
        if (chk_nouveaux.IsChecked == true)
        {
            SqlTools.addAnd(ref fullfilter, "[Est date nouveauté((HHMMSSmm( Création(date)) Différence(n)( INTERVALLE,bd,SQL,deb,fin (DERJOUR_MOIS,2011,12,31, DERJOUR_MOIS,2011,12,31)GETDAY((Next_date) DATEDIFF(&,DATEPART(&,dd,&,&,&,&),DATEADD(((Now))),-1,General date))))(n)PlusGrandQueLOWERANDLOWERANDLOWERSPC+SPC-minutes(Date courante)),SPC-Dates passés,ValFaux) Vérité nationale]='oui'");
        }
        return fullfilter;
    }

    /// <summary>
    /// Construire le filtre à partir des informations saisies dans le controle txt_filtre
    /// </summary>
    /// <param name="p_oSoundex">le controle Soundex</param>
    /// <param name="p_Texte_saisi">le texte saisi dans la zone txt_filtre</param>
    /// <returns>Retourne la chaine correspondant au filtre</returns>
    public string PanneauFiltre_Construire_Filtre_soundex(claSoundex p_oSoundex, string p_Texte_saisi)
    {
        // Text that starts with "#" and has more characters becomes a rank threshold. For example,
        // "#3" gives "[Rang]>=3 ", while "#abc" fails to parse and gives "[Rang]>=-1 ". A lone "#"
        // or any other text gets a LIKE filter built from the soundex Ref_Exactly, with the Rang
        // column name passed along.
        string filtre = String.Empty;

        if (p_Texte_saisi.StartsWith("#") && p_Texte_saisi.Length > 1)
        {
            int num = -1;

            if (!int.TryParse(p_Texte_saisi.Substring(1), out num))
            {
                num = -1;
            }
            
            SqlTools.addAnd(ref filtre, string.Format("[Rang]>={0} ", num));
        }
        else
        {
            SqlTools.addLikeMidFilter(ref filtre, p_oSoundex.Ref_Exactly, new string[] { "Rang" });
        }

        return filtre;
    }

    private void save_FilterText()
    {
        // With no columns, as on the very first load, there is no name filter to save.
        if (_Grid.Columns.Count == 0)
            return;

        // Index column Liste "Nom"
        var lvswcolumn = _Grid.FindColumnByFieldName("DE_CUBE");

        // The name column is found by its DE_CUBE field. Its filter text is stored per cube type
        // in the view model dictionary, replacing any earlier value, so each cube type gets back
        // its own filter after a refresh.
        if (lvswcolumn == null)
            return;

        if (!_ViewModel.dic_memo_filtre.ContainsKey(_ViewModel.Contexte_TypeCube))
        {
            _ViewModel.dic_memo_filtre.Add(_ViewModel.Contexte_TypeCube, lvswcolumn.FilterText);
        }
        else
        {
            _ViewModel.dic_memo_filtre[_ViewModel.Contexte_TypeCube] = lvswcolumn.FilterText;
        }
    }

    private void Construire_association_template_colonne_Documents()
    {
        vswDataGridTemplateColumn oImageColumn;
        vswDataGridTextColumn oNomColumn;

        // Without a data set or tables, no columns are built.
        if (_ViewModel.ds_ListeDoc == null) return;
        if ((_ViewModel.ds_ListeDoc == null) || _ViewModel.ds_ListeDoc.Tables.Count == 0) return;

        // The rank column sorts on the "rang" field and starts collapsed; Action_Filtrer shows it
        // only when ranks have been computed.
        _colonne_Rang = new vswDataGridTemplateColumn("rang")
        {
            CanUserReorder = false,
            CanUserSort = true,
            Width = 80
        };

        _colonne_Rang.Header = _oLocal.GetText(Asy.IdRes, "ListeModelesCube_arLocal_rang", "Rang");
        _colonne_Rang.SortMemberPath = "rang";
        _colonne_Rang.CellTemplate = (DataTemplate)this._Grid.TryFindResource("rang");
        _colonne_Rang.Visibility = System.Windows.Visibility.Collapsed;

        _Grid.Columns.Add(_colonne_Rang);

        // Narrow icon column whose cell template is chosen per row by a selector built with the
        // grid; it sorts by id_xmldoc.
        oImageColumn = new vswDataGridTemplateColumn("IconeFiche") { CanUserReorder = false, CanUserSort = true, Width = 30 };
        oImageColumn.Header = "";

        oImageColumn.SortMemberPath = "id_xmldoc";

        oImageColumn.CellTemplateSelector = new TemplateSelector_Datagrid_Icone_ligne_Doc(_Grid);

        _Grid.Columns.Add(oImageColumn);

        oNomColumn = new vswDataGridTextColumn("DE_CUBE");
        oNomColumn.Header = _oLocal.GetText(Asy.IdRes, "arLocal_nom", "Nom");
        // Star width makes the name column take the space left over, but never less than 200.
        oNomColumn.Width = new System.Windows.Controls.DataGridLength(1, System.Windows.Controls.DataGridLengthUnitType.Star);
        oNomColumn.MinWidth = 200;

        // Restores the filter saved for the current cube type, if any.
        if (_ViewModel.dic_memo_filtre.ContainsKey(_ViewModel.Contexte_TypeCube))
            oNomColumn.FilterText = _ViewModel.dic_memo_filtre[_ViewModel.Contexte_TypeCube];

        _Grid.Columns.Add(oNomColumn);

        vswDataGridTextColumn oProprietaireColumn;

        string lTexte_proprietaire = _oLocal.GetText(Asy.IdRes, "panneauSelectionDocument_txt_document_proprietaire", "Propriétaire");

        // The binding has no path, so the converter receives the row itself together with the
        // localised "Propriétaire" label.
        var oBinding = new Binding();
        oBinding.Converter = new Partage_UserName_Converter(lTexte_proprietaire);

        oProprietaireColumn = new vswDataGridTextColumn("IMAGE");
        
        oProprietaireColumn.Header = "";
        oProprietaireColumn.Width = new System.Windows.Controls.DataGridLength(1, System.Windows.Controls.DataGridLengthUnitType.Auto);
        oProprietaireColumn.Binding = oBinding;

        _Grid.Columns.Add(oProprietaireColumn);
    }
#region "getIDListe_document_Currentselection"
    /// <summary>
    /// Returns the id_xmldoc of the grid's selected row, or -1 when there is none; callers treat -1
    /// as "no document".
    /// </summary>
    private int getIDListe_document_Currentselection()
    {
        var drv = _Grid.GetSelectedRow();

        if (drv == null) return -1;
        
        return (int)drv["id_xmldoc"];
    }  
#endregion

    /// <summary>
    /// Returns the ids of all selected rows in selection order; every item is cast to DataRowView
    /// and null items are not skipped.
    /// </summary>
    private List<Int32> getListeID_Documents_Selectionnes()
    {
        List<Int32> documents = new List<Int32>();
        foreach (DataRowView row in _Grid.SelectedItems)
        {
            int lid_enreg = (Int32)row.Row["id_xmldoc"];
            documents.Add(lid_enreg);
        }
        return documents;
    }

    /// <summary>
    /// The filter is the dynamic filter ANDed with the grid's column filter expression. It is
    /// applied to the view model's DataView, then the view is sorted by rank or by name, and
    /// finally the status bar shows the row count.
    /// </summary>
    private void Action_Filtrer()
    {
        string lFiltre = "";
        bool lAppliquer_filtre = true;

        // Any missing or empty data, including zero rows, resets the status bar and returns before
        // any filter, ranking or sort is touched.
        if (_ViewModel == null
            || _ViewModel.ds_ListeDoc == null
            || _ViewModel.ds_ListeDoc.Tables.Count == 0
            || _ViewModel.ds_ListeDoc.Tables[0].Columns.Count == 0
            || _ViewModel.ds_ListeDoc.Tables[0].Rows.Count == 0
            || _ViewModel.dv_ListeDoc.Table == null)
        {
            RAZ_Barre_Statut();
            return;
        }

        SqlTools.addAnd(ref lFiltre, ConstruireLeFilteDynamique());

        // The grid builds its own column-filter expression. On a syntax error the RowFilter is
        // cleared and the combined filter is not applied, so all rows show, including those the
        // search text or checkboxes would have excluded.
        _Grid.BuildFilter();

        if (_Grid.SyntaxError)
        {
            lAppliquer_filtre = false;
            _ViewModel.dv_ListeDoc.RowFilter = "";
        }
        else
        {
            SqlTools.addAnd(ref lFiltre, _Grid.FilterExpression);
        }

        if (lAppliquer_filtre)
        {
            try
            {
                // Comparisons are made case-insensitive. An expression the DataView rejects
                // throws, and the filter is cleared, so all rows show.
                _ViewModel.dv_ListeDoc.Table.CaseSensitive = false;
                _ViewModel.dv_ListeDoc.RowFilter = lFiltre;
            }
            catch
            {
                _ViewModel.dv_ListeDoc.RowFilter = "";
            }
        }

        // Ranks are computed only for the rows that passed the filter. They are collected first
        // and written to the table in a second loop, after the view enumeration has ended;
        // Rows.Find needs id_xmldoc as the table's primary key, and a repeated id would make Add
        // throw.
        if (_flag_Afficher_rang)
        {
            var lRangs = new Dictionary<int, int>();

            foreach (DataRowView lrow in _ViewModel.dv_ListeDoc)
            {
                lRangs.Add((int)lrow.Row["id_xmldoc"], _oSoundex.CalcSearchRank((string)lrow.Row["DE_CUBE"]));
            }

            foreach (var lRang in lRangs)
            {
                _ViewModel.ds_ListeDoc.Tables[0].Rows.Find(lRang.Key)["rang"] = lRang.Value;
            }

            try
            {
                // Highest rank first; if sorting fails, for example when there is no rang column,
                // the sort is cleared.
                _ViewModel.dv_ListeDoc.Sort = "rang DESC";
            }
            catch
            {
                _ViewModel.dv_ListeDoc.Sort = "";
            }

            if (_colonne_Rang != null)
                _colonne_Rang.Visibility = System.Windows.Visibility.Visible;
        }
        else
        {
            // Without ranking, the rank column is hidden and rows are sorted by name.
            if (_colonne_Rang != null)
                _colonne_Rang.Visibility = System.Windows.Visibility.Collapsed;

            try
            {
                _ViewModel.dv_ListeDoc.Sort = "DE_CUBE";
            }
            catch
            {
                _ViewModel.dv_ListeDoc.Sort = "";
            }
        }

        // More than one row shows the count formatted with N0, for example 1234 as "1,234
        // documents" under an English culture. Exactly one row shows the singular text, and zero
        // rows show "Aucun document".
        if (_ViewModel.dv_ListeDoc.Count > 1)
        {
            MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, "ListeModelesCube_statut_nbDocuments", "{0} documents", _ViewModel.dv_ListeDoc.Count.ToString("N0")), "");
            return;
        }

        if (_ViewModel.dv_ListeDoc.Count == 1)
        {
            MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, "ListeModelesCube_statut_unDocument", "1 document"), "");
            return;
        }

        MAJ_Barre_Statut(_oLocal.GetText(Asy.IdRes, "ListeModelesCube_statut_aucunDocument", "Aucun document"), "");
    }
}
