// Stand-in for the Outlook application (the COM server of ProgId Outlook.Application), with only
// the members CalreVo.Sync calls, over the Outlook declarations that CalreVo.Sync ships. There is
// no COM here: claSourceOutlookLocal finds OutlookApplication by its class id among the loaded
// assemblies. The profile (mail accounts, their stores and folders, appointments, contacts and
// categories) is kept in memory for the life of the process. Nothing is mailed: Send only marks
// the item sent. The stores expose no MAPI properties, and GetOccurrence does not check a date
// against the series' pattern.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using Microsoft.Office.Interop.Outlook;

namespace OutlookStandIn
{
    /// <summary>
    /// All objects hang from the one static Profile.Current, which both Session and GetNamespace
    /// return. AddAccount makes a root mailbox folder holding a Calendar and a Contacts folder,
    /// plus an account that delivers to that store. Items join their folder's Content list only
    /// when saved, and lookups by EntryID walk every folder tree through AllFolders. Restrict and
    /// the table read item properties by reflection, so only properties declared on the item
    /// classes can be filtered or queried. An appointment becomes a series once its pattern is
    /// asked for; occurrences are built on demand and kept in the pattern's exception list when
    /// saved or deleted.
    /// </summary>
    [Guid("0006F03A-0000-0000-C000-000000000046"), ProgId("Outlook.Application")]
    public class OutlookApplication : Application
    {
        public NameSpace Session => Profile.Current;

        // The MAPI namespace is the only one there is.
        public NameSpace GetNamespace(string Type) => Profile.Current;

        public Explorer ActiveExplorer() => Profile.Current.Explorer;
    }

    /// <summary>The explorer: the mails selected in it (put there by whoever plays the user).</summary>
    public class OutlookExplorer : Explorer, Selection
    {
        public readonly List<object> Selected = new List<object>();
        public Selection Selection => this;
        public int Count => Selected.Count;
        public object this[object Index] => Selected[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => Selected.ToList().GetEnumerator();
    }

    /// <summary>A mail: saved as a text file of its subject and body; its attachments keep their bytes.</summary>
    public class OutlookMail : MailItem
    {
        public string Subject { get; set; }
        public string Body { get; set; }
        public readonly AttachmentList AttachmentFiles = new AttachmentList();
        public Attachments Attachments => AttachmentFiles;
        /// <summary>
        /// The Type argument is ignored, so asking for a .msg or HTML format still writes this
        /// plain text, where Outlook writes the format requested.
        /// </summary>
        public void SaveAs(string Path, object Type) =>
            System.IO.File.WriteAllText(Path, "Subject: " + Subject + Environment.NewLine + Environment.NewLine + Body);
    }

    public class AttachmentList : List<OutlookAttachment>, Attachments { }

    public class OutlookAttachment : Attachment
    {
        public string FileName { get; set; }
        public byte[] Content { get; set; }
        public void SaveAsFile(string Path) => System.IO.File.WriteAllBytes(Path, Content);
    }

    public class Profile : NameSpace
    {
        public static readonly Profile Current = new Profile();
        public readonly OutlookExplorer Explorer = new OutlookExplorer();
        private readonly List<OutlookAccount> m_accounts = new List<OutlookAccount>();
        private readonly FolderList m_roots = new FolderList(null);

        /// <summary>Adds a mail account: its store's mailbox folder holds a calendar and contacts.</summary>
        public Account AddAccount(string smtpAddress)
        {
            var store = new OutlookStore(smtpAddress);
            var mailbox = m_roots.AddFolder(smtpAddress, store, 0);
            store.Calendar = mailbox.SubFolders.AddFolder("Calendar", store, OlItemType.olAppointmentItem);
            store.Contacts = mailbox.SubFolders.AddFolder("Contacts", store, OlItemType.olContactItem);
            var account = new OutlookAccount { SmtpAddress = smtpAddress, DeliveryStore = store };
            m_accounts.Add(account);
            return account;
        }

        public Folders Folders => m_roots;
        public Accounts Accounts => new AccountList(m_accounts);

        public MAPIFolder GetFolderFromID(string EntryIDFolder, object EntryIDStore) =>
            m_roots.AllFolders().FirstOrDefault(f => f.EntryID == EntryIDFolder) ?? throw NotFound(EntryIDFolder);

        public object GetItemFromID(string EntryIDItem, object EntryIDStore) =>
            m_roots.AllFolders().SelectMany(f => f.Content).FirstOrDefault(i => i.EntryID == EntryIDItem) ?? throw NotFound(EntryIDItem);

