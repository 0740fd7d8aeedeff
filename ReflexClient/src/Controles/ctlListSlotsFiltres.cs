/*
 * A WPF list box that edits the filters of a configurable list. Each item is a ctlSlotLogique
 * group holding ctlSlotFiltre slots, and a single ctlSlotAjouter adder sits after the groups.
 * Initialiser must run before Charger, because Charger and the slots it builds use the
 * localisation, the cache reader and the schema stored there. Charger then clears the items and
 * rebuilds them from saved records, looking each field up in the field table. Slot and adder
 * events (add, remove, move, select, open a picker) change the items and then call UpdateAllSlots
 * to redraw the markers. Two request handlers turn the current items into saved records or into an
 * SQL filter string.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using CalreVo.Kernel;
using CalreVo.Wpf;
using CalreVo.Controls;
using System.Collections.ObjectModel;
using ReflexClient.Common;
using ReflexClient.AppLayer;
using ReflexClient.Fenetres;
using System.Data;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.Controles
{
    ////////////////////////////////////

    public partial class ctlListSlotsFiltres : ListBox
    {
        //////////
        // Attributes
        ////

        // Global bag object for config data
        claBag m_Bag;

        // Locale for text resources and NumberFormat
        CalreVo.Kernel.ClaLocalisation m_localisation;

        // Current id_env
        byte m_id_env;

        // Instance of the application layer
        ClaAppLayer m_BaseCliente;

        // Instance of the file system reading function (replacer of the application layer for this aim)
        claAppCache m_dlgGestionLireCache;

        // Fenêtre parente */
        WindowBase m_rrepWindow;

        // Data table containing the referential fields */
        dtListeChampDataTable m_dt_Champ;

        // Data table containing groups */
        dtListeGroupeDataTable m_dt_Groupe;

        // Schema of the table being queried */
        claSchemaTable m_SchemaTable;

        //////////
        // Constantes
        ////

        // Préfixes des champs de date d'un cube (Date-Y, Date-M, Date-W...) ; les deux autres sont de
        // la même famille
        const String cCol_Prefix_Date = "Date-";
        const String cCol_Prefix_DateTime = "DateTime-";
        const String cCol_Prefix_Time = "Time-";

        // Filtre des valeurs génériques : elles partagent une table et se distinguent par leur type
        const String cGenerique_Debut = "typ_generique='";
        /// <summary>
        /// Used with cGenerique_Debut to wrap a generic type into the restriction
        /// typ_generique='&lt;type&gt;', which is handed to the code reader when a field's join
        /// table is EXTERNE.
        /// </summary>
        const String cGenerique_Fin = "'";

        // Un filtre terminé par ce séparateur attend la date choisie au calendrier (filtres spéciaux)
        const String cDate_Operateur_Fin = ":";

        //////////
        // Fields
        ////

        // Slot de filtre sélectionné actuellement */
        ctlSlotFiltre m_SelectedSlot;

        // Slot spécifique : ajout/ou d'un nouveau filtre */
        ctlSlotAjouter m_AdderSlot;

        /////////////
        // Methodes
        ////

        ////////
        // PUBLIC
        //

        // Constructor
        public ctlListSlotsFiltres()
        {
            // The parent window is only reachable once the control is loaded, so m_rrepWindow
            // stays null until then; every use of it checks for null and skips the dialog owner or
            // the message.
            this.Loaded += new RoutedEventHandler(this.ev_Loaded);

            // Makes the ListBoxItem wrappers non-focusable. Selection is tracked by the slots' own
            // IsSelected flags, not by the ListBox selection.
            Style _style = new Style(typeof(ListBoxItem));
            Setter _setter = new Setter() { Property = ListBoxItem.FocusableProperty, Value = false };
            _style.Setters.Add(_setter);
            this.ItemContainerStyle = _style;
        }

        /* Raise ExpertButtonClick event */
        public event EventHandler ExpertButtonClick;

        protected void Raise_ExpertButtonClick()
        {
            // Copying the delegate to a local first means a handler that unsubscribes between the
            // null check and the call cannot cause a null invocation.
            EventHandler _handler = this.ExpertButtonClick;

            if (null == _handler) return;
            _handler(this, new EventArgs());
        }


        ////
        // Events handlers

        public void ev_Filtres_Construire_Liste_Filtres(object sender, RequestEventArgs e)
        {
            // The request may come from another thread; Dispatcher.Invoke re-runs the handler
            // synchronously on the UI thread, so e is filled before the outer call returns.
            if (!this.Dispatcher.CheckAccess())
            {
                this.Dispatcher.Invoke(() => { this.ev_Filtres_Construire_Liste_Filtres(sender, e); });
                return;
            }

            List<claXMLListeFiltre> _list = new List<claXMLListeFiltre>();

            foreach(ctlSlotLogique _sl in this.Items.OfType<ctlSlotLogique>())
            {
                // The first slot of each group is stored with Or = false and the following ones
                // with Or = true, e.g. groups [A, B] and [C] give A(false), B(true), C(false).
                // Charger reverses this: a false record starts a new group and a true one joins
                // the last group.
                Boolean _or = false;

                foreach(ctlSlotFiltre _sf in _sl.lst_Slots_filtres.Items)
                {
                    String _filterText;

                    // The text returned by Decharger is what Charger later passes back to the
                    // slot's own Charger when the list is rebuilt.
                    _filterText = _sf.Decharger();
                    _list.Add(new claXMLListeFiltre() {
                                    FieldName = _sf.FieldName,
                                    TableAlias = _sf.TableAlias,
                                    FilterText = _filterText,
                                    Or = _or 
                                }
                            );
                    _or = true;
                }
            }

            // Completed and Result are set only after every slot has been read.
            e.Completed = true;
            e.Result = _list;
        }
        
        public void ev_Filtres_Construire_SQL_Filtres(object sender, RequestEventArgs e)
        {
            if (!this.Dispatcher.CheckAccess())
            {
                this.Dispatcher.Invoke(() => { this.ev_Filtres_Construire_SQL_Filtres(sender, e); });
                return;
            }

            // ETAPE 1 : COMPILATION DES LISTES D'EXPRESSIONS
            //

            String _sqlfiltres = "";
            dtListeChampRow _lrow;
            String _sqlfiltreslg;

            foreach (ctlSlotLogique _slg in this.Items.OfType<ctlSlotLogique>())
            {
                _sqlfiltreslg = "";

                foreach (ctlSlotFiltre _sf in _slg.lst_Slots_filtres.Items)
                {
                    // A slot whose field is no longer in m_dt_Champ adds nothing to the SQL.
                    _lrow = (dtListeChampRow)m_dt_Champ.Rows.Find(_sf.FieldName);
                    if (_lrow != null)
                    {
                        // The Required flag is set on every field row used by a filter and is not
                        // cleared anywhere in this class, so it accumulates over successive calls.
                        _lrow.Required = true;

                        // Compilation de l'expression
                        //
                        if (!_sf.BuildFilter()) return;

                        // Expressions within one group are joined with addOr. The group's result
                        // is then joined to the previous groups with addAnd, e.g. [a, b] and [c]
                        // combine as (a OR b) with c.
                        SqlTools.addOr(ref _sqlfiltreslg, _sf.Filter.FilterExpression);
                    }
                }
                SqlTools.addAnd(ref _sqlfiltres, _sqlfiltreslg);
            }

            e.Completed = true;
            e.Result = _sqlfiltres;
        }

        ///////////////
        // Methodes privées
        ////

        /* [Method] Occurs when an adder is clicked (see class ctlSlotAjouter) */
        private void ev_AddButtonClick(object sender, GenericEventArgs<bool> p_or)
        {
            // On récupère les valeurs choisies
            ctlSlotFiltre _slot = this.PickerDisplay(p_or.value);
            // Null means the field dialog was cancelled or the chosen field was not found.
            if (_slot == null) return;

            // Resize due to adding bug :
            // https://www.codeproject.com/Articles/25140/WPF-User-Controls-Using-UpdateLayout-Method
            this.UpdateLayout();

            // Once the new slot is laid out, its value picker opens at once at the slot's own
            // position; UpdateLayout above makes that position available.
            this.GetPickerPosition(_slot, _slot.GetPickerPosition());

            this.UpdateAllSlots();
        }

        /* [Method] Occurs when an expert button is clicked (see class ctlSlotAjouter) */
        private void ev_ExpertButtonClick(object sender, System.EventArgs e)
        {
            this.Raise_ExpertButtonClick();
        }

        /* [Method] Occurs when a filter is selected */
        private void ev_SelectionChanged(object sender, System.EventArgs e)
        {
            ctlSlotFiltre _slot = sender as ctlSlotFiltre;

            // The sender becomes the current selection before the toggle test below. A non-slot
            // sender leaves the selection null and changes nothing else.
            m_SelectedSlot = _slot;
            if (null == m_SelectedSlot) return;

            // Un slot déjà sélectionné est désélectionné
            if (m_SelectedSlot.IsSelected)
            {
                // A click on the already selected slot clears the selection, so the loop below
                // leaves every slot unselected.
                m_SelectedSlot = null;
            }

            // Supprimer la sélection de tous les slots
            foreach (ctlSlotLogique _slg in this.Items.OfType<ctlSlotLogique>())
            {
                foreach (ctlSlotFiltre _sf in _slg.lst_Slots_filtres.Items)
                {
                    // All slots in all groups are cleared first, so at most one slot carries
                    // IsSelected afterwards.
                    _sf.IsSelected = false;
                }
            }

            // Sélectionner le nouveau slot
            if (null != m_SelectedSlot) m_SelectedSlot.IsSelected = true;
        }

        /* [Method] Occurs when the move button has been pressed on a slot
         * "sender" contains the current ctlSlotLogique control.
         * "e" indicates a move down action */
        private void ev_MoveButtonClick(object sender, GenericEventArgs<bool> e)
        {
            ctlSlotLogique _slot = sender as ctlSlotLogique;
            if (null == _slot) return;

            // En cas de move down
            //
            Boolean down = e.value;

            int _index = this.Items.IndexOf(_slot);

            // The first group cannot move up.
            if (_index == 0 && down == false  ) return;
            if (_index == this.Items.Count - 1 && down == true) return;

            // GESTION DES DONNEES :
            //
            if (down)
            {
                // The target index is the neighbour's position before removal.
                _index = _index + 1;
            }
            else
            {
                _index = _index - 1;
            }

            // GESTION DES VUES :
            //
            this.Items.Remove(_slot);
            // Removing first shifts later items left by one, so inserting at the computed index
            // swaps the group with its neighbour. For example, with groups at 0, 1 and 2, moving 0
            // down gives index 1; after removal the old item 1 sits at 0, and the insert places
            // the moved group after it.
            this.Items.Insert(_index, _slot);

            this.UpdateAllSlots();
        }

        /* [Method] Occurs when the remove button has been pressed on a slot
         * "sender" contains the current ctlSlotFiltre control. */

        private void ev_RemoveButtonClick(object sender, System.EventArgs e)
        {
            ctlSlotFiltre _slot = sender as ctlSlotFiltre;
            if (null == _slot) return;

            ctlSlotLogique _slg = WpfHelper.FindParent<ctlSlotLogique>(_slot);
            if (null == _slg) return;

            // Detaching the handlers keeps the removed slot from calling back into this list.
            _slot.SelectionChanged -= new System.EventHandler(ev_SelectionChanged);
            _slot.RemoveButtonClick -= new System.EventHandler(ev_RemoveButtonClick);
            _slot.OpenPickerButtonClick -= new GenericLocationEventHandler(ev_OpenPickerButtonClick);

            _slg.RemoveSlotFiltre(_slot);

            // Le slot logique devenu vide est supprimé
            if (_slg.lst_Slots_filtres.Items.Count == 0)
            {
                _slg.MoveButtonClick -= new GenericBoolEventHandler(ev_MoveButtonClick);
                this.Items.Remove(_slg);
            }

            this.UpdateAllSlots();
        }

        private void ev_OpenPickerButtonClick(object sender, GenericEventArgs<System.Windows.Point> e)
        {
            ctlSlotFiltre _slot = sender as ctlSlotFiltre;
            if (null == _slot) return;

            // e.value carries the point at which the slot asks for its value picker.
            this.GetPickerPosition(_slot, e.value);

            this.UpdateAllSlots();
        }

        private void ev_Loaded( object sender, RoutedEventArgs e )
        {
            // Null when the hosting window is not a WindowBase.
            m_rrepWindow = Window.GetWindow(this) as WindowBase;
        }

        ////
        // Public methodes

        /*
         * Init all variables */
        public void Initialiser  (  claBag          p_oBag,
                                    byte            p_Id_env,
                                    ClaAppLayer     p_oBaseCliente,
                                    claSchemaTable  p_SchemaTable )
        {
            m_Bag = p_oBag;

            m_id_env = p_Id_env;
            // One cache reader for the environment and user is shared by every slot created here
            // and by the code picker's data loading.
            m_dlgGestionLireCache = new claAppCache((int)m_id_env, m_Bag.UserInfo, false);
            m_localisation = p_oBag.Local;

            m_SchemaTable = p_SchemaTable;
            m_BaseCliente = p_oBaseCliente;
        }

        /* Build list repres [param] : List of all the filters */
        public void Charger( ObservableCollection<claXMLListeFiltre> p_list_filtres,
                             dtListeChampDataTable p_dt_ChampRef,
                             dtListeGroupeDataTable p_dt_Groupe )
        {
            // The field table must be set before the records are replayed, since AddSlotFiltre
            // looks each field up in it.
            m_dt_Champ = p_dt_ChampRef;

            // Vider la liste de filtres
            this.Items.Clear();

            // On construit la liste de Filtres
            m_SelectedSlot = null;

            // Adder
            m_AdderSlot = new ctlSlotAjouter();
            // Left empty here; UpdateAllSlots sets the text according to whether groups exist.
            m_AdderSlot.lbl_ajout_ET.Text = "";
            m_AdderSlot.lbl_ajout_OU.Text = m_localisation.GetText(Asy.IdRes, "rpl_list_croix_10029", "VM#635", new string[] { } );
            m_AdderSlot.AddButtonClick += new GenericBoolEventHandler(ev_AddButtonClick);
            m_AdderSlot.ExpertButtonClick += new System.EventHandler(ev_ExpertButtonClick);
            m_dt_Groupe = p_dt_Groupe;
            // The adder is added first and AddSlotFiltre inserts each new group at Count - 1, just
            // before it. UpdateAllSlots relies on the adder being last.
            this.Items.Add(m_AdderSlot);

            foreach(claXMLListeFiltre rec_rep in p_list_filtres)
            {
                // Records whose field is unknown return null and are dropped. A message is shown
                // only if such a record carried filter text and the window is known.
                AddSlotFiltre(rec_rep.FieldName, rec_rep.FilterText, rec_rep.Or);
            }

            this.UpdateAllSlots();
            }

        /* Add a new filter slot to the list */
        private ctlSlotFiltre AddSlotFiltre(String pCol, String pVal, Boolean pOr)
        {
           // The field table is looked up by the slot's field name.
           dtListeChampRow _row = (dtListeChampRow)m_dt_Champ.Rows.Find(pCol); ;

            if (_row == null)
            {
                if (pVal.Length > 0)
                {
                    String _stRefExpr = m_localisation.GetText(Asy.IdRes, "rplf_inc_810", "VM#598", new string[] { });
                    String _stMsg     = m_localisation.GetText(Asy.IdRes, "rplf_inc_810_title", "VM#607", new string[] { pCol });

                    if(m_rrepWindow != null)
                        m_rrepWindow.ReflexErreurUtilisateur(_stMsg, _stRefExpr);
                }

                return null;
            }

            // main
            ctlSlotFiltre _slot = new ctlSlotFiltre(m_Bag, m_dlgGestionLireCache);
            _slot.FieldName = _row.FieldName;

            _slot.Filter.ColumnName = _row.ColumnName;
            // A field with its own table alias uses that alias, and its join column replaces the
            // column name when one is given. A field without an alias uses the main table alias
            // when it has no join table or is a Date- or DateTime- field, e.g. Date-Y with a join
            // table still filters on the main table. Any other joined field gets an empty alias.
            if (!String.IsNullOrEmpty(_row.TableAlias))
            {
                _slot.Filter.TableAlias = _row.TableAlias;
                if (!String.IsNullOrEmpty(_row.JoinColumn))
                {
                    _slot.Filter.ColumnName = _row.JoinColumn;
                }
            }
            else
            {
                if (String.IsNullOrEmpty(_row.JoinTable) || _row.FieldName.StartsWith(cCol_Prefix_Date) || _row.FieldName.StartsWith(cCol_Prefix_DateTime))
                {
                    _slot.Filter.TableAlias = m_SchemaTable.Alias_Table;
                }
                else
                {
                    _slot.Filter.TableAlias = "";
                }
            }
            eSchemaStyleChampListe _styleliste = eSchemaStyleChampListe.STRING;
            // Enum.IsDefined needs a value of the enum's underlying type, hence the byte cast. A
            // style id the enum does not define falls back to STRING.
            if (Enum.IsDefined(_styleliste.GetType(), (byte)_row.id_Style)) _styleliste = (eSchemaStyleChampListe)(byte)_row.id_Style;

            _slot.Filter.ColumnType = FilterHelper.Convert_IdStyle_to_FilterColumnType(_styleliste);

            _slot.Filter.SQL_True = _row.SQLTrue;
            _slot.Filter.SQL_False = _row.SQLFalse;
            _slot.Filter.SQL_Select = _row.SQLSelect;
            _slot.Filter.SQLDateFormat = "";
            _slot.Filter.ColumnCast = _row.ColumnCast;

            _slot.lbl_name.Content = _row.LongName;
            // The style chooses how the slot edits its value. Dates use an expression with true.
            // Text without a join table uses an expression with false. Joined Date-, DateTime- and
            // Time- fields use a list of the join table. Other joined text uses an expression with
            // true. Booleans use the boolean mode, and every other style uses an expression with
            // false.
            switch (_styleliste)
            {
                case eSchemaStyleChampListe.DATE:
                case eSchemaStyleChampListe.DATETIME:
                    _slot.SetTypeExpression(true);
                    break;
                case eSchemaStyleChampListe.STRING:
                case eSchemaStyleChampListe.TEXT:
                    if (String.IsNullOrEmpty(_row.JoinTable))
                    {
                        _slot.SetTypeExpression(false);
                    }
                    else if (_row.FieldName.StartsWith(cCol_Prefix_Date) || _row.FieldName.StartsWith(cCol_Prefix_DateTime) || _row.FieldName.StartsWith(cCol_Prefix_Time))
                    {
                        _slot.SetTypeListe(_row.JoinTable);
                    }
                    else
                    {
                        _slot.SetTypeExpression(true);
                    }
                    break;
                case eSchemaStyleChampListe.INT64: 
                    // For INT64 fields the label gets a localized text and a closing parenthesis
                    // appended.
                    _slot.lbl_name.Content = _slot.lbl_name.Content + " " + m_localisation.GetText(Asy.IdRes, "rplf_tit_804", "VM#611", new string[] { } ) + ")";
                    _slot.SetTypeExpression(false);
                    break;
                case eSchemaStyleChampListe.BOOL:
                    _slot.SetTypeBooleen();
                    break;
                default:
                    _slot.SetTypeExpression(false);
                    break;
            }

            // Charge un filtre ou non
            _slot.Charger(pVal);

            _slot.SelectionChanged += new System.EventHandler(ev_SelectionChanged);
            _slot.RemoveButtonClick += new System.EventHandler(ev_RemoveButtonClick);
            _slot.OpenPickerButtonClick += new GenericLocationEventHandler(ev_OpenPickerButtonClick);

            Boolean _ajouter_slot_logique = pOr;


            // An OR slot joins an existing group only when at least one group exists besides the
            // adder. With a selected slot it is inserted into that slot's group next to it;
            // otherwise it is appended to the last group at Count - 2. If the selected slot has no
            // parent group, null is returned and nothing is added.
            if (_ajouter_slot_logique && (Items.Count > 1))
            {
                ctlSlotLogique _slotlg;
                if (m_SelectedSlot != null)
                {
                    _slotlg = WpfHelper.FindParent<ctlSlotLogique>(m_SelectedSlot);
                    if (_slotlg == null) return null;
                    _slotlg.InsertSlotFiltre(m_SelectedSlot, _slot);
                }
                else
                {
                    _slotlg = (ctlSlotLogique)this.Items.GetItemAt(Items.Count-2);
                    _slotlg.AddSlotFiltre(_slot);
                }
            }
            else
            {
                // Creation d'un logique naif
                ctlSlotLogique _slotlg = new ctlSlotLogique();

                // Any other case opens a new single-slot group, inserted just before the adder.
                _slotlg.lbl_OU.Text = m_localisation.GetText(Asy.IdRes, "rplf_lbl_ou_815", "UI#712", new string[] { } );
                _slotlg.AddSlotFiltre(_slot);
                _slotlg.MoveButtonClick += new GenericBoolEventHandler(ev_MoveButtonClick);
                this.Items.Insert(this.Items.Count - 1, _slotlg);
            }

            if (null != m_SelectedSlot)
            {
                // When a slot was selected, the new slot is selected too.
                _slot.Select();
            }
            return _slot;
        }


        /* Refresh all markers orientation */
        private void UpdateAllSlots()
        {
            ctlSlotFiltre _sfprec = null;
            Boolean _slogic_isOr = false;

            int _slogicnum;
            // Index of the last group, since the adder occupies Count - 1.
            int _fincslogic = this.Items.Count - 2;

            foreach (ctlSlotLogique _slot in this.Items.OfType<ctlSlotLogique>())
            {
                _slogicnum = this.Items.IndexOf(_slot);

                // Ajuster les drapeaux de marquage OU/ET
                _slot.SetPosition((_slogicnum == 0), (_slogicnum == _fincslogic));

                // Ajuster les couleurs des drapeaux de marquage OU/ET
                if(_slot.IsMultiple) _slogic_isOr = false;

                foreach(ctlSlotFiltre _sf in _slot.lst_Slots_filtres.Items)
                {
                    // Efface le drapeau ET/OU
                    _sf.sep_Liste.Visibility = Visibility.Collapsed;

                    //  Affiche le drapeau ET
                    if (_sfprec != null && _slogic_isOr)
                    {
                        // A separator is shown under the previous slot only when both that slot
                        // and the current one have their list enabled. For example, [A(list),
                        // B(list)] shows A's separator, while B's stays collapsed unless a
                        // following list slot turns it on.
                        if (_sf.ListeEstActivee)  _sfprec.sep_Liste.Visibility = Visibility.Visible;
                    }

                    // Valeurs précédentes
                    _sfprec = _sf;
                    _slogic_isOr = _sf.ListeEstActivee;
                }

                if (_slot.IsMultiple) _slogic_isOr = false;
            }

            // More than one item means at least one group exists. In that case the OR button of
            // the adder is offered and the AND label text changes.
            if (this.Items.Count > 1)
            {
                m_AdderSlot.OrButtonIsVisible = true;
                m_AdderSlot.lbl_ajout_ET.Text = m_localisation.GetText(Asy.IdRes, "rpl_list_croix_10042", "VM#644", new string[] { } );
            }
            else
            {
                m_AdderSlot.OrButtonIsVisible = false;
                m_AdderSlot.lbl_ajout_ET.Text = m_localisation.GetText(Asy.IdRes, "rpl_add_croix_10071", "VM#674", new string[] { } );
            }
        }

        /* On récupère le Field Name */
        private ctlSlotFiltre PickerDisplay(Boolean p_or)
        {
            WinPickerChamp _dlgDefChampFiltre = new WinPickerChamp(m_Bag, WinPickerChamp.eContexte.ListeParametrable, WinPickerChamp.eCible.Filtre) ;

            // Gestion de l'windowsowner
            WindowBase _winOwner = m_rrepWindow;
            // Without a known window the field dialog is positioned at (0, 0) and has no owner.
            Point _maPosition = new Point(0d, 0d);

            if (null != _winOwner)
            {
                _maPosition = m_rrepWindow.GetLocation(m_AdderSlot);
            }

            _dlgDefChampFiltre.Positionner(new Point(_maPosition.X, _maPosition.Y));

            if (null != _winOwner) _dlgDefChampFiltre.Owner = _winOwner;


            // Transmettre les données DAO
            _dlgDefChampFiltre.dt_Champ = m_dt_Champ;
            _dlgDefChampFiltre.dt_Champ_Groupe = m_dt_Groupe;
            // The dialog receives the field and group tables and loads itself from them before
            // being shown.
            _dlgDefChampFiltre.Charger();

            Boolean? _res = _dlgDefChampFiltre.ShowDialog();

            // Obtenir le résultat
            if (_res == true)
            {
                // The chosen field starts with empty filter text. The or flag from the adder
                // decides whether it joins a group or starts a new one.
                return this.AddSlotFiltre(_dlgDefChampFiltre.Code_Choisi, "", p_or);
            }

            return null;
        }

        /* Open the value picker matching the field of the slot */
        private void GetPickerPosition(ctlSlotFiltre pSlot, Point pMaPosition)
        {
            String _valeuractuelle = "";
            Boolean _fromFilter = false;
            // Despite its name, this method opens the value picker for the slot's field. Nothing
            // happens if the field is no longer in the table.
            dtListeChampRow _drSource = m_dt_Champ.FindByFieldName(pSlot.FieldName);

            if (_drSource == null) return;

            // Définit l'etat de jointure de la colonne
            eSchemaStyleChampListe _style = eSchemaStyleChampListe.STRING;

            // Same style fallback to STRING as in AddSlotFiltre.
            if (Enum.IsDefined(_style.GetType(), (byte)_drSource.id_Style)) _style = (eSchemaStyleChampListe)(byte)_drSource.id_Style;

            switch (_style)
            {
                // Il s'agit d'une date on invoque le calendrier
                case eSchemaStyleChampListe.DATE:
                case eSchemaStyleChampListe.DATETIME:
                    // Dates and date-times open the calendar. Text styles continue below, and any
                    // other style has no picker.
                    Date_Picker(pSlot, _style);
                    return;
                case eSchemaStyleChampListe.STRING:
                case eSchemaStyleChampListe.TEXT:
                    break;
                // Il s'agit d'un champ Booléen ou d'un autre type
                default:
                    return;
            }

            // Only joined fields have a code list to pick from.
            if (String.IsNullOrEmpty(_drSource.JoinTable)) return;

            if (_drSource.JoinTable == "EXTERNE")
            {
                // Generique
                _valeuractuelle = cGenerique_Debut + _drSource.Typ_Generique + cGenerique_Fin;
            }
            else if (!String.IsNullOrEmpty(_drSource.CodParent))
            {
                // A dependent field needs a value on its parent field. The parent's long name, or
                // its raw code when the parent row is missing, is used in the warnings.
                dtListeChampRow _drParent = m_dt_Champ.FindByFieldName(_drSource.CodParent);
                String _configrefname;
                if (!(_drParent is null))
                {
                    _configrefname = _drParent.LongName;
                }
                else
                {
                    _configrefname = _drSource.CodParent;
                }

                String _erreur_texte;

                foreach (ctlSlotFiltre _sf in this.Items.OfType<ctlSlotLogique>().SelectMany(_slg => _slg.lst_Slots_filtres.Items.OfType<ctlSlotFiltre>()))
                {
                    // Only the first slot found on the parent field decides; the loop stops there,
                    // either with a warning or with the restriction.
                    if (_sf.Filter.FieldName != _drSource.CodParent) continue;

                    // Le champ père a été renseigné ?
                    if (String.IsNullOrEmpty(_sf.Decharger()))
                    {
                        _erreur_texte = m_localisation.GetText(Asy.IdRes, "rplf_inc_813", "VM#583", new string[] { _configrefname });
                        if (null != m_rrepWindow)
                            m_rrepWindow.ReflexAvertissementUtilisateur(_erreur_texte, m_rrepWindow.Title);

                        return;
                    }

                    // Le champ contient un référentiel unique ?
                    if (!_sf.ContainsUniqueValue)
                    {
                        // The parent must hold a single value, because it becomes an equality
                        // restriction on the child list.
                        _erreur_texte = m_localisation.GetText(Asy.IdRes, "rplf_inc_814", "VM#597", new string[] { _configrefname });
                        if (null != m_rrepWindow)
                            m_rrepWindow.ReflexAvertissementUtilisateur(_erreur_texte, m_rrepWindow.Title);

                        return;
                    }

                    // The restriction compares the join parent column with the parent slot's text,
                    // prepared by SqlTools.PrepareString.
                    _valeuractuelle = _drSource.JoinParent + "=" + SqlTools.PrepareString(_sf.Decharger(), true);
                    _fromFilter = true;

                    break;
                }

                // L'objet père n'a pas été récupéré
                if (!_fromFilter)
                {
                    // No slot filters on the parent field at all, so the child list cannot be
                    // restricted and the picker is not opened.
                    _erreur_texte = m_localisation.GetText(Asy.IdRes, "rplf_inc_817", "VM#610", new string[] { _configrefname });
                    if (null != m_rrepWindow)
                        m_rrepWindow.ReflexAvertissementUtilisateur(_erreur_texte, m_rrepWindow.Title);

                    return;
                }
            }

            // An empty restriction means the whole join table is listed.
            Slot_Picker_MainCollDialog(pSlot, pMaPosition, _drSource, _valeuractuelle);
        }

        /* Invoque le sélecteur de date */
        private void Date_Picker(ctlSlotFiltre p_filtre, eSchemaStyleChampListe p_style)
        {
            VSPickerCalendar _dlgCalendrier = new VSPickerCalendar();
            String _texte;
            String _valeuractuelle = p_filtre.Decharger();
            Point _maPosition = new Point(0d, 0d);
            if (m_rrepWindow != null)
            {
                _maPosition = m_rrepWindow.GetLocation(p_filtre);
            }
            System.Drawing.Point _drawpoint = WpfHelper.ConvertToDrawingPoint(_maPosition);
            // The calendar opens just below the slot by adding the slot's height to its window
            // position.
            _dlgCalendrier.Location = new System.Drawing.Point(
                                                                _drawpoint.X, 
                                                                _drawpoint.Y + (int)p_filtre.ActualHeight
																);
            _dlgCalendrier.ShowWeekNumbers = true;
            _dlgCalendrier.ButtonsVisible = false;

            _texte = "";

            // Si une date était déjà saisie
            if (_valeuractuelle.Length == 0)
            {
                // An empty slot opens on today, and so does any text DateTime.Parse cannot read.
                _dlgCalendrier.CurrentDate = DateTime.Today;
            }
            else
            {
                try
                {
                    _dlgCalendrier.CurrentDate = DateTime.Parse(_valeuractuelle);
                }
                catch
                {
                    _dlgCalendrier.CurrentDate = DateTime.Today;
                }
            }

            if (_dlgCalendrier.ShowModal() == System.Windows.Forms.DialogResult.OK)
            {
                // DATE fields get a local date string, and DATETIME fields a local date-and-time
                // string in minutes.
                if (p_style == eSchemaStyleChampListe.DATE)
                {
                    _texte = DateTimeTools.DateToLocalString(_dlgCalendrier.CurrentDate);
                }
                else
                {
                    _texte = DateTimeTools.DateTimeInMinutesToLocalString(_dlgCalendrier.CurrentDate);
                }

                // Quand il s'agit d'un filtre supervisé l'inclusion d'une date
                if (_valeuractuelle.EndsWith(cDate_Operateur_Fin))
                {
                    _texte = _valeuractuelle + _texte;
                }
                p_filtre.Charger(_texte);
            }

            // The calendar is disposed only after the dialog result has been handled.
            _dlgCalendrier.Dispose();
        }


        /* Invoque le sélecteur des codes de la table jointe du champ ; p_filtre_table restreint
         * la table (type générique, valeur du champ parent) */
        private void Slot_Picker_MainCollDialog(ctlSlotFiltre p_filtre, Point p_position, dtListeChampRow p_drSource, String p_filtre_table)
        {
            DataSet _ds_codes;

            try
            {
                // A read failure shows the exception message, titled with the slot's label, and
                // opens no picker.
                _ds_codes = GetDataReffSet(p_drSource.JoinTable, 0, p_filtre_table);
            }
            catch (Exception ex)
            {
                if (null != m_rrepWindow)
                    m_rrepWindow.ReflexErreurUtilisateur(m_localisation.GetText(Asy.IdRes, "_#0833", "Echec de la lecture des données : ") + Environment.NewLine + ex.Message, Convert.ToString(p_filtre.lbl_name.Content));
                return;
            }
            if (_ds_codes.Tables.Count == 0) return;

            // Le sélecteur lit les deux premières colonnes (code, libellé) sous ces noms
            DataTable _dt_codes = _ds_codes.Tables[0];
            // Fewer than two columns gives no code and label pair to show. Otherwise the first two
            // columns are renamed in place to the names the picker reads.
            if (_dt_codes.Columns.Count < 2) return;
            _dt_codes.Columns[0].ColumnName = "Code";
            _dt_codes.Columns[1].ColumnName = "Libelle";

            WinPickerCodeLib _dlgPicker = new WinPickerCodeLib(m_Bag);
            _dlgPicker.ds_ListeCodes = _ds_codes;
            _dlgPicker.DataTableName = p_drSource.JoinTable;
            _dlgPicker.SelectionMultiplePermise = true;

            // Choix par libellé, sauf pour les codes et identifiants
            _dlgPicker.SelectionLibelle = !p_drSource.FieldName.StartsWith("cod") && !p_drSource.FieldName.StartsWith("id") && !p_drSource.IsCubeTableField;

            // The slot's current text is given to the picker so existing choices show, and the
            // picker's expression replaces it on OK.
            _dlgPicker.FilterExpression = p_filtre.Decharger();
            _dlgPicker.Libelle_Liste = Convert.ToString(p_filtre.lbl_name.Content);

            // Fields starting with id or meta_ get an identifier column title; only id fields also
            // treat the code column as an integer.
            if (p_drSource.FieldName.StartsWith("id") || p_drSource.FieldName.StartsWith("meta_"))
            {
                _dlgPicker.Titre_Colonne_Code = m_localisation.GetText(Asy.IdRes, "_#0499", "Identifiant");
            }
            if (p_drSource.FieldName.StartsWith("id"))
            {
                _dlgPicker.Type_Colonne_Code = eVswDataType.Integer;
            }
            _dlgPicker.Charger();

            _dlgPicker.Positionner(p_position);
            // The picker opens at the point received from the caller, owned by the window when one
            // is known.
            if (null != m_rrepWindow) _dlgPicker.Owner = m_rrepWindow;

            if (_dlgPicker.ShowDialog() == true)
            {
                p_filtre.Charger(_dlgPicker.FilterExpression);
            }
        }

        private DataSet GetDataReffSet(String p_tablename, int p_colordervalue, String p_colfilterstring)
        {
            DataSet _resultset = new DataSet();

            // The cache reader fills the new DataSet through the ref parameter. The order value
            // and restriction string are passed through unchanged, and this class always passes 0
            // as the order value.
            m_dlgGestionLireCache.Fill_Liste_CodeLibelle(ref _resultset, p_tablename, p_colordervalue, p_colfilterstring);

            return _resultset;
        }
    }
}
