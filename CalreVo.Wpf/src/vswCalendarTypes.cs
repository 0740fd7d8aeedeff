using System;

namespace CalreVo.Wpf
{
    /// <summary>Kind of a calendar entry; the client's own names for the same kinds share their values.</summary>
    public enum eCalendarEventType
    {
        Appointment,
        Task,
        Absence,
        Announcement,
        MEETING = Appointment,
        TASK = Task,
        EVENT = Absence
    }

    /// <summary>Icon shown at the right of a calendar entry.</summary>
    public enum eCalendarIcon
    {
        None,
        Inactive,
        New,
        Warning,
        Accept,
        Accept_Not_Certain,
        Refuse
    }

    /// <summary>Edge of an entry being resized: Left moves its first day, Right its last day.</summary>
    public enum eCalendarSide
    {
        None,
        Left,
        Right
    }

    /// <summary>What the user may do with a calendar entry.</summary>
    public class CalendarRights
    {
        public bool CanUserModifyDates { get; set; }
        public bool CanUserDelete { get; set; }
    }

    public delegate void vswCalendarEventHandler(object sender, vswCalendarEventArgs e);

    public class vswCalendarEventArgs : EventArgs
    {
        public vswCalendarEventArgs(vswCalendarEvent p_Event)
        {
            Event = p_Event;
        }

        public vswCalendarEvent Event { get; }
    }

    public delegate void vswClickEventHandler(object sender, vswClickEventArgs e);

    /// <summary>A click on a calendar day or entry, with the modifier keys and button used.</summary>
    public class vswClickEventArgs : EventArgs
    {
        public vswClickEventArgs(bool p_Control, bool p_Shift, bool p_RightClick)
        {
            Control = p_Control;
            Shift = p_Shift;
            RightClick = p_RightClick;
        }

        public bool Control { get; }
        public bool Shift { get; }
        public bool RightClick { get; }
    }
}