        // The address entries here are SMTP ones, identified by their address.
        public AddressEntry GetAddressEntryFromID(string ID) => new OutlookAddressEntry { Address = ID };

        internal static COMException NotFound(string id) => new COMException("The operation failed. An object could not be found: " + id);
    }

    public class OutlookAccount : Account
    {
        public string SmtpAddress { get; internal set; }
        public Store DeliveryStore { get; internal set; }
    }

    public class AccountList : Accounts
    {
        private readonly List<OutlookAccount> m_accounts;
        internal AccountList(List<OutlookAccount> accounts) { m_accounts = accounts; }
        public int Count => m_accounts.Count;
        public Account this[object Index] => m_accounts[Convert.ToInt32(Index) - 1];
        public IEnumerator GetEnumerator() => m_accounts.ToList().GetEnumerator();
    }

    public class OutlookStore : Store
    {
        internal OutlookStore(string owner) { Owner = owner; }
        internal string Owner { get; }
        internal OutlookFolder Calendar, Contacts;
        public string StoreID { get; } = Guid.NewGuid().ToString("N");
        public Categories Categories { get; } = new CategoryList();
        public PropertyAccessor PropertyAccessor => new OutlookPropertyAccessor();

        public MAPIFolder GetDefaultFolder(OlDefaultFolders FolderType) =>
            FolderType == OlDefaultFolders.olFolderCalendar ? Calendar : FolderType == OlDefaultFolders.olFolderContacts ? Contacts : throw Profile.NotFound(FolderType.ToString());
    }

    public class OutlookPropertyAccessor : PropertyAccessor
    {
        /// <summary>
        /// Every schema name throws here, for appointments as well as stores, where Outlook returns
        /// the property's value.
        /// </summary>
        public object GetProperty(string SchemaName) => throw new COMException("The property \"" + SchemaName + "\" is unknown or cannot be found.");
        public string BinaryToString(object Value) => BitConverter.ToString((byte[])Value).Replace("-", "");
    }

    public class OutlookAddressEntry : AddressEntry
    {
        public string Address { get; internal set; }
    }

    public class OutlookCategory : Category
    {
        public string Name { get; internal set; }
        public object Color { get; internal set; }
    }

    public class CategoryList : Categories
    {
        private readonly List<OutlookCategory> m_categories = new List<OutlookCategory>();
        /// <summary>
        /// ShortcutKey is ignored here, though Outlook assigns it to the new category.
        /// </summary>
        public Category Add(string Name, object Color, object ShortcutKey)
        {
            var category = new OutlookCategory { Name = Name, Color = Color };
            m_categories.Add(category);
            return category;
        }
        public IEnumerator GetEnumerator() => m_categories.ToList().GetEnumerator();
    }

    public class OutlookFolder : Folder
    {
        internal readonly List<OutlookItem> Content = new List<OutlookItem>();
        private readonly OutlookStore m_store;
        private readonly FolderList m_parent;

        internal OutlookFolder(string name, OutlookStore store, OlItemType type, FolderList parent)
        {
            Name = name;
            m_store = store;
            DefaultItemType = type;
            m_parent = parent;
            SubFolders = new FolderList(store);
        }

        internal FolderList SubFolders { get; }
        public string EntryID { get; } = Guid.NewGuid().ToString("N");
        public string Name { get; }
        public OlItemType DefaultItemType { get; }
        public Store Store => m_store;
        public string StoreID => m_store.StoreID;
        public Folders Folders => SubFolders;
        public Items Items => new ItemList(this, Content);
        /// <summary>
        /// The folder is dropped at once with all its items and subfolders; Outlook instead moves a
        /// deleted folder into Deleted Items.
        /// </summary>
        public void Delete() => m_parent.Remove(this);
        /// <summary>
        /// Filter and TableContents are ignored here, so the table lists every item of the folder,
        /// while Outlook's table holds only the rows that match the filter.
        /// </summary>
        public Table GetTable(object Filter, object TableContents) => new OutlookTable(this);
    }

    public class FolderList : Folders
    {
        private readonly List<OutlookFolder> m_folders = new List<OutlookFolder>();
        private readonly OutlookStore m_store;
        internal FolderList(OutlookStore store) { m_store = store; }

        public int Count => m_folders.Count;

