/*
 * Drives claSourceGoogle through connection, calendar listing, event creation, change and
 * deletion, paged listing, attendees, recurring occurrences and contacts. Each test takes a new
 * random address, so the account, its calendar and its data are its own. Source prepares the
 * configuration and, by default, a saved token; Connected then asserts SeConnecter(false); Agenda
 * adds the account's calendar. A CalendarService built without credentials seeds events or reads
 * back what the source wrote, so some checks do not go through the source's own reading code.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using CalreVo.Sync;
using CalreVo.Sync.General;
using CalreVo.Sync.Google;
using Google.Apis.Auth.OAuth2.Responses;
using Google.Apis.Calendar.v3;
using Google.Apis.Calendar.v3.Data;
using Google.Apis.Services;
using Google.Apis.Util.Store;
using Xunit;

namespace ReflexClient.Tests
{
    // The Google source as claAppSynchroAgenda and claAppSynchroContact drive it, against the
    // calendar and contacts stand-ins, for accounts whose authorisation is already stored.
    public class GoogleSourceTests
    {
        /// <summary>
        /// Two days ahead at 09:00 UTC, inside the horizon of 30 days back and 60 days forward that
        /// Source sets. The latest event built from it, a week later, is still 9 days ahead.
        /// </summary>
        private static readonly DateTime Start = DateTime.UtcNow.Date.AddDays(2).AddHours(9);

        /// <summary>
        /// The Guid makes each address new; it serves as the account name, the token key and, in
        /// Agenda, the calendar id.
        /// </summary>
        private static string NewAddress() => "agenda." + Guid.NewGuid().ToString("N") + "@exemple.fr";

        private static CalendarService Service() => new CalendarService(new BaseClientService.Initializer());

        /// <summary>
        /// Sets up a source without connecting it. Each call gets its own temp token folder. Unless
        /// storedToken is false, a token is saved under the account address in the googleCalToken
        /// or googleCtcToken subfolder matching the source's service, so that SeConnecter(false)
        /// can find it.
        /// </summary>
        private static claSourceGoogle Source(claSourceGoogle source, bool storedToken = true)
        {
            string tokens = Path.Combine(Path.GetTempPath(), "rfx-tokens-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(tokens);
            string folder = Path.Combine(tokens, source.CurrentService == claSourceGoogle.eGoogleService.Calendar ? "googleCalToken" : "googleCtcToken");
            // The true argument makes FileDataStore use folder as a full path instead of one under
            // the user's application data. Wait blocks until the token is stored, before
            // SeConnecter can look for it.
            if (storedToken)
                new FileDataStore(folder, true).StoreAsync(source.AdrEmailSync, new TokenResponse { AccessToken = Guid.NewGuid().ToString("N"), RefreshToken = "refresh", ExpiresInSeconds = 3600, IssuedUtc = DateTime.UtcNow }).Wait();
            source.NomAppCli = "Reflex Client";
            source.IdAppCli = "client-id";
            source.SecretAppCli = "client-secret";
            source.TimeOutMsAuthUser = 120000;
            source.CheminStockageTokens = tokens;
            DateTime today = DateTime.UtcNow.Date;
            // Both date pairs run from 30 days before to 60 days after today in UTC, covering
            // every event these tests create.
            source.SetDatesHorizon(today.AddDays(-30), today.AddDays(60), today.AddDays(-30), today.AddDays(60));
            return source;
        }

        /// <summary>
        /// Asserting here with MsgLog as the message makes a failed connection show its log at the
        /// point of failure.
        /// </summary>
        private static claSourceGoogle Connected(claSourceGoogle source)
        {
            Source(source);
            Assert.True(source.SeConnecter(false), source.MsgLog);
            return source;
        }

        /// <summary>
        /// The calendar id is the account address, which is the id the first test expects for the
        /// primary calendar.
        /// </summary>
        private static claSourceGoogle Agenda(string address) => Connected(new claSourceGoogle(address, new claCalend(address, address, true)));

        private static CalendarEvent NewEvent(string title, params string[] attendees)
        {
            var evt = new CalendarEvent();
            // Initialiser reports failure by its return value and error text, so the text becomes
            // the assertion message; attendees start as Non_repondu.
            Assert.True(evt.Initialiser(null, title, "Ordre du jour", Start, Start.AddHours(1), "Salle 1", false, eTypeEvt.Rdv, true, out string error), error);
            foreach (string attendee in attendees)
                evt.AjouterParticipant(new claParticipant(attendee, eAgendaReponse.Non_repondu));
            return evt;
        }

        [Fact]
        public void SignedInAccountConnectsAndListsItsPrimaryCalendar()
        {
            string address = NewAddress();
            var source = Connected(new claSourceGoogle(address));

            var calendar = Assert.Single(source.RecupererListCalend(null));
            Assert.Equal(address, calendar.IdCalend);
            Assert.True(calendar.EstPrincipal);

            // Without a stored authorisation, an unattended connection gives up at once.
            var notSignedIn = Source(new claSourceGoogle(NewAddress()), storedToken: false);
            Assert.False(notSignedIn.SeConnecter(false));
        }

        [Fact]
        public void EventsAreAddedListedChangedAndDeleted()
        {
            string address = NewAddress();
            var source = Agenda(address);
            // Rdv events get the Banana colour; the next assertion reads the inserted event
            // straight from the service and expects colour id 5.
            source.ListAttribCouleur = new List<claAttributEvtCouleurGoogle> { new claAttributEvtCouleurGoogle(eCouleurEvtGoogle.Banana, eTypeEvt.Rdv) };
            var evt = NewEvent("Revue", "claire@exemple.fr");

            Assert.True(source.AjouterEvt(ref evt, false), source.MsgLog);
            Assert.Equal("5", Service().Events.List(address).Execute().Items.Single().ColorId);
            Assert.True(source.RecupererListEvt(false, out List<CalendarEvent> events, out int errors), source.MsgLog);
            var listed = Assert.Single(events);
            // One tuple comparison checks the uid, title, place and both UTC dates, and that the
            // error count from the listing is zero.
            Assert.Equal((evt.ICalUid, "Revue", "Salle 1", Start, Start.AddHours(1), 0), (listed.ICalUid, listed.Titre, listed.Lieu, listed.DateDebUtc, listed.DateFinUtc, errors));
            Assert.Equal("claire@exemple.fr", Assert.Single(listed.ListeParticipant).AdresseEmail);
            // True because the account itself created the event through AjouterEvt.
            Assert.True(listed.UserSyncEstOrganisateur);

            Assert.True(source.ModifierTitreEvt(evt.ICalUid, Start, "Revue annuelle", false), source.MsgLog);
            Assert.True(source.ModifierLieuEvt(evt.ICalUid, Start, "Salle 2", false), source.MsgLog);
            Assert.True(source.ModifierDescriptionEvt(evt.ICalUid, Start, "Bilan", false), source.MsgLog);
            // Dates change on the listed copy and go back as a whole through
            // ModifierDatesDebFinEvt. The other changes find the event by its uid and its original
            // Start.
            listed.ModifierDatesDebFin(Start.AddHours(2), Start.AddHours(3), false);
            Assert.True(source.ModifierDatesDebFinEvt(listed, false), source.MsgLog);
            Assert.True(source.RecupererEvtByIcalUid(evt.ICalUid, out CalendarEvent changed), source.MsgLog);
            Assert.Equal(("Revue annuelle", "Salle 2", "Bilan", Start.AddHours(2), Start.AddHours(3)), (changed.Titre, changed.Lieu, changed.Description, changed.DateDebUtc, changed.DateFinUtc));

            Assert.True(source.SupprimerEvt(evt.ICalUid, false), source.MsgLog);
            Assert.True(source.RecupererListEvt(false, out events, out errors), source.MsgLog);
            Assert.Empty(events);
        }

        [Fact]
        public void EventsBeyondTheFirstResultPageAreListed()
        {
            string address = NewAddress();
            var source = Agenda(address);
            var service = Service();
            // 300 events, one minute apart from Start, are inserted straight through the service.
            // The count of 300 passes only if the listing goes past the first page of results.
            for (int i = 0; i < 300; i++)
                service.Events.Insert(new Event { Summary = "Créneau " + i, Start = new EventDateTime { DateTime = Start.AddMinutes(i) }, End = new EventDateTime { DateTime = Start.AddMinutes(i + 1) } }, address).Execute();

            Assert.True(source.RecupererListEvt(false, out List<CalendarEvent> events, out int errors), source.MsgLog);
            Assert.Equal(300, events.Count);
        }

        [Fact]
        public void AttendeesAreAddedAnsweredAndRemoved()
        {
            string address = NewAddress();
            var source = Agenda(address);
            // An invitation organised by another address, with the account as an attendee that has
            // not answered, so the source works on an event it does not own.
            var invitation = new Event
            {
                Summary = "Comité",
                Start = new EventDateTime { DateTime = Start },
                End = new EventDateTime { DateTime = Start.AddHours(1) },
                Organizer = new Event.OrganizerData { Email = "direction@exemple.fr" },
                Attendees = new List<EventAttendee> { new EventAttendee { Email = address, ResponseStatus = "needsAction" } }
            };
            string uid = Service().Events.Insert(invitation, address).Execute().ICalUID;

            Assert.True(source.AjouterParticEvt(uid, "marc@exemple.fr", false), source.MsgLog);
            // The reply is set on the account's own attendee entry, which the assertions below
            // find by its address.
            Assert.True(source.ModifierStatutReponseUserSync(uid, eAgendaReponse.OUI, false), source.MsgLog);
            Assert.True(source.RecupererEvtByIcalUid(uid, out CalendarEvent evt), source.MsgLog);
            Assert.False(evt.UserSyncEstOrganisateur);
            Assert.Equal(eAgendaReponse.OUI, evt.ListeParticipant.Single(p => p.AdresseEmail == address).Reponse);
            Assert.Contains(evt.ListeParticipant, p => p.AdresseEmail == "marc@exemple.fr");

            Assert.True(source.SupprimerParticEvt(uid, "marc@exemple.fr", false), source.MsgLog);
            Assert.True(source.RecupererEvtByIcalUid(uid, out evt), source.MsgLog);
            Assert.DoesNotContain(evt.ListeParticipant, p => p.AdresseEmail == "marc@exemple.fr");
        }

        [Fact]
        public void AttendeeAddressesAreCheckedBeforeBeingAdded()
        {
            var source = Agenda(NewAddress());
            var evt = NewEvent("Revue");
            Assert.True(source.AjouterEvt(ref evt, false), source.MsgLog);

            // Each wrong address lacks the @ and domain, the domain, or the local part, or
            // contains a space. Both the Google source and a local Outlook source that was never
            // connected must throw ArgumentException for each one rather than return false.
            foreach (string wrong in new[] { "claire", "claire@", "@exemple.fr", "claire martin@exemple.fr" })
            {
                Assert.Throws<ArgumentException>(() => source.AjouterParticEvt(evt.ICalUid, wrong, false));
                Assert.Throws<ArgumentException>(() => new CalreVo.Sync.Outlook_Local.claSourceOutlookLocal().AjouterParticEvt("uid", wrong, false));
            }
            Assert.True(source.AjouterParticEvt(evt.ICalUid, "claire.martin@exemple.fr", false), source.MsgLog);
        }

        [Fact]
        public void AnOccurrenceIsListedAndChangedThroughItsOwnUid()
        {
            string address = NewAddress();
            var source = Agenda(address);
            var service = Service();
            // A weekly master with two occurrences. Each occurrence is then inserted as its own
            // event, linked to the master by RecurringEventId and OriginalStartTime.
            var master = service.Events.Insert(new Event { Summary = "Point", Start = new EventDateTime { DateTime = Start }, End = new EventDateTime { DateTime = Start.AddHours(1) }, Recurrence = new List<string> { "RRULE:FREQ=WEEKLY;COUNT=2" } }, address).Execute();
            foreach (DateTime day in new[] { Start, Start.AddDays(7) })
                service.Events.Insert(new Event { Summary = "Point", Start = new EventDateTime { DateTime = day }, End = new EventDateTime { DateTime = day.AddHours(1) }, RecurringEventId = master.Id, OriginalStartTime = new EventDateTime { DateTime = day } }, address).Execute();

            Assert.True(source.RecupererListEvt(true, out List<CalendarEvent> events, out int errors), source.MsgLog);
            // With true as the first argument, both occurrences are expected among the listed
            // events, each flagged EstRecurrence.
            Assert.Equal(2, events.Count(e => e.EstRecurrence));
            var second = events.Single(e => e.DateDebUtc == Start.AddDays(7));
            // The change targets the second occurrence through its own ICalUid and start date.
            Assert.True(source.ModifierTitreEvt(second.ICalUid, second.DateDebUtc, "Point reporté", false), source.MsgLog);

            // Instances lists the master's occurrences; only the second one's title is expected to
            // have changed.
            var titles = service.Events.Instances(address, master.Id).Execute().Items.Select(e => e.Summary).ToList();
            Assert.Equal(new[] { "Point", "Point reporté" }, titles);
        }

        [Fact]
        public void ContactsAreAddedListedChangedAndDeletedInTheirGroup()
        {
            var source = Connected(new claSourceGoogle(NewAddress(), claSourceGoogle.eGoogleService.Contact));
            Assert.True(source.AjouterGroupeContact("Clients Reflex", out claGroupeContact group), source.MsgLog);
            // The group is passed by ref, and the contacts added next go into it.
            Assert.True(source.SetCurrentGroupeContact(ref group), source.MsgLog);
            var contact = new claContact { Nom = "Martin", Prenom = "Claire", EmailProfessionnel = "claire.martin@exemple.fr", NumeroTelMobile = "0600000000", NomSociete = "Exemple SA", AdrBureauVille = "Lyon" };

            Assert.True(source.AjouterContact(ref contact), source.MsgLog);
            Assert.True(source.RecupererListContact(out List<claContact> contacts, false), source.MsgLog);
            var listed = Assert.Single(contacts);
            Assert.Equal((contact.Id, "Martin", "Claire", "claire.martin@exemple.fr", "0600000000", "Exemple SA", "Lyon"),
                (listed.Id, listed.Nom, listed.Prenom, listed.EmailProfessionnel, listed.NumeroTelMobile, listed.NomSociete, listed.AdrBureauVille));

            contact.Fonction = "Acheteuse";
            Assert.True(source.ModifierContact(contact), source.MsgLog);
            Assert.True(source.RecupererContactById(contact.Id, out claContact changed), source.MsgLog);
            Assert.Equal(("Acheteuse", "Martin"), (changed.Fonction, changed.Nom));

            Assert.True(source.SupprimerContact(contact.Id), source.MsgLog);
            Assert.True(source.RecupererListContact(out contacts, true), source.MsgLog);
            Assert.Empty(contacts);
            // The group is deleted after its contact and must then be absent from the group list.
            Assert.True(source.SupprimerGroupeContact(group), source.MsgLog);
            Assert.True(source.RecupererListGroupeContact(out List<claGroupeContact> groups), source.MsgLog);
            Assert.DoesNotContain(groups, g => g.Id == group.Id);
        }
    }
}
