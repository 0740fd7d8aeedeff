/*
 * Runs a modal window that creates or edits one row of the profile dataset's crmp_profil_champ
 * table. Each row links a table, one of that table's fields and a relation type to an
 * authorisation level, which is picked with three radio buttons. Charger must be called first. It
 * stores the dataset, the profile id and the requested action, fills the combo boxes from
 * data_Table, data_Champ and data_Type_Relation, and then either shows an existing row or has
 * claAppProfil add a new one. On OK the choices are checked for uniqueness, written into the row,
 * saved through claAppProfil and accepted. Closing a creation without a true dialog result rolls
 * the pending row back.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.ComponentModel;
using System.Data;

using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.Fenetres
{
    /// <summary>
    /// Logique d'interaction pour WinAdminDetailProfilChamp.xaml
    /// </summary>
    public partial class WinAdminDetailProfilChamp : WindowBase
    {
        #region "Variables"

            /// <summary>
            /// Profile that the edited row belongs to; -1 until Charger sets it.
            /// </summary>
            private int _idProfilCourant;
            /// <summary>
            /// Id of the row being created, returned by reference from New_Profil_Champ;
            /// AnnulerChangement uses it to find the row to roll back.
            /// </summary>
            private int _idProfilChampCourant;
            /// <summary>
            /// Dataset shared with the caller; it is passed by reference to claAppProfil for row
            /// creation and saving.
            /// </summary>
            private dsProfil1 _dsProfil;
            private claAppProfil _oAppProfil;
            /// <summary>
            /// Action requested by the caller; it selects the Charger branch and decides whether
            /// closing rolls back.
            /// </summary>
            private eActionRequest _actionCree;
            private bool _useAutocomplete;
            /// <summary>
            /// Row the dialog edits, either looked up in SelectionnerItem or created in
            /// ChargePourCreation; it is written only once the uniqueness check passes.
            /// </summary>
            private dsProfil1.crmp_profil_champRow _DetailProfilChampCourant;

        #endregion

        #region "Constructeur"

            public WinAdminDetailProfilChamp(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente)
                : base(p_oBag, p_oBaseCliente)
            {
                InitializeComponent();
                // Runs after InitializeComponent because it sets text on the controls created
                // there.
                this.LoadLanguage();

                _useAutocomplete = false;
                _oAppProfil = new claAppProfil(_oBag);
                _idProfilChampCourant = -1;
                _idProfilCourant = -1;
                _dsProfil = null;
            }

        #endregion

        #region "Prise en compte du langage"

            /// <summary>
            /// Sets the window title, labels, radio buttons, separator and button captions from
            /// localized resources under Asy.IdRes.
            /// </summary>
            private void LoadLanguage()
            {
                //Titre de la fenetre
                this.Title = _oLocal.GetText(Asy.IdRes, "ICi1A89_646","ICi1A89_646");

                //champs
                lbl_table.Content = _oLocal.GetText(Asy.IdRes, "ICi1A89_747","ICi1A89_747");
                lbl_champ.Content = _oLocal.GetText(Asy.IdRes, "ICi1A88_64a","ICi1A88_64a");
                lbl_type.Content = _oLocal.GetText(Asy.IdRes, "ICi1A8b_54a","ICi1A8b_54a");

                rad_modif.Content = _oLocal.GetText(Asy.IdRes,"ICi1A8c_32b","ICi1A8c_32b");
                rad_consult.Content = _oLocal.GetText(Asy.IdRes,"ICi1A8a_221","ICi1A8a_221");
                rad_invisible.Content = _oLocal.GetText(Asy.IdRes,"ICi1A88_62a","ICi1A88_62a");

                sep_autorisation.Text = _oLocal.GetText(Asy.IdRes,"ICi1A8c_04c","ICi1A8c_04c");

                //Boutons
                bar_boutons.btn_Cancel.Content = _oLocal.GetText(Asy.IdRes,"ICi1A89_021","ICi1A89_021");
                bar_boutons.btn_OK.Content = _oLocal.GetText(Asy.IdRes,"ICi1A8b_124","ICi1A8b_124");
            }
        #endregion

        #region "Charger"
            /// <summary>
            /// The table combo must be bound before ActiverListeCbxChamp, which reads its
            /// selection; with no table selected yet it returns at once, and the field list is
            /// filled when a table selection later raises the table selection-change handler.
            /// </summary>
            public void Charger(ReflexClient.Common.ActionRequestEventArgs e, dsProfil1 p_dsProfil, int p_idProfilCourant)
            {
                _dsProfil = p_dsProfil;
                _idProfilCourant = p_idProfilCourant;
                _actionCree = e.Action;

                this.ChargerCbxTable();
                this.ActiverListeCbxChamp();
                this.ChargerCbxTypeRelation();

                // Any other action leaves every combo unselected and no current row.
                switch (_actionCree)
                {
	                case eActionRequest.ACTION_REQ_CHANGE:
                         this.SelectionnerItem(e.Id_Selected);
		                break;
	                case eActionRequest.ACTION_REQ_CREATE:
                            this.ChargePourCreation();
		                break;
	                default:
		                break;
                }
            }

            /// <summary>
            /// Selecting the table whose id_table is 1 refills the field list through the
            /// selection-change handler; if no such table exists, nothing is selected. The defaults
            /// are set before New_Profil_Champ adds the row to the dataset and returns the row and
            /// its id by reference.
            /// </summary>
            private void ChargePourCreation()
            {
                cbx_table.SelectedValue = 1;

                rad_modif.IsChecked = true;
                cbx_type.SelectedIndex = 0;
                cbx_champ.SelectedIndex = 0;
                
                _oAppProfil.New_Profil_Champ(ref _dsProfil, ref _DetailProfilChampCourant, _idProfilCourant, ref _idProfilChampCourant);
            }

            /// <summary>
            /// Finds the row by its primary key p_cle; if no row matches, the window closes with a
            /// false result.
            /// </summary>
            private void SelectionnerItem(int p_cle)
            {
                System.Nullable<bool> _wfClose = null;
                _DetailProfilChampCourant = _dsProfil.crmp_profil_champ.FindByid_profil_champ(p_cle);

                if (_DetailProfilChampCourant == null)
                {
                    _wfClose = true;
                }
                else
                {
                    // The table is selected before the field so that the field list is already
                    // filtered to this table when num_champ is looked up in it.
                    cbx_table.SelectedValue = _DetailProfilChampCourant.id_table;

                    this.TrierAutorisation(_DetailProfilChampCourant.habilitation);
                    cbx_champ.SelectedValue = _DetailProfilChampCourant.num_champ;
                    // This matches because cbx_type uses id_type_relation as its value path.
                    cbx_type.SelectedValue = _DetailProfilChampCourant.id_type_relation;

                    _wfClose = false;
                }

                if (_wfClose.Value)
                {
                    // In change mode window_closing does not roll anything back, so this close
                    // leaves the dataset untouched.
                    this.DialogResult = false;
                    this.Close();
                }
            }

            #region "table"
            private void cbx_table_SelectionChanged(object sender, SelectionChangedEventArgs e)
            {
                ActiverListeCbxChamp();
            }

            /// <summary>
            /// Shows only the fields of the selected table. For example, id_table 3 gives the
            /// filter "[id_table] = 3". Each empty selection or failed cast returns early, which
            /// keeps the previous field list.
            /// </summary>
            private void ActiverListeCbxChamp()
            {
                if (cbx_table.SelectedItem == null)
                {
                    return;
                }

                DataRowView _drvTableCourante = cbx_table.SelectedItem as DataRowView;

                if (_drvTableCourante == null)
                {
                    return;
                }

                dsProfil1.data_TableRow _droTableCourante = _drvTableCourante.Row as dsProfil1.data_TableRow;

                if (_droTableCourante == null)
                {
                    return;
                }

                DataView _dvListeChamp;
                _dvListeChamp = new DataView(this._dsProfil.data_Champ);
                _dvListeChamp.RowFilter = "[id_table] = " + _droTableCourante.id_table;
                cbx_champ.DisplayMemberPath = "libelle_champ";
                cbx_champ.ItemsSource = _dvListeChamp;
                cbx_champ.SelectedValuePath = "num_champ";
                // Selecting the first field raises the field selection-change handler, so
                // rad_invisible is updated for it.
                cbx_champ.SelectedIndex = 0;
            }
            #endregion

            #region "Champ"
            private void cbx_champ_SelectionChanged(object sender, SelectionChangedEventArgs e)
            {
                ActiverBoutonInvisible();
            }

            /// <summary>
            /// Enables rad_invisible only when the selected field row has opt_invisible set; a
            /// disabled button is not unchecked here.
            /// </summary>
            private void ActiverBoutonInvisible()
            {
                if (cbx_champ.SelectedItem == null)
                {
                    return;
                }

                DataRowView _drvChampCourant;
                dsProfil1.data_ChampRow _droChampCourant;

                _drvChampCourant = cbx_champ.SelectedItem as DataRowView;

                if (_drvChampCourant == null)
                {
                    return;
                }

                _droChampCourant = _drvChampCourant.Row as dsProfil1.data_ChampRow;

                if (_droChampCourant == null)
                {
                    return;
                }

                if (_droChampCourant.opt_invisible)
                {
                    rad_invisible.IsEnabled = true;
                }
                else
                {
                    rad_invisible.IsEnabled = false;
                }
            }
            #endregion

            #region "Type relation"

            private void ChargerCbxTable()
            {
                cbx_table.ItemsSource = new DataView(this._dsProfil.data_Table);
                cbx_table.SelectedValuePath = "id_table";
                cbx_table.DisplayMemberPath = "lib_table";
            }

            /// <summary>
            /// The value path id_type_relation is what SelectionnerItem and Check_Donnee compare
            /// against.
            /// </summary>
            private void ChargerCbxTypeRelation()
            {
                cbx_type.ItemsSource = new DataView(this._dsProfil.data_Type_Relation);
                cbx_type.SelectedValuePath = "id_type_relation";
                cbx_type.DisplayMemberPath = "libelle";

            }
            #endregion
        #endregion

        #region "Boutons"

            /// <summary>
            /// The window closes with a true result only when validation and saving both succeed;
            /// otherwise it stays open after the error is shown.
            /// </summary>
            private void btn_OK_Click(object sender, RoutedEventArgs e)
            {
                if (Update_profil_champ())
                {
                    this.DialogResult = true;
                    this.Close();
                }
            }
        #endregion

        #region "Controle sur validité des données"
            /// <summary>
            /// Reads the ids from the rows behind the three selected items. A missing selection
            /// makes a cast throw, which is reported and returns false. If
            /// Controle_Unicite_Champ_Profil reports the combination as unique, the values are
            /// copied into the current row and true is returned; otherwise a localized error is
            /// shown and false is returned.
            /// </summary>
            private bool Check_Donnee()
            {
                bool _bRetour = false;
                bool _isAutorisationModifiable;
                int _idTable;
                int _idType;
                int _numeroChamp;
                bool _resultat;
                string _message;
                string _caption;

                try
                {
                    _idTable = ((dsProfil1.data_TableRow)((DataRowView)cbx_table.SelectedItem).Row).id_table;
                    _numeroChamp = ((dsProfil1.data_ChampRow)((DataRowView)cbx_champ.SelectedItem).Row).num_champ;
                    _idType = ((dsProfil1.data_Type_RelationRow)((DataRowView)cbx_type.SelectedItem).Row).id_type_relation;
					_isAutorisationModifiable = true;
                }
                catch (Exception)
                {
                    ReflexErreurUtilisateur("", "");
                    return false;
                }

				if(_isAutorisationModifiable)
				{
					//Vérifier que la clef n'existe pas en base !
					_resultat = _oAppProfil.Controle_Unicite_Champ_Profil(ref _DetailProfilChampCourant, _idTable, _idType, _numeroChamp, _idProfilCourant);

					if (_resultat)
					{
						this.DetailProfilChampCourantUpdate(_idTable, _idType, _numeroChamp);
					}
					else
					{
						_message = _oLocal.GetText(Asy.IdRes,"ICi1A88_229","ICi1A88_229");
						_caption = _oLocal.GetText(Asy.IdRes,"ICi1A89_22b","ICi1A89_22b");
						ReflexErreurUtilisateur(_message,_caption);
					}

					_bRetour = _resultat;
				}

				return _bRetour;
            }

            /// <summary>
            /// Every column is stored as a byte. In the default unchecked context the casts keep
            /// only the low 8 bits, so 300 would be stored as 44.
            /// </summary>
            private void DetailProfilChampCourantUpdate(int p_idTable, int p_idType, int p_numChamp)
            {
                _DetailProfilChampCourant.id_table = (byte)p_idTable; //byte
                _DetailProfilChampCourant.habilitation = TrierAutorisation();
                _DetailProfilChampCourant.num_champ = (byte)p_numChamp; //byte

				_DetailProfilChampCourant.id_type_relation = (byte)p_idType;
                _DetailProfilChampCourant.Initialise();
            }

            /// <summary>
            /// Turns the checked radio button into the byte stored in habilitation; when none is
            /// checked it falls back to consultation.
            /// </summary>
            private byte TrierAutorisation()
            {
                byte rte = 0;

                if (rad_modif.IsChecked == true)
                {
                    rte = (byte)eAutorisationProfilChamp.AutorisationComplete;
                }
                else if ((rad_consult.IsChecked == true))
                {
                    rte = (byte)eAutorisationProfilChamp.AutorisationConsultation;
                }
                else if (rad_invisible.IsChecked == true)
                {
                    rte = (byte)eAutorisationProfilChamp.AutorisationInvisible;
                }
                else
                {
                    rte = (byte)eAutorisationProfilChamp.AutorisationConsultation;
                }
                return rte;
            }

            /// <summary>
            /// Does the reverse of the parameterless overload when an existing row is displayed; a
            /// value that the enum does not define checks the consultation button.
            /// </summary>
            private void TrierAutorisation(byte p_autorisation)
            {
                if (Enum.IsDefined(typeof(eAutorisationProfilChamp), p_autorisation))
                {
                    switch ((eAutorisationProfilChamp)p_autorisation)
                    {
                        case eAutorisationProfilChamp.AutorisationComplete:
                            this.rad_modif.IsChecked = true;
                            break;
                        case eAutorisationProfilChamp.AutorisationConsultation:
                            this.rad_consult.IsChecked = true;
                            break;
                        case eAutorisationProfilChamp.AutorisationInvisible:
                            this.rad_invisible.IsChecked = true;
                            break;
                        default:
                            break;
                    }

                    return;
                }

                rad_consult.IsChecked = true;
            }

        #endregion

            /// <summary>
            /// Rolls back only when the window was opened for creation and its result is not true,
            /// for example after Cancel or the window's close button. Edits made in change mode are
            /// not undone here.
            /// </summary>
            private void window_closing(object sender, CancelEventArgs e)
            {
                System.Nullable<bool> _doAnnuler = null;

                if (this.DialogResult != true && _actionCree == eActionRequest.ACTION_REQ_CREATE)
                {
                    _doAnnuler = true;
                }
                else
                {
                    _doAnnuler = false;
                }

                if (_doAnnuler.Value)
                {
                    AnnulerChangement();
                }
            }
        #region "Déclaration des Méthodes"

            #region "Update_profil_champ"

            
            /// <summary>
            /// Check_Donnee has already written the values into the row before Update_Detail_Profil
            /// saves the dataset. AcceptChanges then marks the rows as unchanged, so a later
            /// RejectChanges has nothing to undo. The method returns true only when the save and
            /// the accept both succeed; each failure shows a message, and a failed save includes
            /// _oAppProfil.ErrorMsg.
            /// </summary>
            private bool Update_profil_champ()
            {
                bool svRetour = false;

                if (!Check_Donnee())
                {
                    return svRetour;
                }

                svRetour = _oAppProfil.Update_Detail_Profil(ref _dsProfil);
   
                if(svRetour == true)
                {
                    try
                    {
                        _dsProfil.AcceptChanges();
                        svRetour = true;
                    }
                    catch (Exception Err)
                    {
                        svRetour = false;
                        string _msgBoxTxt = string.Empty, _msgBoxCaption = string.Empty;
                        // The caption and text differ between creation and modification, and each
                        // text has the exception message appended.
                        if (_actionCree == eActionRequest.ACTION_REQ_CREATE)
                        {
                            _msgBoxCaption = _oLocal.GetText(Asy.IdRes, "ICi1A88_221", "ICi1A88_221");
                            _msgBoxTxt = _oLocal.GetText(Asy.IdRes, "ICi1A8e_323", "ICi1A8e_323") + System.Environment.NewLine + Err.Message;
                        }
                        else
                        {
                            _msgBoxTxt = _oLocal.GetText(Asy.IdRes, "ICi1A89_536", "ICi1A89_536") + System.Environment.NewLine + Err.Message;
                            _msgBoxCaption = _oLocal.GetText(Asy.IdRes, "ICi1A87_329", "ICi1A87_329");
                        }
                        ReflexErreurUtilisateur(_msgBoxTxt,_msgBoxCaption);
                    }
                }
                else
                {
                    String PmMsgText;
                    PmMsgText = _oLocal.GetText(Asy.IdRes, "ICi1A88_229", "ICi1A88_229") + System.Environment.NewLine + _oAppProfil.ErrorMsg;
                    string _msgBoxCaption = _oLocal.GetText(Asy.IdRes, "ICi1A8b_229", "ICi1A8b_229");
                    ReflexErreurUtilisateur(PmMsgText, _msgBoxCaption);
                }

                return svRetour;
            }
            #endregion

            #region "AnnulerChangement"
            /// <summary>
            /// RejectChanges on a row still in the Added state removes it from its table, which
            /// undoes the creation. If no row has _idProfilChampCourant, the resulting exception is
            /// caught and the method returns false.
            /// </summary>
            private bool AnnulerChangement()
            {
                try
                {
                    _dsProfil.crmp_profil_champ.FindByid_profil_champ(_idProfilChampCourant).RejectChanges();
                    this._dsProfil.crmp_profil_champ.Initialise();
                }
                catch (Exception)
                {
                    return false;
                }

                return true;

            }
        #endregion

        #endregion
    }
}