        /// <summary>
        /// Only olFolderContacts gives a contacts folder here; every other type, mail or tasks
        /// included, gives an appointment folder, whereas Outlook makes the kind of folder asked
        /// for. Type is cast to OlDefaultFolders, so it must be one of those values.
        /// </summary>
        public MAPIFolder Add(string Name, object Type) =>
            AddFolder(Name, m_store, (OlDefaultFolders)Type == OlDefaultFolders.olFolderContacts ? OlItemType.olContactItem : OlItemType.olAppointmentItem);

        public IEnumerator GetEnumerator() => m_folders.ToList().GetEnumerator();

        internal OutlookFolder AddFolder(string name, OutlookStore store, OlItemType type)
        {
            var folder = new OutlookFolder(name, store, type, this);
            m_folders.Add(folder);
            return folder;
        }

        internal void Remove(OutlookFolder folder) => m_folders.Remove(folder);

        internal IEnumerable<OutlookFolder> AllFolders() => m_folders.SelectMany(f => new[] { f }.Concat(f.SubFolders.AllFolders())).ToList();
    }

    public class ItemList : Items
    {
        private readonly OutlookFolder m_folder;
        private readonly List<OutlookItem> m_items;
        internal ItemList(OutlookFolder folder, List<OutlookItem> items) { m_folder = folder; m_items = items; }

        public int Count => m_items.Count;
        public object this[object Index] => m_items[Convert.ToInt32(Index) - 1];

        // A new item joins the folder when it is saved.
        public object Add(object Type) => m_folder.DefaultItemType == OlItemType.olContactItem ? new OutlookContact(m_folder) : (object)new OutlookAppointment(m_folder);

        public Items Restrict(string Filter) => new ItemList(m_folder, m_items.Where(Condition(Filter)).ToList());

        public IEnumerator GetEnumerator() => m_items.ToList().GetEnumerator();

        // Outlook's filter form: [Property] op value terms joined by AND / OR, read left to right.
        private static Func<OutlookItem, bool> Condition(string filter)
        {
            // Terms are folded strictly left to right, so A OR B AND C means (A OR B) AND C.
            // Parentheses, NOT and @SQL= filters do not match the pattern and throw here, though
            // Outlook accepts them.
            var terms = Regex.Matches(filter, @"\G\s*(?:(AND|OR)\s+)?\[(\w+)\]\s*(<=|>=|<>|=|<|>)\s*(?:'([^']*)'|(\w+))\s*", RegexOptions.IgnoreCase).Cast<Match>().ToList();
            if (terms.Count == 0 || terms.Sum(m => m.Length) != filter.Length || terms[0].Groups[1].Success)
                throw new COMException("Cannot parse condition. Error at \"" + filter + "\".");
            return item => terms.Skip(1).Aggregate(Holds(item, terms[0]), (acc, m) => m.Groups[1].Value.ToUpper() == "AND" ? acc && Holds(item, m) : acc || Holds(item, m));
        }

        private static bool Holds(OutlookItem item, Match term)
        {
            var property = item.GetType().GetProperty(term.Groups[2].Value) ?? throw new COMException("The property \"" + term.Groups[2].Value + "\" is unknown.");
            object actual = property.GetValue(item);
            string text = term.Groups[4].Success ? term.Groups[4].Value : term.Groups[5].Value;
            int cmp = actual is DateTime date ? date.CompareTo(DateTime.Parse(text)) : actual is bool flag ? flag.CompareTo(bool.Parse(text)) : string.Compare(Convert.ToString(actual), text, StringComparison.OrdinalIgnoreCase);
            switch (term.Groups[3].Value)
            {
                case "=": return cmp == 0;
                case "<>": return cmp != 0;
                case "<": return cmp < 0;
                case "<=": return cmp <= 0;
                case ">": return cmp > 0;
                default: return cmp >= 0;
            }
        }
    }

    public abstract class OutlookItem
    {
        internal OutlookFolder Folder;
        protected OutlookItem(OutlookFolder folder) { Folder = folder; }

        // Given on the first save, as Outlook does.
        public string EntryID { get; private set; }
        public DateTime LastModificationTime { get; private set; }

        public virtual void Save()
        {
            EntryID = EntryID ?? Guid.NewGuid().ToString("N");
            LastModificationTime = DateTime.Now;
            if (!Folder.Content.Contains(this))
                Folder.Content.Add(this);
        }

        /// <summary>
        /// The item simply leaves its folder; Outlook moves a deleted item into Deleted Items.
        /// </summary>
        public virtual void Delete() => Folder.Content.Remove(this);
    }

