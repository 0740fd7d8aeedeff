/*
 * A WPF dialog that shows fields grouped in folders as a tree and lets the user pick one field, or
 * tick several and write the ticks back to the field table. The caller sets dt_Champ,
 * dt_Champ_Groupe and Liste_Categories_Tabou, then calls Charger, which chooses the mode from the
 * target and, only for the ListeParametrable context, builds the tree recursively. In
 * single-choice mode a double-click or OK copies the chosen item's Name and Label into Code_Choisi
 * and Libelle_Choisi. In checklist mode OK copies each leaf's check state into the Checked column.
 * Keys typed in the tree drive a type-ahead search over field names. The CheckNodeModified flag
 * makes Item_Check do nothing while the code itself is loading or saving.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinPickerChamp.xaml
    /// </summary>
    public partial class WinPickerChamp : WindowBase
    {
        /// <summary>
        /// Reset to false before Enregistrer_Coches and set to true by it when any row's Checked
        /// value differs; in checklist mode it becomes the DialogResult.
        /// </summary>
        private bool blnChanged = false;
        /// <summary>
        /// Re-entrancy guard: while true, Item_Check marks check events handled and does nothing
        /// else. Charger and the checklist save set it around their work.
        /// </summary>
        private bool CheckNodeModified = false;
        /// <summary>
        /// Type-ahead text built from the keys typed; Rechercher clears it when more than 1500 ms
        /// pass between two keys.
        /// </summary>
        private string strDerniereTouche = "";
        private DateTime dttDelai = DateTime.Now;
        /// <summary>
        /// Field names left out of the tree, compared with FieldName by exact, case-sensitive
        /// List.Contains.
        /// </summary>
        private List<string> listeCategories_Tabou = new List<string>();
        private eContexte contexte;
        private eCible cible;

        public enum eContexte 
        {
            ListeParametrable,
            Cube
        }

        public enum eCible
        {
            Colonnes,
            Filtre,
            Tri
        }

        /// <summary>
        /// Field table; it must be set before Charger. Rows are filtered on GroupName and
        /// FilterEnabled or GridEnabled, and their Checked column is read when loading and written
        /// when saving.
        /// </summary>
        private dsListeConfig.dtListeChampDataTable dt_Champ_field;
        public dsListeConfig.dtListeChampDataTable dt_Champ
        {
            get { return dt_Champ_field; }
            set { dt_Champ_field = value; }
        }

        /// <summary>
        /// Group table; rows whose ParentName is null or empty become top-level folders.
        /// </summary>
        private dsListeConfig.dtListeGroupeDataTable dt_Champ_Groupe_field;
        public dsListeConfig.dtListeGroupeDataTable dt_Champ_Groupe
        {
            get { return dt_Champ_Groupe_field; }
            set { dt_Champ_Groupe_field = value; }
        }

        public List<string> Liste_Categories_Tabou
        {
            get { return listeCategories_Tabou;  }
            set { listeCategories_Tabou = value;  }
        }

        private string strCode_Choisi = "";
        public string Code_Choisi
        {
            get { return strCode_Choisi; }
            set { strCode_Choisi = value; }
        }

        private string strLibelle_Choisi = "";
        public string Libelle_Choisi
        {
            get { return strLibelle_Choisi; }
            set { strLibelle_Choisi = value; }
        }

        /// <summary>
        /// Only stores the context and target and translates the labels; the tree stays empty until
        /// Charger is called.
        /// </summary>
        public WinPickerChamp(claBag p_oBag, eContexte p_contexte, eCible p_cible)
            : base(p_oBag, (ClaAppLayer)null)
        {
            InitializeComponent();
            contexte = p_contexte;
            cible = p_cible;

            Traduire();
        }

        #region Mode_Checklist
        /// <summary>
        /// Gets or sets the Mode_Checklist dependency property. 
        /// </summary>
        [System.ComponentModel.Description("Mode_Checklist")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool Mode_Checklist
        {
            get { return (bool)GetValue(Mode_ChecklistProperty); }
            set { SetValue(Mode_ChecklistProperty, value); }
        }

        /// <summary>
        /// Identified the Mode_Checklist dependency property
        /// </summary>
        /// <returns>The identifier for the Mode_Checklist dependency property.</returns>
        public static readonly DependencyProperty Mode_ChecklistProperty =
            DependencyProperty.Register("Mode_Checklist", typeof(bool), typeof(WinPickerChamp), new FrameworkPropertyMetadata(false, (FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault), null));

        #endregion

        #region Mode_CheckNode
        /// <summary>
        /// Gets or sets the Mode_CheckNode dependency property. 
        /// </summary>
        [System.ComponentModel.Description("Mode_CheckNode")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool Mode_CheckNode
        {
            // When true, Item_Check passes the clicked item to Changer_Etat_Item. Charger sets it
            // to false for every target.
            get { return (bool)GetValue(Mode_CheckNodeProperty); }
            set { SetValue(Mode_CheckNodeProperty, value); }
        }

        /// <summary>
        /// Identified the Mode_CheckNode dependency property
        /// </summary>
        /// <returns>The identifier for the Mode_CheckNode dependency property.</returns>
        public static readonly DependencyProperty Mode_CheckNodeProperty =
            DependencyProperty.Register("Mode_CheckNode", typeof(bool), typeof(WinPickerChamp), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender, null));

        #endregion
        private void Item_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Double-click selects only outside checklist mode; any sender that is not a
            // ContentControl with a vswColonneItem DataContext is ignored.
            if (!Mode_Checklist)
            {
                var v = sender as ContentControl;
                if (v == null)
                    return;

                var vmItem = v.DataContext as vswColonneItem;
                if (vmItem == null)
                    return;

                strCode_Choisi = vmItem.Name;
                strLibelle_Choisi = vmItem.Label;
                // Marking the event handled stops the double-click from bubbling on to the
                // containing tree items.
                e.Handled = true;
                base.DialogResult = true;

                base.Close();
            }
        }

        private void tvw_champs_TextInput(object sender, TextCompositionEventArgs e)
        {
            Rechercher(e.Text);
        }

        private void Item_Check(object sender, RoutedEventArgs e)
        {
            // Ignore check events raised while the guard is set, so changes made by code do not
            // start another round of updates.
            if (this.CheckNodeModified)
            {
                e.Handled = true;
                return;
            }

            this.CheckNodeModified = true;

            if (Mode_CheckNode)
                tvw_champs.Changer_Etat_Item(sender);

            this.CheckNodeModified = false;
        }

        private void btn_OK_Click(object sender, RoutedEventArgs e)
        {
            if (Mode_Checklist)
            {
                // Checklist mode needs at least one ticked node; otherwise a warning is shown and
                // the dialog stays open.
                bool boolIsChecked = tvw_champs.ExistsCheckedNode();
                if (boolIsChecked)
                {
                    this.CheckNodeModified = true;
                    this.blnChanged = false;
                    Enregistrer_Coches(tvw_champs.DataItems);
                    // The dialog closes with true only if at least one row's Checked value
                    // changed, and with false if the ticks match the table already.
                    base.DialogResult = this.blnChanged;
                    this.CheckNodeModified = false;
                    base.Close();
                }
                else
                {
                    string msg = _oLocal.GetText(Asy.IdRes, "Script_Merci_cocher_champs", "Script_Merci_cocher_champs_explic");
                    ReflexAvertissementUtilisateur(msg, base.Title);
                }

                return;
            }

            // Single-choice path: with no selection, or a selection that is not a vswColonneItem,
            // OK does nothing and the dialog stays open.
            CalreVo.Wpf.vswColonneItem vmItem = tvw_champs.SelectedItem as vswColonneItem;

            if (vmItem == null)
                return;

            strCode_Choisi = vmItem.Name;
            strLibelle_Choisi = vmItem.Label;
            base.DialogResult = true;

            base.Close();
        }

        private void Traduire()
        {
            // The title and the description label use the same resource entry.
            base.Title = _oLocal.GetText(Asy.IdRes, "Script_Explorer_cube", "Script_Explorer_cube_Description");
            lbl_description.Content = _oLocal.GetText(Asy.IdRes, "Script_Explorer_cube", "Script_Explorer_cube_Description");
            btn_OK.Content = _oLocal.GetText(Asy.IdRes, "Script_Valider", "Script_Valider_desc");
            btn_Cancel.Content = _oLocal.GetText(Asy.IdRes, "Script_Annuler", "Script_Annuler_desc");
        }


        /// <summary>
        /// Charger
        /// </summary>
        public void Charger()
        {
            // Guard is set while the mode properties change and the nodes are created, so their
            // check events are ignored.
            this.CheckNodeModified = true;

            // Colonnes gives checklist mode; Filtre, Tri and any other value give single choice.
            switch (this.cible)
            {
                case eCible.Colonnes:
                    this.Mode_Checklist = true;
                    this.Mode_CheckNode = false;
                    break;
                case eCible.Filtre:
                case eCible.Tri:
                default:
                    this.Mode_Checklist = false;
                    this.Mode_CheckNode = false;
                    break;
            }

            // The Cube context builds no nodes here, so the tree stays as it was.
            if (this.contexte == eContexte.ListeParametrable)
            {
                this.Charger_Noeuds(null, "");
            }

            this.CheckNodeModified = false;
        }

        /// <summary>
        /// Recursive tree builder: for one group name it adds the child groups as folders and
        /// recurses into each, then adds that group's fields as leaves under parent. The first call
        /// passes null and "" to start at the top-level groups.
        /// </summary>
        private void Charger_Noeuds(vswTreeviewItem parent, string strGroupeParent)
        {
            dsListeConfig.dtListeChampRow[]
                arowChamps;
            vswColonneItem vswColonne;
            vswDossierItem
                vswDossier;
            dsListeConfig.dtListeGroupeRow[]
                arowChamps_Groupe;

            // Single quotes are doubled for the DataTable.Select expression, so a group named l'an
            // becomes 'l''an' in the filter.
            string strGroupeFiltre = strGroupeParent.Replace("'", "''");

            // isnull turns a null ParentName into '', so the first call with "" matches groups
            // that have no parent.
            arowChamps_Groupe =
               (dsListeConfig.dtListeGroupeRow[])dt_Champ_Groupe_field.Select("isnull(ParentName,'') = '" + strGroupeFiltre + "'", "");

            // Filtre lists fields with FilterEnabled; Colonnes and Tri list fields with
            // GridEnabled.
            string strChampApplication = "FilterEnabled";
            if (this.cible != eCible.Filtre)
                strChampApplication = "GridEnabled";

           // Fields are sorted by FieldName ascending, which sets the order of the leaves in each
           // folder.
           arowChamps = (dsListeConfig.dtListeChampRow[])this.dt_Champ.Select(
                 "isnull(GroupName,'') = '" + strGroupeFiltre + "' AND " + strChampApplication + " = True"
           , "FieldName ASC");


            for (int intIndice = 0; intIndice < arowChamps_Groupe.Length; intIndice++)
            {
                dsListeConfig.dtListeGroupeRow
                    rowChampGroup_Enfants = arowChamps_Groupe[intIndice];

                vswDossier = new vswDossierItem(rowChampGroup_Enfants.GroupName, "");
                vswDossier.Label = rowChampGroup_Enfants.LongName;

                // Top-level folders go straight into the tree's DataItems; nested folders are
                // linked to their parent in both directions.
                if (parent == null)
                    this.tvw_champs.DataItems.Add(vswDossier);
                else
                {
                    (vswDossier).Parent = parent;
                    parent.Enfants.Add(vswDossier);
                }

                Charger_Noeuds(vswDossier, rowChampGroup_Enfants.GroupName);

                // A top-level folder that still has no children after the recursion is taken out
                // of DataItems.
                if (vswDossier.Enfants.Count == 0)
                    this.tvw_champs.DataItems.Remove(vswDossier);
            }

            // The top level holds folders only, so fields whose GroupName is empty are never
            // shown.
            if (parent == null)
                return;

            // Excluded names are skipped; each leaf starts with the row's Checked value.
            for (int intIndice = 0; intIndice < arowChamps.Length; intIndice++)
                if (this.listeCategories_Tabou.Contains(arowChamps[intIndice].FieldName) == false)
                {
                    vswColonne = new vswColonneItem(arowChamps[intIndice].FieldName);
                    vswColonne.Label = arowChamps[intIndice].LongName;
                    vswColonne.DataType = "";
                    vswColonne.Parent = parent;
                    vswColonne.IsChecked = arowChamps[intIndice].Checked;
                    parent.Enfants.Add(vswColonne);
                }

            // Once the folder's children are in place, Changer_Etat_Parent is called on the folder
            // unless Mode_CheckNode is on.
            if (!this.Mode_CheckNode)
                tvw_champs.Changer_Etat_Parent(parent);
        }

        /// <summary>
        /// Walks the tree depth-first. Nodes with children are entered recursively, and childless
        /// nodes are looked up by Name in dt_Champ.
        /// </summary>
        private void Enregistrer_Coches(ObservableCollection<vswTreeviewItem> items)
        {
            dsListeConfig.dtListeChampRow row = null;
            foreach (vswTreeviewItem current in items)
            {
                if (current.Enfants.Count > 0)
                    Enregistrer_Coches(current.Enfants);
                else
                {
                    row = this.dt_Champ.FindByFieldName(current.Name);

                    // Only rows whose value differs are written, so blnChanged stays false when
                    // nothing was changed.
                    if (row.Checked != current.IsChecked)
                    {
                        row.Checked = current.IsChecked.Value;
                        blnChanged = true;
                    }
                }
            }
        }

        private void Rechercher(string text)
        {
            // Example: typing c then l 400 ms apart searches for "cl"; a key typed 2 s later
            // restarts the search from that key alone.
            double totalMilliseconds = (DateTime.Now - dttDelai).TotalMilliseconds;
            if (totalMilliseconds > 1500.0)
                strDerniereTouche = "";


            dttDelai = DateTime.Now;
            strDerniereTouche += text;

            // Containers that WPF has not generated give null from ContainerFromItem, and those
            // branches are skipped. The search stops at the first match.
            foreach (vswTreeviewItem item in tvw_champs.Items)
            {
                TreeViewItem tvw = tvw_champs.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
                if (tvw != null && Rechercher_Item(tvw, item.Enfants, strDerniereTouche.ToLower()))
                    break;
                    
            }
        }

        private bool Rechercher_Item(TreeViewItem tvwParent, ObservableCollection<vswTreeviewItem> enfants, string recherche)
        {
            // A level is searched as a folder level when any child has children of its own;
            // otherwise its items are tested as leaves.
            if (enfants.Any(x => x.Enfants.Count > 0))
            {
                foreach (vswTreeviewItem item in enfants)
                {
                    TreeViewItem tvw = tvwParent.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
                    if (tvw != null && Rechercher_Item(tvw, item.Enfants, recherche))
                        return true;
                }
            }
            else
            {
                foreach (vswTreeviewItem item in enfants)
                {
                    // The match is on Name, not Label, and is case-insensitive because both sides
                    // are lowercased.
                    if (item.Name.ToLower().StartsWith(recherche))
                    {
                        TreeViewItem tvw = tvwParent.ItemContainerGenerator.ContainerFromItem(item) as TreeViewItem;
                        // Only a generated, visible leaf is selected, expanded and scrolled into
                        // view.
                        if (tvw != null && tvw.Visibility == Visibility.Visible)
                        {
                            tvw.IsSelected = true;
                            tvw.IsExpanded = true;
                            tvw.BringIntoView();
                            return true;
                        }
                    }
                }
            }

            // No match at this level, so the caller goes on to the next branch.
            return false;
        }
    }
}
