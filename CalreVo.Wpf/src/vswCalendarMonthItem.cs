/*
 * Shows one calendar event as a bar inside a month-view week slot, covering the days from
 * StartDayDate to EndDayDate, and handles the editing gestures on it. A left press records which
 * edge, if any, was grabbed. Moving with the button held starts a drag and drop that carries the
 * item itself. Drag-over on any month item then resizes the dragged event when an edge was
 * grabbed. Selection shows resize thumbs only on qualifying all-day events. Definir_Couleurs picks
 * the colours from the event type, its state and whether it has ended, and the Delete key removes
 * the event.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.ComponentModel;

using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Input;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Logique d'interaction pour vswCalendarMonthItem.xaml
    /// </summary>
    public partial class vswCalendarMonthItem : vswCalendarObject
    {
        /// <summary>
        /// Taken from the week slot's month view in the constructor. Its IsLocked, IsLoading and
        /// IsReadOnly flags gate every editing handler, and it supplies the colour values and
        /// brushes.
        /// </summary>
        vswCalendar oCalendar;

        /// <summary>
        /// Set only by this item's preview left press and cleared on release. MouseMove starts a
        /// drag only when this flag is set and the button is down, so a press made elsewhere and
        /// carried over this item does not start one.
        /// </summary>
        bool MouseLeftButtonDown = false;

        public vswCalendarMonthWeekSlot oWeekSlot { get; set; }
        public vswCalendarEvent Event { get; set; }

        public int StartDayIndex { get; set; }
        public int EndDayIndex { get; set; }
        public int DisplayRowIndex { get; set; }

        /// <summary>
        /// The edge grabbed at the last left press, from Get_Side_Resizing. None means the gesture
        /// moves the whole event rather than resizing it. Click, GiveFeedback and drag-over read it
        /// on the dragged item.
        /// </summary>
        public eCalendarSide ResizingSide { get; set; }
        /// <summary>
        /// Day under the pointer when the drag started. DragDays is the number of whole days from
        /// the event's start date to that day. For example, an event starting on the 3rd and
        /// grabbed over the 5th gives DragDays = 2.
        /// </summary>
        public DateTime DragDate { get; set; } = DateTime.MinValue;
        public int DragDays { get; set; }

        /// <summary>
        /// Declared with new, so it hides the base event of the same name. Handlers attached
        /// through a vswCalendarObject reference are not called by Raise_TooltipOpenRequest.
        /// </summary>
        public new event EventHandler TooltipOpenRequest;
        protected virtual void Raise_TooltipOpenRequest()
        {
            // Copying the delegate to a local means a handler removed between the null check and
            // the call cannot cause a NullReferenceException.
            EventHandler loc_EventHandler = this.TooltipOpenRequest;

            if (loc_EventHandler == null) return;

            loc_EventHandler(this, new EventArgs());
        }

        public new event EventHandler TooltipCloseRequest;
        protected virtual void Raise_TooltipCloseRequest()
        {
            EventHandler loc_EventHandler = this.TooltipCloseRequest;

            if (loc_EventHandler == null) return;

            loc_EventHandler(this, new EventArgs());
        }

        #region Dependency properties

        // Using a DependencyProperty as the backing store for StartDayDate.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty StartDayDateProperty =
            DependencyProperty.Register("StartDayDate", typeof(DateTime), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(DateTime.MinValue, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnStartDateChanged)));

        /// <summary>
        /// Date only, because SetDates strips the time: the first day this bar covers.
        /// OnSelectionChanged compares it with the event's Display_StartDate.Date to decide whether
        /// the left thumb appears.
        /// </summary>
        [Description("StartDayDate"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public DateTime StartDayDate
        {
            get { return (DateTime)GetValue(StartDayDateProperty); }
            set { SetValue(StartDayDateProperty, value); }
        }

        private static void OnStartDateChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        { }

        // Using a DependencyProperty as the backing store for EndDayDate.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty EndDayDateProperty =
            DependencyProperty.Register("EndDayDate", typeof(DateTime), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(DateTime.MinValue, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnEndDateChanged)));

        /// <summary>
        /// Date only: the last day this bar covers. Equality with the event's Display_EndDate.Date
        /// decides whether the right thumb appears.
        /// </summary>
        [Description("EndDayDate"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public DateTime EndDayDate
        {
            get { return (DateTime)GetValue(EndDayDateProperty); }
            set { SetValue(EndDayDateProperty, value); }
        }

        private static void OnEndDateChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        { }

        // Using a DependencyProperty as the backing store for ItemBackground.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty ItemBackgroundProperty =
            DependencyProperty.Register("ItemBackground", typeof(Brush), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(Brushes.LemonChiffon, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnItemBackgroundChanged)));

        /// <summary>
        /// Keeps its LemonChiffon default until Definir_Couleurs assigns a colour for the event's
        /// type and state.
        /// </summary>
        [Description("ItemBackground"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Brush ItemBackground
        {
            get { return (Brush)GetValue(ItemBackgroundProperty); }
            set { SetValue(ItemBackgroundProperty, value); }
        }

        private static void OnItemBackgroundChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        { }

        // Using a DependencyProperty as the backing store for ItemForeground.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty ItemForegroundProperty =
            DependencyProperty.Register("ItemForeground", typeof(Brush), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(Brushes.White, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnItemForegroundChanged)));

        [Description("ItemForeground"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Brush ItemForeground
        {
            get { return (Brush)GetValue(ItemForegroundProperty); }
            set { SetValue(ItemForegroundProperty, value); }
        }

        private static void OnItemForegroundChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        { }

        // Using a DependencyProperty as the backing store for ChipBackground.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty ChipBackgroundProperty =
            DependencyProperty.Register("ChipBackground", typeof(Brush), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(Brushes.Transparent, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Stays transparent unless Definir_Couleurs finds a BackColorIndex above -1. In that case
        /// the chip border is also made visible.
        /// </summary>
        [Description("ChipBackground"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Brush ChipBackground
        {
            get { return (Brush)GetValue(ChipBackgroundProperty); }
            set { SetValue(ChipBackgroundProperty, value); }
        }

        // Using a DependencyProperty as the backing store for ChipForeground.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty ChipForegroundProperty =
            DependencyProperty.Register("ChipForeground", typeof(Brush), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(Brushes.Transparent, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        [Description("ChipForeground"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Brush ChipForeground
        {
            get { return (Brush)GetValue(ChipForegroundProperty); }
            set { SetValue(ChipForegroundProperty, value); }
        }

        // Using a DependencyProperty as the backing store for RightIcon.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty RightIconProperty =
            DependencyProperty.Register("RightIcon", typeof(eCalendarIcon), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(eCalendarIcon.Inactive, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Defaults to Inactive and is copied by Clone.
        /// </summary>
        [Description("RightIcon"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public eCalendarIcon RightIcon
        {
            get { return (eCalendarIcon)GetValue(RightIconProperty); }
            set { SetValue(RightIconProperty, value); }
        }

        // Using a DependencyProperty as the backing store for IsLeftThumbVisible.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty IsLeftThumbVisibleProperty =
            DependencyProperty.Register("IsLeftThumbVisible", typeof(bool), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnIsLeftThumbVisibleChanged)));

        /// <summary>
        /// Written only by OnSelectionChanged. Get_Side_Resizing returns Left only while this is
        /// true, so a hidden thumb also turns off resizing from that edge.
        /// </summary>
        [Description("IsLeftThumbVisible"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsLeftThumbVisible
        {
            get { return (bool)GetValue(IsLeftThumbVisibleProperty); }
            set { SetValue(IsLeftThumbVisibleProperty, value); }
        }

        private static void OnIsLeftThumbVisibleChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        { }

        // Using a DependencyProperty as the backing store for IsRightThumbVisible.  This enables animation, styling, binding, etc...
        public static readonly DependencyProperty IsRightThumbVisibleProperty =
            DependencyProperty.Register("IsRightThumbVisible", typeof(bool), typeof(vswCalendarMonthItem),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, new PropertyChangedCallback(OnIsRightThumbVisibleChanged)));

        [Description("IsRightThumbVisible"), Category("Controle"), Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsRightThumbVisible
        {
            get { return (bool)GetValue(IsRightThumbVisibleProperty); }
            set { SetValue(IsRightThumbVisibleProperty, value); }
        }

        private static void OnIsRightThumbVisibleChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        { }

        #endregion

        /// <summary>
        /// The week slot must not be null, and its month view must have its Calendar set, because
        /// both are read at once. InitializeComponent runs first so that the named parts used by
        /// Clone and Definir_Couleurs exist.
        /// </summary>
        public vswCalendarMonthItem(vswCalendarMonthWeekSlot p_WeekSlot) : base()
        {
            InitializeComponent();

            oCalendar = p_WeekSlot.oMonthView.Calendar;
            oWeekSlot = p_WeekSlot;
        }

        /// <summary>
        /// Delete is ignored while the calendar is locked, loading or read-only. It is also ignored
        /// when the event lacks delete rights or its id is in ListEventsEditing. The key is marked
        /// handled only when a removal happens, so other keys keep routing.
        /// </summary>
        private void ev_MonthItem_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (oCalendar.IsLocked || oCalendar.IsLoading || oCalendar.IsReadOnly) return;

            if (e.Key == Key.Delete)
            {
                vswCalendarMonthItem loc_This = sender as vswCalendarMonthItem;

                if (loc_This == null) return;

                // Event must already be assigned here. A null Event throws rather than being
                // skipped.
                if (!loc_This.Event.Rights.CanUserDelete || oCalendar.ListEventsEditing.Contains(loc_This.Event.id_Event)) return;

                loc_This.Event.Remove();

                e.Handled = true;
            }
        }
        
        /// <summary>
        /// Handled in the preview phase so the grabbed edge is known before child elements or the
        /// Click handler see the press. The position is measured relative to this item.
        /// </summary>
        public void ev_MonthItem_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            MouseLeftButtonDown = true;

            this.ResizingSide = Get_Side_Resizing(e.GetPosition(this));
        }

        public void ev_MonthItem_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            MouseLeftButtonDown = false;

            // Taking keyboard focus on release lets ev_MonthItem_PreviewKeyDown receive the Delete
            // key for this item.
            this.Focus();
        }

        /// <summary>
        /// A click on a resize edge does not open the tooltip. ResizingSide comes from the press
        /// that began this click.
        /// </summary>
        private void ev_MonthItem_Click(object sender, vswClickEventArgs e)
        {
            if (this.ResizingSide == eCalendarSide.None) { this.Raise_TooltipOpenRequest(); } 
        }

        /// <summary>
        /// While the button is held, this starts a move or resize drag. Otherwise it only sets the
        /// cursor. The same lock, rights and editing checks as Delete apply, so a blocked item
        /// shows no special cursor.
        /// </summary>
        public void ev_MonthItem_MouseMove(object sender, MouseEventArgs e)
        {
            if (oCalendar.IsLocked || oCalendar.IsLoading || oCalendar.IsReadOnly) return;

            vswCalendarMonthItem loc_This = sender as vswCalendarMonthItem;

            if (loc_This == null) return;

            if (!loc_This.Event.Rights.CanUserModifyDates || oCalendar.ListEventsEditing.Contains(loc_This.Event.id_Event)) return;

            if (e.LeftButton == MouseButtonState.Pressed && MouseLeftButtonDown == true)
            {
                // The X position is taken in week-slot coordinates because GetDateAtPosition maps
                // a horizontal offset within the slot to a day.
                loc_This.DragDate = oWeekSlot.GetDateAtPosition(e.GetPosition(oWeekSlot).X);

                loc_This.DragDays = (loc_This.DragDate - loc_This.Event.StartDate.Date).Days;

                // The format key must match the one tested in ev_MonthItem_DragEnter_or_DragOver.
                // The payload is this control itself, so the drop side can read its Event,
                // ResizingSide and DragDays.
                DataObject data = new DataObject("vswCalendarMonthItemDragMove", loc_This);

                // DragDrop.DoDragDrop blocks until the drop or the cancel. Start_Move_Operation
                // and Complete_Move_Operation therefore bracket the whole drag, including every
                // ResizeAtDay call made during drag-over.
                loc_This.Event.Start_Move_Operation();

                DragDrop.DoDragDrop(loc_This, data, DragDropEffects.Move);

                loc_This.Event.Complete_Move_Operation();
            }
            else
            {
                // The resize cursor appears only over a thumb of a selected item. Elsewhere the
                // hand cursor signals that the bar can be moved.
                if (loc_This.IsSelected && loc_This.Get_Side_Resizing(e.GetPosition(this)) != eCalendarSide.None)
                {
                    Mouse.SetCursor(Cursors.SizeWE);
                }
                else
                {
                    Mouse.SetCursor(Cursors.Hand);
                }
            }
        }

        /// <summary>
        /// During a move-effect drag, a resize drag (or an unknown sender) gets the SizeWE cursor
        /// and a plain move keeps the system cursors. Every other effect uses the system cursors.
        /// Marking the event handled ends this feedback step.
        /// </summary>
        public void ev_MonthItem_GiveFeedback(object sender, GiveFeedbackEventArgs e)
        {
            switch (e.Effects)
            {
                case DragDropEffects.Move:

                    vswCalendarMonthItem loc_This = sender as vswCalendarMonthItem;

                    if (loc_This == null || loc_This.ResizingSide != eCalendarSide.None)
                    {
                        Mouse.SetCursor(Cursors.SizeWE);
                    }
                    else
                    {
                        e.UseDefaultCursors = true;

                    }

                    break;
                default:
                    e.UseDefaultCursors = true;
                    break;
            }

            e.Handled = true;
        }

        /// <summary>
        /// Acts only on drags started by a month item with a grabbed edge. Whole-item moves pass
        /// through untouched here. On each enter and over, the date under the pointer in this
        /// item's week slot is used to resize the dragged item's event, not this item's event.
        /// </summary>
        private void ev_MonthItem_DragEnter_or_DragOver(object sender, DragEventArgs e)
        {
            if (!e.Data.GetDataPresent("vswCalendarMonthItemDragMove"))
                return;

            // The direct cast assumes the payload under this key is always a vswCalendarMonthItem,
            // as ev_MonthItem_MouseMove puts it.
            vswCalendarMonthItem loc_DataItem = (vswCalendarMonthItem)e.Data.GetData("vswCalendarMonthItemDragMove");

            if (loc_DataItem == null || loc_DataItem.ResizingSide == eCalendarSide.None)
                return;

            // Because this uses the hovered item's own week slot, dragging an edge across bars in
            // other weeks still resolves to a day in the week being hovered.
            DateTime loc_Date_courante = oWeekSlot.GetDateAtPosition(e.GetPosition(oWeekSlot).X);

            loc_DataItem.Event.ResizeAtDay(loc_Date_courante, loc_DataItem.ResizingSide);

            e.Handled = true;
        }

        /// <summary>
        /// The copy shares the same Event and week slot and takes the texts, brushes, border
        /// thickness, margin and icon. Dates, indices, selection, thumb flags and drag state are
        /// not copied, so the caller must set them, for example through SetDates.
        /// </summary>
        public vswCalendarMonthItem Clone()
        {
            vswCalendarMonthItem loc_NewItem = new vswCalendarMonthItem(this.oWeekSlot)
            {
                Event = this.Event,
                txt_Chip = { Text = this.txt_Chip.Text },
                txt_Title = { Text = this.txt_Title.Text },
                ItemBackground = this.ItemBackground,
                ItemForeground = this.ItemForeground,
                border_item = { BorderThickness = this.border_item.BorderThickness },
                Margin = this.Margin,
                ChipBackground = this.ChipBackground,
                ChipForeground = this.ChipForeground,
                RightIcon = this.RightIcon
            };

            return loc_NewItem;
        }

        /// <summary>
        /// The times are stripped so that the equality tests against Display_StartDate.Date and
        /// Display_EndDate.Date in OnSelectionChanged can match.
        /// </summary>
        public void SetDates(DateTime p_StartDate, DateTime p_EndDate)
        {
            this.StartDayDate = p_StartDate.Date;
            this.EndDayDate = p_EndDate.Date;
        }

        /// <summary>
        /// Sets the chip and item colours from the event. A BackColorIndex of -1 or less hides the
        /// chip. Tasks and announcements keep the week slot's background and differ only in text
        /// colour. Absences and appointments get a filled background. A faded variant is used for
        /// completed tasks, and for other events whose end has passed or, for appointments, that
        /// were cancelled.
        /// </summary>
        public void Definir_Couleurs()
        {
            if (this.Event.BackColorIndex > -1)
            {
                ChipBackground = oCalendar.GetBackColorBrush(this.Event.BackColorIndex);
                ChipForeground = oCalendar.GetForeColorBrush(this.Event.ForeColorIndex);
                this.border_Chip.Visibility = Visibility.Visible;
            }
            else
            {
                this.border_Chip.Visibility = Visibility.Collapsed;
            }

            switch (this.Event.EventType)
            {
                case eCalendarEventType.Task:

                    if (this.Event.IsCompleted)
                    {
                        this.ItemBackground = this.oWeekSlot.Background;
                        this.ItemForeground = new SolidColorBrush(oCalendar.TaskFadedColor);
                    }
                    else
                    {
                        this.ItemBackground = this.oWeekSlot.Background;
                        this.ItemForeground = new SolidColorBrush(oCalendar.TaskColor);
                    }
                    break;
                case eCalendarEventType.Absence:

                    // Compared with local DateTime.Now, so an event ending exactly now still
                    // counts as current. The colour does not change on its own as time passes; it
                    // updates only when this method runs again.
                    if (this.Event.EndDate < DateTime.Now)
                    {
                        this.ItemBackground = new SolidColorBrush(oCalendar.AbsenceFadedColor);
                        this.ItemForeground = Brushes.DarkGray;
                    }
                    else
                    {
                        this.ItemBackground = new SolidColorBrush(oCalendar.AbsenceColor);
                        this.ItemForeground = Brushes.White;
                    }
                    break;
                case eCalendarEventType.Announcement:

                    if (this.Event.EndDate < DateTime.Now)
                    {
                        this.ItemBackground = this.oWeekSlot.Background;
                        this.ItemForeground = Brushes.LightGray;
                    }
                    else
                    {
                        this.ItemBackground = this.oWeekSlot.Background;
                        this.ItemForeground = Brushes.DarkGray;
                    }
                    break;
                default:

                    // This default branch covers every event type other than Task, Absence and
                    // Announcement. A recurrent event uses the recurrent colours, otherwise the
                    // ordinary appointment colours.
                    if (this.Event.isRecurrent)
                    {
                        if (this.Event.EndDate < DateTime.Now || this.Event.IsCanceled)
                        {
                            this.ItemBackground = new SolidColorBrush(oCalendar.RecurrentAppointmentFadedColor);
                            this.ItemForeground = Brushes.DarkGray;
                        }
                        else
                        {
                            this.ItemBackground = new SolidColorBrush(oCalendar.RecurrentAppointmentColor);
                            this.ItemForeground = Brushes.White;
                        }
                    }
                    else
                    {
                        if (this.Event.EndDate < DateTime.Now || this.Event.IsCanceled)
                        {
                            this.ItemBackground = new SolidColorBrush(oCalendar.AppointmentFadedColor);
                            this.ItemForeground = Brushes.DarkGray;
                        }
                        else
                        {
                            this.ItemBackground = new SolidColorBrush(oCalendar.AppointmentColor);
                            this.ItemForeground = Brushes.White;
                        }
                    }

                    break;
            }

            // The border follows the text colour. OnSelectionChanged replaces it with black while
            // the item is selected.
            this.BorderBrush = this.ItemForeground;
        }

        /// <summary>
        /// Thumbs appear only when the calendar is editable and the event is all-day, longer than
        /// one day, date-modifiable and not in ListEventsEditing. They also appear only on the bar
        /// holding the event's display start or end. For example, an event displayed over two weeks
        /// gets its left thumb on the first bar and its right thumb on the second.
        /// </summary>
        internal override void OnSelectionChanged()
        {
            if (IsSelected)
            {
                if (oCalendar.IsLocked || oCalendar.IsLoading || oCalendar.IsReadOnly || !this.Event.isAllDay || this.Event.isOneDay || !this.Event.Rights.CanUserModifyDates || oCalendar.ListEventsEditing.Contains(this.Event.id_Event))
                {
                    this.IsLeftThumbVisible = false;
                    this.IsRightThumbVisible = false;
                }
                else
                {
                    this.IsLeftThumbVisible = (this.StartDayDate == this.Event.Display_StartDate.Date);
                    this.IsRightThumbVisible = (this.EndDayDate == this.Event.Display_EndDate.Date);
                }

                this.BorderBrush = Brushes.Black;
                this.border_item.BorderThickness = new Thickness(2);

            }
            else
            {
                this.IsLeftThumbVisible = false;
                this.IsRightThumbVisible = false;

                // Deselecting reruns Definir_Couleurs, which also puts BorderBrush back from black
                // to the item's text colour.
                this.Definir_Couleurs();

                this.border_item.BorderThickness = new Thickness(1);
            }
        }

        /// <summary>
        /// Raw hit test with a RESIZING_THUMB_WIDTH zone at each edge. For ActualWidth 100, X below
        /// 16 gives Left, X above 84 gives Right, and 16 to 84 gives None. On bars narrower than 32
        /// the zones overlap, and Left wins because it is tested first.
        /// </summary>
        private eCalendarSide Get_ResizingSide(Point p_point)
        {
            if (p_point.X < vswCalendarMonthItem.RESIZING_THUMB_WIDTH)
                return eCalendarSide.Left;

            if (p_point.X > (this.ActualWidth - vswCalendarMonthItem.RESIZING_THUMB_WIDTH))
                return eCalendarSide.Right;

            return eCalendarSide.None;
        }

        #region Public function

        /// <summary>
        /// Filters the raw hit test by thumb visibility. An unselected or ineligible item, whose
        /// thumbs are hidden, gets None and is treated as a move.
        /// </summary>
        public eCalendarSide Get_Side_Resizing(Point p_point)
        {
            eCalendarSide loc_SideResizing = this.Get_ResizingSide(p_point);

            switch (loc_SideResizing)
            {
                case eCalendarSide.Left:

                    if (IsLeftThumbVisible)
                        return eCalendarSide.Left;

                    break;

                case eCalendarSide.Right:

                    if (IsRightThumbVisible)
                        return eCalendarSide.Right;
                    break;
            }

            return eCalendarSide.None;
        }

        #endregion

        /// <summary>
        /// Width of each edge hit zone in WPF device-independent units, measured from the item's
        /// own left and right edges.
        /// </summary>
        private const double RESIZING_THUMB_WIDTH = 16;
    }
}
