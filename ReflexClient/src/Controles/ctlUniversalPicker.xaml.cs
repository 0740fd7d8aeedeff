/*
 * Provides a WPF picker that finds a company, a participant or a user in the client's in-memory
 * cache (BaseCliente.Cache) and offers at most five matches in a popup list. On Loaded it checks
 * IdTypePicker and takes the cache, bag and app-layer helpers from the host WindowBase. It then
 * either shows the label for a preset IdOccurSelected or fills ListOccurRech with default
 * suggestions. Later typing rebuilds ListOccurRech through DataTable.Select filters built from the
 * text, and the mouse and keyboard handlers pick an item and raise NewSearchResultSelected. The
 * IsLoad, IsExactResearch and IsFirstResearch flags decide when a text change starts a new search,
 * and every lookup needs Loaded to have set BaseCliente and ClaBag first.
 */
namespace ReflexClient.Controles
{
    using System;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Data;
    using System.Text;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Input;
    using System.Windows.Media;
    using System.Windows.Media.Imaging;
    using MahApps.Metro.Controls;
    using ReflexClient.Common;
    using CalreVo.Wpf;

    /// <summary>
    /// Logique d'interaction pour ctlUniversalPicker.xaml
    /// </summary>
    public partial class ctlUniversalPicker : UserControl
    {
        #region Members

        /// <summary>
        /// Session bag taken from the host window in Loaded. It supplies localised messages through
        /// Local.GetText and the current user id that person searches exclude.
        /// </summary>
        private Common.claBag ClaBag;
        /// <summary>
        /// Gives access to the cached ds_Societe and ds_Personne datasets that every search and id
        /// lookup queries. It is null until Loaded has found a WindowBase host.
        /// </summary>
        private AppLayer.ClaAppLayer BaseCliente;
        /// <summary>
        /// True while the text box shows a label resolved from an id. TextChanged then skips
        /// searching, and LostFocus keeps the background white; it resets when the text is emptied.
        /// </summary>
        private bool IsExactResearch;
        /// <summary>
        /// Only ever assigned false in the code shown. The IdOccurSelected callback resolves the id
        /// only while it is false.
        /// </summary>
        private bool IsFirstResearch;
        /// <summary>
        /// Result list filled by the search methods, which receive it by ref. It is exposed through
        /// ListOccurRech, and DataContext is the control itself, so XAML bindings can reach it.
        /// </summary>
        private ObservableCollection<OccurRecherche> _ListOccurRech;
        /// <summary>
        /// Host window, kept for error message boxes and for the LocationChanged subscription that
        /// closes the popup.
        /// </summary>
        private WindowBase _myActiveWindow;
        /// <summary>
        /// Stays false until Loaded has run to the end. Until then TextChanged ignores text
        /// assignments and the IdOccurSelected callback does not resolve ids, so Loaded handles the
        /// initial values itself.
        /// </summary>
        private bool IsLoad = false;
        private AppLayer.claAppSociete ClaAppSociete;
        /// <summary>
        /// Created in Loaded. It is used to load user details when a user id is resolved to a plain
        /// "nom prenom" label.
        /// </summary>
        private ReflexClient.AppLayer.claAppUser ClaAppUser;

        #region Properties

        /// <summary>
        /// Contiendra une liste d'objet OccurRecherche
        /// </summary>
        public ObservableCollection<OccurRecherche> ListOccurRech { get { return _ListOccurRech; } }

        #endregion

        #region DependencyProperties

        /// <summary>
        /// Registered under the name "IdTypePicker", which is the name the CLR wrapper and XAML
        /// use. The int value must match an eUniversalPickerType member. Its default of 0 fails
        /// _CanLoad, so Loaded throws unless it is set to 1, 2 or 3.
        /// </summary>
        public static readonly DependencyProperty IdTablePickerProperty
            = DependencyProperty.Register("IdTypePicker", typeof(int), typeof(ctlUniversalPicker)
                , new PropertyMetadata(new PropertyChangedCallback(OnIdTablePickerPropertyChanged)));

