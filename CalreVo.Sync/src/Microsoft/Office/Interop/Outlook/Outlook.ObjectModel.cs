/*
 * Declares members only, as interfaces and enums with no bodies, so every call through them lands
 * on whatever class implements them. The wrapper interfaces with empty bodies add no members of
 * their own; they take theirs from the underscore-prefixed interfaces they extend. Enum members
 * carry explicit numbers, and those numbers, not the names, are what passes through parameters and
 * properties typed with them.
 */
using System;
using System.Collections;
namespace Microsoft.Office.Interop.Outlook
{
	// The rest of the Outlook object model this assembly calls, beside the embedded declarations of
	// Outlook.cs: the coclass interfaces over them, the other objects and the enums, with the
	// members and values the calls use. There is no COM here: the application object is the
	// program's own class registered under Outlook's class id (see claSourceOutlookLocal).
	public interface Application
	{
		/// <summary>
		/// Session and GetNamespace both yield a NameSpace; the declarations do not say whether
		/// they return the same object.
		/// </summary>
		NameSpace Session { get; }
		NameSpace GetNamespace(string Type);
		Explorer ActiveExplorer();
	}
	// The explorer's selected mails (ReflexClient: a mail dragged from Outlook).
	public interface Explorer
	{
		Selection Selection { get; }
	}
	/// <summary>
	/// Selection can be walked with foreach as plain objects, or read one at a time through Count
	/// and the indexer.
	/// </summary>
	public interface Selection : IEnumerable
	{
		int Count { get; }
		/// <summary>
		/// The indexer takes and returns object, so a caller must cast each entry to the item
		/// interface it expects, such as MailItem.
		/// </summary>
		object this[object Index] { get; }
	}
	public interface MailItem
	{
		string Subject { get; }
		Attachments Attachments { get; }
		/// <summary>
		/// Type is object, so the caller picks the value and the interface checks nothing.
		/// </summary>
		void SaveAs(string Path, object Type);
	}
	public interface Attachments : IEnumerable
	{
		int Count { get; }
	}
	public interface Attachment
	{
		string FileName { get; }
		void SaveAsFile(string Path);
	}
	/// <summary>
	/// NameSpace adds GetItemFromID to the members of _NameSpace; the returned object still needs a
	/// cast.
	/// </summary>
	public interface NameSpace : _NameSpace
	{
		object GetItemFromID(string EntryIDItem, object EntryIDStore);
	}
	public interface MAPIFolder
	{
		string EntryID { get; }
		string Name { get; }
		string StoreID { get; }
		OlItemType DefaultItemType { get; }
		Folders Folders { get; }
		Items Items { get; }
		Store Store { get; }
		void Delete();
		/// <summary>
		/// Filter and TableContents are object, so an OlTableContents value such as olUserItems (0)
		/// can be passed in.
		/// </summary>
		Table GetTable(object Filter, object TableContents);
	}
	/// <summary>
	/// Folder adds nothing to MAPIFolder.
	/// </summary>
	public interface Folder : MAPIFolder { }
	public interface Folders : _Folders { }
	public interface Items : _Items { }
	public interface AppointmentItem : _AppointmentItem { }
	public interface Categories : _Categories { }
	public interface Category
	{
		string Name { get; }
	}
	public interface Accounts : IEnumerable
	{
		int Count { get; }
		/// <summary>
		/// Unlike Selection, this indexer returns an Account, so no cast is needed.
		/// </summary>
		Account this[object Index] { get; }
	}
	public interface Account
	{
		string SmtpAddress { get; }
		Store DeliveryStore { get; }
	}
	public interface Store
	{
		string StoreID { get; }
		Categories Categories { get; }
		PropertyAccessor PropertyAccessor { get; }
		MAPIFolder GetDefaultFolder(OlDefaultFolders FolderType);
	}
	public interface PropertyAccessor
	{
		object GetProperty(string SchemaName);
		string BinaryToString(object Value);
	}
	public interface AddressEntry
	{
		string Address { get; }
	}
	public interface Recipients : IEnumerable
	{
		int Count { get; }
		Recipient this[object Index] { get; }
		Recipient Add(string Name);
		/// <summary>
		/// Remove takes an int while the indexer takes object.
		/// </summary>
		void Remove(int Index);
		bool ResolveAll();
	}
	public interface Recipient
	{
		string Address { get; }
		/// <summary>
		/// Type is an int, not OlMeetingRecipientType, so olRequired must be cast to its number 1
		/// when assigned.
		/// </summary>
		int Type { get; set; }
		OlResponseStatus MeetingResponseStatus { get; }
	}
	public interface RecurrencePattern
	{
		OlRecurrenceType RecurrenceType { get; }
		int Interval { get; }
		OlDaysOfWeek DayOfWeekMask { get; }
		int DayOfMonth { get; }
		int MonthOfYear { get; }
		int Instance { get; }
		DateTime PatternStartDate { get; }
		DateTime StartTime { get; }
		bool NoEndDate { get; }
		int Occurrences { get; }
		Exceptions Exceptions { get; }
		AppointmentItem GetOccurrence(DateTime StartDate);
	}
	/// <summary>
	/// Exceptions declares no Count or indexer; foreach is the only way to read its entries.
	/// </summary>
	public interface Exceptions : IEnumerable { }
	/// <summary>
	/// Inside this namespace the bare name Exception means this interface, not System.Exception,
	/// even with the using System directive.
	/// </summary>
	public interface Exception
	{
		DateTime OriginalDate { get; }
		bool Deleted { get; }
		AppointmentItem AppointmentItem { get; }
	}
	public interface MeetingItem
	{
		void Save();
		void Send();
	}
	public interface ContactItem
	{
		string EntryID { get; }
		string FirstName { get; set; }
		string LastName { get; set; }
		string Email1Address { get; set; }
		string Email2Address { get; set; }
		string Email3Address { get; set; }
		string BusinessTelephoneNumber { get; set; }
		string HomeTelephoneNumber { get; set; }
		string BusinessFaxNumber { get; set; }
		string MobileTelephoneNumber { get; set; }
		string HomeFaxNumber { get; set; }
		string OtherTelephoneNumber { get; set; }
		string PrimaryTelephoneNumber { get; set; }
		string Body { get; set; }
		string JobTitle { get; set; }
		string CompanyName { get; set; }
		string BusinessAddressStreet { get; set; }
		string BusinessAddressCity { get; set; }
		string BusinessAddressPostalCode { get; set; }
		string BusinessAddressCountry { get; set; }
		string HomeAddressStreet { get; set; }
		string HomeAddressCity { get; set; }
		string HomeAddressPostalCode { get; set; }
		string HomeAddressCountry { get; set; }
		string OtherAddressStreet { get; set; }
		string OtherAddressCity { get; set; }
		string OtherAddressPostalCode { get; set; }
		string OtherAddressCountry { get; set; }
		void Save();
		void Delete();
	}
	public interface Table
	{
		bool EndOfTable { get; }
		Columns Columns { get; }
		/// <summary>
		/// EndOfTable is checked before each GetNextRow to know when to stop.
		/// </summary>
		Row GetNextRow();
	}
	public interface Columns
	{
		void Add(string Name);
	}
	public interface Row
	{
		/// <summary>
		/// Row values come back as object, read by the column names added through Columns.Add.
		/// </summary>
		object this[object Index] { get; }
	}
	public enum OlItemType { olAppointmentItem = 1, olContactItem = 2 }
	public enum OlDefaultFolders { olFolderCalendar = 9, olFolderContacts = 10 }
	public enum OlTableContents { olUserItems = 0 }
	public enum OlMeetingStatus { olNonMeeting = 0, olMeeting = 1, olMeetingCanceled = 5 }
	public enum OlMeetingRecipientType { olRequired = 1 }
	public enum OlMeetingResponse { olMeetingTentative = 2, olMeetingAccepted = 3, olMeetingDeclined = 4 }
	public enum OlResponseStatus { olResponseNone = 0, olResponseOrganized = 1, olResponseTentative = 2, olResponseAccepted = 3, olResponseDeclined = 4, olResponseNotResponded = 5 }
	/// <summary>
	/// Flags lets days combine as bits; for example, olMonday | olWednesday is 2 + 8 = 10.
	/// </summary>
	[Flags]
	public enum OlDaysOfWeek { olSunday = 1, olMonday = 2, olTuesday = 4, olWednesday = 8, olThursday = 16, olFriday = 32, olSaturday = 64 }
	/// <summary>
	/// There is no member with value 4, so casting 4 to OlRecurrenceType gives an unnamed value.
	/// </summary>
	public enum OlRecurrenceType { olRecursDaily = 0, olRecursWeekly = 1, olRecursMonthly = 2, olRecursMonthNth = 3, olRecursYearly = 5, olRecursYearNth = 6 }
	public enum OlCategoryColor { olCategoryColorRed = 0, olCategoryColorYellow = 3, olCategoryColorGreen = 4, olCategoryColorBlue = 7, olCategoryColorPurple = 8 }
}
