/*
 * A calendar entry that keeps its times in UTC and derives its local and displayed times from
 * them, and tells listeners when it is edited or removed. MoveAtDay and ResizeAtDay work out new
 * local times and pass them through f_SetDateTimeLocal to SetDateTimeUTC, which normalizes the UTC
 * range and rebuilds the derived fields; both then raise Dirty. A drag is bracketed by
 * Start_Move_Operation and Complete_Move_Operation, and the second raises Updated only if the
 * local start or end changed. CopyFrom and Clone copy times through SetDateTimeUTC, so derived
 * fields are rebuilt rather than copied.
 */
using System;

namespace CalreVo.Wpf
{
    public partial class vswCalendarEvent
    {

        private int _id_Event;

        private string _Text = string.Empty;
        private string _ChipText = string.Empty;

        private bool _isAllDay;
        private bool _isOneDay;
        private bool _isRecurrent;

        /// <summary>
        /// Local times set only by SetDateTimeUTC; for all-day entries they are the UTC dates with
        /// no time zone shift.
        /// </summary>
        private DateTime _time_StartDate;
        private DateTime _time_EndDate;

        private DateTime _UTC_StartDate;
        private DateTime _UTC_EndDate;

        /// <summary>
        /// Display end is one minute before an end that falls exactly at midnight, so such an entry
        /// is drawn as ending on the previous day.
        /// </summary>
        private DateTime _Display_StartDate;
        private DateTime _Display_EndDate;

        
        /// <summary>
        /// Snapshot of the local times taken by Start_Move_Operation and compared in
        /// Complete_Move_Operation.
        /// </summary>
        private DateTime _Time_move_open_StartDate;
        private DateTime _Time_move_open_EndDate;
        

        private eCalendarEventType _eventType = eCalendarEventType.Appointment;

        private CalendarRights _rights = new CalendarRights();
        private bool _isCanceled = false;
        private bool _isCompleted = false;

        private eCalendarIcon _rightIcon = eCalendarIcon.Inactive;

        private int _backColorIndex = -1;
        private int _foreColorIndex = -1;

        private int _GroupIndex = int.MaxValue;

        
        public vswCalendarEvent(int p_id_Event)
        {

            this._id_Event = p_id_Event;

        }
        public int id_Event { get { return this._id_Event; } }

        public virtual string Text { get => _Text; set => _Text = value; }
        public virtual string ChipText { get => _ChipText; set => _ChipText = value; }

        public bool isRecurrent { get => _isRecurrent; set => _isRecurrent = value; }
        public bool isAllDay { get => _isAllDay; }
        public bool isOneDay { get => _isOneDay; set => _isOneDay = value; }

        public DateTime UTC_StartDate { get => _UTC_StartDate; }
        public DateTime UTC_EndDate { get => _UTC_EndDate; }

        public DateTime StartDate { get => _time_StartDate; }
        public DateTime EndDate { get => _time_EndDate; }

        public DateTime Display_StartDate { get => _Display_StartDate; }
        public DateTime Display_EndDate { get => _Display_EndDate; }


        /// <summary>
        /// Computed from local times, which MoveAtDay relies on to keep the entry's length when it
        /// shifts the start.
        /// </summary>
        public TimeSpan Duration { get => EndDate - StartDate; }


        public CalendarRights Rights { get => _rights; set => _rights = value; }
        public bool IsCanceled { get => _isCanceled; set => _isCanceled = value; }

        public bool IsCompleted { get => _isCompleted; set => _isCompleted = value; }

        public eCalendarEventType EventType { get => _eventType; set => _eventType = value; }


        public eCalendarIcon RightIcon { get => _rightIcon; set => _rightIcon = value; }


        public int BackColorIndex { get => _backColorIndex; set => _backColorIndex = value; }

        public int ForeColorIndex { get => _foreColorIndex; set => _foreColorIndex = value; }


        internal int GroupIndex { get => _GroupIndex; set => _GroupIndex = value; }

        /// <summary>Row of the entry in the week it is drawn in, kept between layouts.</summary>
        public int DisplayRowIndex { get; set; }



        public event EventHandler Dirty = null;
        /// <summary>
        /// Dirty marks every time change made by MoveAtDay or a successful ResizeAtDay, while
        /// Updated is raised only by Complete_Move_Operation.
        /// </summary>
        protected void Raise_Dirty()
        {

            if (Dirty == null) return;

            Dirty(this, new EventArgs());
        }