        /// <summary>
        /// IdTypePicker (ToSociete/ToParticipant/ToUser) référence à une Enumeration : eUniversalPickerType
        /// </summary>
        [Description("IdTypePicker"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int IdTypePicker
        {
            get { return (int)GetValue(IdTablePickerProperty); }
            set { SetValue(IdTablePickerProperty, value); }
        }

        /// <summary>
        /// The underlying type is short because _CanLoad casts IdTypePicker to short before
        /// Enum.IsDefined, which requires the value's type to match the enum's underlying type.
        /// </summary>
        public enum eUniversalPickerType : short
        {
            Societe = 1
            , Participant = 2
            , User = 3
        }

        /// <summary>
        /// One entry of the result list. For persons, IdTable and Id hold the row's
        /// id_table/id_enreg pair, which is later used to find the row again. Company entries leave
        /// IdTable at 0. Lib1 is the main label, Lib2 the secondary line and Image the avatar.
        /// </summary>
        public class OccurRecherche
        {
            private int _IdTable;
            private int _Id;
            private string _Lib1;
            private string _Lib2;
            private BitmapImage _Image;

            public int IdTable
            {
                get { return _IdTable; }
                set { _IdTable = value; }
            }

            public int Id
            {
                get { return _Id; }
                set { _Id = value; }
            }

            public string Lib1
            {
                get { return _Lib1; }
                set { _Lib1 = value; }
            }

            public string Lib2
            {
                get { return _Lib2; }
                set { _Lib2 = value; }
            }

            public BitmapImage Image
            {
                get { return _Image; }
                set { _Image = value; }
            }
        }

        private static void OnIdTablePickerPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }


        /// <summary>
        /// Id of the chosen record kept as a string. In single-selection mode CanParseIdOccur reads
        /// it as one positive integer, and any other content is treated as "no selection".
        /// </summary>
        public static readonly DependencyProperty IdOccurSelectedProperty
            = DependencyProperty.Register("IdOccurSelected", typeof(string), typeof(ctlUniversalPicker)
                                          , new PropertyMetadata(new PropertyChangedCallback(OnIdOccurSelectedPropertyChanged)));

        /// <summary>
        /// IdOccurSelected, contient l'id de l'occurence sélectionnée ou les id separé par des / 
        /// </summary>
        [Description("IdOccurSelected"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string IdOccurSelected
        {
            get { return (string)GetValue(IdOccurSelectedProperty); }
            set { SetValue(IdOccurSelectedProperty, value); }
        }

        /// <summary>
        /// After load, and only in single-selection mode, turns the new id into a label. It tries
        /// the full OccurRecherche first, whose Lib1 may carry the group name, then the plain
        /// label, and otherwise shows a localised not-found error. For Participant both lookups
        /// return false, so a participant id always ends in that error.
        /// </summary>
        private static void OnIdOccurSelectedPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ctlUniversalPicker ctl = d as ctlUniversalPicker;
            if (ctl == null)
                return;

            if (ctl.IsLoad == true && ctl.IsMultipleSelection == false && ctl.IsFirstResearch == false)
            {
                int iId;
                if (ctl.CanParseIdOccur(out iId) == true)
                {
                    OccurRecherche oOccurRecherche;
                    string lib;
                    if (ctl.GetObjetLibFromId(iId, out oOccurRecherche) == true)
                    {
                        // Setting the flag before the text is assigned stops the TextChanged
                        // handler from starting a search on the label just written.
                        ctl.IsExactResearch = true;
                        ctl.IsFirstResearch = false;
                        ctl._SetTextValueAndDisplayResult(oOccurRecherche.Lib1);
                    }
                    else if (ctl.GetLibelleFromId(iId, out lib) == true)
                    {
                        ctl.IsExactResearch = true;
                        ctl._SetTextValueAndDisplayResult(lib);
                    }
                    else
                    {
                        // The id and the picker type are passed as message arguments so the error
                        // names which record of which kind was missing.
                        string strMessage = ctl.ClaBag.Local.GetText(Asy.IdRes, "prblEnregNonTrouve", "prtsNoRec", $"{iId}", $"{ctl.IdTypePicker}");
                        ctl._myActiveWindow.ShowMyMessageBoxError(strMessage);
                    }
                }
            }

            // Runs in every case, even when nothing was resolved, so the clear button and the
            // read-only lock always follow whether the text box holds text.
            ctl._RedefinitionTailleItems();
        }


        /// <summary>
        /// When true, setting IdOccurSelected no longer resolves a label, and losing focus with any
        /// remaining text turns the background red.
        /// </summary>
        public static readonly DependencyProperty IsMultipleSelectionProperty
           = DependencyProperty.Register("IsMultipleSelection", typeof(bool), typeof(ctlUniversalPicker)
                                         , new PropertyMetadata(new PropertyChangedCallback(OnIsMultipleSelectionPropertyChanged)));

        /// <summary>
        /// IsMultipleSelection
        /// </summary>
        [Description("IsMultipleSelection"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsMultipleSelection
        {
            get { return (bool)GetValue(IsMultipleSelectionProperty); }
            set { SetValue(IsMultipleSelectionProperty, value); }
        }

        private static void OnIsMultipleSelectionPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
        }

        /// <summary>
        /// Extra search key. Participant searches use it only when it is a boxed int greater than
        /// 0, and then match it against id_table for their first pass. Any change clears the
        /// current results.
        /// </summary>
        public static readonly DependencyProperty AdditionalResearchProperty =
            DependencyProperty.Register("AdditionalResearch", typeof(Object), typeof(ctlUniversalPicker)
                                        , new PropertyMetadata(new PropertyChangedCallback(OnAdditionalResearchChanged)));

        /// <summary>
        /// AdditionalResearch
        /// </summary>
        [Description("AdditionalResearch"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Object AdditionalResearch
        {
            get { return GetValue(AdditionalResearchProperty); }
            set { SetValue(AdditionalResearchProperty, value); }
        }

        private static void OnAdditionalResearchChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ctlUniversalPicker ctl = d as ctlUniversalPicker;
            if (ctl != null)
                ctl._ClearResult();
        }

        /// <summary>
        /// Read-only mode. Every change is pushed to the text box and its buttons through
        /// _SetTextboxReadOnlyAndDropDownButton.
        /// </summary>
        public static readonly DependencyProperty IsReadOnlyProperty
            = DependencyProperty.Register("IsReadOnly", typeof(bool), typeof(ctlUniversalPicker)
                                          , new PropertyMetadata(new PropertyChangedCallback(OnIsReadOnlyChanged)));

        /// <summary>
        /// IsReadOnly
        /// </summary>
        [Description("IsReadOnly"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsReadOnly
        {
            get { return (bool)GetValue(IsReadOnlyProperty); }
            set { SetValue(IsReadOnlyProperty, value); }
        }

        private static void OnIsReadOnlyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ctlUniversalPicker ctl = d as ctlUniversalPicker;
            if (ctl != null)
                ctl._SetTextboxReadOnlyAndDropDownButton(ctl.IsReadOnly);
        }

        public static DependencyProperty DetailPickerCommandProperty =
            DependencyProperty.Register("DetailPickerCommand", typeof(ICommand), typeof(ctlUniversalPicker), new PropertyMetadata(null));

        public ICommand DetailPickerCommand
        {
            get { return (ICommand)GetValue(DetailPickerCommandProperty); }
            set { SetValue(DetailPickerCommandProperty, value); }
        }

        #endregion

        #endregion

        /// <summary>
        /// The list is created before InitializeComponent so that bindings set up while the XAML
        /// loads find a collection rather than null.
        /// </summary>
        public ctlUniversalPicker()
        {
            _ListOccurRech = new ObservableCollection<OccurRecherche>();
            InitializeComponent();
            DataContext = this;
        }

        /// <summary>
        /// Sets up the control in a fixed order. The type check throws ArgumentException before the
        /// design-time check, so an invalid IdTypePicker fails even in the designer. If the host is
        /// not a WindowBase, it returns early, IsLoad stays false and text changes are ignored from
        /// then on.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            if (_CanLoad() == false)
            {
                throw new ArgumentException();
            }

            if (LicenseManager.UsageMode == LicenseUsageMode.Designtime)
            {
                return;
            }

            WindowBase myWindow = Window.GetWindow(this) as WindowBase;
            if (myWindow == null)
            {
                return;
            }

            _myActiveWindow = myWindow;
            this.BaseCliente = myWindow.BaseCliente;
            this.ClaBag = myWindow.Bag;
            this.ClaAppSociete = new AppLayer.claAppSociete(this.ClaBag);
            ClaAppUser = new AppLayer.claAppUser(this.ClaBag);
            // The watermark needs ClaBag, so it can only be set once the host window has been
            // found.
            _SetWatermark();
            //position de fenêtre change et peut occulter le popup
            _RegisterLocationChanged();

            // Same resolution as the IdOccurSelected callback. IsLoad is still false here, so
            // writing the label into the text box cannot start a search.
            int iId;
            if (CanParseIdOccur(out iId) == true)
            {
                OccurRecherche oOccurRecherche;
                string lib;
                if (GetObjetLibFromId(iId, out oOccurRecherche) == true)
                {
                    _SetTextValueAndDisplayResult(oOccurRecherche.Lib1);
                }
                else if (GetLibelleFromId(iId, out lib) == true)
                {
                    _SetTextValueAndDisplayResult(lib);
                }
                else
                {
                    string strMessage = ClaBag.Local.GetText(Asy.IdRes, "prblEnregNonTrouve", "prtsNoRec", $"{iId}", $"{IdTypePicker}");
                    _myActiveWindow.ShowMyMessageBoxError(strMessage);
                }
            }
            else
            {
                // With no usable preset id, the list is filled straight away with default
                // suggestions for the picker type.
                _Choice_Search();
            }

            // The read-only state is applied after the text so that the lock reflects the final
            // text. IsLoad is set last, so only later changes trigger searches.
            _SetTextboxReadOnlyAndDropDownButton(IsReadOnly);
            IsLoad = true;
        }

        #region Comportement
        /// <summary>
        /// A Popup does not move with its window. Closing it on every window move stops it from
        /// floating away from the text box.
        /// </summary>
        private void _RegisterLocationChanged()
        {
            _myActiveWindow.LocationChanged += _myActiveWindow_LocationChanged;
        }

        private void _myActiveWindow_LocationChanged(object sender, EventArgs e)
        {
            _OpenPopup(false);
        }

        /// <summary>
        /// Example: IdTypePicker 2 gives true (Participant), and 0 or 4 give false.
        /// </summary>
        private bool _CanLoad()
        {
            bool IsValidIdTypePicker = false;

            if (Enum.IsDefined(typeof(eUniversalPickerType), (short)this.IdTypePicker))
            {
                IsValidIdTypePicker = true;
            }

            return IsValidIdTypePicker;
        }

        /// <summary>
        /// True only for a boxed int greater than 0. A long, a string or a negative int leaves
        /// AdditionalResearch unused by the participant search.
        /// </summary>
        private bool _UseAdditionnalResearch()
        {
            bool isOK = false;

            if (AdditionalResearch is int && (int)AdditionalResearch > 0)
            {
                isOK = true;
            }

            return isOK;
        }

        /// <summary>
        /// Example: "12" returns true with OccurId 12. Null, "", "abc", "0" and "-3" return false.
        /// After a false result OccurId may be 0, a negative number or -999, so callers use it only
        /// when the method returns true.
        /// </summary>
        private bool CanParseIdOccur(out int OccurId)
        {
            OccurId = -999;
            if (String.IsNullOrEmpty(IdOccurSelected))
            {
                return false;
            }
            if (int.TryParse(IdOccurSelected, out OccurId) == false)
            {
                return false;
            }
            if (OccurId <= 0)
            {
                return false;
            }
            if (OccurId == -999)
                return false;
            return true;
        }

        /// <summary>
        /// Each result item is a ctlSlotStandard. Its properties are copied into a new
        /// OccurRecherche, which is handed on as the event's sender.
        /// </summary>
        private void OccurRech_Click(object sender, MouseButtonEventArgs e)
        {
            ctlSlotStandard myctlSlotStandard = sender as ctlSlotStandard;

            if (myctlSlotStandard != null)
            {
                _FillOccurRecherche(myctlSlotStandard, out OccurRecherche OccurRech);
                _SetTextBox_Part_OccurNewOrExiste(OccurRech);
            }
        }

        /// <summary>
        /// On a click in an editable box, an empty box with no results gets default suggestions,
        /// and a filled box with no results gets a search on its text. The popup is then asked to
        /// open; it opens even when the list is empty, and the first item is selected only when
        /// there are items.
        /// </summary>
        private void txt_Search_ClickLeft(object sender, RoutedEventArgs e)
        {
            ctlTextAndButtons txt_Value = sender as ctlTextAndButtons;

            if (txt_Value != null)
            {
                if (txt_Value.IsReadOnly == false)
                {
                    if (String.IsNullOrEmpty(txt_search.Value))
                    {
                        if (ListOccurRech.Count == 0)
                        {
                            _Choice_Search();
                        }
                    }

                    if (String.IsNullOrEmpty(txt_search.Value) == false && ListOccurRech.Count == 0)
                    {
                        _Search_Occur_BySearch();
                    }

                    _OpenPopup(true);
                }
            }
        }

        /// <summary>
        /// Emptying the box resets both flags, the background colour, the list and the popup, so
        /// the next typed text starts a fresh search. While a resolved label is shown
        /// (IsExactResearch), edits do not search.
        /// </summary>
        private void txt_Search_TextChanged(object sender, RoutedEventArgs e)
        {
            if (IsLoad == false)
            {
                return;
            }

            if (String.IsNullOrEmpty(txt_search.Value))
            {
                IsExactResearch = false;
                IsFirstResearch = false;
                _BackgroundColor(false);
                _ClearResult();
                _OpenPopup(false);
                return;
            }

            if (IsExactResearch == true)
            {
                return;
            }

            _BackgroundColor(false);
            _Search_Occur_BySearch();
            _OpenPopup(true);
        }

        /// <summary>
        /// Closes the popup and flags unfinished input in red. In single selection, text left
        /// without an exact resolution turns red. In multiple selection, any leftover text turns
        /// red, because nothing there sets IsExactResearch.
        /// </summary>
        private void txt_Search_lostF(object sender, RoutedEventArgs e)
        {
            bool isOpen = false;

            _OpenPopup(isOpen);

            if (String.IsNullOrEmpty(txt_search.Value))
            {
                _BackgroundColor(false);
            }

            if (IsMultipleSelection == true)
            {
                if (String.IsNullOrEmpty(txt_search.Value) == false)
                {
                    _BackgroundColor(true);
                }
                return;
            }

            if (String.IsNullOrEmpty(txt_search.Value) == false)
            {
                if (IsExactResearch == false)
                {
                    _BackgroundColor(true);
                }
            }
        }

        /// <summary>
        /// Uses Preview so these keys are seen before the inner text box handles them. The event
        /// arrives as RoutedEventArgs and is cast to KeyEventArgs, so other argument types are
        /// ignored.
        /// </summary>
        private void txt_Search_PreviewKeyDown(object sender, RoutedEventArgs e)
        {
            KeyEventArgs myevent = e as KeyEventArgs;

            if (myevent != null)
            {
                //Si flèche basse
                if (myevent.Key == Key.Down)
                {
                    _ChangeSelectedItem(1);
                }
                //Si flèche haute
                else if (myevent.Key == Key.Up)
                {
                    _ChangeSelectedItem(-1);
                }
                //Si entrer
                else if (myevent.Key == Key.Return)
                {
                    // For a participant picker with no matches, Enter treats the typed text as a
                    // possible new email address instead of a selection.
                    e.Handled = true;
                    if (lst_search.Items.Count == 0 && IdTypePicker == (int)eUniversalPickerType.Participant)
                    {
                        _ValidateATextInput();
                        return;
                    }

                    OccurRecherche mySelectedItem = lst_search.SelectedItem as OccurRecherche;
                    if (mySelectedItem == null)
                        return;

                    _SetTextBox_Part_OccurNewOrExiste(mySelectedItem);
                }
                //Si pop ouvert et Tabulation
                else if (myevent.Key == Key.Tab)
                {
                    //Si le combo est ouvert et que Tabulation appuyer, selectionner l'element
                    if (pop_search.IsOpen == true)
                    {
                        // Marking Tab as handled keeps the focus in place while the highlighted
                        // item is taken. With the popup closed, Tab moves the focus as usual.
                        e.Handled = true;
                        OccurRecherche mySelectedItem = lst_search.SelectedItem as OccurRecherche;
                        if (mySelectedItem == null)
                            return;

                        _SetTextBox_Part_OccurNewOrExiste(mySelectedItem);
                    }
                    else
                    {
                        e.Handled = false;
                    }
                }
                //Si pop ouvert et esc => fermer
                else if (myevent.Key == Key.Escape)
                {
                    if (pop_search.IsOpen == true)
                    {
                        //si le combo est ouvert, ne pas permettre la fermeture parent
                        e.Handled = true;
                        _OpenPopup(false);
                    }
                }
            }
        }

        /// <summary>
        /// Moves the selection by pos within -1 .. Count-1, where -1 means nothing selected.
        /// Example with three items: index 2 plus Down gives 3, which is rejected; index 0 plus Up
        /// gives -1, which is accepted and clears the selection.
        /// </summary>
        private void _ChangeSelectedItem(int pos)
        {
            if (pop_search.IsOpen == true && lst_search.ItemsSource != null)
            {
                int index = (lst_search.SelectedIndex + pos);
                if (index >= -1 && index < lst_search.Items.Count)
                {
                    lst_search.SelectedIndex = index;
                }
            }
        }

        /// <summary>
        /// Raised with the chosen item as the sender argument. Depending on the path, that item is
        /// an OccurRecherche, a cached data row or a new detached person row. The RoutedEventArgs
        /// carry no routed event.
        /// </summary>
        public event RoutedEventHandler NewSearchResultSelected;
        #endregion

        #region Recupérer Informations (Id / Object)
        /// <summary>
        /// Dispatches on the picker type. Societe looks up the cached company row, and User looks
        /// up a cached person row whose id_table is 42. Participant always returns false with a
        /// null result.
        /// </summary>
        private bool GetObjetLibFromId(int IdOccur, out OccurRecherche OccurReturn)
        {
            eUniversalPickerType IdTablePicker = (eUniversalPickerType)IdTypePicker;

            OccurReturn = null;

            switch (IdTablePicker)
            {
                case eUniversalPickerType.Societe:
                    return _Get_LibFromSociete_ById(IdOccur, out OccurReturn);

                case eUniversalPickerType.User:
                    return _Get_LibFromUser_ById(IdOccur, 42, out OccurReturn);

                case eUniversalPickerType.Participant:
                    break;
            }
            return false;

        }

        /// <summary>
        /// Fallback label lookup. Societe returns lib_societe from the cache, and User loads
        /// details through ClaAppUser. Participant always returns false with an empty string.
        /// </summary>
        private bool GetLibelleFromId(int IdOccur, out String OccurReturn)
        {
            eUniversalPickerType IdTablePicker = (eUniversalPickerType)IdTypePicker;

            OccurReturn = String.Empty;

            switch (IdTablePicker)
            {
                case eUniversalPickerType.Societe:
                    return _Get_LibFromSociete_ById(IdOccur, out OccurReturn);

                case eUniversalPickerType.User:
                    return _Get_LibFromUser_ById(IdOccur, out OccurReturn);

                case eUniversalPickerType.Participant:
                    break;
            }
            return false;
        }

        /// <summary>
        /// Lower-cases the text, removes accents, passes it through SqlTools.PrepareString, then
        /// splits it on the keyword separator. Each token becomes a LIKE clause, and the clauses
        /// are joined with AND. Example: tokens a and b give "( lib_societe LIKE '%a%')  AND (
        /// lib_societe LIKE '%b%') ".
        /// </summary>
        private string CleanString(string strNotClean)
        {
            string[] strTab;
            strNotClean = CalreVo.Kernel.StringTools.Remplacer_Caracteres_Accentues(strNotClean.ToLower());
            strNotClean = CalreVo.Kernel.SqlTools.PrepareString(strNotClean, false);
            strTab = strNotClean.Split(Constantes.ctSepMotClesUnivPicker);
            return _CleanString_Concatenation(strTab);
        }

        /// <summary>
        /// Every clause targets the lib_societe column. When person filters use it through
        /// _CleanString, keywords therefore match the person's company name column. An empty token
        /// yields LIKE '%%', which matches any non-null value.
        /// </summary>
        private string _CleanString_Concatenation(string[] ArrayString)
        {
            int i;

            StringBuilder strBuilder = new StringBuilder();

            for (i = 0; i < ArrayString.Length; i++)
            {
                if (i != 0)
                {
                    strBuilder.Append(" AND ");
                }
                strBuilder.Append("( lib_societe LIKE '%" + ArrayString[i] + "%') ");
            }
            return strBuilder.ToString();
        }

        /// <summary>
        /// Succeeds only when the id maps to exactly one cached company row, which is then
        /// formatted as a result entry.
        /// </summary>
        private bool _Get_LibFromSociete_ById(int IdOccur, out OccurRecherche OccurRecherche)
        {
            ReflexClient.Common.dsSociete.dtSocieteRow myRowCorrespondant;
            OccurRecherche = null;

            if (_Get_RowSociete_ById(IdOccur, out myRowCorrespondant) == true)
            {
                _FillOccurRecherche(myRowCorrespondant, out OccurRecherche);
            }

            return (OccurRecherche != null) ? true : false;
        }

        /// <summary>
        /// Builds an equality filter on the company id column and requires exactly one match. Zero
        /// rows or duplicate rows both return false with a null row.
        /// </summary>
        private bool _Get_RowSociete_ById(int IdOccur, out ReflexClient.Common.dsSociete.dtSocieteRow myRowSociete)
        {
            ReflexClient.Common.dsSociete.dtSocieteRow myRowCorrespondant;
            string Filter;
            myRowSociete = null;

            Filter = Constantes.ctColIdSociete + Constantes.ctEgal + IdOccur;
            DataRow[] myRows = BaseCliente.Cache.ds_Societe.Tables[Constantes.kTableSociete].Select(Filter);

            if (myRows.Length != 1)
                return false;

            myRowCorrespondant = myRows[0] as ReflexClient.Common.dsSociete.dtSocieteRow;

            if (myRowCorrespondant == null)
                return false;

            myRowSociete = myRowCorrespondant;
            return true;
        }

        /// <summary>
        /// Ids of zero or less return false without querying. Otherwise it returns lib_societe
        /// only, without the group or address text that _FillOccurRecherche adds.
        /// </summary>
        private bool _Get_LibFromSociete_ById(int IdOccur, out string Libelle)
        {
            Libelle = String.Empty;

            ReflexClient.Common.dsSociete.dtSocieteRow myRowCorrespondant = null;

            if (IdOccur > 0)
            {
                string Filter;
                Filter = Constantes.ctColIdSociete + Constantes.ctEgal + IdOccur;
                DataRow[] myRows = BaseCliente.Cache.ds_Societe.Tables[Constantes.kTableSociete].Select(Filter);

                if (myRows.Length == 1)
                    myRowCorrespondant = myRows[0] as ReflexClient.Common.dsSociete.dtSocieteRow;
                else
                    myRowCorrespondant = null;
                if (myRowCorrespondant != null)
                {
                    Libelle = myRowCorrespondant.lib_societe;
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// RowSearch is the id_table value that, together with IdOccur as id_enreg, has to identify
        /// exactly one cached person row.
        /// </summary>
        private bool _Get_LibFromUser_ById(int IdOccur, int RowSearch, out OccurRecherche OccurRecherche)
        {
            dsPersonne.dtPersonneRow myRowCorrespondant = null;
            OccurRecherche = null;

            if (_Get_LibFromPersonne_ById(IdOccur, RowSearch, out myRowCorrespondant) == true)
            {
                _FillOccurRechercheByPersonne(myRowCorrespondant, out OccurRecherche);
                if (OccurRecherche != null)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Loads the user through ClaAppUser.Fill_Detail_User into a new dsUser0 and reads its
        /// first row. The result is false when loading fails, no row comes back or nom is empty.
        /// Example: nom "X" and prenom "Y" give "X Y", and an empty prenom gives "X".
        /// </summary>
        private bool _Get_LibFromUser_ById(int IdOccur, out string Libelle)
        {
            dsUser0 dsUser = new dsUser0();
            Libelle = String.Empty;

            if (ClaAppUser.Fill_Detail_User(dsUser, IdOccur) == false)
            {
                return false;
            }

            if (dsUser.crmp_user.Rows.Count > 0)
            {
                dsUser0.crmp_userRow myUser = (dsUser0.crmp_userRow)dsUser.crmp_user.Rows[0];

                if (String.IsNullOrEmpty(myUser.nom) == false)
                {
                    Libelle = myUser.nom;

                    if (String.IsNullOrEmpty(myUser.prenom) == false)
                    {
                        Libelle = Libelle + " " + myUser.prenom;
                    }
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Copies the slot's fields one to one, so the entry keeps the slot's IdTable and IdEnreg
        /// pair.
        /// </summary>
        private void _FillOccurRecherche(ctlSlotStandard mySlot, out OccurRecherche OccurRechToFill)
        {
            OccurRechToFill = new OccurRecherche() { IdTable = mySlot.IdTable, Id = mySlot.IdEnreg, Lib1 = mySlot.Libelle_1, Lib2 = mySlot.Libelle_2, Image = mySlot.Image_slot };
        }

        /// <summary>
        /// Lib1 is lib_societe, followed by " (lib_groupe : G)" when the company has a group whose
        /// row has a label. Lib2 holds "department - city" for the France country code, and
        /// otherwise "postcode - city - country" from whichever parts are present. Every company
        /// gets the same packaged avatar image, and IdTable stays 0.
        /// </summary>
        private void _FillOccurRecherche(ReflexClient.Common.dsSociete.dtSocieteRow myRowCorrespondant, out OccurRecherche OccurRechToFill)
        {
            String Libelle1 = String.Empty, Libelle2 = String.Empty;
            BitmapImage myImg = null;

            OccurRechToFill = null;

            if (String.IsNullOrEmpty(myRowCorrespondant.lib_societe) == false)
            {
                Libelle1 = Libelle1 + myRowCorrespondant.lib_societe;
            }

            if (myRowCorrespondant.id_groupe > 0)
            {
                if (myRowCorrespondant.dtGroupeRow != null)
                {
                    if (String.IsNullOrEmpty(myRowCorrespondant.dtGroupeRow.lib_groupe) == false)
                    {
                        Libelle1 = Libelle1 + " (lib_groupe : " + myRowCorrespondant.dtGroupeRow.lib_groupe + ")";
                    }
                }
            }

            if (myRowCorrespondant.cod_pays != null && myRowCorrespondant.cod_pays == Constantes.kCodPaysFrance)
            {
                if (String.IsNullOrEmpty(myRowCorrespondant.code_departem_fr) == false)
                {
                    if (myRowCorrespondant.code_departem_fr != Constantes.ctCodDepartemFrVide)
                    {
                        Libelle2 = Libelle2 + myRowCorrespondant.code_departem_fr + " - ";
                    }
                }

                if (String.IsNullOrEmpty(myRowCorrespondant.ville) == false)
                {
                    Libelle2 = Libelle2 + myRowCorrespondant.ville;
                }
            }
            else
            {
                if (String.IsNullOrEmpty(myRowCorrespondant.code_postal) == false)
                {
                    if (myRowCorrespondant.code_postal != Constantes.ctCodDepartemFrVide)
                    {
                        Libelle2 = Libelle2 + myRowCorrespondant.code_postal + " - ";
                    }
                }

                if (String.IsNullOrEmpty(myRowCorrespondant.ville) == false)
                {
                    Libelle2 = Libelle2 + myRowCorrespondant.ville + " - ";
                }

                if (myRowCorrespondant.dtPaysRow != null)
                {
                    if (String.IsNullOrEmpty(myRowCorrespondant.dtPaysRow.lib_pays) == false)
                    {
                        Libelle2 = Libelle2 + myRowCorrespondant.dtPaysRow.lib_pays;
                    }
                }
            }

            Libelle2 = Libelle2.TrimEnd('-');

            myImg = new BitmapImage(new Uri(@"/Images/ReflexSlot/Societe/Avatar_societe.png", UriKind.Relative));
            OccurRechToFill = new OccurRecherche() { Id = myRowCorrespondant.id_societe, Lib1 = Libelle1, Lib2 = Libelle2, Image = myImg };
        }

        /// <summary>
        /// The filter joins the id_table and id_enreg conditions with the ctET connector. Exactly
        /// one cached row must match, otherwise the result is false with a null row.
        /// </summary>
        private bool _Get_LibFromPersonne_ById(int IdOccur, int RowSearch, out dsPersonne.dtPersonneRow myRowCorrespondant)
        {
            string Filter;
            myRowCorrespondant = null;

            Filter = Constantes.ctColIdTable + Constantes.ctEgal + RowSearch + Constantes.ctET + Constantes.ctColIdEnreg + Constantes.ctEgal + IdOccur;
            DataRow[] myRows = BaseCliente.Cache.ds_Personne.dtPersonne.Select(Filter);

            if (myRows.Length != 1)
            {
                return false;
            }

            myRowCorrespondant = myRows[0] as dsPersonne.dtPersonneRow;

            if (myRowCorrespondant != null)
            {
                return true;
            }

            return false;

        }

        /// <summary>
        /// Lib1 is nom_prenom, followed by " [company]" when lib_societe is set, and Lib2 is the
        /// email. The default avatar bytes are turned into a BitmapImage for every person, and
        /// IdTable/Id keep the row's pair for a later lookup.
        /// </summary>
        private void _FillOccurRechercheByPersonne(dsPersonne.dtPersonneRow myRowCorrespondant, out OccurRecherche occurRecherche)
        {
            String Libelle1 = String.Empty, Libelle2 = String.Empty;
            BitmapImage myImg = null;
            occurRecherche = null;

            Libelle1 = myRowCorrespondant.nom_prenom;

            if (String.IsNullOrEmpty(myRowCorrespondant.lib_societe) == false)
            {
                Libelle1 = Libelle1 + " [" + myRowCorrespondant.lib_societe + "]";
            }

            if (String.IsNullOrEmpty(myRowCorrespondant.email) == false)
            {
                Libelle2 = myRowCorrespondant.email;
            }

            myImg = CalreVo.Wpf.MediaHelper.GetBitmapImageFromBytes(ReflexHelper.Get_Avatar_Defaut());
            occurRecherche = new OccurRecherche() { IdTable = myRowCorrespondant.id_table, Id = myRowCorrespondant.id_enreg, Lib1 = Libelle1, Lib2 = Libelle2, Image = myImg };
        }

        #endregion

        #region Recherche BDD
        /// <summary>
        /// Default suggestions shown before anything is typed. A type outside the enum does
        /// nothing, which Loaded has already ruled out.
        /// </summary>
        private void _Choice_Search()
        {
            switch ((eUniversalPickerType)IdTypePicker)
            {
                case eUniversalPickerType.Societe:
                    _Choice_Societe();
                    break;
                case eUniversalPickerType.Participant:
                    _Choice_Participant();
                    break;
                case eUniversalPickerType.User:
                    _Choice_User();
                    break;
            }
        }

        /// <summary>
        /// Search driven by the current text box value, dispatched on the same picker type.
        /// </summary>
        private void _Search_Occur_BySearch()
        {
            switch ((eUniversalPickerType)IdTypePicker)
            {
                case eUniversalPickerType.Societe:
                    _Choice_Societe_BySearch();
                    break;
                case eUniversalPickerType.Participant:
                    _Choice_Participant_BySearch();
                    break;
                case eUniversalPickerType.User:
                    _Choice_User_BySearch();
                    break;
            }
        }

        #region Societe

        /// <summary>
        /// An empty keyword leaves the filter empty, so the list gets the first five companies in
        /// lib_societe order.
        /// </summary>
        private void _Choice_Societe()
        {
            _ClearResult();
            _Fill_ListSearch_SocieteBySearch(ref this._ListOccurRech, "");
        }

        /// <summary>
        /// The list is cleared first, so empty text leaves an empty list rather than the default
        /// suggestions.
        /// </summary>
        private void _Choice_Societe_BySearch()
        {
            string strMotCle;
            String SearchValue = String.Empty;

            _ClearResult();

            if (String.IsNullOrEmpty(txt_search.Value))
            {
                return;
            }

            SearchValue = txt_search.Value;

            strMotCle = CleanString(SearchValue);
            _Fill_ListSearch_SocieteBySearch(ref this._ListOccurRech, strMotCle);
        }

        /// <summary>
        /// The ref parameter refers to the _ListOccurRech field. An empty filter selects every row,
        /// and rows come sorted by the company label column. Filling stops once the list holds five
        /// entries.
        /// </summary>
        private void _Fill_ListSearch_SocieteBySearch(ref ObservableCollection<OccurRecherche> ListOccurRech, string strMotCle = "")
        {
            OccurRecherche UniquePickerData;
            DataRow[] myRows;
            DataTable myDtSociete;
            ReflexClient.Common.dsSociete.dtSocieteRow myRowCorrespondant;
            int incRow;

            string Filter = String.Empty;
            String Sort = String.Empty;

            myDtSociete = BaseCliente.Cache.ds_Societe.Tables[Constantes.kTableSociete];
            if (String.IsNullOrEmpty(strMotCle) == false)
            {
                Filter += strMotCle;
            }
            Sort = Constantes.ctColLibSociete;
            myRows = myDtSociete.Select(Filter, Sort);

            for (incRow = 0; incRow < myRows.Length; incRow++)
            {
                myRowCorrespondant = myRows[incRow] as ReflexClient.Common.dsSociete.dtSocieteRow;

                if (myRowCorrespondant != null)
                {
                    _FillOccurRecherche(myRowCorrespondant, out UniquePickerData);

                    if (UniquePickerData != null)
                        ListOccurRech.Add(UniquePickerData);
                }

                if (ListOccurRech.Count == 5)
                    break;
            }
        }
        #endregion

        #region Participant
        /// <summary>
        /// Fills in up to three tiers without clearing first. First come persons whose id_table
        /// equals AdditionalResearch. Next come persons of the same company group in other tables,
        /// using the first group found. Finally the general person query runs while the list has
        /// fewer than five entries. Example: AdditionalResearch 7 yields three people, the first
        /// with group 12, and the group tier tops the list up to five.
        /// </summary>
        private void _Choice_Participant()
        {
            int RowSearch = -1;
            int iIdGroupe = -1;
            if (AdditionalResearch is int)
            {
                RowSearch = (int)AdditionalResearch;
                if (RowSearch > 0)
                {
                    _Fill_ListSearch_PersonneDe_90(RowSearch, ref this._ListOccurRech, out iIdGroupe);

                    if (_ListOccurRech.Count < 5)
                    {
                        if (iIdGroupe != -1)
                        {
                            _Fill_ListSearch_PersonneDe_42_By_Groupe(RowSearch, iIdGroupe, ref this._ListOccurRech);
                        }
                    }
                }
            }

            if (_ListOccurRech.Count < 5)
            {
                // When AdditionalResearch is missing or not positive, RowSearch is 0 or less, and
                // this call then applies no table or group restriction.
                _Fill_ListSearch_PersonneDe_42(RowSearch, iIdGroupe, ref this._ListOccurRech);
            }

        }

        /// <summary>
        /// Same tiers as _Choice_Participant, but every query is AND-ed with the clause from
        /// _CleanString(). The last tier passes ctNonInitialise for both keys, so it searches all
        /// persons with an email.
        /// </summary>
        private void _Choice_Participant_BySearch()
        {
            int iIdGroupe = Constantes.ctNonInitialise;

            _ClearResult();

            if (_UseAdditionnalResearch() == true)
            {
                var RowSearch = Convert.ToInt32(AdditionalResearch);

                _Fill_ListSearch_PersonneDe_90(RowSearch, ref this._ListOccurRech, out iIdGroupe, _CleanString());

                if (_ListOccurRech.Count < 5)
                {
                    if (iIdGroupe != Constantes.ctNonInitialise)
                    {
                        _Fill_ListSearch_PersonneDe_42_By_Groupe(RowSearch, iIdGroupe, ref this._ListOccurRech, _CleanString());
                    }
                }

            }

            if (_ListOccurRech.Count < 5)
            {
                _Fill_ListSearch_PersonneDe_42(Constantes.ctNonInitialise, Constantes.ctNonInitialise, ref this._ListOccurRech, _CleanString());

            }
        }


        #endregion

        #region User
        /// <summary>
        /// IsUser limits rows to id_table 42 and skips the clause that excludes the current user.
        /// The list is not cleared first; callers reach this on load or when the list is empty.
        /// </summary>
        private void _Choice_User()
        {
            _Fill_ListSearch_PersonneDe_42(-1, -1, ref this._ListOccurRech, String.Empty, true);
        }

        /// <summary>
        /// Empty text leaves the list cleared. Otherwise the company-style keyword clauses from
        /// CleanString filter the user rows.
        /// </summary>
        private void _Choice_User_BySearch()
        {
            string strMotCle;

            _ClearResult();

            if (String.IsNullOrEmpty(txt_search.Value))
            {
                return;
            }

            strMotCle = CleanString(txt_search.Value);
            _Fill_ListSearch_PersonneDe_42(-1, -1, ref this._ListOccurRech, strMotCle, true);
        }
        #endregion
        #endregion

        #region TextBox
        /// <summary>
        /// Raises NewSearchResultSelected with the OccurRecherche itself as the sender, copying the
        /// delegate first so a handler removed meanwhile cannot cause a null call.
        /// </summary>
        private void _SetTextBox_Part_OccurNewOrExiste(OccurRecherche OccurToAdd)
        {
            RoutedEventHandler ev = NewSearchResultSelected;
            if (ev != null)
                ev(OccurToAdd, new RoutedEventArgs());
        }

        /// <summary>
        /// Turns the entry back into its cached data row before raising the event: a company row
        /// found by Id, or a person row found by the IdTable/Id pair. When no row matches, the
        /// sender is null.
        /// </summary>
        private void _RaiseNewSearchResultSelected(OccurRecherche OccurSelected)
        {
            object mySelectedRow = null;
            eUniversalPickerType IdTablePicker = (eUniversalPickerType)IdTypePicker;

            if (IdTablePicker == eUniversalPickerType.Societe)
            {
                ReflexClient.Common.dsSociete.dtSocieteRow myRowSociete;
                if (_Get_RowSociete_ById(OccurSelected.Id, out myRowSociete) == true)
                {
                    mySelectedRow = myRowSociete;
                }
            }
            else if (IdTablePicker == eUniversalPickerType.Participant || IdTablePicker == eUniversalPickerType.User)
            {
                dsPersonne.dtPersonneRow myRowPersonne;
                if (_Get_LibFromPersonne_ById(OccurSelected.Id, OccurSelected.IdTable, out myRowPersonne) == true)
                {
                    mySelectedRow = myRowPersonne;
                }
            }

            RoutedEventHandler ev = NewSearchResultSelected;
            if (ev != null)
                ev(mySelectedRow, new RoutedEventArgs());
        }

        /// <summary>
        /// Reached on Enter in a participant picker with no matches. Valid email text produces a
        /// new person row with id_enreg 0, id_table 2 and that email. DataTable.NewRow does not add
        /// the row to the table, so it stays detached. The text and list are then cleared and the
        /// row is sent as the event's sender. Any other text turns the box red.
        /// </summary>
        private void _ValidateATextInput()
        {
            bool IsEmailConnu = CalreVo.Kernel.StringTools.Est_Adresse_Email(txt_search.Value);

            if (IsEmailConnu == true)
            {
                dsPersonne.dtPersonneRow myNewRow = (dsPersonne.dtPersonneRow)BaseCliente.Cache.ds_Personne.dtPersonne.NewRow();
                myNewRow.id_enreg = 0;
                myNewRow.id_table = 2;
                myNewRow.email = this.txt_search.Value;

                _BackgroundColor(false);

                txt_search.Value = String.Empty;

                _ClearResult();
                _RedefinitionTailleItems();

                RoutedEventHandler NewSearchResultSelectedEvent = NewSearchResultSelected;
                if (NewSearchResultSelectedEvent != null)
                    NewSearchResultSelectedEvent(myNewRow, new RoutedEventArgs());
            }
            else
            {
                _BackgroundColor(true);
            }
        }

        private void _ClearResult()
        {
            _ListOccurRech.Clear();
        }
        #endregion

        #region Nettoyage de Chaine
        /// <summary>
        /// With empty text it returns a clause comparing the id_enreg column constant to -1, so the
        /// callers' " AND " plus clause still forms a valid filter, and only rows with that id
        /// value match.
        /// </summary>
        private string _CleanString()
        {
            if (!string.IsNullOrEmpty(txt_search.Value))
                return _CleanString(txt_search.Value);

            return string.Format(" {0} = -1 ", Constantes.ctColIdEnreg);
        }

        /// <summary>
        /// Builds its result from the current text box value through _CleanStringBySpaceToPercent.
        /// That pattern is split on the keyword separator, and each piece becomes a lib_societe
        /// LIKE clause.
        /// </summary>
        private string _CleanString(string StrInput)
        {
            string[] strNotClean;

            strNotClean = _CleanStringBySpaceToPercent().Split(Constantes.ctSepMotClesUnivPicker);

            return _CleanString_Concatenation(strNotClean);
        }

        /// <summary>
        /// Lower-cases the text, removes accents, splits it on spaces and joins the words with %
        /// wildcards. The joined string is then passed through SqlTools.PrepareString.
        /// </summary>
        private string _CleanStringBySpaceToPercent()
        {
            string[] NewResearch;

            if (!string.IsNullOrEmpty(txt_search.Value))
                NewResearch = CalreVo.Kernel.StringTools.Remplacer_Caracteres_Accentues(txt_search.Value.ToLower()).Split(' ');
            else
                NewResearch = "".Split(' ');

            return CalreVo.Kernel.SqlTools.PrepareString(_CleanStringBySpaceToPercent_Concatenation(NewResearch), false);

        }
        /// <summary>
        /// Example: ["jean","dup"] gives "jean%" and then "%dup%", so "jean%%dup%". Inside LIKE
        /// '%...%' that matches "jean" followed later by "dup". Empty entries are skipped, but the
        /// leading % depends on the index, so ["", "dup"] gives "%dup%".
        /// </summary>
        private string _CleanStringBySpaceToPercent_Concatenation(string[] ArrayString)
        {
            int i;

            StringBuilder mySb = new StringBuilder();

            for (i = 0; i < ArrayString.Length; i++)
            {
                if (ArrayString[i] == String.Empty || ArrayString[i] == null)
                {
                    continue;
                }
                if (i != 0)
                {
                    mySb.Append("%");
                }
                mySb.Append(ArrayString[i]);
                mySb.Append("%");

            }

            return mySb.ToString();
        }
        #endregion

        #region Démarrage / Arrêt
        /// <summary>
        /// Opening with items also selects the first item, so Enter or Tab can take it straight
        /// away. In every other case IsOpen is simply set as requested, so a request to open still
        /// opens an empty popup.
        /// </summary>
        private void _OpenPopup(bool IsOpen = true)
        {

            if (IsOpen == true && lst_search.Items.Count != 0)
            {
                pop_search.IsOpen = IsOpen;
                lst_search.SelectedIndex = 0;

            }
            else
            {
                pop_search.IsOpen = IsOpen;

            }
        }

        /// <summary>
        /// Colore le fond en blanc ou en rouge
        /// </summary>
        /// <param name="bRed"></param>
        private void _BackgroundColor(Boolean bRed)
        {
            // The light red fill marks text that was not turned into a selection, and white clears
            // that mark.
            if (bRed == true)
            {
                this.txt_search.Background = new SolidColorBrush(Color.FromRgb(254, 204, 205));
            }
            else
            {
                this.txt_search.Background = new SolidColorBrush(Color.FromRgb(255, 255, 255));
            }
        }

        /// <summary>
        /// Writes the label, then locks the text box and shows the clear button, because the box
        /// now holds text.
        /// </summary>
        private void _SetTextValueAndDisplayResult(string libelle)
        {
            txt_search.Value = libelle;
            _RedefinitionTailleItems();
        }
        #endregion

        #region Lecture de base
        /// <summary>
        /// Overload without keywords that passes an empty string, so the filter is only the
        /// id_table clause plus the two constant clauses.
        /// </summary>
        private void _Fill_ListSearch_PersonneDe_90(int RowSearch, ref ObservableCollection<OccurRecherche> ListOccurRech, out int id_GroupeSoc_dest)
        {
            _Fill_ListSearch_PersonneDe_90(RowSearch, ref ListOccurRech, out id_GroupeSoc_dest, "");
        }

        /// <summary>
        /// Appends cFiltreContact and cFiltreDoublonsEmail directly after the id_table clause, then
        /// any keyword clause with AND. The rows are sorted by nom_prenom. The out value is the
        /// first positive id_groupe_societe among the rows read, or -1 if there is none. Reading
        /// stops once the shared list reaches five entries, counting entries added earlier.
        /// </summary>
        private void _Fill_ListSearch_PersonneDe_90(int RowSearch, ref ObservableCollection<OccurRecherche> ListOccurRech, out int id_GroupeSoc_dest, string strMotCle = "")
        {
            DataRow[] myrows;
            dsPersonne.dtPersonneRow myDtPersonneCorresp;
            OccurRecherche OccurRech;
            string Filter = String.Empty;
            string Sort = String.Empty;
            int i;
            id_GroupeSoc_dest = -1;

            Filter = String.Format("id_table = {0} ", RowSearch);
            Filter += Constantes.cFiltreContact + Constantes.cFiltreDoublonsEmail;

            if (!String.IsNullOrEmpty(strMotCle))
                Filter = Filter + " AND " + strMotCle;

            Sort = Constantes.ctColNom_prenom;
            myrows = BaseCliente.Cache.ds_Personne.dtPersonne.Select(Filter, Sort);

            for (i = 0; i < myrows.Length; i++)
            {
                myDtPersonneCorresp = myrows[i] as dsPersonne.dtPersonneRow;
                if (myDtPersonneCorresp != null)
                {
                    if (id_GroupeSoc_dest == -1 && myDtPersonneCorresp.id_groupe_societe > 0)
                        id_GroupeSoc_dest = myDtPersonneCorresp.id_groupe_societe;

                    _FillOccurRechercheByPersonne(myDtPersonneCorresp, out OccurRech);
                    if (OccurRech != null)
                        ListOccurRech.Add(OccurRech);
                }

                if (ListOccurRech.Count == 5)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Overload without keywords for the group tier.
        /// </summary>
        private void _Fill_ListSearch_PersonneDe_42_By_Groupe(int RowSearch, int IDGroupeSocietePourRecherche, ref ObservableCollection<OccurRecherche> ListOccurRech)
        {
            _Fill_ListSearch_PersonneDe_42_By_Groupe(RowSearch, IDGroupeSocietePourRecherche, ref ListOccurRech, "");
        }

        /// <summary>
        /// Picks persons in the given company group whose id_table differs from RowSearch and whose
        /// email is set, sorted by nom_prenom. It adds to the shared list until five entries are
        /// reached.
        /// </summary>
        private void _Fill_ListSearch_PersonneDe_42_By_Groupe(int RowSearch, int IDGroupeSocietePourRecherche, ref ObservableCollection<OccurRecherche> ListOccurRech, string strMotCle = "")
        {
            DataRow[] myrows;
            dsPersonne.dtPersonneRow myDtPersonneCorresp;
            OccurRecherche OccurRech;
            string Filter = String.Empty;
            string Sort = String.Empty;
            int i;

            Filter = string.Format("(id_groupe_societe = {0} AND id_table <> {1})", IDGroupeSocietePourRecherche, RowSearch);
            Filter += " and not(email is null) ";

            if (!String.IsNullOrEmpty(strMotCle))
            {
                Filter = Filter + " AND " + strMotCle;
            }

            Sort = Constantes.ctColNom_prenom;
            myrows = BaseCliente.Cache.ds_Personne.dtPersonne.Select(Filter, Sort);

            for (i = 0; i < myrows.Length; i++)
            {
                myDtPersonneCorresp = myrows[i] as dsPersonne.dtPersonneRow;
                if (myDtPersonneCorresp != null)
                {
                    _FillOccurRechercheByPersonne(myDtPersonneCorresp, out OccurRech);
                    if (OccurRech != null)
                        ListOccurRech.Add(OccurRech);
                }

                if (ListOccurRech.Count == 5)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// Overload without keywords for the general participant tier, with IsUser false.
        /// </summary>
        private void _Fill_ListSearch_PersonneDe_42(int RowSearch, int IdGroupe, ref ObservableCollection<OccurRecherche> ListOccurRech)
        {
            _Fill_ListSearch_PersonneDe_42(RowSearch, IdGroupe, ref ListOccurRech, "", false);
        }

        /// <summary>
        /// Avoir les personnes (ou les users) ayant un email
        /// </summary>
        private void _Fill_ListSearch_PersonneDe_42(int RowSearch, int IdGroupe, ref ObservableCollection<OccurRecherche> ListOccurRech, string strMotCle = "", bool IsUser = false)
        {
            // Example: RowSearch 7, IdGroupe 12, keyword clause C, IsUser false and current user 5
            // give "id_groupe_societe = 12 AND id_table = 7 AND C AND email is Not null AND
            // id_enreg <> 5". With RowSearch 0 or less and no keywords, the filter is just "email
            // is Not null" plus the final clause.
            DataRow[] myrows;
            dsPersonne.dtPersonneRow myDtPersonneCorresp;
            OccurRecherche OccurRech;
            string Filter = String.Empty;
            string Sort = String.Empty;

            if (RowSearch > 0)
            {
                if (IdGroupe <= 0)
                    Filter = string.Format("id_table = {0}", RowSearch);
                else
                    Filter = string.Format("id_groupe_societe = {0} AND id_table = {1}", IdGroupe, RowSearch);
            }

            if (!String.IsNullOrEmpty(strMotCle))
            {
                if (!String.IsNullOrEmpty(Filter))
                    Filter += " AND ";
                Filter += strMotCle;
            }

            if (!String.IsNullOrEmpty(Filter))
                Filter += " AND ";
            Filter += "email is Not null";

            if (IsUser == true)
            {
                Filter += string.Format(" AND id_table = {0}", 42);
            }
            else
            {
                Filter += " AND ";
                // Leaves out any row whose id_enreg equals the logged-in user's id, whatever its
                // id_table.
                Filter += string.Format("id_enreg <> {0}", ClaBag.UserInfo.Id_User);
            }

            Sort = Constantes.ctColNom_prenom;
            myrows = BaseCliente.Cache.ds_Personne.dtPersonne.Select(Filter, Sort);

            for (int i = 0; i < myrows.Length; i++)
            {
                myDtPersonneCorresp = myrows[i] as dsPersonne.dtPersonneRow;
                if (myDtPersonneCorresp != null)
                {
                    _FillOccurRechercheByPersonne(myDtPersonneCorresp, out OccurRech);
                    if (OccurRech != null)
                        ListOccurRech.Add(OccurRech);
                }

                if (ListOccurRech.Count == 5)
                    break;
            }
        }

        #endregion

        #region Function To Redimensionner Textbox
        /// <summary>
        /// Read-only hides both buttons and locks the box. Editable shows the drop-down button and
        /// leaves the lock and the clear button to _RedefinitionTailleItems, which depend on
        /// whether text is present.
        /// </summary>
        private void _SetTextboxReadOnlyAndDropDownButton(bool IsReadOnly)
        {
            if (IsReadOnly == true)
            {
                this.txt_search.IsReadOnly = true;

                this.txt_search.DropDownButtonVisible = false;

                this.txt_search.ClearButtonVisible = false;
            }
            else
            {
                this.txt_search.DropDownButtonVisible = true;

                _RedefinitionTailleItems();
            }
        }

        /// <summary>
        /// While the box holds a value it is locked and shows the clear button, so the user must
        /// clear it before typing a new search. An empty box is unlocked and hides the clear
        /// button.
        /// </summary>
        private void _RedefinitionTailleItems()
        {
            if (String.IsNullOrEmpty(txt_search.Value) == false)
            {
                this.txt_search.ClearButtonVisible = true;
                this.txt_search.IsReadOnly = true;
            }
            else
            {
                this.txt_search.ClearButtonVisible = false;
                this.txt_search.IsReadOnly = false;
            }
        }

        /// <summary>
        /// Only company pickers get a watermark, and its text comes from the localisation resources
        /// in ClaBag.
        /// </summary>
        private void _SetWatermark()
        {
            if (IdTypePicker == (int)eUniversalPickerType.Societe)
            {
                TextBoxHelper.SetWatermark(txt_search.txt_Value, ClaBag.Local.GetText(Asy.IdRes, "kCleanThisField", "kWatermark"));
            }
        }
        #endregion

    }
}
