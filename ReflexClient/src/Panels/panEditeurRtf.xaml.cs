using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Views;
using ReflexClient.Fenetres;
using CalreVo.Wpf;

namespace ReflexClient.Panels
{
    /// <summary>
    /// Classe réalisant la partie affichage et réalisation de l'éditeur de textes enrichis pour la zone commentaire dans Reflex.
    /// </summary>
    public partial class panEditeurRtf : PanelBase
    {
        #region propriétés de dépendances

        /// <summary>
        /// Définit la propriété de dépendance pour le titre.
        /// </summary>
        public static readonly DependencyProperty TitreProperty =
                   DependencyProperty.Register("Titre", typeof(string), typeof(panEditeurRtf),
                   new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Propriété de dépendance pour le titre.
        /// </summary>
        [Description("Titre"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string Titre
        {
            get => (string)GetValue(TitreProperty);
            set => SetValue(TitreProperty, value);
        }

        /// <summary>
        /// Définit la propriété de dépendance pour IsReadOnly.
        /// </summary>
        public static readonly DependencyProperty IsReadOnlyProperty =
                   DependencyProperty.Register("IsReadOnly", typeof(bool), typeof(panEditeurRtf),
                   new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Propriété de dépendance pour IsReadOnly.
        /// </summary>
        [Description("IsReadOnly"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsReadOnly
        {
            get => (bool)GetValue(IsReadOnlyProperty);
            set => SetValue(IsReadOnlyProperty, value);
        }
        #endregion

        /// <summary>
        /// définit la clé de la commande gras
        /// </summary>
        public const string key_btn_Gras = "btn_Gras";

        /// <summary>
        /// définit la clé de la commande italique
        /// </summary>
        public const string key_btn_Italique = "btn_Italique";

        /// <summary>
        /// définit la clé de la commande souligné
        /// </summary>
        public const string key_btn_Souligne = "btn_Souigne";

        /// <summary>
        /// définit la clé de la commande style
        /// </summary>
        public const string key_btn_Style = "btn_Style";

        /// <summary>
        /// définit la clé de la commande couleur du texte
        /// </summary>
        public const string key_btn_CouleurTexte = "btn_CouleurTexte";

        /// <summary>
        /// définit la clé de la commande sélection couleur du texte
        /// </summary>
        public const string key_sel_CouleurTexte = "sel_CouleurTexte";

        /// <summary>
        /// définit la clé de la commande couleur du fond
        /// </summary>
        public const string key_btn_CouleurFond = "btn_CouleurFond";

        /// <summary>
        /// définit la clé de la commande puces
        /// </summary>
        public const string key_btn_Puces = "btn_Puces";

        /// <summary>
        /// définit la clé de la commande numéros
        /// </summary>
        public const string key_btn_Numeros = "btn_Numeros";

        string sPlainText = string.Empty;
        Brush BrushTextColor = Brushes.Black;

        /// <summary>
        /// Constructeur du panel éditeur de RTF
        /// </summary>
        public panEditeurRtf()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Méthode permettant l'initialisation du panel éditeur de RTF.
        /// </summary>
        /// <param name="p_oBag">claBag</param>
        /// <param name="p_oBaseCliente">ClaAppLayer</param>
        /// <param name="p_parentView">viewBase</param>
        public void Initialiser(claBag p_oBag, ClaAppLayer p_oBaseCliente, viewBase p_parentView = null)
        {
            if (p_parentView != null)
            {
                base.Initialiser(p_parentView, p_oBaseCliente);
            }
            else
            {
                base.Initialiser(p_oBaseCliente);
            }

            Localiser();
            BuildStyleMenus();
            BrushTextColor = Brushes.Blue;
            _ToolBar.SetColorButton(key_btn_CouleurTexte, Brushes.Blue);
            this._Panel_est_Initialise = true;
        }

        /// <summary>
        /// Méthode permettant de localiser les zones du panel courant.
        /// </summary>
        public override void Localiser()
        {
            _ToolBar.SetText(key_btn_CouleurFond, _oLocal.GetText(Asy.IdRes, "btnStyleL3S3N1_lbl_Standard", "STANDARD"));
        }

        #region Evénements de la toolbar

        private void _richTextBox_SelectionChanged(object sender, RoutedEventArgs e)
        {
            // Figure out current formatting based on the selection/position            
            object oValeur = _richTextBox.Selection.GetPropertyValue(TextElement.FontWeightProperty);
            if (oValeur != null && oValeur != DependencyProperty.UnsetValue && oValeur.Equals(FontWeights.Bold))
            {
                _ToolBar.CheckButton(key_btn_Gras);
            }
            else
            {
                _ToolBar.UncheckButton(key_btn_Gras);
            }

            oValeur = _richTextBox.Selection.GetPropertyValue(TextElement.FontStyleProperty);
            if (oValeur != null && oValeur != DependencyProperty.UnsetValue && oValeur.Equals(FontStyles.Italic))
            {
                _ToolBar.CheckButton(key_btn_Italique);
            }
            else
            {
                _ToolBar.UncheckButton(key_btn_Italique);
            }

            oValeur = _richTextBox.Selection.GetPropertyValue(Inline.TextDecorationsProperty);
            if (oValeur != null && oValeur != DependencyProperty.UnsetValue && oValeur.Equals(TextDecorations.Underline))
            {
                _ToolBar.CheckButton(key_btn_Souligne);
            }
            else
            {
                _ToolBar.UncheckButton(key_btn_Souligne);
            }

            // look up which list style we are currently in (any will do, so just use start of selection)
            Paragraph pStart = _richTextBox.Selection.Start.Paragraph;
            Paragraph pEnd = _richTextBox.Selection.End.Paragraph;


            if (pStart != null && pEnd != null && pStart.Parent is ListItem && pEnd.Parent is ListItem && ((ListItem)pStart.Parent).List == ((ListItem)pEnd.Parent).List)
            {
                // we are in a list: check are we a decimal or a bullet list?
                TextMarkerStyle eListStyle = TextMarkerStyle.None;
                eListStyle = ((ListItem)pStart.Parent).List.MarkerStyle;

                if (eListStyle == TextMarkerStyle.Disc)
                {
                    _ToolBar.CheckButton(key_btn_Puces);
                    _ToolBar.UncheckButton(key_btn_Numeros);
                }
                else
                {
                    if (eListStyle == TextMarkerStyle.Decimal)
                    {
                        _ToolBar.UncheckButton(key_btn_Puces);
                        _ToolBar.CheckButton(key_btn_Numeros);
                    }
                    else
                    {
                        _ToolBar.UncheckButton(key_btn_Puces);
                        _ToolBar.UncheckButton(key_btn_Numeros);
                    }
                }

                return;
            }

            // none of the above: so turn everything off
            _ToolBar.UncheckButton(key_btn_Puces);
            _ToolBar.UncheckButton(key_btn_Numeros);
        }

        private void _richTextBox_PreviewMouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
        }

        private void btp_ToolBarBtn_Cut_Click(object sender, RoutedEventArgs e)
        {
            if (!IsReadOnly && !_richTextBox.Selection.IsEmpty)
            {
                _richTextBox.Cut();
            }
        }

        private void btp_ToolBarBtn_Copy_Click(object sender, RoutedEventArgs e)
        {
            if (!IsReadOnly && !_richTextBox.Selection.IsEmpty)
            {
                _richTextBox.Copy();
            }
        }

        private void btp_ToolBarBtn_Paste_Click(object sender, RoutedEventArgs e)
        {
            if (!IsReadOnly)
            {
                _richTextBox.Paste();
            }
        }
        private void btp_ToolBarBtn_Clear_Click(object sender, RoutedEventArgs e)
        {
            if (!IsReadOnly && !_richTextBox.Selection.IsEmpty)
            {
                _richTextBox.Selection.Text = "";
            }
        }

        private void btp_ToolBarBtn_Bold_Click(object sender, RoutedEventArgs e)
        {
            EditingCommands.ToggleBold.Execute(null, _richTextBox);
        }

        private void btp_ToolBarBtn_Italic_Click(object sender, RoutedEventArgs e)
        {
            EditingCommands.ToggleItalic.Execute(null, _richTextBox);
        }

        private void btp_ToolBarBtn_Underline_Click(object sender, RoutedEventArgs e)
        {
            EditingCommands.ToggleUnderline.Execute(null, _richTextBox);
        }

        private void btp_ToolBarBtn_List_Click(object sender, RoutedEventArgs e)
        {
            EditingCommands.ToggleBullets.Execute(null, _richTextBox);
        }

        private void btp_ToolBarBtn_Numbering_Click(object sender, RoutedEventArgs e)
        {
            EditingCommands.ToggleNumbering.Execute(null, _richTextBox);
        }

        private void btp_ToolBarBtn_ColorBack_Click(object sender, RoutedEventArgs e)
        {
            bool _IsYellow = false;

            try
            {
                if (_richTextBox.Selection.GetPropertyValue(TextElement.BackgroundProperty) is SolidColorBrush _Brush)
                {
                    if (_Brush.Color == Colors.Yellow)
                    {
                        _IsYellow = true;
                    }
                }
            }
            catch
            {
            }

            if (_IsYellow)
            {
                _richTextBox.Selection.ApplyPropertyValue(TextElement.BackgroundProperty, Brushes.Transparent);
            }
            else
            {
                _richTextBox.Selection.ApplyPropertyValue(TextElement.BackgroundProperty, Brushes.Yellow);
            }
        }

        /// <summary>
        /// Méthode permettant d'ouvrir le menu style de texte.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void btp_ToolBarBtn_Style_Click(object sender, RoutedEventArgs e)
        {
            if (_ToolBar.IsChecked(key_btn_Style))
            {
                ContextMenu _contextMenu = this.FindResource("mnu_Style") as ContextMenu;
                var sender_ToolBarButton = sender as CalreVo.Wpf.MetroToolButton;
                if (sender_ToolBarButton != null)
                {
                    _contextMenu.PlacementTarget = sender_ToolBarButton;
                    _contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
                    _contextMenu.HorizontalOffset = -4;
                    _contextMenu.IsOpen = true;
                }
            }
        }

        /// <summary>
        /// Méthode permettant de déselectionner le bouton du menu style de texte.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void mnu_Style_Closed(object sender, RoutedEventArgs e)
        {
            _ToolBar.UncheckButton(key_btn_Style);
        }

        /// <summary>
        /// Mécanisme de choix des couleurs du menu.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void btp_ToolBarMnu_StyleColor_Click(object sender, RoutedEventArgs e)
        {
            MenuItem _StyleElement = sender as MenuItem;
            if (_StyleElement == null)
            {
                return;
            }

            BrushTextColor = _StyleElement.Background;
            _ToolBar.SetColorButton(key_btn_CouleurTexte, BrushTextColor);

            if (!_richTextBox.Selection.IsEmpty)
            {
                _richTextBox.Selection.ApplyPropertyValue(TextElement.ForegroundProperty, BrushTextColor);
            }
        }

        private void btp_ToolBarBtn_ColorFore_Click(object sender, RoutedEventArgs e)
        {
            if (!_richTextBox.Selection.IsEmpty)
            {
                _richTextBox.Selection.ApplyPropertyValue(System.Windows.Controls.Control.ForegroundProperty, BrushTextColor);
            }
        }

        #endregion

        #region "Barre des outils d'édition"

        /// <summary>
        /// Méthode permettant de générer les styles sous forme de menus dans le menu despace de travail.
        /// </summary>
        private void BuildStyleMenus()
        {
            ContextMenu _ContextMenu = (ContextMenu)this.Resources["mnu_MesSentences"];
            _ContextMenu.Items.Clear();

            var _StyleNormal = new MenuItem();
            _StyleNormal.Header = _oBag.Local.GetText(Asy.IdRes, "btnStyleL3S3N1_lbl_Standard", "Standard");
            _StyleNormal.Name = "_Style_Normal";
            _StyleNormal.Click += (sender, e) => ApplicationStyle(_StyleNormal);
            _ContextMenu.Items.Add(_StyleNormal);

            var _StyleH1 = new MenuItem();
            _StyleH1.Header = _oBag.Local.GetText(Asy.IdRes, "btnStyleL3S3N2_lbl_Titre1", "Titre 1") + "Titre 1";
            _StyleH1.Name = "_Style_h1";
            _StyleH1.FontFamily = _richTextBox.FontFamily;
            _StyleH1.FontSize = 20;
            _StyleH1.FontWeight = FontWeights.Bold;
            _StyleH1.Click += (sender, e) => ApplicationStyle(_StyleH1);
            _ContextMenu.Items.Add(_StyleH1);

            var _StyleH2 = new MenuItem();
            _StyleH2.Header = _oBag.Local.GetText(Asy.IdRes, "btnStyleL3S3N2_lbl_Titre1", "Titre 1") + "Titre 2";
            _StyleH2.Name = "_Style_h2";
            _StyleH2.FontFamily = _richTextBox.FontFamily;
            _StyleH2.FontSize = 16;
            _StyleH2.FontStyle = FontStyles.Italic;
            _StyleH2.Click += (sender, e) => ApplicationStyle(_StyleH2);
            _ContextMenu.Items.Add(_StyleH2);
        }

        private void ApplicationStyle(MenuItem _Menu)
        {
            if (_richTextBox.Selection.IsEmpty)
            {
                return;
            }

            _richTextBox.Selection.ApplyPropertyValue(TextElement.FontSizeProperty, _Menu.FontSize);

            _richTextBox.Selection.ApplyPropertyValue(TextElement.FontStyleProperty, _Menu.FontStyle);

            _richTextBox.Selection.ApplyPropertyValue(TextElement.FontWeightProperty, _Menu.FontWeight);
        }
        #endregion

        #region Gestion du menu CodeLib

        /// <summary>
        /// Méthode permettant d'appeler le contextmenu sur la toolbar.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void btp_ToolBarBtn_CodeLib_Click(object sender, RoutedEventArgs e)
        {
            if (_ToolBar.IsChecked("btn_CodeLib"))
            {
                ContextMenu _contextMenu = this.FindResource("Mnu_CodeLib") as ContextMenu;
                var sender_ToolBarButton = sender as CalreVo.Wpf.MetroToolButton;

                if (sender_ToolBarButton != null)
                {
                    _contextMenu.PlacementTarget = sender_ToolBarButton;
                    _contextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
                    _contextMenu.IsOpen = true;
                }
            }
        }

        /// <summary>
        /// Méthode permettant de déselectionner le bouton.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">RoutedEventArgs</param>
        private void mnu_CodeLib_Closed(object sender, RoutedEventArgs e)
        {
            _ToolBar.UncheckButton("btn_CodeLib");
        }
        #endregion


        #region " Fonctions "


        /// <summary>
        /// retourne le document au format rtf
        /// </summary>
        public string Decharger_Rtf()
        {
            if (IsReadOnly)
            {
                return sPlainText;
            }

            TextRange _range = new TextRange(_richTextBox.Document.ContentStart, _richTextBox.Document.ContentEnd);
            MemoryStream _ms = new MemoryStream();
            _range.Save(_ms, DataFormats.Rtf);

            return System.Text.Encoding.UTF8.GetString(_ms.ToArray());
        }

        /// <summary>
        /// Méthode permettant le chargement du texte du rich textbox.
        /// </summary>
        public override void Charger()
        {
        }
        #endregion


    }
}