        public event vswCalendarEventHandler Updated = null;
        protected void Raise_Updated()
        {

            if (Updated == null) return;

            Updated(this, new vswCalendarEventArgs(this));
        }


        public event vswCalendarEventHandler Removing = null;
        protected void Raise_Removing()
        {

            if (Removing == null) return;

            Removing(this, new vswCalendarEventArgs(this));
        }


        



        /// <summary>
        /// Keeps the hour and minute of the current start and drops its seconds, e.g. a 2-hour
        /// entry starting 14:30:45 moved to the 5th becomes 14:30 to 16:30 on the 5th.
        /// </summary>
        public void MoveAtDay(DateTime p_new_DayDate)
        {

           

            DateTime new_Start;
            DateTime new_End;

            DateTime d = p_new_DayDate.Date;

            d = d.AddHours(this.StartDate.Hour);

            new_Start = d.AddMinutes(this.StartDate.Minute);
            new_End = new_Start.Add(this.Duration);

            this.f_SetDateTimeLocal(new_Start, new_End);

            this.Raise_Dirty();

          
        }


        /// <summary>
        /// Left sets the start to p_new_Day as given and Right sets the end to the midnight after
        /// p_new_Day; any other side acts as Left. A day that would cross the other edge, or that
        /// equals the current edge, returns without raising Dirty.
        /// </summary>
        public void ResizeAtDay(DateTime p_new_Day, eCalendarSide p_direction)
        {

            switch (p_direction)
            {

                case eCalendarSide.Left:
                default:

                    // Display dates are used so that an end at midnight counts as the day before
                    // it.
                    if (p_new_Day > this.Display_EndDate.Date) return;

                    if (p_new_Day == this.Display_StartDate.Date) return;


                    this.f_SetDateTimeLocal(p_new_Day, this.EndDate);


                    this.Raise_Dirty();

                    break;

                case eCalendarSide.Right:

                    if (p_new_Day < this.Display_StartDate.Date) return;

                    if (p_new_Day == this.Display_EndDate.Date) return;

                    // The end is the midnight after the chosen day, so that day is fully covered,
                    // e.g. resizing right to the 7th gives an end of the 8th 00:00 and a display
                    // end of the 7th 23:59.
                    this.f_SetDateTimeLocal(this.StartDate, p_new_Day.AddDays(1d));


                    this.Raise_Dirty();


                    break;
            }

            

       
        }



        /// <summary>
        /// A null source does nothing. Text, the one-day flag, UTC times with the all-day flag,
        /// type and completed state are copied, and GroupIndex is reset to 0; ChipText, rights,
        /// colours, icon and the canceled flag keep this entry's own values.
        /// </summary>
        public void CopyFrom(vswCalendarEvent p_event)
        {

            if (p_event == null) return;

            this.Text = p_event.Text;

            this.isOneDay = p_event.isOneDay;

            this.SetDateTimeUTC(p_event.UTC_StartDate, p_event.UTC_EndDate, p_event.isAllDay);

            this.EventType = p_event.EventType;
            
            this.GroupIndex = 0;

            IsCompleted = p_event.IsCompleted;

        }

        /// <summary>
        /// The copy is always built with id 1, whatever the source's id, and filled through
        /// CopyFrom.
        /// </summary>
        public vswCalendarEvent Clone()
        {

            vswCalendarEvent new_event;

            new_event = new vswCalendarEvent(1);

            new_event.CopyFrom(this);

            return new_event;
        }


        /// <summary>
        /// Must be called before a drag, otherwise Complete_Move_Operation compares against an
        /// older snapshot.
        /// </summary>
        public void Start_Move_Operation()
        {


            _Time_move_open_StartDate = _time_StartDate;
            _Time_move_open_EndDate = _time_EndDate;

        }
        public void Complete_Move_Operation()
        {

            // Updated is raised when either the start or the end differs from the snapshot.
            if (_Time_move_open_StartDate == _time_StartDate)
            {

                if (_Time_move_open_EndDate == _time_EndDate)
                {

                    return;
                }
            }


            Raise_Updated();
        }


        public void Remove()
        {

            this.Raise_Removing();

        }


        /// <summary>
        /// Half-open test, so touching ranges do not overlap: display 10:00 to 11:00 against 11:00
        /// to 12:00 gives false.
        /// </summary>
        private bool f_Display_Is_Overlaping(DateTime p_Start, DateTime p_End)
        {
            if (this._Display_StartDate >= p_End) return false;

            return p_Start < this.Display_EndDate;

        }


