/*
 * A day cell in the month view, built for one week slot and tied to that slot's month view
 * calendar. Dependency properties hold the date and display flags, and a change of DayDate runs
 * Update. Update sets IsToday and decides whether the month name shows. IsFirstDayOfView and
 * IsLastDayOfView should therefore be set before DayDate, since Update reads them and runs only
 * when the date changes. Mouse, drag and button handlers pass work on: to selection, to the
 * dragged item's event, to the week slot's overlay boxes and to the month view.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Printing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Globalization;

namespace CalreVo.Wpf {
	public partial class vswCalendarMonthDay : vswCalendarObject
	{
		/// <summary>
		/// Calendar of the owning month view, captured once in the constructor.
		/// </summary>
		private vswCalendar _oCalendar;
		
		private vswCalendarMonthWeekSlot _oWeekSlot;
		
		private bool _IsFirstDayOfView = false;
		
		private bool _IsLastDayOfView = false;
		
		/// <summary>
		/// Stays -1 until the owner assigns it; ev_Arrow_Click matches it against each overlay
		/// box's IndexOfWeek.
		/// </summary>
		private int _IndexOfWeek = -1;
		
		private double _ActualLeft;
		
		private double _ActualRight;
		
		/// <summary>
		/// The slot must have a non-null oMonthView, or reading its Calendar throws
		/// NullReferenceException.
		/// </summary>
		public vswCalendarMonthDay(vswCalendarMonthWeekSlot p_WeekSlot)
		{
			this.InitializeComponent();
			oWeekSlot = p_WeekSlot;
			_oCalendar = p_WeekSlot.oMonthView.Calendar;
		}
		
		public vswCalendarMonthWeekSlot oWeekSlot {
			get { return _oWeekSlot; }
			set { _oWeekSlot = value; }
		}
		
		public bool IsFirstDayOfView {
			get { return _IsFirstDayOfView; }
			set { _IsFirstDayOfView = value; }
		}
		
		public bool IsLastDayOfView {
			get { return _IsLastDayOfView; }
			set { _IsLastDayOfView = value; }
		}
		
		public int IndexOfWeek {
			get { return _IndexOfWeek; }
			set { _IndexOfWeek = value; }
		}
		
		public double ActualLeft {
			get { return _ActualLeft; }
			set { _ActualLeft = value; }
		}
		
		public double ActualRight {
			get { return _ActualRight; }
			set { _ActualRight = value; }
		}
		
		#region "IsToday Property"	
		/// <summary>
		/// Written by Update from DayDate; starts false.
		/// </summary>
		public static readonly DependencyProperty IsTodayProperty = DependencyProperty.Register("IsToday", typeof(bool), typeof(vswCalendarMonthDay), new PropertyMetadata(false, new PropertyChangedCallback(OnIsTodayPropertyChanged)));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("IsToday")]
		public bool IsToday {
			get { return (bool)GetValue(IsTodayProperty); }
			set { SetValue(IsTodayProperty, value); }
		}
		
		private static void OnIsTodayPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
		{
		}
		#endregion
		
		#region "DayDate Property"	
		/// <summary>
		/// Starts at DateTime.MinValue; the callback fires only when the value really changes, so
		/// assigning the same date again does not rerun Update.
		/// </summary>
		public static readonly DependencyProperty DayDateProperty = DependencyProperty.Register("DayDate", typeof(DateTime), typeof(vswCalendarMonthDay), new PropertyMetadata(DateTime.MinValue, new PropertyChangedCallback(OnDayDatePropertyChanged)));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("DayDate")]
		public System.DateTime DayDate {
			get { return (System.DateTime)GetValue(DayDateProperty); }
			set { SetValue(DayDateProperty, value); }
		}
		
		private static void OnDayDatePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
		{
			(((vswCalendarMonthDay)(sender))).Update();
		}
		#endregion
		
		#region "DayNumber Property"	
		/// <summary>
		/// Starts at 1; Update leaves it unchanged.
		/// </summary>
		public static readonly DependencyProperty DayNumberProperty = DependencyProperty.Register("DayNumber", typeof(int), typeof(vswCalendarMonthDay), new PropertyMetadata(1));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("DayNumber")]
		public int DayNumber {
			get { return (int)GetValue(DayNumberProperty); }
			set { SetValue(DayNumberProperty, value); }
		}
		#endregion
		
		#region "MonthNameVisible Property"	
		/// <summary>
		/// Written by Update on every date change.
		/// </summary>
		public static readonly DependencyProperty MonthNameVisibleProperty = DependencyProperty.Register("MonthNameVisible", typeof(bool), typeof(vswCalendarMonthDay), new PropertyMetadata(false));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("MonthNameVisible")]
		public bool MonthNameVisible {
			get { return (bool)GetValue(MonthNameVisibleProperty); }
			set { SetValue(MonthNameVisibleProperty, value); }
		}
		#endregion
		
		#region "IsWorkingDay Property"	
		public static readonly DependencyProperty IsWorkingDayProperty = DependencyProperty.Register("IsWorkingDay", typeof(bool), typeof(vswCalendarMonthDay), new PropertyMetadata(false));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("IsWorkingDay")]
		public bool IsWorkingDay {
			get { return (bool)GetValue(IsWorkingDayProperty); }
			set { SetValue(IsWorkingDayProperty, value); }
		}
		#endregion
		
		#region "ArrowVisible Property"	
		public static readonly DependencyProperty ArrowVisibleProperty = DependencyProperty.Register("ArrowVisible", typeof(bool), typeof(vswCalendarMonthDay), new PropertyMetadata(false));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("ArrowVisible")]
		public bool ArrowVisible {
			get { return (bool)GetValue(ArrowVisibleProperty); }
			set { SetValue(ArrowVisibleProperty, value); }
		}
		#endregion
		
		#region "AddButtonVisible Property"	
		public static readonly DependencyProperty AddButtonVisibleProperty = DependencyProperty.Register("AddButtonVisible", typeof(bool), typeof(vswCalendarMonthDay), new PropertyMetadata(false));
		
		[Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("AddButtonVisible")]
		public bool AddButtonVisible {
			get { return (bool)GetValue(AddButtonVisibleProperty); }
			set { SetValue(AddButtonVisibleProperty, value); }
		}
		#endregion
		
		/// <summary>
		/// Passes the clicked button itself to the month view.
		/// </summary>
		private void Afficher_Day_OptionsButton_Click(object sender, RoutedEventArgs e)
		{
			oWeekSlot.oMonthView.Btn_Plus_Clicked(sender);
		}
		
		/// <summary>
		/// Public so the handler can be attached from outside; it only takes keyboard focus.
		/// </summary>
		public void ev_MonthDay_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
		{
			Focus();
		}
		
		/// <summary>
		/// Entering a cell with the left button held extends the selection, so dragging across days
		/// selects a range.
		/// </summary>
		private void ev_MonthDay_MouseEnter(object sender, MouseEventArgs e)
		{
			if (e.LeftButton == MouseButtonState.Pressed)
			{
				this.ExtendSelection();
			}
		}
		
		/// <summary>
		/// Acts on DragEnter rather than Drop, so the item's event moves or resizes as the pointer
		/// crosses each day.
		/// </summary>
		private void ev_MonthDay_DragEnter(object sender, DragEventArgs e)
		{
			if (e.Data.GetDataPresent("vswCalendarMonthItemDragMove"))
			{
				vswCalendarMonthItem oItem = (vswCalendarMonthItem)(e.Data.GetData("vswCalendarMonthItemDragMove"));
				if (oItem != null)
				{
					// No resizing side means a move: with DayDate the 10th and DragDays 2,
					// MoveAtDay gets the 8th.
					if (oItem.ResizingSide == eCalendarSide.None)
					{
						oItem.Event.MoveAtDay(this.DayDate.AddDays(-oItem.DragDays));
					}
					else
					{
						// Otherwise the side being resized is set to this day.
						oItem.Event.ResizeAtDay(this.DayDate, oItem.ResizingSide);
					}
					// Marked handled only when the drag data held an item.
					e.Handled = true;
				}
			}
		}
		
		/// <summary>
		/// The arrow shows when the day has more entries than fit: it opens the day's box listing them all.
		/// </summary>
		private void ev_Arrow_Click(object sender, RoutedEventArgs e)
		{
			// Only boxes whose IndexOfWeek equals this cell's are affected; each reloads its items
			// before it is made visible.
			foreach (vswCalendarMonthOverlayBox oBox in oWeekSlot.OverlayBoxes)
			{
				if (oBox.IndexOfWeek != this.IndexOfWeek)
					continue;
				oBox.Charger_Items();
				oBox.Visibility = Visibility.Visible;
			}
		}

		private void ev_MonthDay_Drop(object sender, DragEventArgs e)
		{
		}
		
		public void Update()
		{
			DateTime oDate = this.DayDate;
			// Compares date parts only, so any time of day in DayDate is ignored.
			IsToday = oDate.Date == DateTime.Today;
			// The 1st shows the name, as do the view's first and last days and today; a plain
			// mid-month day such as the 15th hides it.
			if (oDate.Day == 1 | (IsFirstDayOfView | IsLastDayOfView | IsToday))
			{
				MonthNameVisible = true;
			}
			else
			{
				MonthNameVisible = false;
			}
		}
		
		public void Afficher_Context_Menu()
		{
			// True only when btn_plus is visible; the handler then receives null event arguments.
			if (!(this.btn_plus.Visibility != Visibility.Visible))
			{
				Afficher_Day_OptionsButton_Click(this.btn_plus, null);
			}
		}
	}
}
