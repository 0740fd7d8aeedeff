/*
 * Code-behind for a user control that keeps a bindable SelectedDateTime in step with an inner date
 * value and time value shown by the dat_DateValue and tim_TimeValue children. A change to
 * SelectedDateTime flows through SetBinding into the inner values. A change to the inner values
 * flows back through Set_TimeControl into SelectedDateTime and raises the changing and changed
 * events. The shared flag mBinding_Ok stops each direction from re-entering the other, and nothing
 * is synchronised until Activer clears it. Two instances can be paired as start and end of a
 * range, with the Controler_Cohesion methods moving one end when the other changes.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Logique d'interaction pour vswDateTimePicker.xaml
    /// </summary>
    public partial class vswDateTimePicker : UserControl
    {
        public vswDateTimePicker()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sentinel meaning "no date": Set_InsideValues and SetControle_de_dates test for exact
        /// equality, while the cohesion methods test &lt;= so the default DateTime.MinValue also
        /// counts as empty.
        /// </summary>
        public static readonly DateTime ctDATE_MIN = new DateTime(1900, 1, 1); 

        /// <summary>
        /// Re-entrancy guard shared by SetBinding, Set_TimeControl and Set_IsAllDay. While it is
        /// true, those entry points return at once. It starts true, so no synchronisation happens
        /// before Activer sets it to false.
        /// </summary>
        private bool mBinding_Ok = true;

        /// <summary>
        /// Value of SelectedDateTime recorded just before the inner values push a new one, read by
        /// a paired end control to measure how far the start moved.
        /// </summary>
        private DateTime mAncienne_Date = new DateTime(1900, 1, 1);

        /// <summary>
        /// Second gate for SetBinding, which only runs while this is true. The SelectedDateTime
        /// change callback sets it to true on every change.
        /// </summary>
        public bool Binding_OK
        {
            get; set;
        }

        

        /// <summary>
        /// When Utc, SelectedDateTime is held in UTC and shown converted into the selected time
        /// zone; any other value is stored and shown as is.
        /// </summary>
        [Description("DateTimeKind")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]

        public DateTimeKind DateTimeKind
        {
            get; set;
         }

        /// <summary>
        /// Marks the end of a range: in all-day mode the stored value is the day after the shown
        /// date, and Set_DefaultTime adds DefaultDuration to the default time.
        /// </summary>
        [Description("IsEndDate")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsEndDate
        {
            get; set;
        } = false;


        [Description("IsEndDate")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsDateVisible
        {
            get; set;
        } = true;

        /// <summary>
        /// Copied into tim_TimeValue by Activer, and used by Set_DefaultTime as the default start
        /// time when leaving all-day mode.
        /// </summary>
        public TimeSpan WorkStartTime
        {
            get; set;
        } = new TimeSpan(0, 0, 0);

        public TimeSpan WorkEndTime
        {
            get; set;
        } = new TimeSpan(24, 0, 0);


        /// <summary>
        /// Gap applied between start and end when one side has to be derived from the other outside
        /// all-day mode, and added to WorkStartTime for an end's default time.
        /// </summary>
        public TimeSpan DefaultDuration
        {
            get; set;
        } = new TimeSpan(1, 0, 0);

        /// <summary>
        /// The start control paired with this one; the cohesion methods do nothing while it is
        /// null.
        /// </summary>
        public vswDateTimePicker StartDateTimeControl
        {
            get; set;
        } = null;

        public DateTime Ancienne_Date { get { return mAncienne_Date; } }
        #region "TimeZone"

        /// <summary>
        /// Registered under the name "TimeZoneId"; an empty or blank value means the local zone.
        /// </summary>
        public static readonly DependencyProperty TimeZoneProperty =
            DependencyProperty.Register("TimeZoneId", typeof(string), typeof(vswDateTimePicker), new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, TimeZoneCollection_DependancyPropertyChanged));

        /// <summary>
        /// Resolves the new zone first so that SetBinding converts the inner values with it.
        /// </summary>
        private static void TimeZoneCollection_DependancyPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var TsPicker = d as vswDateTimePicker;
            TsPicker.Set_TimeZoneInfo();
            TsPicker.SetBinding();
        }


        [Description("TimeZoneId")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public string TimeZone
        {
            get { return (string)GetValue(TimeZoneProperty); }
            set { SetValue(TimeZoneProperty, value); }
        }

        /// <summary>
        /// Zone used for UTC conversion, refreshed only by Set_TimeZoneInfo.
        /// </summary>
        private TimeZoneInfo mTimeZoneInfo = TimeZoneInfo.Local;
        #endregion
        #region "SelectedDateTime"

        public static readonly DependencyProperty SelectedDateTimeProperty =
            DependencyProperty.Register("SelectedDateTime", typeof(DateTime), typeof(vswDateTimePicker), new FrameworkPropertyMetadata(DateTime.MinValue, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, DateTimeCollection_DependancyPropertyChanged));

        /// <summary>
        /// Reopens the Binding_OK gate, then lets SetBinding push the new value into the inner date
        /// and time. While a push from the inner values is running, mBinding_Ok makes SetBinding
        /// return, so the loop ends here.
        /// </summary>
        private static void DateTimeCollection_DependancyPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var tsPicker = d as vswDateTimePicker;
            tsPicker.Binding_OK = true;
               tsPicker.SetBinding();
        }


        [Description("SelectedDateTime")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public DateTime SelectedDateTime
        {
            get
            {
                return (DateTime)GetValue(SelectedDateTimeProperty);
            }
            set
            {
                SetValue(SelectedDateTimeProperty, value);
               }
        }
        #endregion
        #region "InsideDateValue"

        /// <summary>
        /// Null means no date, which Set_SelectedDateTime turns into ctDATE_MIN.
        /// </summary>
        public static readonly DependencyProperty InsideDateValueProperty =
            DependencyProperty.Register("InsideDateValue", typeof(DateTime?), typeof(vswDateTimePicker), new FrameworkPropertyMetadata(DateTime.MinValue, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, InsideDateValueCollection_DependancyPropertyChanged));

        /// <summary>
        /// Rebuilds SelectedDateTime from the inner values, unless the guard is set, then enables
        /// or hides the time part to match the result.
        /// </summary>
        private static void InsideDateValueCollection_DependancyPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var tsPicker = d as vswDateTimePicker;
            tsPicker.Set_TimeControl();
            tsPicker.SetControle_de_dates();
        }


        [Description("InsideDateValue")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public DateTime? InsideDateValue
        {
            get
            {
                return (DateTime?)GetValue(InsideDateValueProperty);
            }
            set
            {
                SetValue(InsideDateValueProperty, value);

            }
        }
        #endregion
        #region "InsideTimeValue"

        public static readonly DependencyProperty InsideTimeValueProperty =
            DependencyProperty.Register("InsideTimeValue", typeof(TimeSpan), typeof(vswDateTimePicker), new FrameworkPropertyMetadata(TimeSpan.Zero, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, InsideTimeValueCollection_DependancyPropertyChanged));

        /// <summary>
        /// Only rebuilds SelectedDateTime; enabling the time part depends on the date alone.
        /// </summary>
        private static void InsideTimeValueCollection_DependancyPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var tsPicker = d as vswDateTimePicker;
            tsPicker.Set_TimeControl();
        }


        [Description("TimeValue")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public TimeSpan InsideTimeValue
        {
            get
            {
                return (TimeSpan)GetValue(InsideTimeValueProperty);
            }
            set
            {
                SetValue(InsideTimeValueProperty, value);

            }
        }
        #endregion
        #region "IsAllDay"

        public static readonly DependencyProperty IsAllDayProperty =
            DependencyProperty.Register("IsAllDay", typeof(bool), typeof(vswDateTimePicker), new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, IsAllDayCollection_DependancyPropertyChanged));

        /// <summary>
        /// Set_IsAllDay returns while the guard is set, so a change made during a sync only takes
        /// effect at the next push.
        /// </summary>
        private static void IsAllDayCollection_DependancyPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var tsPicker = d as vswDateTimePicker;
            tsPicker.Set_IsAllDay();
        }


        [Description("IsAllDay")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsAllDay
        {
            get
            {
                return (bool)GetValue(IsAllDayProperty);
            }
            set
            {
                SetValue(IsAllDayProperty, value);

            }
        }
        #endregion
        #region "ClearButtonVisible"

        bool mClearButtonVisible = false;

        [Description("ClearButtonVisible")]
        [Category("Controle")]
        [Browsable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool ClearButtonVisible
        {
            get { return mClearButtonVisible; }
            set { mClearButtonVisible = value; }
        }

        /// <summary>
        /// Empties the date field's text and disables and hides the time part, matching what
        /// SetControle_de_dates does for an empty value.
        /// </summary>
        private void clear_Click(object sender, RoutedEventArgs e)
        {
            dat_DateValue.Text = null;
            tim_TimeValue.IsEnabled = false;
            tim_TimeValue.IsValueVisible = false;
        }
        #endregion
        #region "Raisers"

        public event EventHandler SelectedDateTimeChanging;

        /// <summary>
        /// The old value is stored before the subscriber check, so Ancienne_Date is updated even
        /// when nobody listens.
        /// </summary>
        protected void Raise_SelectedDateTimeChanging()
        {
            mAncienne_Date = SelectedDateTime;
            if (SelectedDateTimeChanging == null)
            {
                return;
            }

            SelectedDateTimeChanging(this, new EventArgs());
        }

        public event EventHandler SelectedDateTimeChanged;

        protected void Raise_SelectedDateTimeChanged()
        {
            if (SelectedDateTimeChanged == null)
            {
                return;
            }

            SelectedDateTimeChanged(this, new EventArgs());
        }

        public event EventHandler IsAllDayChanged;

        protected void Raise_IsAllDayChanged()
        {
            if (IsAllDayChanged == null)
            {
                return;
            }

            IsAllDayChanged(this, new EventArgs());
        }
        #endregion
        #region "Raising Functions"
        /// <summary>
        /// Must be called once the control is set up. It copies the working hours into the time
        /// part and, when IsEndDate is false and a start control is set, links that control's date
        /// and time children to it. It then opens the guard and performs a first push. That push
        /// still needs Binding_OK to be true.
        /// </summary>
        public void Activer()
        {
            tim_TimeValue.WorkStartTime = WorkStartTime;
            tim_TimeValue.WorkEndTime = WorkEndTime;
            if (!IsEndDate)
            {
                if (StartDateTimeControl != null)
                {
                    tim_TimeValue.StartDatePickerControl = StartDateTimeControl.dat_DateValue;
                    tim_TimeValue.StartTimePickerControl = StartDateTimeControl.tim_TimeValue;
                    tim_TimeValue.EndDatePickerControl = dat_DateValue;
                }
            }

            // Clearing the guard here is what enables every later sync in both directions.
            mBinding_Ok = false;
            Set_TimeZoneInfo();
            SetBinding();
        }

        /// <summary>
        /// Meant for an end control after its start changed: it empties the end when the start is
        /// empty, or sets it from scratch when the start had no previous value. Otherwise it shifts
        /// the end by the start's movement. For example, a start moved from 09:00 to 11:00 takes an
        /// end at 10:00 to 12:00.
        /// </summary>
        public void Controler_Cohesion_Modif_Debut()
        {
            if (!IsEndDate)
            {
                return;
            }

            if (StartDateTimeControl == null)
            {
                return;
            }

            if (StartDateTimeControl.SelectedDateTime <= ctDATE_MIN)
            {
                SelectedDateTime = ctDATE_MIN;
                return;
            }

            // An empty previous start gives no movement to reuse, so the end is placed one day
            // after the start in all-day mode, or DefaultDuration after it otherwise.
            if (StartDateTimeControl.Ancienne_Date <= ctDATE_MIN)
            {
                if (IsAllDay)
                {
                    SelectedDateTime = StartDateTimeControl.SelectedDateTime.AddDays(1);
                    return;
                }

                SelectedDateTime = StartDateTimeControl.SelectedDateTime.Add(DefaultDuration);
                return;
            }

            // Both branches add the signed difference between the new and old start, split so that
            // each TimeSpan is non-negative.
            if (StartDateTimeControl.SelectedDateTime > StartDateTimeControl.Ancienne_Date)
            {
                TimeSpan decalage = StartDateTimeControl.SelectedDateTime - StartDateTimeControl.Ancienne_Date;
                SelectedDateTime += decalage;
            }
            else
            {
                TimeSpan decalage = StartDateTimeControl.Ancienne_Date - StartDateTimeControl.SelectedDateTime;
                SelectedDateTime -= decalage;
            }
        }

        /// <summary>
        /// Meant for an end control after it changed: it pulls the start back when it falls after
        /// the end or is empty, and empties the start when the end is empty.
        /// </summary>
        public void Controler_Cohesion_Modif_Fin()
        {
            if (!IsEndDate)
            {
                return;
            }

            if (StartDateTimeControl == null)
            {
                return;
            }

            if (SelectedDateTime <= ctDATE_MIN)
            {
                StartDateTimeControl.SelectedDateTime = ctDATE_MIN;
                return;
            }

            // In all-day mode the end is exclusive, so with an end on day 11 the last allowed
            // start day is 10. A start on day 12 becomes day 10.
            if (IsAllDay)
            {
                if (StartDateTimeControl.SelectedDateTime.Date > SelectedDateTime.Date.AddDays(-1)
                    || StartDateTimeControl.SelectedDateTime <= ctDATE_MIN)
                {
                    StartDateTimeControl.SelectedDateTime = SelectedDateTime.AddDays(-1);
                }

                return;
            }

            // Only the calendar day is compared here, so a start later on the same day as the end
            // is left as it is. A start on a later day becomes the end minus DefaultDuration.
            if (StartDateTimeControl.SelectedDateTime.Date > SelectedDateTime.Date
                || StartDateTimeControl.SelectedDateTime <= ctDATE_MIN)
            {
                StartDateTimeControl.SelectedDateTime = SelectedDateTime.Add(-DefaultDuration);
            }
        }

        #endregion
        #region "Raisers Functions"

        /// <summary>
        /// FindSystemTimeZoneById throws for an unknown id; both that case and a blank id fall back
        /// to the local zone.
        /// </summary>
        private void Set_TimeZoneInfo()
        {
            if (string.IsNullOrWhiteSpace(TimeZone))
            {
                mTimeZoneInfo = TimeZoneInfo.Local;
            }
            else
            {
                try
                {
                    mTimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(TimeZone);
                }
                catch
                {
                    mTimeZoneInfo = TimeZoneInfo.Local;
                }
            }
        }

        /// <summary>
        /// Pushes SelectedDateTime into the inner values. The guard is set while it runs so that
        /// the inner change callbacks do not write SelectedDateTime back.
        /// </summary>
        private void SetBinding()
        {
            if ((mBinding_Ok
                || !Binding_OK))
            {
                return;

            }

            mBinding_Ok = true;
            Set_InsideValues();
            SetControle_de_dates();
            mBinding_Ok = false;
        }

        /// <summary>
        /// Turns SelectedDateTime into the displayed date and time; Set_SelectedDateTime is its
        /// inverse.
        /// </summary>
        private void Set_InsideValues()
        {
            // An empty value shows no date text and resets the time to midnight; the inner date is
            // still set to today.
            if (SelectedDateTime == ctDATE_MIN)
            {
                InsideDateValue = DateTime.Today;
                InsideTimeValue = TimeSpan.Zero;
                dat_DateValue.Text = null;
                return;
            }

            // All-day values carry no time. For an end, stored day 11 is shown as day 10, undoing
            // the day added by Set_SelectedDateTime.
            if (IsAllDay)
            {
                if (IsEndDate)
                {
                    InsideDateValue = SelectedDateTime.Date.AddDays(-1);
                }
                else
                {
                    InsideDateValue = SelectedDateTime.Date;
                }

                InsideTimeValue = TimeSpan.Zero;
                return;
            }

            DateTime dateLocale;
            // With a UTC+2 zone without daylight saving, a stored 08:00 is shown as 10:00.
            if (DateTimeKind == DateTimeKind.Utc)
            {
                dateLocale = TimeZoneInfo.ConvertTimeFromUtc(DateTime.SpecifyKind(SelectedDateTime, DateTimeKind.Utc), mTimeZoneInfo);
            }
            else
            {
                dateLocale = SelectedDateTime;
            }

            InsideDateValue = dateLocale.Date;
            InsideTimeValue = dateLocale.TimeOfDay;
        }

        /// <summary>
        /// The time part stays disabled and hidden while there is no date.
        /// </summary>
        private void SetControle_de_dates()
        {
            if (SelectedDateTime == ctDATE_MIN)
            {
                tim_TimeValue.IsEnabled = false;
                tim_TimeValue.IsValueVisible = false;
                return;
            }

            tim_TimeValue.IsEnabled = true;
            tim_TimeValue.IsValueVisible = true;
        }

        /// <summary>
        /// Inner-to-outer direction: records the old value, rebuilds SelectedDateTime and raises
        /// the changed event. Its own SelectedDateTime callback then finds the guard set and does
        /// not push back.
        /// </summary>
        private void Set_TimeControl()
        {
            if (mBinding_Ok)
            {
                return;
            }

            mBinding_Ok = true;
            Raise_SelectedDateTimeChanging();
            Set_SelectedDateTime();
            Raise_SelectedDateTimeChanged();
            mBinding_Ok = false;
        }

        /// <summary>
        /// A null date gives ctDATE_MIN. All-day mode ignores the time. Otherwise date plus time is
        /// stored, converted to UTC when DateTimeKind is Utc.
        /// </summary>
        private void Set_SelectedDateTime()
        {
            if (!InsideDateValue.HasValue)
            {
                SelectedDateTime = ctDATE_MIN;
                return;
            }

            if (IsAllDay)
            {
                if (IsEndDate)
                {
                    // Makes an all-day end exclusive: a shown day 10 is stored as day 11 at
                    // midnight.
                    SelectedDateTime = InsideDateValue.Value.Date.AddDays(1);
                    return;
                }

                SelectedDateTime = InsideDateValue.Value.Date;
                return;
            }

            DateTime dateSaisie = InsideDateValue.Value.Date.Add(InsideTimeValue);
            if (DateTimeKind != DateTimeKind.Utc)
            {
                SelectedDateTime = dateSaisie;
                return;
            }

            // Inverse of the conversion in Set_InsideValues: with a UTC+2 zone, an entered 10:00
            // is stored as 08:00.
            SelectedDateTime = TimeZoneInfo.ConvertTimeToUtc(dateSaisie, mTimeZoneInfo);
        }

        /// <summary>
        /// Unlike Set_TimeControl, this path raises only IsAllDayChanged and does not update
        /// Ancienne_Date.
        /// </summary>
        private void Set_IsAllDay()
        {
            if (mBinding_Ok)
            {
                return;
            }

            mBinding_Ok = true;
            Set_DefaultTime();
            Set_SelectedDateTime();
            Raise_IsAllDayChanged();
            mBinding_Ok = false;
        }

        /// <summary>
        /// Only when leaving all-day mode with no time set. With WorkStartTime 08:00 and
        /// DefaultDuration one hour, a start gets 08:00 and an end gets 09:00. The InsideTimeValue
        /// callback is held off by the guard until Set_SelectedDateTime runs.
        /// </summary>
        private void Set_DefaultTime()
        {
            if (IsAllDay)
            {
                return;
            }

            if (InsideTimeValue == TimeSpan.Zero)
            {
                InsideTimeValue = IsEndDate ? WorkStartTime.Add(DefaultDuration) : WorkStartTime;
            }
        }
        #endregion
    }
}