        /// <summary>
        /// Inclusive test, so ranges that only touch at an end count as overlapping.
        /// </summary>
        private bool f_Is_Overlapping(DateTime _startA, DateTime _endA, DateTime _startB, DateTime _endB)
        {
            return _startA <= _endB && _startB <= _endA;
        }

        public void f_SetDateTimeLocal(DateTime p_StartDate, DateTime p_EndDate)
        {

            // All-day values are relabelled as UTC without shifting, since SetDateTimeUTC only
            // keeps their dates; timed values are read as local and converted.
            if (this.isAllDay)
            {

                SetDateTimeUTC(
                   DateTime.SpecifyKind(p_StartDate, DateTimeKind.Utc),
                   DateTime.SpecifyKind(p_EndDate, DateTimeKind.Utc),
                   this.isAllDay);

            }
            else
            {
                SetDateTimeUTC(
                    TimeZoneInfo.ConvertTimeToUtc(DateTime.SpecifyKind(p_StartDate, DateTimeKind.Local)),
                    TimeZoneInfo.ConvertTimeToUtc(DateTime.SpecifyKind(p_EndDate, DateTimeKind.Local)),
                    this.isAllDay);
            }
        }


        



        /// <summary>
        /// Sets the entry's UTC start and end and whether it lasts whole days, and derives its local
        /// and displayed times. False when either time is unset (MinValue).
        /// </summary>
        public bool SetDateTimeUTC(DateTime p_UTC_StartDate, DateTime p_UTC_EndDate, bool p_isAllDay)
        {
            this._UTC_StartDate = p_UTC_StartDate;
            this._UTC_EndDate = p_UTC_EndDate;
            this._isAllDay = p_isAllDay;

            return SetDateTimeUTC();
        }

        /// <summary>
        /// An unset (MinValue) start or end clears every local and display time and returns false;
        /// an end before the start is raised to equal the start.
        /// </summary>
        private bool SetDateTimeUTC()
        {


            if (this._UTC_StartDate == DateTime.MinValue || this._UTC_EndDate == DateTime.MinValue)
            {
                this._time_StartDate = DateTime.MinValue;
                this._time_EndDate = DateTime.MinValue;

                this._Display_StartDate = DateTime.MinValue;
                this._Display_EndDate = DateTime.MinValue;

                return false;
            }


            if (this._UTC_EndDate < this._UTC_StartDate)
            {
                this._UTC_EndDate = this._UTC_StartDate;
            }



            // An all-day entry whose UTC start and end share a date gets its end pushed a day
            // later. Both times are then cut to dates, e.g. UTC 5th 08:00 to 5th 17:00 becomes the
            // 5th to the 6th, displayed until the 5th 23:59.
            if (this.isAllDay)
            {

                //KeepForAllday = 1 day
                if (this._UTC_StartDate.Date == this._UTC_EndDate.Date)
                {
                    this._UTC_EndDate = this._UTC_StartDate.AddDays(1);
                }


                this._time_StartDate = this._UTC_StartDate.Date;
                this._Display_StartDate = this._time_StartDate;

                this._time_EndDate = this._UTC_EndDate.Date;
                this._Display_EndDate = this._time_EndDate.AddMinutes(-1);


            }
            else
            {


                // A timed entry with no length gets a 10-minute length.
                if (this._UTC_StartDate == this._UTC_EndDate)
                {
                    this._UTC_EndDate = this._UTC_StartDate.AddMinutes(10);
                }


                this._time_StartDate = TimeZoneInfo.ConvertTimeFromUtc(this._UTC_StartDate, TimeZoneInfo.Local);
                this._Display_StartDate = this._time_StartDate;

                this._time_EndDate = TimeZoneInfo.ConvertTimeFromUtc(this._UTC_EndDate, TimeZoneInfo.Local);

                // A local end exactly at midnight is displayed one minute earlier, e.g. 22:00 to
                // 00:00 is displayed until 23:59 on the start day.
                if (this._time_EndDate.Date == this._time_EndDate)
                {
                    this._Display_EndDate = this._time_EndDate.AddMinutes(-1);
                }
                else
                {
                    this._Display_EndDate = this._time_EndDate;
                }
           
            }


            return true;
        }


    }
}
