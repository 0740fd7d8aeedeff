// Stand-in for Google.Apis.Calendar.v3.Data: the resources CalreVo.Sync reads and writes. Copies
// hand out date-times in local time, as the client library gives them after a round trip.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Google.Apis.Calendar.v3.Data
{
    public class CalendarList
    {
        public IList<CalendarListEntry> Items { get; set; }
    }

    public class CalendarListEntry
    {
        public string Id { get; set; }
        public string Summary { get; set; }
        public bool? Primary { get; set; }
    }

    public class Events
    {
        public IList<Event> Items { get; set; }
        public string NextPageToken { get; set; }
    }

    public class Event
    {
        public class OrganizerData
        {
            public string Email { get; set; }
        }

        public string Id { get; set; }
        public string ICalUID { get; set; }
        public string Summary { get; set; }
        public string Description { get; set; }
        public string Location { get; set; }
        public string Status { get; set; }
        public string ColorId { get; set; }
        public bool? GuestsCanInviteOthers { get; set; }
        public EventDateTime Start { get; set; }
        public EventDateTime End { get; set; }
        public EventDateTime OriginalStartTime { get; set; }
        public DateTime? Updated { get; set; }
        public OrganizerData Organizer { get; set; }
        public string RecurringEventId { get; set; }
        public IList<string> Recurrence { get; set; }
        public IList<EventAttendee> Attendees { get; set; }

        /// <summary>
        /// The library's Event has no Copy; this one clones the event with its own start, end,
        /// original start, organizer, recurrence and attendee lists, and turns Updated into local
        /// time.
        /// </summary>
        internal Event Copy()
        {
            var copy = (Event)MemberwiseClone();
            copy.Start = Start?.Copy();
            copy.End = End?.Copy();
            copy.OriginalStartTime = OriginalStartTime?.Copy();
            copy.Updated = Updated?.ToLocalTime();
            copy.Organizer = Organizer == null ? null : new OrganizerData { Email = Organizer.Email };
            copy.Recurrence = Recurrence?.ToList();
            copy.Attendees = Attendees?.Select(a => new EventAttendee { Email = a.Email, ResponseStatus = a.ResponseStatus }).ToList();
            return copy;
        }
    }

    public class EventDateTime
    {
        public DateTime? DateTime { get; set; }
        public string Date { get; set; }
        public string TimeZone { get; set; }

        // A date-time without zone is read in local time; an all-day date starts at 00:00 UTC.
        internal DateTime Instant() => DateTime.HasValue
            ? (DateTime.Value.Kind == DateTimeKind.Unspecified ? System.DateTime.SpecifyKind(DateTime.Value, DateTimeKind.Local) : DateTime.Value).ToUniversalTime()
            : System.DateTime.SpecifyKind(System.DateTime.ParseExact(Date, "yyyy-MM-dd", null), DateTimeKind.Utc);

        /// <summary>
        /// Also absent from the library: a date-time comes back as the same instant in local time
        /// (one without a kind is read as local), while Date and TimeZone are kept as text.
        /// </summary>
        internal EventDateTime Copy() => new EventDateTime
        {
            DateTime = DateTime.HasValue ? Instant().ToLocalTime() : (DateTime?)null,
            Date = Date,
            TimeZone = TimeZone
        };
    }

    public class EventAttendee
    {
        public string Email { get; set; }
        public string ResponseStatus { get; set; }
    }
}
