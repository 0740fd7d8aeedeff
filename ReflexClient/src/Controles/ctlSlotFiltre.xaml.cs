using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using CalreVo.Wpf;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Un filtre de la liste des filtres (voir ctlListSlotsFiltres) : le nom du champ, la valeur
    /// saisie (expression, liste de codes ou booléen) et le filtre qui en construit l'expression SQL.
    /// </summary>
    public partial class ctlSlotFiltre : UserControl
    {
        /// <summary>Manière de saisir la valeur du filtre.</summary>
        private enum eTypeSaisie
        {
            Expression,
            Liste,
            Booleen
        }

        // Valeurs du filtre d'un booléen (coché, décoché) ; la case indéterminée ne filtre pas
        private const string cBooleen_Vrai = "1";
        private const string cBooleen_Faux = "0";

        claBag m_Bag;
        claAppCache m_dlgGestionLireCache;
        eTypeSaisie m_TypeSaisie = eTypeSaisie.Expression;
        String m_JoinTable = "";
        String m_FieldName = "";
        vswFilter m_Filter = new vswFilter();

        #region DP IsSelected

        public static readonly DependencyProperty IsSelectedProperty = DependencyProperty.Register("IsSelected", typeof(bool), typeof(ctlSlotFiltre), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender, new PropertyChangedCallback(OnIsSelectedPropertyChanged)));
        [System.ComponentModel.Description("IsSelected")]
        [System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool IsSelected
        {
            get
            {
                return (bool)GetValue(IsSelectedProperty);
            }
            set
            {
                SetValue(IsSelectedProperty, value);
            }
        }

        private static void OnIsSelectedPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ctlSlotFiltre _slot = d as ctlSlotFiltre;
            if (null == _slot) return;

            _slot.bord_slot.BorderBrush = ((bool)e.NewValue) ? SystemColors.HighlightBrush : Brushes.Transparent;
        }

        #endregion

        #region Events

        /* Le slot est cliqué (sélection / désélection) */
        public event EventHandler SelectionChanged;

        /* Le bouton de suppression est cliqué */
        public event EventHandler RemoveButtonClick;

        /* Le bouton du sélecteur de valeur est cliqué, à l'emplacement donné */
        public event GenericLocationEventHandler OpenPickerButtonClick;

        protected void Raise_SelectionChanged()
        {
            EventHandler _handler = this.SelectionChanged;

            if (null == _handler) return;
            _handler(this, new EventArgs());
        }

        protected void Raise_RemoveButtonClick()
        {
            EventHandler _handler = this.RemoveButtonClick;

            if (null == _handler) return;
            _handler(this, new EventArgs());
        }

        protected void Raise_OpenPickerButtonClick(Point p_Position)
        {
            GenericLocationEventHandler _handler = this.OpenPickerButtonClick;

            if (null == _handler) return;
            _handler(this, new GenericEventArgs<Point>(p_Position));
        }

        #endregion

        public ctlSlotFiltre(claBag p_oBag, claAppCache p_dlgGestionLireCache)
        {
            InitializeComponent();

            m_Bag = p_oBag;
            m_dlgGestionLireCache = p_dlgGestionLireCache;
        }

        #region Propriétés

        /* Champ de la liste filtré ; c'est aussi le champ du filtre */
        public String FieldName
        {
            get { return m_FieldName; }
            set
            {
                m_FieldName = value ?? "";
                m_Filter.FieldName = m_FieldName;
            }
        }

        public String TableAlias
        {
            get { return m_Filter.TableAlias; }
        }

        /* Filtre qui construit l'expression SQL de la valeur saisie */
        public vswFilter Filter
        {
            get { return m_Filter; }
        }

        /* La valeur saisie est une valeur unique (filtre d'un champ parent) */
        public bool ContainsUniqueValue
        {
            get { return m_Filter.ContainsUniqueValue(this.Decharger()); }
        }

        /* La valeur se choisit dans la liste d'une table jointe */
        public bool ListeEstActivee
        {
            get { return m_TypeSaisie == eTypeSaisie.Liste; }
        }

        #endregion

        #region Type de saisie

        /* Valeur saisie en texte ; p_avec_selecteur montre le bouton du sélecteur (calendrier, codes) */
        public void SetTypeExpression(bool p_avec_selecteur)
        {
            m_TypeSaisie = eTypeSaisie.Expression;
            m_JoinTable = "";
            txt_valeur.Visibility = Visibility.Visible;
            chk_valeur.Visibility = Visibility.Collapsed;
            btn_picker.Visibility = p_avec_selecteur ? Visibility.Visible : Visibility.Collapsed;
        }

        /* Valeur choisie dans la table jointe p_JoinTable */
        public void SetTypeListe(String p_JoinTable)
        {
            m_TypeSaisie = eTypeSaisie.Liste;
            m_JoinTable = p_JoinTable ?? "";
            txt_valeur.Visibility = Visibility.Visible;
            chk_valeur.Visibility = Visibility.Collapsed;
            btn_picker.Visibility = Visibility.Visible;
        }

        /* Valeur cochée, décochée ou indifférente */
        public void SetTypeBooleen()
        {
            m_TypeSaisie = eTypeSaisie.Booleen;
            m_JoinTable = "";
            txt_valeur.Visibility = Visibility.Collapsed;
            chk_valeur.Visibility = Visibility.Visible;
            btn_picker.Visibility = Visibility.Collapsed;
        }

        #endregion

        #region Valeur

        /* Afficher la valeur d'un filtre */
        public void Charger(String p_FilterText)
        {
            p_FilterText = p_FilterText ?? "";

            if (m_TypeSaisie == eTypeSaisie.Booleen)
            {
                switch (p_FilterText.Trim().ToLower())
                {
                    case "":
                        chk_valeur.IsChecked = null;
                        break;
                    case cBooleen_Faux:
                    case "false":
                    case "non":
                        chk_valeur.IsChecked = false;
                        break;
                    default:
                        chk_valeur.IsChecked = true;
                        break;
                }
                return;
            }

            txt_valeur.Text = p_FilterText;
            txt_valeur.SelectionStart = p_FilterText.Length;
        }

        /* Valeur saisie du filtre */
        public String Decharger()
        {
            if (m_TypeSaisie == eTypeSaisie.Booleen)
            {
                if (chk_valeur.IsChecked == null) return "";
                return (chk_valeur.IsChecked == true) ? cBooleen_Vrai : cBooleen_Faux;
            }

            return txt_valeur.Text.Trim();
        }

        /* Construire l'expression SQL du filtre ; en cas d'erreur la saisie est signalée */
        public bool BuildFilter()
        {
            String _texte = this.Decharger();

            if (m_Filter.BuildFilter(ref _texte)) return true;

            WindowBase _win = Window.GetWindow(this) as WindowBase;
            if (null != _win)
            {
                String _msg = m_Bag.Local.GetText(Asy.IdRes, "rplf_inc_812", "Le filtre de '%1' n'est pas valide : %2", new string[] { Convert.ToString(lbl_name.Content), _texte });
                _win.ReflexErreurUtilisateur(_msg, _win.Title);
            }

            if (txt_valeur.IsVisible)
            {
                txt_valeur.Focus();
                txt_valeur.SelectAll();
            }
            return false;
        }

        #endregion

        /* Sélectionner ce slot (la liste désélectionne les autres) */
        public void Select()
        {
            this.Raise_SelectionChanged();
        }

        /* Emplacement du sélecteur de valeur : sous la zone de saisie */
        public Point GetPickerPosition()
        {
            WindowBase _win = Window.GetWindow(this) as WindowBase;
            if (null == _win) return new Point(0d, 0d);

            Point _position = _win.GetLocation(txt_valeur);
            return new Point(_position.X, _position.Y + txt_valeur.ActualHeight);
        }

        #region Gestion évènements

        private void lbl_name_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            this.Raise_SelectionChanged();
        }

        private void btn_picker_Click(object sender, RoutedEventArgs e)
        {
            this.Raise_OpenPickerButtonClick(this.GetPickerPosition());
        }

        private void btn_supprimer_Click(object sender, RoutedEventArgs e)
        {
            this.Raise_RemoveButtonClick();
        }

        #endregion
    }
}