    public class OutlookContact : OutlookItem, ContactItem
    {
        internal OutlookContact(OutlookFolder folder) : base(folder) { }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string Email1Address { get; set; }
        public string Email2Address { get; set; }
        public string Email3Address { get; set; }
        public string BusinessTelephoneNumber { get; set; }
        public string HomeTelephoneNumber { get; set; }
        public string BusinessFaxNumber { get; set; }
        public string MobileTelephoneNumber { get; set; }
        public string HomeFaxNumber { get; set; }
        public string OtherTelephoneNumber { get; set; }
        public string PrimaryTelephoneNumber { get; set; }
        public string Body { get; set; }
        public string JobTitle { get; set; }
        public string CompanyName { get; set; }
        public string BusinessAddressStreet { get; set; }
        public string BusinessAddressCity { get; set; }
        public string BusinessAddressPostalCode { get; set; }
        public string BusinessAddressCountry { get; set; }
        public string HomeAddressStreet { get; set; }
        public string HomeAddressCity { get; set; }
        public string HomeAddressPostalCode { get; set; }
        public string HomeAddressCountry { get; set; }
        public string OtherAddressStreet { get; set; }
        public string OtherAddressCity { get; set; }
        public string OtherAddressPostalCode { get; set; }
        public string OtherAddressCountry { get; set; }
    }

    public class OutlookAppointment : OutlookItem, AppointmentItem
    {
        private readonly OutlookAppointment m_master;
        private readonly DateTime m_originalDate;
        private OutlookPattern m_pattern;

        internal OutlookAppointment(OutlookFolder folder) : base(folder) { }

        // An occurrence of a series, from its master's values.
        internal OutlookAppointment(OutlookAppointment master, DateTime start) : base(master.Folder)
        {
            // Recipients and ReminderSet are not copied, so an occurrence starts with no
            // recipients and ReminderSet true, while Outlook's occurrences carry the series'
            // attendees.
            m_master = master;
            m_originalDate = start;
            Subject = master.Subject;
            Body = master.Body;
            Location = master.Location;
            Categories = master.Categories;
            AllDayEvent = master.AllDayEvent;
            MeetingStatus = master.MeetingStatus;
            Start = start;
            End = start + (master.End - master.Start);
            GlobalAppointmentID = master.GlobalAppointmentID;
        }

        public string GlobalAppointmentID { get; } = Guid.NewGuid().ToString("N").ToUpper();
        public object Parent => m_master ?? (object)Folder;
        public string Subject { get; set; }
        public string Body { get; set; }
        public string Location { get; set; }
        public string Categories { get; set; }
        public bool AllDayEvent { get; set; }
        public DateTime Start { get; set; }
        public DateTime End { get; set; }
        public DateTime StartUTC { get => Start.ToUniversalTime(); set => Start = value.ToLocalTime(); }
        public DateTime EndUTC { get => End.ToUniversalTime(); set => End = value.ToLocalTime(); }
        public bool IsRecurring => m_pattern != null || m_master != null;
        public OlMeetingStatus MeetingStatus { get; set; }
        public Recipients Recipients { get; } = new RecipientList();
        public bool ReminderSet { get; set; } = true;
        public OlResponseStatus ResponseStatus { get; private set; }
        public bool Sent { get; private set; }
        public PropertyAccessor PropertyAccessor => new OutlookPropertyAccessor();

        // Items made in a mailbox are organized by its owner.
        public AddressEntry GetOrganizer() => new OutlookAddressEntry { Address = ((OutlookStore)Folder.Store).Owner };

        // Asking a single appointment for its pattern makes it a series, as in Outlook.
        public RecurrencePattern GetRecurrencePattern() => m_master != null ? m_master.GetRecurrencePattern() : m_pattern ?? (m_pattern = new OutlookPattern(this));

        public MeetingItem Respond(OlMeetingResponse Response, object fNoUI, object fAdditionalTextDialog)
        {
            ResponseStatus = (OlResponseStatus)(int)Response;
            return new OutlookMeetingItem();
        }

        public void Send() => Sent = true;

        // An occurrence saved or deleted becomes an exception of its series.
        public override void Save()
        {
            if (m_master == null)
                base.Save();
            else if (!m_master.m_pattern.Changed.Exists(e => e.AppointmentItem == this))
                m_master.m_pattern.Changed.Add(new OutlookException { OriginalDate = m_originalDate, AppointmentItem = this });
        }

