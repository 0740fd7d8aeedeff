/*
 * Tests claSourceOutlookLocal on an account added to the profile of the running Outlook for each
 * test. NewAccount adds the account and connects a separate source with SeConnecter(true) only to
 * list mailboxes, then returns the new account's mailbox. Each test then builds its own source on
 * that mailbox and connects it with SeConnecter(false). Results are checked on the Outlook folders
 * and items themselves as well as through the source.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CalreVo.Sync;
using CalreVo.Sync.General;
using CalreVo.Sync.Outlook_Local;
using Microsoft.Office.Interop.Outlook;
using OutlookStandIn;
using Xunit;

namespace ReflexClient.Tests
{
    // The local Outlook source as claAppSynchroAgenda and claAppSynchroContact drive it, connected
    // to the in-memory Outlook stand-in. (Its event searches go through filter texts that are
    // hidden strings, so they are not run here.)
    public class OutlookSourceTests
    {
        private static readonly DateTime Start = DateTime.UtcNow.Date.AddDays(2).AddHours(9);

        // A new mail account in the running Outlook, and its mailbox as the configuration window
        // picks it.
        private static (Account account, claCompteMailOutlook mailAccount) NewAccount()
        {
            // A new random address keeps this account apart from the others already in the
            // profile, so Assert.Single finds just its mailbox.
            string address = "outlook." + Guid.NewGuid().ToString("N") + "@exemple.fr";
            Account account = Profile.Current.AddAccount(address);
            var config = new claSourceOutlookLocal();
            Assert.True(config.SeConnecter(true), config.MsgLog);
            Assert.True(config.RecupererListCompteMailOutlook(out List<claCompteMailOutlook> accounts), config.MsgLog);
            return (account, Assert.Single(accounts, a => a.AdrEmail == address));
        }

        [Fact]
        public void EventsGoToTheConfiguredCalendarWithTheirCategoryAndAttendees()
        {
            var (account, mailAccount) = NewAccount();
            MAPIFolder calendar = account.DeliveryStore.GetDefaultFolder(OlDefaultFolders.olFolderCalendar);
            // The source works on the account's default calendar, named by its EntryID.
            var source = new claSourceOutlookLocal(mailAccount, new claCalend(calendar.EntryID, calendar.Name, true));
            source.ListeCateg = new List<claCategOutlookLocal>
            {
                new claCategOutlookLocal("Reflex - Bleu", OlCategoryColor.olCategoryColorBlue, eTypeEvt.Rdv),
                new claCategOutlookLocal("Reflex - Vert", OlCategoryColor.olCategoryColorGreen, eTypeEvt.Tache)
            };
            DateTime today = DateTime.UtcNow.Date;
            source.SetDatesHorizon(today.AddDays(-30), today.AddDays(60), today.AddDays(-30), today.AddDays(60));
            Assert.True(source.SeConnecter(false), source.MsgLog);
            // Connecting creates the categories of ListeCateg in the account's store, by name and
            // in the order given.
            Assert.Equal(new[] { "Reflex - Bleu", "Reflex - Vert" }, account.DeliveryStore.Categories.Cast<Category>().Select(c => c.Name));

            var evt = new CalendarEvent();
            Assert.True(evt.Initialiser(null, "Revue", "Ordre du jour", Start, Start.AddHours(1), "Salle 1", false, eTypeEvt.Rdv, true, out string error), error);
            evt.AjouterParticipant(new claParticipant("claire@exemple.fr", eAgendaReponse.Non_repondu));
            Assert.True(source.AjouterEvt(ref evt, true), source.MsgLog);

            var appointment = Assert.Single(calendar.Items.Cast<AppointmentItem>());
            // GlobalAppointmentID carries the event's ICalUid. The category is the one mapped to
            // Rdv, so it is Reflex - Bleu rather than the Tache category.
            Assert.Equal((evt.ICalUid, "Revue", "Ordre du jour", "Salle 1", "Reflex - Bleu"), (appointment.GlobalAppointmentID, appointment.Subject, appointment.Body, appointment.Location, appointment.Categories));
            Assert.Equal((Start, Start.AddHours(1)), (appointment.StartUTC, appointment.EndUTC));
            // Recipients is indexed from 1 in the Outlook object model, so this is the first
            // attendee; with an attendee, the item is expected to be a meeting.
            Assert.Equal("claire@exemple.fr", appointment.Recipients[1].Address);
            Assert.Equal(OlMeetingStatus.olMeeting, appointment.MeetingStatus);

            // A calendar that can no longer be opened fails the connection.
            var gone = new claSourceOutlookLocal(mailAccount, new claCalend("gone", "Ancien agenda", false)) { ListeCateg = source.ListeCateg };
            Assert.False(gone.SeConnecter(false));
        }

        [Fact]
        public void ContactsAreAddedReadChangedAndDeletedInTheCurrentGroup()
        {
            var (account, mailAccount) = NewAccount();
            var source = new claSourceOutlookLocal(mailAccount);
            Assert.True(source.SeConnecter(false), source.MsgLog);
            MAPIFolder folder = account.DeliveryStore.GetDefaultFolder(OlDefaultFolders.olFolderContacts);
            // The name given here does not last: the ref call rewrites the group, and its name
            // comes back as the folder's, Contacts.
            var group = new claGroupeContact(folder.EntryID, "Contacts Reflex");
            Assert.True(source.SetCurrentGroupeContact(ref group), source.MsgLog);
            Assert.Equal("Contacts", group.Nom);

            var contact = new claContact { Nom = "Martin", Prenom = "Claire", EmailProfessionnel = "claire.martin@exemple.fr", NumeroTelMobile = "0600000000", NomSociete = "Exemple SA", AdrDomicileVille = "Lyon" };
            Assert.True(source.AjouterContact(ref contact), source.MsgLog);
            Assert.True(source.RecupererContactById(contact.Id, out claContact read), source.MsgLog);
            Assert.Equal(contact, read);

            contact.Fonction = "Acheteuse";
            Assert.True(source.ModifierContact(contact), source.MsgLog);
            Assert.True(source.RecupererContactById(contact.Id, out read), source.MsgLog);
            Assert.Equal("Acheteuse", read.Fonction);
            // Exactly one contact with the same Id remains after the change, so ModifierContact
            // changed it in place rather than adding a second.
            Assert.True(source.RecupererListContact(out List<claContact> contacts, true), source.MsgLog);
            Assert.Equal(contact.Id, Assert.Single(contacts).Id);

            Assert.True(source.SupprimerContact(contact.Id), source.MsgLog);
            Assert.True(source.RecupererListContact(out contacts, true), source.MsgLog);
            Assert.Empty(contacts);
        }
    }
}
