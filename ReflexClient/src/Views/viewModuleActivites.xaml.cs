/*
 * Connects an activity list to its view model and to the agenda messaging channel. Two handlers
 * run on the UI thread through the dispatcher: one detaches the list and the other reloads it from
 * the view model's event view, adding grouping when rows exist. Double-clicking an activity slot,
 * or pressing the new button, builds an agenda request and sends it through the messenger under
 * the agenda view context. A right-click is passed to the view model. A left-button press on a
 * selected item, followed by a long enough move, starts a move drag that carries the row.
 */
using System;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Threading;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using CalreVo.Wpf;
using System.Windows.Ink;
using ReflexClient.Controles;
using System.Data;

namespace ReflexClient.Views
{
    /// <summary>
    /// Logique d'interaction pour viewModuleActivites.xaml
    /// </summary>
    public partial class viewModuleActivites : viewBase
    {
        #region Vars
        /// <summary>
        /// Supplies the event view, the right-click relay and the drag switch that the handlers
        /// below use, so it must be set before any of them runs.
        /// </summary>
        private VM_ModuleActivites vm;
        #endregion

        #region Constructeur
        public viewModuleActivites() : base()
        {
            this.InitializeComponent();
        }
        #endregion

        #region METHODES PROTEGEES
        #endregion

        #region METHODES PUBLIQUES
        /// <summary>
        /// Only delegates to the base initialisation; nothing specific to this view is set up here.
        /// </summary>
        public override void Initialiser(claBag p_oBag, ClaAppLayer p_oBaseCliente)
        {
            base.Initialiser(p_oBag, p_oBaseCliente);
        }
        #endregion

        #region METHODES PRIVEES
        #endregion
        #region Traitement
        #endregion
        #region Evenements
        private void _btNew_Click(object sender, RoutedEventArgs e)
        {
            // Asks for a blank event form: the table is fixed to events, and -1 takes the place of
            // a record id.
            ReflexClient.Common.AgendaRequestEventArgs arg = new ReflexClient.Common.AgendaRequestEventArgs(ReflexClient.Common.eActionRequest.New, eSchemaTable.EVENEMENT, -1);
            OnRequestView(arg);
        }
        private void Initialiser(object sender, EventArgs e)
        {
            // Invoke runs the block synchronously on the UI thread, so this handler can be raised
            // from another thread and returns only after the list is detached.
            this.Dispatcher.Invoke(() =>
            {
                if (this._List.ItemsSource != null)
                {
                    ICollectionView v = System.Windows.Data.CollectionViewSource.GetDefaultView(this._List.ItemsSource);
                    if (v != null)
                    {
                        // The default view is cached per source collection, so clearing its
                        // grouping keeps an old grouping from coming back if the same collection
                        // is bound again.
                        v.GroupDescriptions.Clear();
                    }

                    this._List.ItemsSource = null;
                }
            });
        }
        private void ChargerListe(object sender, EventArgs e)
        {
            this.Dispatcher.Invoke(() =>
            {
                // The list is bound even when the view is null or empty; grouping is added only
                // when there are rows.
                this._List.ItemsSource = vm.dv_Liste_Evt;
                if (vm.dv_Liste_Evt != null && vm.dv_Liste_Evt.Count > 0)
                {
                    ICollectionView v = System.Windows.Data.CollectionViewSource.GetDefaultView(this._List.ItemsSource);
                    if (v != null && v.CanGroup)
                    {
                        // Clearing first keeps repeated loads from stacking group descriptions on
                        // the cached default view.
                        v.GroupDescriptions.Clear();
                        v.GroupDescriptions.Add(new PropertyGroupDescription(""));
                    }
                }
                // Regenerates the displayed items from the source after the binding and grouping
                // changes.
                this._List.Items.Refresh();
            });
        }
        private void ctlSlotActivite_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            ctlSlotActivite ctl = sender as ctlSlotActivite;
            if (ctl == null)
            {
                return;
            }
            var r = ctl.DataContext as DataRowView;
            if (r == null)
            {
                return;
            }
            var evt = r.Row as dsAgendaEvt3.dtEvenementRow;
            // Fields of a deleted DataRow cannot be read, so such rows are skipped before id_table
            // and id_enreg are used.
            if (evt == null || evt.RowState == DataRowState.Deleted)
            {
                return;
            }
            // Unlike the new button, this takes the table from the row itself, so each row opens
            // the editor for its own kind of record.
            ReflexClient.Common.AgendaRequestEventArgs arg = new ReflexClient.Common.AgendaRequestEventArgs(ReflexClient.Common.eActionRequest.Edit, (eSchemaTable)evt.id_table, evt.id_enreg);
            OnRequestView(arg);
        }
        /// <summary>
        /// Press position in window coordinates; the move handler compares it with the current
        /// mouse position to decide when a drag begins.
        /// </summary>
        Point startPoint;
        private void listBoxA_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            ListViewItem item = sender as ListViewItem;
            if (item != null && item.IsSelected)
            {
                // Recorded only when the pressed item is already selected; otherwise the previous
                // origin stays in place.
                startPoint = e.GetPosition(null);
            }
        }

        // Click action bouton  droit. (Afficher  menu contextuel)
        private void ctlSlotActivite_MouseRightButtonUp(object sender, MouseButtonEventArgs e)
        {
            ctlSlotActivite ctl = sender as ctlSlotActivite;
            if (ctl != null)
            {
                // The view model decides what to show; this handler only passes the clicked slot
                // control.
                vm.Raise_itemActivityRightClicked(ctl);
            }
        }
        // Drag and drop d'une activité
        private void ctlSlotActivite_MouseMove(object sender, MouseEventArgs e)
        {
            // Dragging is allowed only while vm.Mon_Agenda_checked is true.
            if (!vm.Mon_Agenda_checked)
                return;
            if (e.LeftButton != MouseButtonState.Pressed)
                return;
            Point mousePos = e.GetPosition(null);
            Vector diff = startPoint - mousePos;
            // A drag starts once either axis exceeds its system threshold: with a horizontal
            // threshold of 4, moving from X 100 to X 105 gives a difference of 5 and starts a
            // drag, while X 103 does not.
            if (System.Math.Abs(diff.X) > SystemParameters.MinimumHorizontalDragDistance ||
                System.Math.Abs(diff.Y) > SystemParameters.MinimumVerticalDragDistance)
            {
                ContentControl ctl = sender as ContentControl;
                if (ctl != null)
                {
                    // The row view travels in the data object under a custom format name, so a
                    // drop target must ask for that same format to get it back; DoDragDrop returns
                    // only when the drag ends.
                    DataRowView rowView = ctl.DataContext as DataRowView;
                    if (rowView != null)
                    {
                        // Sert  stocker infos d'agregment dans le drag and  drop
                        DataObject dragData = new DataObject("myFormat", rowView);
                        // Initialize the drag & drop operation
                        DragDrop.DoDragDrop(ctl, dragData, DragDropEffects.Move);
                    }
                }
            }
        }

        #endregion
        #region Messenger Sender
        void OnRequestView(ReflexClient.Common.AgendaRequestEventArgs args)
        {
            // Any recipient registered for this message type under the agenda view context
            // receives the request; the view does not handle it itself.
            Messenger.Default.Send(args, ReflexClient.Common.eMessengerContext.AgendaView);
        }
        #endregion
    }
}
