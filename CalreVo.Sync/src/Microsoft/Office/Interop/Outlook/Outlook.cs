/*
 * COM interop declarations that let managed code call the Outlook object model for categories,
 * folders, item collections, the namespace and appointments. ComImport with Guid ties each
 * interface to its COM interface id, and DispId gives each member's dispatch id. InternalCall
 * marks members whose calls the runtime forwards to COM. BStr strings and Struct objects are
 * marshalled as BSTR and VARIANT. Since no InterfaceType attribute is given, each interface is
 * treated as dual and early-bound calls go by vtable slot in declaration order, so reordering or
 * inserting members changes which COM method a call reaches.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace Microsoft.Office.Interop.Outlook
{
	/// <summary>
	/// DefaultMember("Item") makes Item the default member for late-bound indexing.
	/// </summary>
	[ComImport]
	[Guid("000630E4-0000-0000-C000-000000000046")]
	[DefaultMember("Item")]
	public interface _Categories : IEnumerable
	{
		/// <summary>
		/// Color and ShortcutKey are optional VARIANTs; pass Type.Missing to leave them out.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(95)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Category Add([In] [MarshalAs(UnmanagedType.BStr)] string Name, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object Color, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object ShortcutKey);
	}
	/// <summary>
	/// Enumerable through IEnumerable, with Count read-only.
	/// </summary>
	[ComImport]
	[DefaultMember("Item")]
	[Guid("00063040-0000-0000-C000-000000000046")]
	public interface _Folders : IEnumerable
	{
		[DispId(80)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(80)]
			get;
		}

		/// <summary>
		/// Type is an optional VARIANT and can be omitted with Type.Missing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(95)]
		[return: MarshalAs(UnmanagedType.Interface)]
		MAPIFolder Add([In] [MarshalAs(UnmanagedType.BStr)] string Name, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object Type);
	}
	/// <summary>
	/// Items is enumerable and indexable; Restrict returns a filtered collection.
	/// </summary>
	[ComImport]
	[Guid("00063041-0000-0000-C000-000000000046")]
	public interface _Items : IEnumerable
	{
		[DispId(80)]
		int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(80)]
			get;
		}

		/// <summary>
		/// DispId 0 is the dispatch default member, and Index is a VARIANT, so callers may pass a
		/// number or a name.
		/// </summary>
		[DispId(0)]
		object this[[In] [MarshalAs(UnmanagedType.Struct)] object Index]
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(0)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		/// <summary>
		/// The new item comes back as IDispatch, so callers cast it to the item interface they
		/// expect.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(95)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		object Add([In] [Optional] [MarshalAs(UnmanagedType.Struct)] object Type);

		/// <summary>
		/// Filter is a BSTR in Outlook's restriction syntax; the result is a new Items collection.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(100)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Items Restrict([In] [MarshalAs(UnmanagedType.BStr)] string Filter);
	}
	/// <summary>
	/// Entry point to the folder tree, accounts and address entries.
	/// </summary>
	[ComImport]
	[Guid("00063002-0000-0000-C000-000000000046")]
	public interface _NameSpace
	{
		[DispId(8451)]
		Folders Folders
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(8451)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// EntryIDStore is optional; omit it with Type.Missing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(8456)]
		[return: MarshalAs(UnmanagedType.Interface)]
		MAPIFolder GetFolderFromID([In] [MarshalAs(UnmanagedType.BStr)] string EntryIDFolder, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object EntryIDStore);

		[DispId(64208)]
		Accounts Accounts
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(64208)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[DispId(64260)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		AddressEntry GetAddressEntryFromID([In] [MarshalAs(UnmanagedType.BStr)] string ID);
	}
	/// <summary>
	/// Appointment members; properties with only a getter are read-only through this interface.
	/// </summary>
	[ComImport]
	[Guid("00063033-0000-0000-C000-000000000046")]
	public interface _AppointmentItem
	{
		/// <summary>
		/// Returned as IDispatch, so the caller has to cast it to a concrete type.
		/// </summary>
		[DispId(61441)]
		object Parent
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(61441)]
			[return: MarshalAs(UnmanagedType.IDispatch)]
			get;
		}

		[DispId(37120)]
		string Body
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(37120)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(37120)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(36865)]
		string Categories
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(36865)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(36865)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Read-only: Outlook sets it whenever the item is saved.
		/// </summary>
		[DispId(12296)]
		DateTime LastModificationTime
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(12296)]
			get;
		}

		[DispId(55)]
		string Subject
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(55)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(55)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		/// <summary>
		/// Removes the item from its folder; the managed reference should not be used afterwards.
		/// </summary>
		[DispId(61514)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Delete();

		/// <summary>
		/// Property changes reach the store only once Save is called.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(61512)]
		void Save();

		[DispId(33301)]
		bool AllDayEvent
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33301)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33301)]
			[param: In]
			set;
		}

		[DispId(33294)]
		DateTime End
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33294)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: In]
			[DispId(33294)]
			set;
		}

		/// <summary>
		/// Read-only; the recurrence itself is reached through GetRecurrencePattern.
		/// </summary>
		[DispId(33315)]
		bool IsRecurring
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33315)]
			get;
		}

		[DispId(33288)]
		string Location
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33288)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33288)]
			[param: In]
			[param: MarshalAs(UnmanagedType.BStr)]
			set;
		}

		[DispId(33303)]
		OlMeetingStatus MeetingStatus
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33303)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: In]
			[DispId(33303)]
			set;
		}

		[DispId(63508)]
		Recipients Recipients
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(63508)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		[DispId(34051)]
		bool ReminderSet
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(34051)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(34051)]
			[param: In]
			set;
		}

		/// <summary>
		/// Read-only here; a reply goes through Respond instead.
		/// </summary>
		[DispId(33304)]
		OlResponseStatus ResponseStatus
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33304)]
			get;
		}

		/// <summary>
		/// Start and End are in local time, while StartUTC and EndUTC carry the same moments in
		/// UTC.
		/// </summary>
		[DispId(33293)]
		DateTime Start
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33293)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33293)]
			[param: In]
			set;
		}

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(61604)]
		[return: MarshalAs(UnmanagedType.Interface)]
		RecurrencePattern GetRecurrencePattern();

		/// <summary>
		/// fNoUI and fAdditionalTextDialog are optional VARIANTs; Type.Missing leaves them out.
		/// </summary>
		[DispId(62722)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		MeetingItem Respond([In] OlMeetingResponse Response, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object fNoUI, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object fAdditionalTextDialog);

		/// <summary>
		/// Sends the meeting to its recipients, as distinct from Save, which only stores it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(61557)]
		void Send();

		[DispId(64253)]
		PropertyAccessor PropertyAccessor
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(64253)]
			[return: MarshalAs(UnmanagedType.Interface)]
			get;
		}

		/// <summary>
		/// Read-only id shared by every copy of the same meeting.
		/// </summary>
		[DispId(64509)]
		string GlobalAppointmentID
		{
			[DispId(64509)]
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.BStr)]
			get;
		}

		/// <summary>
		/// Marshalled as DATE like Start, but in UTC.
		/// </summary>
		[DispId(33384)]
		DateTime StartUTC
		{
			[DispId(33384)]
			[MethodImpl(MethodImplOptions.InternalCall)]
			get;
			[DispId(33384)]
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: In]
			set;
		}

		[DispId(33385)]
		DateTime EndUTC
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33385)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(33385)]
			[param: In]
			set;
		}

		[DispId(64648)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		AddressEntry GetOrganizer();
	}
}
