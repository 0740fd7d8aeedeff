// Stand-in for the Google GData contacts libraries (Google.GData.Client, Google.GData.Contacts,
// Google.GData.Extensions), with only the members that CalreVo.Sync calls. There is no network
// here: the contacts and groups given to ContactsRequest are kept in memory for the life of the
// process, one account per access token, and answered from there. A new account holds the system
// group every account has, as on the service. Groups live in the groups feed and contacts in the
// contacts feed: an entry is posted to, and found in, its own feed only.
using System;
using System.Collections.Generic;
using System.Linq;
using Google.GData.Client;
using Google.GData.Contacts;
using Google.GData.Extensions;

namespace Google.GData.Client
{
    public class RequestSettings
    {
        public RequestSettings(string applicationName, string authSubToken)
        {
            Application = applicationName;
            Token = authSubToken;
        }

        public string Application { get; }
        internal string Token { get; }
    }

    public class Entry
    {
        public string Id { get; set; }
        public string Title { get; set; }
        public string Content { get; set; }
    }

    public class Feed<T>
    {
        public Feed(IEnumerable<T> entries) { Entries = entries; }
        public IEnumerable<T> Entries { get; }
    }

    public class FeedQuery
    {
        public FeedQuery(string uri) { Uri = uri; }
        public string Uri { get; }
        public int NumberToRetrieve { get; set; }
    }
}

namespace Google.GData.Contacts
{
    public class ContactsQuery : FeedQuery
    {
        public ContactsQuery(string uri) : base(uri) { }
        public string Group { get; set; }

        public static string CreateContactsUri(string user) => "https://www.google.com/m8/feeds/contacts/" + user + "/full";
    }

    public class GroupsQuery
    {
        public static string CreateGroupsUri(string user) => "https://www.google.com/m8/feeds/groups/" + user + "/full";
    }
}

namespace Google.GData.Extensions
{
    public class Name
    {
        public string FamilyName { get; set; }
        public string GivenName { get; set; }
        public string FullName { get; set; }
    }

    public class EMail
    {
        public EMail(string address) { Address = address; }
        public string Address { get; set; }
        public bool Primary { get; set; }
        public string Rel { get; set; }
    }

    public class PhoneNumber
    {
        public PhoneNumber(string value) { Value = value; }
        public string Value { get; set; }
        public bool Primary { get; set; }
        public string Rel { get; set; }
    }

    public class StructuredPostalAddress
    {
        public string Street { get; set; }
        public string City { get; set; }
        public string Postcode { get; set; }
        public string Country { get; set; }
        public string Rel { get; set; }
    }

    public class Organization
    {
        public string Name { get; set; }
        public string Title { get; set; }
        public string Rel { get; set; }
    }

    public class GroupMembership
    {
        public string HRef { get; set; }
    }
}

namespace Google.Contacts
{
    public class Contact : Entry
    {
        public Name Name { get; } = new Name();
        public List<EMail> Emails { get; } = new List<EMail>();
        public List<PhoneNumber> Phonenumbers { get; } = new List<PhoneNumber>();
        public List<StructuredPostalAddress> PostalAddresses { get; } = new List<StructuredPostalAddress>();
        public List<Organization> Organizations { get; } = new List<Organization>();
        public List<GroupMembership> GroupMembership { get; } = new List<GroupMembership>();
    }

    public class Group : Entry
    {
    }

    public class ContactsRequest
    {
        // access token -> the account's contacts and groups
        private static readonly Dictionary<string, List<Entry>> s_comptes = new Dictionary<string, List<Entry>>();
        private readonly List<Entry> m_entries;

        public ContactsRequest(RequestSettings settings)
        {
            lock (s_comptes)
            {
                if (!s_comptes.TryGetValue(settings.Token, out m_entries))
                {
                    m_entries = new List<Entry> { new Group { Id = "https://www.google.com/m8/feeds/groups/default/base/6", Title = "System Group: My Contacts" } };
                    s_comptes[settings.Token] = m_entries;
                }
            }
        }

        public Feed<Group> GetGroups() => new Feed<Group>(Snapshot<Group>());

        public Feed<T> Get<T>(FeedQuery query) where T : Entry
        {
            IEnumerable<T> entries = Snapshot<T>();
            if (query is ContactsQuery contacts && contacts.Group != null)
                entries = entries.Where(e => (e as Contact)?.GroupMembership.Exists(g => g.HRef == contacts.Group) == true);
            if (query.NumberToRetrieve > 0)
                entries = entries.Take(query.NumberToRetrieve);
            return new Feed<T>(entries.ToList());
        }

        public T Insert<T>(Uri feedUri, T entry) where T : Entry
        {
            if (entry is Group != (Feed(feedUri) == "groups/"))
                throw new InvalidOperationException("Bad Request: " + feedUri);
            lock (m_entries)
            {
                // The caller's own object is stored and returned here, and Update below does the
                // same, so later changes the caller makes to it also change the account's entry.
                // The library instead returns a new entry read back from the service's response.
                entry.Id = feedUri.AbsoluteUri.Replace("/full", "/base") + "/" + Guid.NewGuid().ToString("N");
                m_entries.Add(entry);
            }
            return entry;
        }

        public T Retrieve<T>(Uri entryUri) where T : Entry
        {
            string id = entryUri.Segments.Last();
            return Snapshot<T>().FirstOrDefault(e => e.Id.EndsWith("/" + id) && e.Id.Contains("/feeds/" + Feed(entryUri))) ?? throw new InvalidOperationException("Not Found: " + entryUri);
        }

        public T Update<T>(T entry) where T : Entry
        {
            lock (m_entries)
            {
                int index = m_entries.FindIndex(e => e.Id == entry.Id);
                if (index < 0)
                    throw new InvalidOperationException("Not Found: " + entry.Id);
                m_entries[index] = entry;
            }
            return entry;
        }

        public void Delete<T>(T entry) where T : Entry
        {
            lock (m_entries)
            {
                if (m_entries.RemoveAll(e => e.Id == entry.Id) == 0)
                    throw new InvalidOperationException("Not Found: " + entry.Id);
            }
        }

        // "contacts/" or "groups/": the feed a URI names, after /m8/feeds/.
        private static string Feed(Uri uri) => uri.Segments[3];

        private List<T> Snapshot<T>()
        {
            lock (m_entries)
                return m_entries.OfType<T>().ToList();
        }
    }
}