        public override void Delete()
        {
            if (m_master == null)
                base.Delete();
            else
                m_master.m_pattern.Changed.Add(new OutlookException { OriginalDate = m_originalDate, Deleted = true });
        }
    }

    public class OutlookPattern : RecurrencePattern
    {
        private readonly OutlookAppointment m_master;
        internal readonly List<OutlookException> Changed = new List<OutlookException>();

        internal OutlookPattern(OutlookAppointment master)
        {
            m_master = master;
            PatternStartDate = master.Start.Date;
            StartTime = master.Start;
            DayOfWeekMask = (OlDaysOfWeek)(1 << (int)master.Start.DayOfWeek);
        }

        public OlRecurrenceType RecurrenceType { get; set; } = OlRecurrenceType.olRecursWeekly;
        public int Interval { get; set; } = 1;
        public OlDaysOfWeek DayOfWeekMask { get; set; }
        public int DayOfMonth { get; set; }
        public int MonthOfYear { get; set; }
        public int Instance { get; set; }
        public DateTime PatternStartDate { get; set; }
        public DateTime StartTime { get; set; }
        public bool NoEndDate { get; set; } = true;
        public int Occurrences { get; set; }
        public Exceptions Exceptions => new ExceptionList(Changed);

        public AppointmentItem GetOccurrence(DateTime StartDate)
        {
            var changed = Changed.Find(e => e.Deleted ? e.OriginalDate == StartDate : e.AppointmentItem.Start == StartDate);
            if (changed != null)
                return changed.Deleted ? throw Profile.NotFound(StartDate.ToString("s")) : changed.AppointmentItem;
            return new OutlookAppointment(m_master, StartDate);
        }
    }

    public class OutlookException : Microsoft.Office.Interop.Outlook.Exception
    {
        public DateTime OriginalDate { get; internal set; }
        public bool Deleted { get; internal set; }
        public AppointmentItem AppointmentItem { get; internal set; }
    }

    public class ExceptionList : Exceptions
    {
        private readonly List<OutlookException> m_exceptions;
        internal ExceptionList(List<OutlookException> exceptions) { m_exceptions = exceptions; }
        public IEnumerator GetEnumerator() => m_exceptions.ToList().GetEnumerator();
    }

    public class OutlookRecipient : Recipient
    {
        public string Address { get; internal set; }
        public int Type { get; set; }
        public OlResponseStatus MeetingResponseStatus { get; internal set; }
    }

    public class RecipientList : Recipients
    {
        private readonly List<OutlookRecipient> m_recipients = new List<OutlookRecipient>();
        public int Count => m_recipients.Count;
        public Recipient this[object Index] => m_recipients[Convert.ToInt32(Index) - 1];

        public Recipient Add(string Name)
        {
            var recipient = new OutlookRecipient { Address = Name, Type = (int)OlMeetingRecipientType.olRequired };
            m_recipients.Add(recipient);
            return recipient;
        }

        public void Remove(int Index) => m_recipients.RemoveAt(Index - 1);

        // SMTP addresses resolve; there is no address book for other names.
        public bool ResolveAll() => m_recipients.TrueForAll(r => r.Address.Contains("@"));

        public IEnumerator GetEnumerator() => m_recipients.ToList().GetEnumerator();
    }

    // A reply: there is nowhere to keep or send it here.
    public class OutlookMeetingItem : MeetingItem
    {
        public void Save() { }
        public void Send() { }
    }

    public class OutlookTable : Table, Columns
    {
        private readonly OutlookFolder m_folder;
        private readonly List<OutlookItem> m_rows;
        private int m_next;

        internal OutlookTable(OutlookFolder folder) { m_folder = folder; m_rows = folder.Content.ToList(); }

        public bool EndOfTable => m_next >= m_rows.Count;
        public Columns Columns => this;
        public Row GetNextRow() => new OutlookRow { m_item = m_rows[m_next++] };

        public void Add(string Name)
        {
            var itemType = m_folder.DefaultItemType == OlItemType.olContactItem ? typeof(OutlookContact) : typeof(OutlookAppointment);
            if (itemType.GetProperty(Name) == null)
                throw new COMException("The property \"" + Name + "\" is unknown.");
        }
    }

    public class OutlookRow : Row
    {
        internal OutlookItem m_item;
        public object this[object Index] => m_item.GetType().GetProperty((string)Index)?.GetValue(m_item);
    }
}
