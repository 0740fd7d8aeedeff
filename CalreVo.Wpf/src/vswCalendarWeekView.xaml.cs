/*
 * Week-view control that keeps week settings (week rule, first day, work-week range) in plain
 * fields and layout sizes in dependency properties. The constructor sets defaults and builds
 * WorkDays from the work-week range. f_Initialiser_Controle rebuilds that list, sets NbDays from
 * it or to 7, and fills the row-header stack with 24 hour labels. Go_Today and Go_ToDate reduce
 * the date to the first day of its month and pass it to f_Display. f_Display runs the
 * initialisation lazily on first use, then clears the time stack.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using MahApps.Metro.Controls;
using MahApps.Metro.IconPacks;
using CalreVo.Kernel;
using CalreVo.Wpf;
using System.Windows.Threading;

namespace CalreVo.Wpf
{
	/// <summary>
	/// Logique d'interaction pour vswCalendarWeekView.xaml
	/// </summary>
	public partial class vswCalendarWeekView : UserControl
	{
		#region -------------------- PROPRIETES --------------------
		//   travail
		private vswCalendar calendar;
		/// <summary>
		/// Référence du calendrier.
		/// </summary>
		public vswCalendar Calendar { get { return calendar; } }

		private DateTime currentDate;

		/// <summary>
		/// f_Display checks this flag so that f_Initialiser_Controle runs before the first display.
		/// </summary>
		private bool isInitialized = false;

		private Point origin = new Point(0, 0);

		/// <summary>
		/// Plain field rather than a dependency property, so changing it does not invalidate
		/// rendering or notify bindings.
		/// </summary>
		private System.Globalization.CalendarWeekRule weekRule;
		public System.Globalization.CalendarWeekRule WeekRule { get { return weekRule; } set { weekRule = value; } }

		private System.DayOfWeek firstDayOfWeek;
		/// <summary>
		/// Gets or sets the first day of the week. 
		/// </summary>
		public System.DayOfWeek FirstDayOfWeek { get { return firstDayOfWeek; } set { firstDayOfWeek = value; } }

		/// <summary>
		/// WorkWeekStart and WorkWeekEnd bound an inclusive range. A change only reaches WorkDays
		/// on the next f_BuildWorkDays call.
		/// </summary>
		private System.DayOfWeek workWeekStart;
		public System.DayOfWeek WorkWeekStart { get { return workWeekStart; } set { workWeekStart = value; } }

		private System.DayOfWeek workWeekEnd;
		public System.DayOfWeek WorkWeekEnd { get { return workWeekEnd; } set { workWeekEnd = value; } }

		private bool workWeekMode;
		public bool WorkWeekMode { get { return this.workWeekMode; } set { this.workWeekMode = value; } }

		/// <summary>
		/// f_BuildWorkDays replaces this list with a new instance, so a list reference held from
		/// before a rebuild no longer reflects the control.
		/// </summary>
		private List<System.DayOfWeek> workDays = new List<System.DayOfWeek>();
		public List<System.DayOfWeek> WorkDays { get { return this.workDays; } set { this.workDays = value; } }
		#endregion



		#region ---------- CONSTRUCTEUR ----------
		public vswCalendarWeekView()
		{
			// InitializeComponent runs first so that named elements such as stack_RowHeaders exist
			// before anything uses them.
			InitializeComponent();
			this.WeekRule = System.Globalization.CalendarWeekRule.FirstFourDayWeek;
			this.FirstDayOfWeek = DayOfWeek.Monday;
			this.WorkWeekStart = DayOfWeek.Monday;
			// WorkWeekStart and WorkWeekEnd must be set before f_BuildWorkDays at the end of the
			// constructor, since it reads them.
			this.WorkWeekEnd = DayOfWeek.Friday;
			this.WorkWeekMode = false;
			// Both properties are registered with a default of 0, so these lines give the real
			// starting sizes (24 and 60) as local values.
			this.ColumnHeaderHeight = 24;
			this.RowHeaderWidth = 60;
			// These equal the registered defaults of 24 and 48, but setting them makes them local
			// values, which outrank values from styles.
			this.NbHours = 24;
			this.NbSlots = 48;
			this.f_BuildWorkDays();
		}
		#endregion



		#region ---------- RowHeaderWidth ( PROPRIETE ) ----------
		/// <summary>
		/// RowHeaderWidthProperty identifie la propriété de dépendance RowHeaderWidth.
		/// </summary>
		public static readonly DependencyProperty RowHeaderWidthProperty = DependencyProperty.Register(
		 "RowHeaderWidth"
		, typeof(Int32)
		, typeof(vswCalendarWeekView)
		, new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,

			delegate(DependencyObject d, DependencyPropertyChangedEventArgs e)
			{

			}

		));

		/// <summary>
		/// Largeur en 1/96 de pouce du pied de ligne
		/// </summary>
		[Description("RowHeaderWidth")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public Int32 RowHeaderWidth
		{
			// The dependency properties in this file share one pattern: AffectsRender invalidates
			// rendering on change, BindsTwoWayByDefault makes bindings write back, and the change
			// callbacks do nothing.
			get { return (Int32)GetValue(RowHeaderWidthProperty); }
			set { SetValue(RowHeaderWidthProperty, value); }
		}

		#endregion

		#region ---------- ColumnHeaderHeight ( PROPRIETE ) ----------
		/// <summary>
		/// ColumnHeaderHeightProperty identifie la propriété de dépendance ColumnHeaderHeight.
		/// </summary>
		public static readonly DependencyProperty ColumnHeaderHeightProperty = DependencyProperty.Register(
		 "ColumnHeaderHeight"
		, typeof(Int32)
		, typeof(vswCalendarWeekView)
		, new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,

			delegate(DependencyObject d, DependencyPropertyChangedEventArgs e)
			{

			}

		));

		[Description("ColumnHeaderHeight")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public Int32 ColumnHeaderHeight
		{
			get { return (Int32)GetValue(ColumnHeaderHeightProperty); }
			set { SetValue(ColumnHeaderHeightProperty, value); }
		}

		#endregion


		#region ---------- NbDays ( PROPRIETE ) ----------
		/// <summary>
		/// NbDaysProperty identifie la propriété de dépendance NbDays.
		/// </summary>
		public static readonly DependencyProperty NbDaysProperty = DependencyProperty.Register(
		 "NbDays"
		, typeof(Int32)
		, typeof(vswCalendarWeekView)
		, new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,

			delegate(DependencyObject d, DependencyPropertyChangedEventArgs e)
			{

			}

		));

		[Description("NbDays")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public Int32 NbDays
		{
			get { return (Int32)GetValue(NbDaysProperty); }
			set { SetValue(NbDaysProperty, value); }
		}

		#endregion


		#region ---------- NbHours ( PROPRIETE ) ----------
		/// <summary>
		/// NbHoursProperty identifie la propriété de dépendance NbHours.
		/// </summary>
		public static readonly DependencyProperty NbHoursProperty = DependencyProperty.Register(
		 "NbHours"
		, typeof(Int32)
		, typeof(vswCalendarWeekView)
		, new FrameworkPropertyMetadata(24, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,

			delegate(DependencyObject d, DependencyPropertyChangedEventArgs e)
			{

			}

		));

		[Description("NbHours")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public Int32 NbHours
		{
			get { return (Int32)GetValue(NbHoursProperty); }
			set { SetValue(NbHoursProperty, value); }
		}

		#endregion


		#region ---------- NbSlots ( PROPRIETE ) ----------
		/// <summary>
		/// NbSlotsProperty identifie la propriété de dépendance NbSlots.
		/// </summary>
		public static readonly DependencyProperty NbSlotsProperty = DependencyProperty.Register(
		 "NbSlots"
		, typeof(Int32)
		, typeof(vswCalendarWeekView)
		, new FrameworkPropertyMetadata(48, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,

			delegate(DependencyObject d, DependencyPropertyChangedEventArgs e)
			{

			}

		));

		[Description("NbSlots")]
		[Category("Controle")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		public Int32 NbSlots
		{
			get { return (Int32)GetValue(NbSlotsProperty); }
			set { SetValue(NbSlotsProperty, value); }
		}

		#endregion


		







		#region ---------- MANAGE THE DISPLAY ----------
		//   est déclenché par son parent (méthode) au tout début
		public void f_Initialiser_Controle()
		{
			this.f_BuildWorkDays();
			int l_i;
			// In work-week mode the column count is the number of work days, for example Monday to
			// Friday gives 5. Otherwise a full 7 is used.
			this.NbDays = ((this.WorkWeekMode) ? this.WorkDays.Count : 7);
			// The label count is fixed at 24 and does not follow NbHours. The "00" format pads
			// single digits, so 9 gives "09h".
			for (l_i = 0; l_i < 24; l_i++)
			{
				vswCalendarWeekRowHeader vswCalendarWeekRowHeader = new vswCalendarWeekRowHeader();
				vswCalendarWeekRowHeader.Content = l_i.ToString("00") + "h";
				this.stack_RowHeaders.Children.Add(vswCalendarWeekRowHeader);
			}
			this.isInitialized = true;
		}
		//   A méthodes
		public void Go_Today() { this.Go_ToDate(DateTime.Today); }
		public void Go_ToDate(DateTime p_date) { 	
			// Any day of a month is reduced to that month's first day before display.
			this.f_Display(DateTimeTools.GetFirstDayOfMonth(p_date)); 
		}
		public void Go_ToPreviousPage()
		{
		}
		public void Go_ToNextPage()
		{
		}
		private void f_BuildWorkDays()
		{
			this.WorkDays = new List<DayOfWeek>();
			int l_jour;
			// The loop walks forward from the start day, wrapping 6 (Saturday) to 0 (Sunday),
			// until it reaches the end day. For example, Friday (5) to Monday (1) adds 5, 6 and 0.
			for (l_jour = (int)this.WorkWeekStart; l_jour != (int)this.WorkWeekEnd; l_jour = ((l_jour == 6) ? 0 : (l_jour + 1)))
			{
				this.WorkDays.Add((DayOfWeek)l_jour);
			}
			// The end day is added after the loop so the range is inclusive: the example gives
			// Fri, Sat, Sun, Mon. If start equals end, the list holds that one day, so it never
			// comes out empty.
			this.WorkDays.Add((DayOfWeek)l_jour);
		}
		private void f_Display(DateTime p_date)
		{
			if (!this.isInitialized)
			{
				this.f_Initialiser_Controle();
			}
			// Clearing first keeps repeated displays from piling up children in the time stack.
			this.stack_Time.Children.Clear();
			for (int i = 0; i < this.NbHours; i++)
			{
			}
		}

		#endregion
	}
}
