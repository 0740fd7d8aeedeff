/*
 * Keeps the list of calendar events together with the display settings used to draw them: colours,
 * week numbering, work days, culture and resize state. AddEvent subscribes to each event's Dirty,
 * Updated and Removing events and raises them again from the calendar, so a host only has to
 * listen to one object. BeginLoad and EndLoad bracket a bulk load, and EndLoad raises Dirty once
 * through Update. Helper methods find events by id or by time overlap, turn a work-day bit mask
 * into a set of days, and map colour indexes to brushes with fallbacks.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Media;
using System.Windows;

namespace CalreVo.Wpf
{
    public class vswCalendar
    {
        #region FIELDS

        /// <summary>
        /// Starts at DateTime.MinValue rather than the default so a resize that has not recorded a
        /// date yet can be told apart.
        /// </summary>
        private           DateTime                _ResizingLastDate      = DateTime.MinValue;
        /// <summary>
        /// Readonly, so the list instance never changes; Clear empties it in place.
        /// </summary>
        private readonly  List<vswCalendarEvent>  _Events                ;
        private           List<int>               _ListEventsEditing     ;
        private           bool                    _IsGhostEventVisible   ;
        private           sbyte                   _ResizingDirection     ;
        private           vswCalendarEvent        _ResizingEvent         ;
        private           bool                    _IsLoading             ;
        private           bool                    _IsLocked              ;
        private           bool                    _IsReadOnly            ;
        private           bool                    _AddButtonVisible      ;
        private           CalendarWeekRule        _WeekRule              ; 
        private           DayOfWeek               _FirstDayOfWeek        ;
        /// <summary>
        /// A sorted set, so work days come out in DayOfWeek order (Sunday first) whatever order
        /// they were added in.
        /// </summary>
        private           SortedSet<DayOfWeek>    _WorkDays              ;
        private           List<Color>             _BackColorList         ;
        private           List<Color>             _ForeColorList         ;
        private           Color                   _ColumnHeaderBackColor ;
        private           Color                   _DateSelectionBackColor;
        private           Color                   _NoWorkingDateBackColor;
        private           Color                   _TodayColor            ;
        private           Color                   _AppointmentColor      ;
        private           Color                   _AppointmentFadedColor ;
        private           Color                   _RecurrentAppointmentColor;
        private           Color                   _RecurrentAppointmentFadedColor;
        private           Color                   _TaskColor             ;
        private           Color                   _TaskFadedColor        ;
        private           Color                   _AbsenceColor          ;
        private           Color                   _AbsenceFadedColor     ;
        private           CultureInfo             _UserCultureInfo       ;
        /// <summary>
        /// Default label for the week column; the host can replace it through WeekText.
        /// </summary>
        private           string                  _WeekText              = "Sem.";

        public event EventHandler Dirty; 
        /// <summary>
        /// Copies the delegate to a local before the null check so a handler removed on another
        /// thread between the check and the call cannot cause a null invocation; Raise_Updated and
        /// Raise_Removing follow the same pattern.
        /// </summary>
        protected void Raise_Dirty(EventArgs e) 
        {
            var handler = Dirty;
            if (handler != null)
                handler(this, e);
        }

        public event vswCalendarEventHandler Updated;
        protected void Raise_Updated(vswCalendarEventArgs e)
        {
            var handler = Updated;
            if (handler != null)
                handler(this, e);
        }

        public event vswCalendarEventHandler Removing;
        protected void Raise_Removing(vswCalendarEventArgs e)
        {
            var handler = Removing;
            if (handler != null) 
                handler(this, e);
        }

        #endregion


        /// <summary>
        /// IsLoading starts true and only EndLoad sets it back to false, so a new calendar counts
        /// as loading until EndLoad is called. Every colour starts with the same value until the
        /// host assigns its own.
        /// </summary>
        public vswCalendar()
        {
            _Events = new List<vswCalendarEvent>();

            ListEventsEditing      = new List<int>();
            IsLoading              = true;
            IsLocked               = false;
            IsReadOnly             = false;
            AddButtonVisible       = true;
            WeekRule               = CalendarWeekRule.FirstFourDayWeek;
            FirstDayOfWeek         = DayOfWeek.Monday;
            WorkDays               = new SortedSet<DayOfWeek>() { DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday };
            BackColorList          = new List<Color>();
            ForeColorList          = new List<Color>();

            ColumnHeaderBackColor          = (Color)ColorConverter.ConvertFromString("#FF808080");
            DateSelectionBackColor         = (Color)ColorConverter.ConvertFromString("#FF808080");
            NoWorkingDateBackColor         = (Color)ColorConverter.ConvertFromString("#FF808080");
            TodayColor                     = (Color)ColorConverter.ConvertFromString("#FF808080");
            AppointmentColor               = (Color)ColorConverter.ConvertFromString("#FF808080");
            AppointmentFadedColor          = (Color)ColorConverter.ConvertFromString("#FF808080");
            RecurrentAppointmentColor      = (Color)ColorConverter.ConvertFromString("#FF808080");
            RecurrentAppointmentFadedColor = (Color)ColorConverter.ConvertFromString("#FF808080");
            TaskColor                      = (Color)ColorConverter.ConvertFromString("#FF808080");
            TaskFadedColor                 = (Color)ColorConverter.ConvertFromString("#FF808080");
            AbsenceColor                   = (Color)ColorConverter.ConvertFromString("#FF808080");
            AbsenceFadedColor              = (Color)ColorConverter.ConvertFromString("#FF808080");
        }

        #region PROPERTIES

        /// <summary>
        /// Only the getter is public, but the list itself can still be changed. Events added
        /// straight to it skip the subscriptions made in AddEvent, so their changes are not
        /// forwarded.
        /// </summary>
        public List<vswCalendarEvent> Events { get { return _Events; } }

        public List<int> ListEventsEditing
        {
            get{ return _ListEventsEditing; }
            set{ _ListEventsEditing = value; }
        }

        public bool IsGhostEventVisible
        {
            get { return _IsGhostEventVisible; }
            set { _IsGhostEventVisible = value; }
        }

    	public sbyte ResizingDirection
        {
            get { return _ResizingDirection; }
            set { _ResizingDirection = value; }
        }

        public vswCalendarEvent ResizingEvent
        {
            get { return _ResizingEvent; }
            set { _ResizingEvent = value; }
        }
        
        public System.DateTime ResizingLastDate
        {
            get { return _ResizingLastDate; }
            set { _ResizingLastDate = value; }
        }

        public bool IsLoading
        {
            get { return _IsLoading; }
            private set { _IsLoading = value; }
        }

        public bool IsLocked
        {
            get { return _IsLocked; }
            set { _IsLocked = value; }
        }

        public bool IsReadOnly
        {
            get { return _IsReadOnly; }
            set { _IsReadOnly = value; }
        }

        public bool AddButtonVisible
        {
            get { return _AddButtonVisible; }
            set { _AddButtonVisible = value; }
        }

        public CalendarWeekRule WeekRule
        {
            get{ return _WeekRule; }
            set{ _WeekRule = value; }
        }

        public DayOfWeek FirstDayOfWeek
        {
            get{ return _FirstDayOfWeek; }
            set{ _FirstDayOfWeek = value; }
        }

        public SortedSet<DayOfWeek> WorkDays
        {
            get { return _WorkDays; }
            set { _WorkDays = value; }
        }

        public List<Color> BackColorList
        {
            get { return _BackColorList; }
            set { _BackColorList = value; }
        }

        public List<Color> ForeColorList
        {
            get { return _ForeColorList; }
            set { _ForeColorList = value; }
        }

        public Color ColumnHeaderBackColor
        {
            get { return _ColumnHeaderBackColor; }
            set { _ColumnHeaderBackColor = value; }
        }

        public Color DateSelectionBackColor
        {
            get { return _DateSelectionBackColor; }
            set { _DateSelectionBackColor = value; }
        }

        public Color NoWorkingDateBackColor
        {
            get { return _NoWorkingDateBackColor; }
            set { _NoWorkingDateBackColor = value; }
        }

        public Color TodayColor
        {
            get { return _TodayColor; }
            set { _TodayColor = value; }
        }

        public Color AppointmentColor
        {
            get { return _AppointmentColor; }
            set { _AppointmentColor = value; }
        }

        public Color AppointmentFadedColor
        {
            get { return _AppointmentFadedColor; }
            set { _AppointmentFadedColor = value; }
        }

        public Color RecurrentAppointmentColor
        {
            get { return _RecurrentAppointmentColor; }
            set { _RecurrentAppointmentColor = value; }
        }

        public Color RecurrentAppointmentFadedColor
        {
            get { return _RecurrentAppointmentFadedColor; }
            set { _RecurrentAppointmentFadedColor = value; }
        }

        public Color TaskColor
        {
            get { return _TaskColor; }
            set { _TaskColor = value; }
        }

        public Color TaskFadedColor
        {
            get { return _TaskFadedColor; }
            set { _TaskFadedColor = value; }
        }

        public Color AbsenceColor
        {
            get { return _AbsenceColor; }
            set { _AbsenceColor = value; }
        }

        public Color AbsenceFadedColor
        {
            get { return _AbsenceFadedColor; }
            set { _AbsenceFadedColor = value; }
        }

        public CultureInfo UserCultureInfo
        {
            get { return _UserCultureInfo; }
            set { _UserCultureInfo = value; }
        }

        public string WeekText
        {
            get { return _WeekText; }
            set { _WeekText = value; }
        }

        #endregion
        

        #region PUBLIC FUNCTIONS

        /// <summary>
        /// Only sets the flag and raises nothing; the matching EndLoad raises the single Dirty
        /// notification.
        /// </summary>
        public void BeginLoad() { _IsLoading = true; }

        public void EndLoad()
        {
            _IsLoading = false;
            // Raises Dirty once after the load, whether or not any events were added.
            Update();
        }

        /// <summary>
        /// Raises the calendar's Dirty with empty arguments, the same event the child events
        /// forward through OnEventDirty.
        /// </summary>
        public void Update() { Raise_Dirty(new EventArgs()); }

        /// <summary>
        /// Unsubscribes from each event before emptying the lists, so the removed events no longer
        /// forward their notifications into this calendar. ListEventsEditing is emptied as well.
        /// </summary>
        public void Clear()
        {
            try
            {
                foreach (vswCalendarEvent evt in Events)
                {
                    evt.Dirty   -= OnEventDirty;
                    evt.Updated -= OnEventUpdated;
                    evt.Removing-= OnEventRemoving;
                }
            } catch 
            {}

            Events                .Clear();
            ListEventsEditing     .Clear();
        }

        /// <summary>
        /// Has no duplicate check. Adding the same instance twice stores it twice and subscribes
        /// twice, so each of its Dirty events then reaches calendar listeners twice.
        /// </summary>
        public void AddEvent(vswCalendarEvent p_Event) 
        {

            Events.Add(p_Event);
            p_Event.Dirty   += OnEventDirty;
            p_Event.Updated += OnEventUpdated;
            p_Event.Removing+= OnEventRemoving;
        }

        /// <summary>
        /// Looks the event up by id and removes only the first match, with one unsubscription. An
        /// unknown id is ignored without error.
        /// </summary>
        public void RemoveEvent(int p_id_event)
        {
            var evt = FindEvent(p_id_event);

            if (evt != null)
            {
                evt.Dirty   -= OnEventDirty;
                evt.Updated -= OnEventUpdated;
                evt.Removing-= OnEventRemoving;

                Events.Remove(evt);
            }
        }


        public vswCalendarEvent FindEvent(int p_id_Event)
        {
            // Returns the first event with this id, or null when none matches.
            return Events.FirstOrDefault(a => a.id_Event == p_id_Event);
        }

        public List<vswCalendarEvent> FindEventsBetween(DateTime p_ViewStartDate, DateTime p_ViewEndDate)
        {
            // Overlap test with strict comparisons on both ends, so an event that only touches the
            // view edge is left out. Example: an event from 10:00 to 11:00 against a view from
            // 11:00 to 12:00 fails because 11:00 < 11:00 is false. An event from 10:30 to 11:15
            // passes both tests. Returns a new list, which is empty when nothing overlaps.
            return Events.FindAll(a => a.Display_StartDate < p_ViewEndDate && p_ViewStartDate < a.Display_EndDate);
        }

        /// <summary>
        /// Sets DisplayRowIndex back to 0 on every event so row positions can be assigned again
        /// from the start.
        /// </summary>
        public void Init_DisplayRowIndex_Events()
        {
            foreach (vswCalendarEvent event_i in Events)
            {
                event_i.DisplayRowIndex = 0;
            }
        }

        /// <summary>
        /// Reads p_flags as a bit mask with bit n standing for the DayOfWeek whose value is n:
        /// Sunday is 1, Monday 2, and so on up to Saturday at 64. Example: 62 (2+4+8+16+32) gives
        /// Monday to Friday, and 0 leaves no work days.
        /// </summary>
        public void SetWorkDays(int p_flags)
        {
            int value;
            // Clears the current set object in place instead of creating a new one, so any code
            // holding the set assigned through WorkDays sees the change.
            WorkDays.Clear();
            foreach (DayOfWeek dow in Enum.GetValues(typeof(DayOfWeek)))
            {
                // Each day's value is 0 to 6, so this is a single bit; the AND result is either 0
                // or that bit, and the test skips the day when the bit is not set.
                value = (int)Math.Pow(2, (int)dow);
                if ((p_flags & value) <= 0)
                    continue;
                WorkDays.Add(dow);
            }
        }

        /// <summary>
        /// Falls back to AppointmentColor when the index is negative or past the end of
        /// BackColorList, for example -1 or any index while the list is empty. Each call returns a
        /// new brush.
        /// </summary>
        public SolidColorBrush GetBackColorBrush(int p_color_index)
        {
            var Color = AppointmentColor;

            if ((p_color_index >= 0) && (p_color_index < BackColorList.Count))
                Color = BackColorList[p_color_index];

            return new SolidColorBrush(Color);
        }

        /// <summary>
        /// Returns a new brush for an index inside ForeColorList; otherwise it returns the shared,
        /// frozen Brushes.White, which callers cannot modify.
        /// </summary>
        public SolidColorBrush GetForeColorBrush(int p_color_index)
        {
            if ((p_color_index >= 0) && (p_color_index < ForeColorList.Count))
                return new SolidColorBrush(ForeColorList[p_color_index]);

            return System.Windows.Media.Brushes.White;
        }

        #endregion


        #region EVENT HANDLERS

        /// <summary>
        /// The three handlers forward a child event's notification with the child's own arguments;
        /// the sender is replaced by the calendar in the Raise_ methods.
        /// </summary>
        private void OnEventDirty(object p_Sender, EventArgs p_EventArgs) { Raise_Dirty(p_EventArgs); }

        private void OnEventUpdated(object p_Sender, vswCalendarEventArgs p_EventArgs) { Raise_Updated(p_EventArgs); }

        private void OnEventRemoving(object p_Sender, vswCalendarEventArgs p_EventArgs) { Raise_Removing(p_EventArgs); }

        

        #endregion


        /// <summary>
        /// Turns a value that converts to an integer into its single-bit flag, using the same
        /// layout as SetWorkDays; for example DayOfWeek.Wednesday (3) gives 8.
        /// </summary>
        private int GetFlag(object o)
        {
            return (int)Math.Pow(2, Convert.ToInt32(o));
        }

    }

}
