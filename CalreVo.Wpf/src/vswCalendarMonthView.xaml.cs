/*
 * Shows a scrollable grid of week slots for a month-style calendar and keeps day and event
 * selection in step across them. A calendar must be attached with SetCalendar first: Charger and
 * Refresh do nothing while none is attached. Navigation calls go through Charger, which rebuilds
 * the week slots in stack_Weeks from a week start. Remonte_Semaine scrolls one week at a time by
 * dropping a slot at one end and adding one at the other. Clicks from child days and items come
 * back through the ev_ handlers, which update mSelectedDatesSet and Id_SelectedEvent and pass the
 * events on to this control's subscribers. After each rebuild or scroll, HighlighCurrentMonthText
 * recomputes the month title and the dates that the paging methods use.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

using CalreVo.Kernel;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Logique d'interaction pour vswCalendarMonthView.xaml
    /// </summary>
    public partial class vswCalendarMonthView : UserControl
    {
        #region private fields
        /// <summary>
        /// Attached calendar that supplies the events, the first day of the week, the culture and
        /// the colours; it stays null until SetCalendar is called.
        /// </summary>
        private vswCalendar objet_Calendar;
        /// <summary>
        /// First day of the month that holds the last day of the first displayed week; set by
        /// HighlighCurrentMonthText and used as the base for Go_ToNextPage.
        /// </summary>
        private DateTime mYearBeginDate;
        /// <summary>
        /// Base month for Go_ToPreviousPage: the same as mYearBeginDate when one month names the
        /// view, otherwise the first day of the last displayed week's month.
        /// </summary>
        private DateTime pCurrentMonthDate;
        /// <summary>
        /// Backing field of CurrentMonthDate, rewritten after every rebuild or scroll.
        /// </summary>
        private DateTime mCurrentMonthDate;
        /// <summary>
        /// Set once the column headers are built, so f_Initialiser_Controle runs only on the first
        /// Charger call.
        /// </summary>
        private bool mResourcesLoaded = false;

        /// <summary>
        /// Only read when the column headers are built, so changing it after the first load leaves
        /// the headers as they are.
        /// </summary>
        private bool mWorkWeekMode = false;
        #endregion

        #region public constructors / destructors
        public vswCalendarMonthView() : base()
        {
            // The XAML must load first, because stack_Weeks and stack_ColumnHeaders come from it.
            this.InitializeComponent();

            this.mWorkWeekMode = false;
            // These overwrite the zero defaults in the dependency property metadata, so a new view
            // starts with 24-pixel headers and a five-week, seven-day grid.
            this.ColumnHeaderHeight = 24;
            this.RowHeaderWidth = 24;
            this.NbWeeks = 5;
            this.NbDays = 7;

            // Created before any selection handler can run; SelectedDates returns this same set,
            // so callers see later changes.
            this.mSelectedDatesSet = new SortedSet<DateTime>();

            // Zero stands for no selected event, here and in UnselectAllItems.
            this.Id_SelectedEvent = 0;

            // Only records the month; nothing is shown until a calendar is attached and a
            // navigation method calls Charger.
            this.CurrentMonthDate =
                CalreVo.Kernel.DateTimeTools.GetFirstDayOfMonth(DateTime.Today);
        }
        #endregion

        #region public properties


        /// <summary>
        /// Read-only here; the calendar can only be changed through SetCalendar, which also hooks
        /// its Dirty event.
        /// </summary>
        public CalreVo.Wpf.vswCalendar Calendar
        {
            get { return this.objet_Calendar; }
        }

        public bool WorkWeekMode
        {
            get { return this.mWorkWeekMode; }
            set { this.mWorkWeekMode = value; }
        }

        /// <summary>
        /// Returns the live set itself, so a caller that edits it changes the view's selection
        /// without updating what the days show.
        /// </summary>
        public SortedSet<DateTime> SelectedDates
        {
            get { return this.mSelectedDatesSet; }
        }
    
        /// <summary>
        /// Because the set is sorted, First and Last are the earliest and latest selected dates,
        /// even when the selection has gaps from Ctrl-clicks.
        /// </summary>
        public Tuple<DateTime, DateTime> SelectedDatesRange
        {
            get
            {
                if (this.SelectedDates.Count > 0)
                {
                    return new Tuple<DateTime, DateTime>(this.SelectedDates.First(), this.SelectedDates.Last());
                }
                else
                {
                    // An empty selection gives DateTime.MinValue for both ends;
                    // ev_MonthDay_SelectedChanged treats that value as no anchor for a Shift
                    // range.
                    return new Tuple<DateTime, DateTime>(DateTime.MinValue, DateTime.MinValue);
                }
            }
        }

        private int mId_SelectedEvent;
        /// <summary>
        /// Set by Select_1_Event and reset to 0 by UnselectAllItems.
        /// </summary>
        public int Id_SelectedEvent
        {
            get
            {
                return this.mId_SelectedEvent;
            }
            set
            {
                this.mId_SelectedEvent = value;
            }
        }


        /// <summary>
        /// First day of the month that holds the last day of the first displayed week; set again by
        /// HighlighCurrentMonthText after each rebuild or scroll.
        /// </summary>
        public System.DateTime CurrentMonthDate
        {
            get { return this.mCurrentMonthDate; }
            set { this.mCurrentMonthDate = value; }
        }

        [Description("ViewStartDate")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public System.DateTime ViewStartDate
        {
            get { return (System.DateTime)GetValue(ViewStartDateProperty); }
            set { SetValue(ViewStartDateProperty, value); }
        }
        /// <summary>
        /// A dependency property, so bindings see every scroll; Charger and Remonte_Semaine always
        /// set it to the first day of the top week slot.
        /// </summary>
        public static readonly DependencyProperty ViewStartDateProperty =
            DependencyProperty.Register("ViewStartDate", typeof(System.DateTime), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(DateTime.Today, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        [Description("RowHeaderWidth")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int RowHeaderWidth
        {
            get { return (int)GetValue(RowHeaderWidthProperty); }
            set { SetValue(RowHeaderWidthProperty, value); }
        }
        public static readonly DependencyProperty RowHeaderWidthProperty =
            DependencyProperty.Register("RowHeaderWidth", typeof(int), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));


        [Description("ColumnHeaderHeight")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int ColumnHeaderHeight
        {
            get { return (int)GetValue(ColumnHeaderHeightProperty); }
            set { SetValue(ColumnHeaderHeightProperty, value); }
        }
        public static readonly DependencyProperty ColumnHeaderHeightProperty =
            DependencyProperty.Register("ColumnHeaderHeight", typeof(int), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Remonte_Semaine and Go_ToDate expect stack_Weeks to hold exactly this many slots;
        /// changing it after a load without calling Charger again breaks that.
        /// </summary>
        [Description("NbWeeks")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int NbWeeks
        {
            get { return (int)GetValue(NbWeeksProperty); }
            set { SetValue(NbWeeksProperty, value); }
        }
        public static readonly DependencyProperty NbWeeksProperty =
            DependencyProperty.Register("NbWeeks", typeof(int), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Day column count
        /// </summary>
        [Description("NbDays")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public int NbDays
        {
            get { return (int)GetValue(NbDaysProperty); }
            set { SetValue(NbDaysProperty, value); }
        }
        public static readonly DependencyProperty NbDaysProperty =
            DependencyProperty.Register("NbDays", typeof(int), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// Holds one month name, or two names joined by " - " when the view spans two months;
        /// written only by HighlighCurrentMonthText.
        /// </summary>
        [Description("CurrentMonthText")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string CurrentMonthText
        {
            get { return (string)GetValue(CurrentMonthTextProperty); }
            set { SetValue(CurrentMonthTextProperty, value); }
        }
        public static readonly DependencyProperty CurrentMonthTextProperty =
            DependencyProperty.Register("CurrentMonthText", typeof(string), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        /// <summary>
        /// SetCalendar replaces this default and the two brushes below with brushes built from the
        /// calendar's colours.
        /// </summary>
        [Description("DateSelectionBackground")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public System.Windows.Media.Brush DateSelectionBackground
        {
            get { return (System.Windows.Media.Brush)GetValue(DateSelectionBackgroundProperty); }
            set { SetValue(DateSelectionBackgroundProperty, value); }
        }
        public static readonly DependencyProperty DateSelectionBackgroundProperty =
            DependencyProperty.Register("DateSelectionBackground", typeof(System.Windows.Media.Brush), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(Brushes.LightGray, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        [Description("NoWorkingDateBackground")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public System.Windows.Media.Brush NoWorkingDateBackground
        {
            get { return (System.Windows.Media.Brush)GetValue(NoWorkingDateBackgroundProperty); }
            set { SetValue(NoWorkingDateBackgroundProperty, value); }
        }
        public static readonly DependencyProperty NoWorkingDateBackgroundProperty =
            DependencyProperty.Register("NoWorkingDateBackground", typeof(System.Windows.Media.Brush), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(Brushes.LightGray, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        [Description("TodayBackground")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public System.Windows.Media.Brush TodayBackground
        {
            get { return (System.Windows.Media.Brush)GetValue(TodayBackgroundProperty); }
            set { SetValue(TodayBackgroundProperty, value); }
        }
        public static readonly DependencyProperty TodayBackgroundProperty =
            DependencyProperty.Register("TodayBackground", typeof(System.Windows.Media.Brush), typeof(vswCalendarMonthView),
                new FrameworkPropertyMetadata(Brushes.Blue, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        #endregion

        #region public events / delegates
        /// <summary>
        /// Triggered when the add button of a day is clicked
        /// </summary>
        public event EventHandler AddButtonClick;
        /// <summary>
        /// Each raiser copies the delegate into a local before testing it, so an unsubscribe
        /// between the null test and the call cannot leave a null delegate to invoke.
        /// </summary>
        internal virtual void Surr_AddButtonClick(object sender)
        {
            EventHandler handler = this.AddButtonClick;
            if (handler == null)
            {
                return;
            }
            handler(sender, new EventArgs());
            return;
        }

        /******************************************************************************/
        /// <summary>
        /// Triggered when the user double-clicks an event
        /// </summary>
        public event EventHandler EventDoubleClick;
        internal virtual void Surr_EventDoubleClick(object sender)
        {
            EventHandler handler = this.EventDoubleClick;

            if (handler == null)
            {
                return;
            }
            handler(sender, new EventArgs());
            return;
        }

        /******************************************************************************/
        public event EventHandler TooltipOpenRequest;
        /// <summary>
        /// The sender passed in is the child item that asked, not this view, so handlers can tell
        /// which entry the tooltip is for.
        /// </summary>
        protected virtual void Raise_TooltipOpenRequest(object sender)
        {
            EventHandler handler = this.TooltipOpenRequest;

            if (handler == null)
            {
                return;
            }
            handler(sender, new EventArgs());
            return;
        }

        /******************************************************************************/
        public event EventHandler MonthItem_Click;
        protected virtual void Raise_MonthItem_Click(object sender)
        {
            EventHandler handler = this.MonthItem_Click;

            if (handler == null)
            {
                return;
            }
            handler(sender, new EventArgs());
            return;
        }

        /******************************************************************************/
        public event EventHandler TooltipCloseRequest;
        /// <summary>
        /// Unlike the other raisers, this one passes the view itself as sender, because a close
        /// request has no particular item.
        /// </summary>
        protected virtual void Raise_TooltipCloseRequest()

        {
            EventHandler handler = this.TooltipCloseRequest;

            if (handler == null)
            {
                return;
            }
            handler(this, new EventArgs());
            return;
        }

        /******************************************************************************/

        /// <summary>
        /// Triggered when a day with no selected item is double clicked
        /// </summary>
        public event EventHandler DayDoubleClick;
        internal virtual void Surr_DayDoubleClick(object sender)
        {
            EventHandler handler = this.DayDoubleClick;

            if (handler == null)
            {
                return;
            }
            handler(sender, new EventArgs());
            return;
        }

        /******************************************************************************/
        public event DragEventHandler DayDrop;
        /// <summary>
        /// Passes the original DragEventArgs on unchanged, so handlers can read the dropped data
        /// and set the drop effects.
        /// </summary>
        internal virtual void Sur_DayDrop(object sender, DragEventArgs e)
        {
            DragEventHandler handler = this.DayDrop;
            if (handler == null)
            {
                return;
            }
            handler(sender, e);
            return;
        }
        /// <summary>
        /// The add button of a day was clicked: asks for a new entry on that day.
        /// </summary>
        internal void Btn_Plus_Clicked(object sender)
        {
            // Walks up from the clicked element to its enclosing day control, so AddButtonClick
            // handlers get the day rather than the button.
            this.Surr_AddButtonClick(WpfHelper.FindParent<vswCalendarMonthDay>(sender as DependencyObject));
        }
        #endregion

        #region public private event handler
        /// <summary>
        /// Scroll the view by one week when the user turns the mouse wheel
        /// </summary>
        private void MouseWheelEvent(object p_sender, System.Windows.Input.MouseWheelEventArgs e)
        {
            // An open tooltip belongs to an item that may scroll out of view, so it is closed
            // first.
            this.Raise_TooltipCloseRequest();

            // A negative Delta, with the wheel turned toward the user, adds a week at the bottom;
            // a positive one adds a week at the top.
            this.Remonte_Semaine(e.Delta < 0);
        }

        /// <summary>
        /// Catch the MonthDay_SelectedChanged event in the inner MonthLines
        /// </summary>
        public void ev_MonthDay_SelectedChanged(object sender, CalreVo.Wpf.vswClickEventArgs e)
        {
            // Only day controls are handled; any other sender is ignored.
            vswCalendarMonthDay caller = sender as vswCalendarMonthDay;

            if (caller == null)
            {
                return;
            }

            // Day selection and event selection are exclusive, so choosing a day drops the
            // selected event.
            this.UnselectAllItems();

            this.Raise_TooltipCloseRequest();

            // The anchor for a Shift range is read before any branch clears the set; after
            // UnselectAllDays the set is empty and the earliest date would be lost.
            DateTime firstDate = DateTime.MinValue;
            if ((this.SelectedDatesRange.Item1 > DateTime.MinValue))
            {
                firstDate = this.SelectedDatesRange.Item1;
            }

            // With Ctrl, the day's own IsSelected state decides whether its date joins the set or
            // leaves it, and the rest of the selection is kept.
            if (e.Control)
            {
                // Adding a date that is already present has no effect, because it is a set.
                if (caller.IsSelected)
                {
                    this.SelectedDates.Add(caller.DayDate);
                }
                else if (this.SelectedDates.Contains(caller.DayDate))
                {
                    this.SelectedDates.Remove(caller.DayDate);
                }
            }
            else if (e.Shift && firstDate > DateTime.MinValue)
            {
                // Shift with an anchor replaces the whole selection with the inclusive range from
                // the earliest selected date to the clicked day.
                this.UnselectAllDays();

                DateTime d1;
                DateTime d2;

                // Orders the two ends so the loop always runs forward; for example, an anchor on
                // day 10 and a click on day 7 select days 7, 8, 9 and 10.
                if ((caller.DayDate >= firstDate))
                {
                    d1 = firstDate;
                    d2 = caller.DayDate;
                }
                else
                {
                    d1 = caller.DayDate;
                    d2 = firstDate;
                }

                // Select_1_Day only adds a date that some week slot shows, so a range running past
                // the displayed weeks keeps just its visible days.
                for (DateTime d = d1; d <= d2; d = d.AddDays(1.0))
                {
                    this.Select_1_Day(d);
                }
            }
            else
            {
                // A plain click, or Shift with nothing selected yet, leaves exactly the clicked
                // day selected.
                this.UnselectAllDays();

                this.Select_1_Day(caller.DayDate);
            }

            // The add button follows the latest selected date; after Ctrl removes the last date,
            // this is DateTime.MinValue.
            this.Show_AddButton(this.SelectedDatesRange.Item2);

            // The context menu opens after the selection is updated, so it acts on the new
            // selection.
            if (e.RightClick)
            {
                caller.Afficher_Context_Menu();
            }
        }

        /// <summary>
        /// Catch the MonthItem_Click event in the inner MonthLines
        /// </summary>
        public void ev_MonthItem_SelectedChanged(object sender, vswClickEventArgs e)
        {
            vswCalendarMonthItem caller = sender as vswCalendarMonthItem;

            if (caller == null)
            {
                return;
            }

            // Selecting an event clears the day selection and its dates, the reverse of
            // ev_MonthDay_SelectedChanged.
            this.UnselectAllDays();
            this.Select_1_Event(caller.Event.id_Event);
        }

        /// <summary>
        /// Catch the MonthLine_EventClick event in the inner MonthLines 
        /// </summary>
        public void ev_MonthItem_Click(object sender, EventArgs e)
        {
            // The sender stays the child item so that MonthItem_Click handlers receive it.
            this.Raise_MonthItem_Click(sender);
        }

        /// <summary>
        /// Catch the MonthLine_EventRequestToolTipOpen event in the inner MonthLines
        /// </summary>
        public void ev_MonthItem_TooltipOpenRequest(object sender, EventArgs e)
        {
            this.Raise_TooltipOpenRequest(sender);
        }

        /// <summary>
        /// Catch the MonthLine_EventCloseToolTipRequest event in the inner MonthLines
        /// </summary>
        public void ev_MonthItem_TooltipCloseRequest(object sender, EventArgs e)
        {
            this.Raise_TooltipCloseRequest();
        }

        /// <summary>
        ///  Catch the MonthLine_EventDoubleClick event in the inner MonthLines
        /// </summary>
        public void ev_MonthItem_DoubleClick(object sender, EventArgs e)
        {
            this.Surr_EventDoubleClick(sender);
        }

        /// <summary>
        ///  Catch the MonthLine_EventDoubleClick event in the inner MonthLines
        /// </summary>
        public void ev_MonthDay_DoubleClick(object sender, EventArgs e)
        {
            this.Surr_DayDoubleClick(sender);
        }

        public void ev_MonthDay_Drop(object sender, DragEventArgs e)
        {
            this.Sur_DayDrop(sender, e);
        }

        /// <summary>
        /// Fetch the events from the data base when the Dirty flag of the calendar is set to true
        /// </summary>
        private void c_EventCalendar_Dirty(object sender, EventArgs e)
        {
            // Charger and Init_DisplayRowIndex_Events run again through Refresh, so after a
            // calendar change the view is rebuilt at the same start date, not moved to a month
            // start.
            this.Refresh();
        }
        #endregion

        #region public methods
        /// <summary>
        /// Attach a vswCalendar object to this monthly view
        /// </summary>
        /// <param name="p_calendar">Calendar</param>
        public void SetCalendar(CalreVo.Wpf.vswCalendar p_calendar)
        {
            // Every method that loads data returns early while this is null, so this call must
            // come before Go_Today, Go_ToDate or Refresh do anything.
            this.objet_Calendar = p_calendar;

            // After this, each Dirty signal from the calendar rebuilds the view through Refresh.
            this.objet_Calendar.Dirty += this.c_EventCalendar_Dirty;
            // Fresh brushes from the calendar's colours replace the defaults in the property
            // metadata.
            this.NoWorkingDateBackground = new SolidColorBrush(p_calendar.NoWorkingDateBackColor);
            this.DateSelectionBackground = new SolidColorBrush(p_calendar.DateSelectionBackColor);
            this.TodayBackground = new SolidColorBrush(p_calendar.TodayColor);
        }

        /// <summary>
        /// Go to today's date
        /// </summary>
        public void Go_Today()
        {
            this.Go_ToDate(DateTime.Today);
        }

        /// <summary>
        /// Go to the month which contains the given date
        /// </summary>
        public void Go_ToDate(System.DateTime p_date)
        {
            // Loads the weeks from the week that holds the first of the month; Charger moves the
            // start back to the calendar's first day of the week.
            this.Charger(CalreVo.Kernel.DateTimeTools.GetFirstDayOfMonth(p_date));

            // Scrolls down one week at a time until the date is inside the view; for example, with
            // five weeks starting on day 0 the last shown day is day 34, so a target on day 36
            // takes one scroll and the start moves to day 7.
            while (p_date >= this.ViewStartDate.AddDays(this.NbWeeks * 7))
            {
                this.Remonte_Semaine(true);
            }
        }

        /// <summary>
        /// Go to the previous month
        /// </summary>
        public void Go_ToPreviousPage()
        {
            // Charger aligns the date to a week start, so the view begins with the week that holds
            // the first day of the month before pCurrentMonthDate.
            this.Charger(pCurrentMonthDate.AddMonths(-1));
        }

        /// <summary>
        /// Go to the next month
        /// </summary>
        public void Go_ToNextPage()
        {
            // Starts from mYearBeginDate, the month named by the first displayed week, and loads
            // the week that holds the first day of the following month.
            this.Charger(mYearBeginDate.AddMonths(1));
        }


        /// <summary>
        /// Force getting the events from the database
        /// </summary>
        public void Refresh()
        {
            // Without a calendar there is nothing to load, so the call is ignored.
            if (this.objet_Calendar == null)
            {
                return;
            }

            // Rebuilds from the current start rather than a month start, so the week the user
            // scrolled to stays at the top.
            this.Charger(this.ViewStartDate);
            // Charger already did this before creating the slots; it is done again before each
            // slot refreshes.
            this.objet_Calendar.Init_DisplayRowIndex_Events();

            // Every child of stack_Weeks is assumed to be a week slot; anything else would make
            // the cast null and the call fail.
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                (item as vswCalendarMonthWeekSlot).Refresh();
            }
        }

        public void UnselectAll()
        {
            this.UnselectAllDays();
            this.UnselectAllItems();
        }

        public void UnselectAllDays()
        {
            // Each slot gets DateTime.MinValue, the same value SelectedDatesRange uses when
            // nothing is selected.
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                (item as vswCalendarMonthWeekSlot).Select_1_Day(DateTime.MinValue);
            }

            // The set is cleared after the slots are updated, so both change together.
            this.mSelectedDatesSet.Clear();
        }

        public void UnselectAllItems()
        {
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                (item as vswCalendarMonthWeekSlot).Select_1_Event(0);
            }

            // Zero marks that no event is selected, matching the value each slot received.
            this.Id_SelectedEvent = 0;
        }
        #endregion

        #region private methods
        /// <summary>
        /// Initialize the view starting from a given date
        /// </summary>
        private void Charger(System.DateTime p_date)
        {
            // Every navigation path comes through here, so without a calendar the view stays as it
            // is.
            if (this.objet_Calendar == null)
            {
                return;
            }

            // Runs before any slot is loaded, so the new slots start from a fresh row layout.
            this.objet_Calendar.Init_DisplayRowIndex_Events();

            DateTime d;

            // Moves the start back to the calendar's first day of the week, so every slot holds
            // one whole week.
            this.ViewStartDate = CalreVo.Kernel.DateTimeTools.GetFirstDayOfWeek(p_date, this.objet_Calendar.FirstDayOfWeek);

            /// Initialize the row header
            if (this.mResourcesLoaded == false)
            {
                // Headers are built only on the first load; later changes to WorkWeekMode or the
                // first day of the week do not rebuild them.
                this.f_Initialiser_Controle();
            }

            /// Remove the  child elements
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                (item as vswCalendarMonthWeekSlot).Decharger();
            }

            // Old slots are unloaded through Decharger before the panel is cleared, so none is
            // dropped still loaded.
            this.stack_Weeks.Children.Clear();

            // Now, create the new children and add the
            // them to the panel/

            vswCalendarMonthWeekSlot linTmp;

            d = this.ViewStartDate;

            // Each slot starts seven days after the one before; with five weeks from day 0 the
            // slots start on days 0, 7, 14, 21 and 28.
            for (int index = 0; index < this.NbWeeks; index++)
            {
                linTmp = new vswCalendarMonthWeekSlot(this);

                linTmp.Charger(d);
                linTmp.SetWeekIndex(index);

                this.stack_Weeks.Children.Add(linTmp);

                // The week index passed to the slot is its row position, which Remonte_Semaine
                // renumbers after each scroll.
                d = d.AddDays(7.0);
            }

            // Run after ViewStartDate and the slots are final, because the title and the paging
            // dates come from them.
            this.HighlighCurrentMonthText();
        }

        /// <summary>
        /// Remove/Add a week line at the top/bottom of the view
        /// </summary>
        /// <param name="p_bottom">If true, remove the top week line and add one at the bottom; otherwise remove the bottom one and add one at the top</param>
        private void Remonte_Semaine(bool p_bottom)
        {
            // The new slot is created before the branch because either direction adds exactly one.
            vswCalendarMonthWeekSlot linTmp = new vswCalendarMonthWeekSlot(this);

            // Both branches index stack_Weeks directly, so Charger must have filled it with
            // NbWeeks slots first; an empty panel makes the index fail.
            if (p_bottom)
            {
                ((vswCalendarMonthWeekSlot)this.stack_Weeks.Children[0]).Decharger();
                this.stack_Weeks.Children.RemoveAt(0);

                this.ViewStartDate = this.ViewStartDate.AddDays(7.0);

                // The new bottom slot starts NbWeeks-1 weeks after the new start; with five weeks,
                // moving the start from day 0 to day 7 loads a slot at day 35.
                linTmp.Charger(this.ViewStartDate.AddDays((double)(7 * (this.NbWeeks - 1))));

                this.stack_Weeks.Children.Add(linTmp);
            }
            else
            {
                ((vswCalendarMonthWeekSlot)this.stack_Weeks.Children[this.NbWeeks - 1]).Decharger();
                // The last slot is at NbWeeks-1 only while the panel holds exactly NbWeeks
                // children.
                this.stack_Weeks.Children.RemoveAt(this.NbWeeks - 1);

                // When scrolling up, the new top slot starts at the new view start, one week
                // earlier.
                this.ViewStartDate = this.ViewStartDate.AddDays(-7.0);
                linTmp.Charger(this.ViewStartDate);

                this.stack_Weeks.Children.Insert(0, linTmp);
            }

            // Only the new slot needs this call, since the others kept their add-button state; it
            // uses the latest selected date.
            linTmp.ShowAddButton(this.SelectedDatesRange.Item2);

            // Slots moved by one row after the removal and insertion, so every index is set again
            // from its position.
            for (int index = 0; index < this.NbWeeks; index++)
            {
                ((vswCalendarMonthWeekSlot)this.stack_Weeks.Children[index]).SetWeekIndex(index);
            }

            // Scrolling can move the view into another month, so the title and the paging dates
            // are recomputed.
            this.HighlighCurrentMonthText();
        }

        /// <summary>
        /// Builds the column headers: the names of the days, from the calendar's first day of the week.
        /// </summary>
        private void f_Initialiser_Controle()
        {
            // Falls back to the thread's current culture when the calendar has no culture of its
            // own.
            var culture = this.objet_Calendar.UserCultureInfo ?? System.Globalization.CultureInfo.CurrentCulture;

            this.stack_ColumnHeaders.Children.Clear();

            for (int index = 0; index < 7; index++)
            {
                // Counts from the calendar's first day of the week and wraps with modulo 7; for
                // example, with Monday (1) first, index 6 gives 7 % 7 = 0, which is Sunday.
                var day = (DayOfWeek)(((int)this.objet_Calendar.FirstDayOfWeek + index) % 7);

                // In work-week mode, days missing from the calendar's WorkDays get no header, so
                // there can be fewer than seven columns.
                if (this.mWorkWeekMode && !this.objet_Calendar.WorkDays.Contains(day))
                    continue;

                this.stack_ColumnHeaders.Children.Add(new vswCalendarMonthColumnHeader { Content = culture.DateTimeFormat.GetDayName(day) });
            }

            // Set only after the headers are built, so Charger skips this method on later loads.
            this.mResourcesLoaded = true;
        }

        /// <summary>
        /// Select the value day in all the inner days
        /// </summary>
        private void Select_1_Day(System.DateTime p_date)
        {
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                // The first slot that accepts the date stops the loop; a date that no displayed
                // slot holds is never added to the set.
                if ((item as vswCalendarMonthWeekSlot).Select_Day(p_date, true))
                {
                    this.mSelectedDatesSet.Add(p_date);
                    // A date sits in only one week, so there is no need to check the remaining
                    // slots.
                    break;
                }
            }
        }

        /// <summary>
        /// Select the value event in all the inner events
        /// </summary>
        private void Select_1_Event(int p_idEvent)
        {
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                (item as vswCalendarMonthWeekSlot).Select_1_Event(p_idEvent);
            }

            // Stored after every slot has been told, so the property matches what the slots show.
            this.Id_SelectedEvent = p_idEvent;
        }

        /// <summary>
        /// Every slot gets the same date, so each can work out whether the button belongs to one of
        /// its days.
        /// </summary>
        private void Show_AddButton(System.DateTime p_dateDebut)
        {
            foreach (UIElement item in this.stack_Weeks.Children)
            {
                (item as vswCalendarMonthWeekSlot).ShowAddButton(p_dateDebut);
            }
        }

        private void HighlighCurrentMonthText()
        {
            // The first week's last day names the month: a view starting late in one month takes
            // its name from the next month, the one holding most of that week.
            DateTime firstWeekEnd = this.ViewStartDate.AddDays(6.0);
            this.mYearBeginDate = DateTimeTools.GetFirstDayOfMonth(firstWeekEnd);

            // Start of the last displayed week; with five weeks it is 28 days after the view
            // start.
            DateTime lastWeekStart = this.ViewStartDate.AddDays((double)(7 * (this.NbWeeks - 1)));

            // One month name is used when the last week starts in the same month, or when the view
            // starts on the first of that month or on the week start before it; otherwise the view
            // spans two months.
            if (lastWeekStart.Month == firstWeekEnd.Month
                || this.ViewStartDate == this.mYearBeginDate
                || this.ViewStartDate == DateTimeTools.GetFirstDayOfWeek(this.mYearBeginDate))
            {
                this.CurrentMonthText = firstWeekEnd.ToString("MMMM", this.Calendar.UserCultureInfo);
                this.pCurrentMonthDate = this.mYearBeginDate;
            }
            else
            {
                // Both branches build the same text, so the title is the two month names whether
                // or not the years differ.
                if (lastWeekStart.Year == firstWeekEnd.Year)
                    CurrentMonthText = firstWeekEnd.ToString("MMMM", Calendar.UserCultureInfo) + " - " + lastWeekStart.ToString("MMMM", Calendar.UserCultureInfo);
                else
                    CurrentMonthText = firstWeekEnd.ToString("MMMM", Calendar.UserCultureInfo) + " - " + lastWeekStart.ToString("MMMM", Calendar.UserCultureInfo);
                // When two months are shown, Go_ToPreviousPage counts back from the month of the
                // last week's start.
                pCurrentMonthDate = DateTimeTools.GetFirstDayOfMonth(lastWeekStart);
            }

            // Always the month of the first week's last day, the same month as mYearBeginDate,
            // whichever title was chosen.
            CurrentMonthDate = DateTimeTools.GetFirstDayOfMonth(firstWeekEnd);
        }
        #endregion

        #region private members

        /// <summary>
        /// Sorted, so the earliest and latest selected dates come straight from First and Last in
        /// SelectedDatesRange.
        /// </summary>
        private readonly SortedSet<System.DateTime> mSelectedDatesSet;

        #endregion
    }
}
