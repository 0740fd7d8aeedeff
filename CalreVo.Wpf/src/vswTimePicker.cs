/*
 * A WPF user control for entering a time of day, either by typing into a text box or by choosing
 * from a popup list of fixed time steps. The SelectedTime dependency property holds the value.
 * Whenever it changes, it is formatted into the StringValue property, and SelectedTimeChanged is
 * raised. Typed text flows the other way only when the box loses focus: FillSelectedTime reads
 * StringValue, turns loose input such as "930" or "9,5" into hours and minutes, and writes
 * SelectedTime back. If the control is given two date pickers and another picker as the start
 * time, it can list end times with their durations when both dates are equal.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace CalreVo.Wpf
{

    /// <summary>
    /// Interactionlogic für vswTimePicker.xaml
    /// </summary>
    public partial class vswTimePicker : UserControl
    {


        /// <summary>
        /// First entry of the popup list, unless the list is being built to show durations.
        /// </summary>
        private TimeSpan workStartTime = new TimeSpan(9, 0, 0);

        private TimeSpan workEndTime = new TimeSpan(18, 0, 0);

        /// <summary>
        /// Two alternatives. The hour group takes up to two digits, a colon and up to two more
        /// digits. The min group takes a run of up to four digits with no colon. At each position
        /// the hour form is tried first, so "9:5" fills hour and "930" fills min.
        /// </summary>
        private Regex timeRegex;

        /// <summary>
        /// Custom TimeSpan format: two-digit hours, an escaped colon, then two-digit minutes, for
        /// example 09:05.
        /// </summary>
        private string timeFormat;

        private DatePicker startDatePicker;

        private DatePicker endDatePicker;

        private vswTimePicker startTimePicker;

        /// <summary>
        /// Length of one step in the popup list, in minutes.
        /// </summary>
        private int interval;

        public vswTimePicker()
        {
            this.InitializeComponent();
            this.timeRegex = new Regex("(?<hour>\\d{1,2}:\\d{0,2})|(?<min>\\d{1,4})", RegexOptions.IgnoreCase);
            this.timeFormat = "hh\\:mm";
            this.interval = 60;
            // Default property values do not raise change callbacks, so StringValue is filled here
            // to show the initial zero time as 00:00.
            this.FillStringValue();
        }

        public TimeSpan WorkStartTime
        {
            get
            {
                return this.workStartTime;
            }
            set
            {
                this.workStartTime = value;
            }
        }

        public TimeSpan WorkEndTime
        {
            get
            {
                return this.workEndTime;
            }
            set
            {
                this.workEndTime = value;
            }
        }

        public DatePicker StartDatePickerControl
        {
            get
            {
                return this.startDatePicker;
            }
            set
            {
                this.startDatePicker = value;
            }
        }

        public DatePicker EndDatePickerControl
        {
            get
            {
                return this.endDatePicker;
            }
            set
            {
                this.endDatePicker = value;
            }
        }

        public vswTimePicker StartTimePickerControl
        {
            get
            {
                return this.startTimePicker;
            }
            set
            {
                this.startTimePicker = value;
            }
        }

        public int Interval
        {
            get
            {
                return this.interval;
            }
            set
            {
                // Values outside 1 to 60 are ignored, and the previous interval is kept.
                if (value > 0 && value <= 60)
                {
                    this.interval = value;
                }
            }
        }

        #region SelectedTime
        /// <summary>
        /// Identifies the SelectedTime dependency property.
        /// </summary>
        public static readonly DependencyProperty SelectedTimeProperty = DependencyProperty.Register("SelectedTime", typeof(TimeSpan), typeof(vswTimePicker),
             new FrameworkPropertyMetadata(TimeSpan.Zero, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
             new PropertyChangedCallback(OnSelectedTimePropertyChanged)));

        [System.ComponentModel.Description("SelectedTime"), System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public TimeSpan SelectedTime
        {
            get { return (TimeSpan)GetValue(SelectedTimeProperty); }
            set { SetValue(SelectedTimeProperty, value); }
        }

        private static void OnSelectedTimePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            // Keeps the text in step with every change to the time, including changes made through
            // bindings.
            vswTimePicker ctrl = (vswTimePicker)sender;
            ctrl.FillStringValue();
            ctrl.Raise_SelectedTimeChanged();
        }
        #endregion

        #region StringValue
        /// <summary>
        /// Identifies the StringValue dependency property.
        /// </summary>
        public static readonly DependencyProperty StringValueProperty = DependencyProperty.Register("StringValue", typeof(string), typeof(vswTimePicker),
             new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
             new PropertyChangedCallback(OnStringValuePropertyChanged)));


        [System.ComponentModel.Description("StringValue"), System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public string StringValue
        {
            get { return (string)GetValue(StringValueProperty); }
            set { SetValue(StringValueProperty, value); }
        }

        private static void OnStringValuePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {

        }
        #endregion

        #region IsReadOnly   
        /// <summary>
        /// Identifies the IsReadOnly dependency property.
        /// </summary>
        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register("IsReadOnly", typeof(bool), typeof(vswTimePicker),
             new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
             new PropertyChangedCallback(OnIsReadOnlyPropertyChanged)));

        [System.ComponentModel.Description("IsReadOnly"), System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool IsReadOnly
        {
            get { return (bool)GetValue(IsReadOnlyProperty); }
            set { SetValue(IsReadOnlyProperty, value); }
        }

        private static void OnIsReadOnlyPropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {

        }
        #endregion

        #region IsValueVisible
        /// <summary>
        /// Identifies the IsValueVisible dependency property.
        /// </summary>
        public static readonly DependencyProperty IsValueVisibleProperty = DependencyProperty.Register("IsValueVisible", typeof(bool), typeof(vswTimePicker),
             new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
             new PropertyChangedCallback(OnIsValueVisiblePropertyChanged)));

        [System.ComponentModel.Description("ValueIsVisible"), System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        public bool IsValueVisible
        {
            get { return (bool)GetValue(IsValueVisibleProperty); }
            set { SetValue(IsValueVisibleProperty, value); }
        }

        /// <summary>
        /// Re-renders StringValue, which is emptied while the value is hidden.
        /// </summary>
        private static void OnIsValueVisiblePropertyChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            vswTimePicker ctrl = (vswTimePicker)sender;
            if (ctrl != null)
            {
                ctrl.FillStringValue();
            }
        }
        #endregion

        public event EventHandler SelectedTimeChanged;
        protected void Raise_SelectedTimeChanged()
        {
            EventHandler handler = this.SelectedTimeChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        private void UserControl_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // The key is marked handled only when the popup was actually open, so Escape still
            // reaches other handlers otherwise.
            if (e.Key == Key.Escape && pop_Time.IsOpen)
            {
                pop_Time.IsOpen = false;
                e.Handled = true;
            }
        }

        private void UserControl_IsEnabledChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Rebuilds StringValue from SelectedTime when the enabled state changes.
            FillStringValue();
        }

        private void Txt_Value_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Handling the click stops the text box from placing the caret on the first click.
            // Focusing it then fires GotKeyboardFocus, which selects the whole text so typing
            // replaces it.
            if (!IsReadOnly && !txt_Value.IsKeyboardFocusWithin)
            {
                e.Handled = true;
                txt_Value.Focus();
            }
        }

        private void Txt_Value_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            if (!IsReadOnly)
            {
                txt_Value.SelectAll();
                return;
            }
        }

        private void Txt_Value_GotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            if (!IsReadOnly)
            {
                txt_Value.SelectAll();
                return;
            }
        }

        private void Txt_Value_LostFocus(object sender, RoutedEventArgs e)
        {
            // Clears the selection left by SelectAll before the typed text is parsed and
            // normalised.
            txt_Value.SelectionStart = 0;
            txt_Value.SelectionLength = 0;
            FillSelectedTime();
        }

        /// <summary>
        /// Opens (or closes) the list of the hours to pick from.
        /// </summary>
        private void RightButton_Click(object sender, RoutedEventArgs e)
        {
            if (pop_Time.IsOpen)
            {
                pop_Time.IsOpen = false;
                return;
            }
            // The list is rebuilt on each opening, so it reflects the current start time, dates
            // and interval.
            FillCombo();
            pop_Time.IsOpen = true;
        }

        private void lst_Hours_Opened(object sender, EventArgs e)
        {
            // Brings the current choice into view when the list opens.
            if (lst_Hours.SelectedItem != null)
            {
                lst_Hours.ScrollIntoView(lst_Hours.SelectedItem);
            }
        }

        private void lst_Hours_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Ignores selection changes while the popup is closed, such as any that arise when
            // FillCombo swaps ItemsSource before the popup opens.
            if (!pop_Time.IsOpen)
            {
                return;
            }
            // SelectedValue is cast to TimeSpan, so the list must expose each pair's Key as its
            // selected value.
            if (lst_Hours.SelectedValue != null)
            {
                this.SelectedTime = (TimeSpan)lst_Hours.SelectedValue;
            }
            pop_Time.IsOpen = false;
        }

        private void FillCombo()
        {
            TimeSpan startTime = this.workStartTime;
            TimeSpan step = new TimeSpan(0, this.interval, 0);
            bool showDuration = false;
            if (this.startDatePicker != null && this.endDatePicker != null && this.startTimePicker != null)
            {
                // Duration mode is used only when all three linked controls are set and both
                // pickers hold the same date. The list then starts one step after the start
                // picker's time, so no end time can equal the start.
                if (this.startDatePicker.SelectedDate == this.endDatePicker.SelectedDate)
                {
                    showDuration = true;
                    startTime = this.startTimePicker.SelectedTime.Add(step);
                }
            }
            List<KeyValuePair<TimeSpan, string>> items = new List<KeyValuePair<TimeSpan, string>>();
            TimeSpan current = startTime;
            // Steps until the day ends. For example, with a start time of 10:00 and an interval of
            // 30, the entries run 10:30 (+0.5h), 11:00 (+1h) and so on up to 23:30 (+13.5h).
            while (current.TotalHours < 24)
            {
                string text = current.ToString(this.timeFormat);
                if (showDuration)
                {
                    // The offset from the start time, printed in hours using the current culture's
                    // number format.
                    double minutes = current.TotalMinutes - this.startTimePicker.SelectedTime.TotalMinutes;
                    TimeSpan duration = new TimeSpan(0, (int)minutes, 0);
                    text = text + " (+" + duration.TotalHours.ToString() + "h)";
                }
                items.Add(new KeyValuePair<TimeSpan, string>(current, text));
                current = current.Add(step);
            }
            // If the first candidate already reaches 24 hours (for example, a start of 23:30 with
            // a 30-minute step gives 24:00), the loop adds nothing. A single 23:59 entry is then
            // offered instead.
            if (items.Count == 0)
            {
                TimeSpan lastTime = new TimeSpan(23, 59, 0);
                items.Add(new KeyValuePair<TimeSpan, string>(lastTime, lastTime.ToString(this.timeFormat)));
            }
            lst_Hours.ItemsSource = items;
            // NaN lets the list size itself; the fixed width applies only when the longer duration
            // labels are shown.
            lst_Hours.Width = showDuration ? 100 : double.NaN;
        }

        private void FillStringValue()
        {
            if (IsValueVisible)
            {
                this.StringValue = SelectedTime.ToString(this.timeFormat);
                return;
            }
            StringValue = "";
        }

        /// <summary>
        /// Parses StringValue into SelectedTime. Blank text resets to zero.
        /// </summary>
        private void FillSelectedTime()
        {
            if (string.IsNullOrWhiteSpace(this.StringValue))
            {
                this.SetDefaultString();
                return;
            }
            // Commas are accepted as separators, so "9,5" is read as 9:5.
            Match match = this.timeRegex.Match(this.StringValue.ToLower().Replace(",", ":"));
            string hours = match.Groups["hour"].Value.Trim();
            string minutes = match.Groups["min"].Value.Trim();
            if (!string.IsNullOrEmpty(hours))
            {
                this.FillHour(hours);
                return;
            }
            // Text with no digits at all, such as "abc", matches neither group and resets the time
            // to 00:00.
            if (string.IsNullOrEmpty(minutes))
            {
                this.SetDefaultString();
                return;
            }
            // A bare digit run is split into hours and minutes by its length. "7" becomes 7:00,
            // "930" becomes 9:30 and "1230" becomes 12:30. The pattern caps the run at four
            // digits, so "12345" is read as 12:34.
            switch (minutes.Length)
            {
                case 1:
                case 2:
                    minutes = minutes + ":00";
                    break;
                case 3:
                    minutes = minutes.Substring(0, 1) + ":" + minutes.Substring(1);
                    break;
                case 4:
                    minutes = minutes.Substring(0, 2) + ":" + minutes.Substring(2);
                    break;
                default:
                    this.SetDefaultString();
                    return;
            }
            this.FillHour(minutes);
        }

        private void SetDefaultString()
        {
            // The change callback runs only when the value really changes. FillStringValue is
            // therefore called explicitly so that text like "  " is still replaced with 00:00 when
            // the time was already zero.
            SelectedTime = TimeSpan.Zero;
            FillStringValue();
        }

        /// <summary>
        /// Parses the hour and minute parts independently. An empty, non-numeric or out-of-range
        /// part becomes 0. For example, "25:00" gives 00:00, "9:" gives 09:00 and "9:75" gives
        /// 09:00.
        /// </summary>
        private void FillHour(string hoursAndMinutes)
        {
            int hours = 0;
            int minutes = 0;
            string[] text = hoursAndMinutes.Split(':');
            if (text[0].Length > 0)
            {
                if (!int.TryParse(text[0].Trim(), out hours) || hours < 0 || hours > 23)
                {
                    hours = 0;
                }
            }
            if (text.Length > 1 && text[1].Length > 0)
            {
                if (!int.TryParse(text[1].Trim(), out minutes) || minutes < 0 || minutes > 59)
                {
                    minutes = 0;
                }
            }
            this.SelectedTime = new TimeSpan(hours, minutes, 0);
            // Normalises the text even when SelectedTime did not change, so typing "9:0" over
            // 09:00 still shows 09:00.
            this.FillStringValue();
        }
    }
}
