// Stand-in for Google.Apis.Calendar.v3 (the Calendar v3 client library), with only the members
// that CalreVo.Sync calls. There is no network here: the service keeps the events it is given in
// memory, one list per calendar, for the life of the process, and answers from them. Each signed-in
// user (the UserCredential given as HttpClientInitializer) has one primary calendar whose id is the
// user's address, as on the service. Recurrence rules are kept but not expanded: the instances of a
// series are the events inserted with its id as RecurringEventId. Listings come in pages of 250
// events, the service's default page size, each naming the token of the next.
using System;
using System.Collections.Generic;
using System.Linq;
using Google.Apis.Auth.OAuth2;
using Google.Apis.Calendar.v3.Data;
using Google.Apis.Services;

namespace Google.Apis.Calendar.v3
{
    public class CalendarService
    {
        public static class Scope
        {
            public const string Calendar = "https://www.googleapis.com/auth/calendar";
        }

        // calendar id -> events, shared by every service object of the process
        internal static readonly Dictionary<string, List<Event>> Agendas = new Dictionary<string, List<Event>>();

        public CalendarService(BaseClientService.Initializer initializer)
        {
            var credential = initializer.HttpClientInitializer as UserCredential;
            CalendarList = new CalendarListResource(credential?.UserId);
            Events = new EventsResource();
        }

        public CalendarListResource CalendarList { get; }
        public EventsResource Events { get; }

        internal static List<Event> Agenda(string calendarId)
        {
            if (!Agendas.TryGetValue(calendarId, out var events))
                Agendas[calendarId] = events = new List<Event>();
            return events;
        }

        /// <summary>
        /// Not-found cases throw InvalidOperationException in this stub, whereas the client library
        /// throws a GoogleApiException carrying HTTP status 404.
        /// </summary>
        internal static Exception NotFound(string what) => new InvalidOperationException("Not Found: " + what);

        // The page that starts at the position the token holds.
        internal static Events Page(IEnumerable<Event> events, string pageToken)
        {
            const int pageSize = 250;
            var all = events.ToList();
            // The token here is only the offset of the next page, so the second page of a listing
            // has the token "250". A token that is not a number throws FormatException, whereas
            // the client library throws GoogleApiException.
            int from = pageToken == null ? 0 : int.Parse(pageToken);
            return new Events
            {
                Items = all.Skip(from).Take(pageSize).Select(e => e.Copy()).ToList(),
                NextPageToken = from + pageSize < all.Count ? (from + pageSize).ToString() : null
            };
        }
    }

    public class CalendarListResource
    {
        private readonly string m_user;
        internal CalendarListResource(string user) { m_user = user; }

        public ListRequest List() => new ListRequest(m_user);

        public class ListRequest
        {
            private readonly string m_user;
            internal ListRequest(string user) { m_user = user; }

            public CalendarList Execute()
            {
                var list = new CalendarList { Items = new List<CalendarListEntry>() };
                if (m_user != null)
                    list.Items.Add(new CalendarListEntry { Id = m_user, Summary = m_user, Primary = true });
                return list;
            }
        }
    }

    public class EventsResource
    {
        public ListRequest List(string calendarId) => new ListRequest(calendarId);
        public InsertRequest Insert(Event body, string calendarId) => new InsertRequest(body, calendarId);
        public UpdateRequest Update(Event body, string calendarId, string eventId) => new UpdateRequest(body, calendarId, eventId);
        public InstancesRequest Instances(string calendarId, string eventId) => new InstancesRequest(calendarId, eventId);

        public class ListRequest
        {
            private readonly string m_calendarId;
            internal ListRequest(string calendarId) { m_calendarId = calendarId; }

            public DateTime? TimeMin { get; set; }
            public DateTime? TimeMax { get; set; }
            public bool? SingleEvents { get; set; }
            /// <summary>
            /// TimeZone is accepted but ignored in this stub, whereas the service uses it as the
            /// time zone of the response. The copies handed back here are always in local time.
            /// </summary>
            public string TimeZone { get; set; }
            public string ICalUID { get; set; }
            public string PageToken { get; set; }

            public Events Execute()
            {
                lock (CalendarService.Agendas)
                {
                    IEnumerable<Event> events = CalendarService.Agenda(m_calendarId).Where(e => e.Status != "cancelled");
                    if (ICalUID != null)
                        events = events.Where(e => e.ICalUID == ICalUID);
                    // Expanded listing: series masters give way to their instances.
                    if (SingleEvents == true)
                        events = events.Where(e => e.Recurrence == null || e.Recurrence.Count == 0);
                    if (TimeMin.HasValue)
                        events = events.Where(e => e.End.Instant() > TimeMin.Value.ToUniversalTime());
                    if (TimeMax.HasValue)
                        events = events.Where(e => e.Start.Instant() < TimeMax.Value.ToUniversalTime());
                    return CalendarService.Page(events, PageToken);
                }
            }
        }

        public class InsertRequest
        {
            public enum SendUpdatesEnum { All, ExternalOnly, None }

            private readonly Event m_body;
            private readonly string m_calendarId;
            internal InsertRequest(Event body, string calendarId) { m_body = body; m_calendarId = calendarId; }

            // Kept for the call's sake: there is no mail to send here.
            public SendUpdatesEnum? SendUpdates { get; set; }

            public Event Execute()
            {
                lock (CalendarService.Agendas)
                {
                    var agenda = CalendarService.Agenda(m_calendarId);
                    var evt = m_body.Copy();
                    evt.Id = evt.Id ?? Guid.NewGuid().ToString("N");
                    var master = agenda.Find(e => e.Id == evt.RecurringEventId);
                    evt.ICalUID = evt.ICalUID ?? (master != null ? master.ICalUID : evt.Id + "@google.com");
                    evt.Organizer = evt.Organizer ?? new Event.OrganizerData { Email = m_calendarId };
                    evt.Status = evt.Status ?? "confirmed";
                    evt.Updated = DateTime.UtcNow;
                    agenda.Add(evt);
                    return evt.Copy();
                }
            }
        }

        public class UpdateRequest
        {
            public enum SendUpdatesEnum { All, ExternalOnly, None }

            private readonly Event m_body;
            private readonly string m_calendarId, m_eventId;
            internal UpdateRequest(Event body, string calendarId, string eventId) { m_body = body; m_calendarId = calendarId; m_eventId = eventId; }

            public SendUpdatesEnum? SendUpdates { get; set; }

            public Event Execute()
            {
                lock (CalendarService.Agendas)
                {
                    var agenda = CalendarService.Agenda(m_calendarId);
                    int index = agenda.FindIndex(e => e.Id == m_eventId);
                    if (index < 0)
                        throw CalendarService.NotFound(m_eventId);
                    var evt = m_body.Copy();
                    evt.Id = m_eventId;
                    evt.Updated = DateTime.UtcNow;
                    agenda[index] = evt;
                    return evt.Copy();
                }
            }
        }

        public class InstancesRequest
        {
            private readonly string m_calendarId, m_eventId;
            internal InstancesRequest(string calendarId, string eventId) { m_calendarId = calendarId; m_eventId = eventId; }

            public string PageToken { get; set; }

            public Events Execute()
            {
                lock (CalendarService.Agendas)
                {
                    var agenda = CalendarService.Agenda(m_calendarId);
                    if (!agenda.Exists(e => e.Id == m_eventId))
                        throw CalendarService.NotFound(m_eventId);
                    return CalendarService.Page(agenda.Where(e => e.RecurringEventId == m_eventId && e.Status != "cancelled"), PageToken);
                }
            }
        }
    }
}
