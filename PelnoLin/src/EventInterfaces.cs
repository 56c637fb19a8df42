/*
 * Declares the managed side of a COM component: three creatable classes with per-index field
 * accessors, table operations and transaction execution, plus the outgoing event interfaces of the
 * session, table and transaction objects. Every method is extern with InternalCall, so the runtime
 * forwards each call to the underlying COM object. Strings cross as BSTRs, and object arguments
 * cross as IDispatch pointers or VARIANTs. Events run the other way: each dispatch source
 * interface has one managed delegate per method and an _Event interface bound to it by
 * ComEventInterface. Each source interface also has a provider whose accessors hook a handler to
 * the object's connection point.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PelnoLin
{
	/// <summary>
	/// ClassInterfaceType.None means no class interface is generated, so callers reach the object
	/// through IStructure, Structure or IStructure2. Each member takes an int index and returns a
	/// BSTR or an int for that index. The public members carry their own DispIds. The IStructure2
	/// members are explicit, so they can only be reached through an IStructure2 reference.
	/// </summary>
	[Guid("08AF38A8-587C-4C3B-AECF-8DB921522F78")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class StructureClass : IStructure, Structure, IStructure2
	{
		/// <summary>
		/// DispId 2 identifies this member to late-bound IDispatch callers. The returned BSTR is
		/// converted to a managed string by the marshaller.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string FieldName([In] int Index);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string FieldAcronym([In] int Index);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string FieldDispName([In] int Index);

		/// <summary>
		/// The result is a plain int passed through unchanged; what each value means is set by the
		/// COM object, not by this declaration.
		/// </summary>
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int FieldType([In] int Index);

		/// <summary>
		/// The parameter is named i rather than Index, but it is marshalled the same way, as a
		/// by-value int.
		/// </summary>
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int FieldNum([In] int i);

		/// <summary>
		/// Count is declared only as an explicit IStructure2 member, so code holding a
		/// StructureClass must cast it to IStructure2 to read it.
		/// </summary>
		extern int IStructure2.Count
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			get;
		}

		/// <summary>
		/// These explicit implementations carry no DispId. They are called through the IStructure2
		/// vtable, separately from the public virtual methods of the same names.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		extern string IStructure2.FieldName([In] int Index);


		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		extern string IStructure2.FieldAcronym([In] int Index);


		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		extern string IStructure2.FieldDispName([In] int Index);


		[MethodImpl(MethodImplOptions.InternalCall)]
		extern int IStructure2.FieldType([In] int Index);


		[MethodImpl(MethodImplOptions.InternalCall)]
		extern int IStructure2.FieldNum([In] int i);


		/// <summary>
		/// FieldVisible, FieldLinked and FieldCalculate have no DispId attribute. Each returns a
		/// raw int for the given index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int FieldVisible([In] int Index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int FieldLinked([In] int Index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int FieldCalculate([In] int Index);
	}


	/// <summary>
	/// ComSourceInterfaces names _ITableEvents as the outgoing interface, in a list closed by a
	/// double null. Implementing _ITableEvents_Event lets handlers be attached directly on a
	/// TableClass instance.
	/// </summary>
	[Guid("C87F177C-8808-46CA-AF1A-DD3F6AB5C329")]
	[ComSourceInterfaces("PelnoLin._ITableEvents\0\0")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class TableClass : ITable, Table, _ITableEvents_Event
	{
		/// <summary>
		/// Filter is marshalled as a VARIANT and marked Optional, so a caller may leave it out. The
		/// int result is whatever the COM method returns.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int GetData([In, Optional, MarshalAs(UnmanagedType.Struct)] object Filter);

		/// <summary>
		/// The structure object comes back as an IDispatch-marshalled object. Casting it to a
		/// structure interface, such as IStructure2 when Count is needed, performs a QueryInterface
		/// on the underlying object.
		/// </summary>
		[DispId(2)]
		public virtual extern object Structure { [DispId(2), MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.IDispatch)] get; }

		/// <summary>
		/// The session goes across as an IDispatch pointer and the name as a BSTR. ETableType is
		/// passed as its underlying integer value.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Open([In, MarshalAs(UnmanagedType.IDispatch)] object SrvrSession, [In, MarshalAs(UnmanagedType.BStr)] string Name, [In] ETableType Type);

		/// <summary>
		/// GetSlice takes the same optional VARIANT filter as GetData, but it has its own DispId,
		/// so it is a distinct call on the object.
		/// </summary>
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int GetSlice([In, Optional, MarshalAs(UnmanagedType.Struct)] object Filter);

		/// <summary>
		/// ESubscribtion is passed by value as its enum's integer.
		/// </summary>
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetOnlineUpdates([In] ESubscribtion Val);

		[DispId(8)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Clear();

		/// <summary>
		/// Insert and Modify both hand the row over as an IDispatch pointer. Delete identifies its
		/// target only by an int record id.
		/// </summary>
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Insert([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow);

		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Modify([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow);

		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Delete([In] int Recid);

		/// <summary>
		/// Field travels by reference as a VARIANT, so the caller can supply any value type the
		/// object accepts for it.
		/// </summary>
		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RetrieveField([In, MarshalAs(UnmanagedType.Struct)] ref object Field);

		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ClearRetrieveFields();

		/// <summary>
		/// Field and Value are by-reference VARIANTs, while Operation and Condition cross as enum
		/// integers. The int this returns has the same type as the FilterId that DeleteUpdateFilter
		/// takes.
		/// </summary>
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int AddUpdateFilter([In] int ParentId, [In] ELogicalOperation Operation, [In, MarshalAs(UnmanagedType.Struct)] ref object Field, [In] ECondition Condition, [In, MarshalAs(UnmanagedType.Struct)] ref object Value);

		[DispId(15)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void DeleteUpdateFilter([In] int FilterId);

		/// <summary>
		/// RetrieveUpdateField and ClearRetrieveUpdateFields have their own DispIds, separate from
		/// RetrieveField and ClearRetrieveFields.
		/// </summary>
		[DispId(16)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RetrieveUpdateField([In, MarshalAs(UnmanagedType.Struct)] ref object pIndexVar);

		[DispId(17)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ClearRetrieveUpdateFields();

		/// <summary>
		/// These extern events on a ComImport class are wired through the _ITableEvents_Event
		/// provider. Adding a handler here advises a sink on the table's connection point.
		/// </summary>
		public virtual extern event _ITableEvents_OnDataEventHandler OnData;
		public virtual extern event _ITableEvents_OnDataCompleteEventHandler OnDataComplete;
		public virtual extern event _ITableEvents_OnClearEventHandler OnClear;
		public virtual extern event _ITableEvents_OnCloseEventHandler OnClose;
		public virtual extern event _ITableEvents_OnInsertEventHandler OnInsert;
		public virtual extern event _ITableEvents_OnModifyEventHandler OnModify;
		public virtual extern event _ITableEvents_OnDeleteEventHandler OnDelete;
		public virtual extern event _ITableEvents_OnPartInsertEventHandler OnPartInsert;
	}


	/// <summary>
	/// Like TableClass, this names one source interface in a double-null-terminated list. Its
	/// events are exposed by implementing _ITransactionEvents_Event.
	/// </summary>
	[Guid("9EC6427B-3A80-4BB8-97C9-1B58E2AA0610")]
	[ComSourceInterfaces("PelnoLin._ITransactionEvents\0\0")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class TransactionClass : ITransaction, Transaction, _ITransactionEvents_Event
	{
		/// <summary>
		/// Execute sends the row as an IDispatch pointer and returns nothing, so failures surface
		/// only as exceptions from the COM call.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Execute([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Open([In, MarshalAs(UnmanagedType.IDispatch)] object SrvrSession, [In, MarshalAs(UnmanagedType.BStr)] string Name, [In] ETableType Type);

		/// <summary>
		/// OnClose is the only event this class offers.
		/// </summary>
		public virtual extern event _ITransactionEvents_OnCloseEventHandler OnClose;
	}



	/// <summary>
	/// This is a dispatch-only source interface. The session object calls its methods through
	/// IDispatch::Invoke by DispId, so these ids must match the ones the object fires.
	/// </summary>
	[Guid("94CE1FA2-C3F1-41D4-A41F-417539A95499")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _ISrvrSessionEvents
	{
		/// <summary>
		/// LoginResult arrives as a plain int code.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnLogin([In] int LoginResult);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnConnectionLost();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnMessage([In, MarshalAs(UnmanagedType.IDispatch)] object Msg);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnStatusMessage([In, MarshalAs(UnmanagedType.IDispatch)] object pStatusMessage);
	}



	/// <summary>
	/// The session delegates are ComVisible(false), so they are not exported to COM. Their
	/// parameter lists mirror the source interface methods, so arguments pass to the handler
	/// unchanged.
	/// </summary>
	[ComVisible(false)]
	public delegate void _ISrvrSessionEvents_OnConnectionLostEventHandler();

	[ComVisible(false)]
	public delegate void _ISrvrSessionEvents_OnLoginEventHandler([In] int LoginResult);

	[ComVisible(false)]
	public delegate void _ISrvrSessionEvents_OnMessageEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object Msg);

	[ComVisible(false)]
	public delegate void _ISrvrSessionEvents_OnStatusMessageEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object pStatusMessage);

	/// <summary>
	/// The .NET face of the session's source interface: the runtime creates the provider named here
	/// with the session object, and adding a handler advises a sink on its connection point.
	/// </summary>
	[ComEventInterface(typeof(_ISrvrSessionEvents), typeof(_ISrvrSessionEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ComVisible(false)]
	public interface _ISrvrSessionEvents_Event
	{
		/// <summary>
		/// Attaching handlers to these events on the session object is how code receives login
		/// results, connection loss and messages.
		/// </summary>
		event _ISrvrSessionEvents_OnLoginEventHandler OnLogin;
		event _ISrvrSessionEvents_OnConnectionLostEventHandler OnConnectionLost;
		event _ISrvrSessionEvents_OnMessageEventHandler OnMessage;
		event _ISrvrSessionEvents_OnStatusMessageEventHandler OnStatusMessage;
	}

	/// <summary>
	/// The event half of the provider: each event forwards to the provider's add_ and remove_
	/// methods, which advise and unadvise one sink helper per handler.
	/// </summary>
	internal sealed partial class _ISrvrSessionEvents_EventProvider
	{
		/// <summary>
		/// The explicit implementation keeps these events off the provider's public surface.
		/// Removal passes the delegate through to remove_OnLogin, so only a delegate equal to the
		/// one added is detached.
		/// </summary>
		event _ISrvrSessionEvents_OnLoginEventHandler _ISrvrSessionEvents_Event.OnLogin
		{
			add { add_OnLogin(value); }
			remove { remove_OnLogin(value); }
		}

		event _ISrvrSessionEvents_OnConnectionLostEventHandler _ISrvrSessionEvents_Event.OnConnectionLost
		{
			add { add_OnConnectionLost(value); }
			remove { remove_OnConnectionLost(value); }
		}

		event _ISrvrSessionEvents_OnMessageEventHandler _ISrvrSessionEvents_Event.OnMessage
		{
			add { add_OnMessage(value); }
			remove { remove_OnMessage(value); }
		}

		event _ISrvrSessionEvents_OnStatusMessageEventHandler _ISrvrSessionEvents_Event.OnStatusMessage
		{
			add { add_OnStatusMessage(value); }
			remove { remove_OnStatusMessage(value); }
		}
	}

	/// <summary>
	/// Every method here carries the table name, so one handler can serve several tables and tell
	/// them apart.
	/// </summary>
	[Guid("E27F12A4-E9BF-4C7F-8A12-0BACD6F91B5F")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _ITableEvents
	{
		/// <summary>
		/// Code is an int, DataRowSet an IDispatch pointer and TableName a BSTR, all in that order.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnData([In] int Code, [In, MarshalAs(UnmanagedType.IDispatch)] object DataRowSet, [MarshalAs(UnmanagedType.BStr)] string TableName);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnDataComplete([In] int Code, [MarshalAs(UnmanagedType.BStr)] string TableName);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnClear([MarshalAs(UnmanagedType.BStr)] string TableName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnClose([MarshalAs(UnmanagedType.BStr)] string TableName);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnInsert([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow, [MarshalAs(UnmanagedType.BStr)] string TableName);

		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnModify([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow, [MarshalAs(UnmanagedType.BStr)] string TableName);

		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnDelete([In] int Recid, [MarshalAs(UnmanagedType.BStr)] string TableName);

		/// <summary>
		/// OnPartInsert has the same parameters as OnInsert but DispId 8, so the object fires it
		/// separately and it reaches a different handler.
		/// </summary>
		[DispId(8)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnPartInsert([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow, [In, MarshalAs(UnmanagedType.BStr)] string TableName);
	}



	/// <summary>
	/// Each table delegate keeps the parameter order of its _ITableEvents method, with the table
	/// name always last.
	/// </summary>
	[ComVisible(false)]
	public delegate void _ITableEvents_OnClearEventHandler([MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnCloseEventHandler([MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnDataCompleteEventHandler([In] int Code, [MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnDataEventHandler([In] int Code, [In, MarshalAs(UnmanagedType.IDispatch)] object DataRowSet, [MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnDeleteEventHandler([In] int Recid, [MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnInsertEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow, [MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnModifyEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow, [MarshalAs(UnmanagedType.BStr)] string TableName);

	[ComVisible(false)]
	public delegate void _ITableEvents_OnPartInsertEventHandler([In, MarshalAs(UnmanagedType.IDispatch)] object NiDataRow, [In, MarshalAs(UnmanagedType.BStr)] string TableName);

	/// <summary>
	/// The .NET face of the table's source interface, joined through its provider.
	/// </summary>
	[ComEventInterface(typeof(_ITableEvents), typeof(_ITableEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ComVisible(false)]
	public interface _ITableEvents_Event
	{
		/// <summary>
		/// Subscribing to any of these through a TableClass goes through
		/// _ITableEvents_EventProvider.
		/// </summary>
		event _ITableEvents_OnDataEventHandler OnData;
		event _ITableEvents_OnDataCompleteEventHandler OnDataComplete;
		event _ITableEvents_OnClearEventHandler OnClear;
		event _ITableEvents_OnCloseEventHandler OnClose;
		event _ITableEvents_OnInsertEventHandler OnInsert;
		event _ITableEvents_OnModifyEventHandler OnModify;
		event _ITableEvents_OnDeleteEventHandler OnDelete;
		event _ITableEvents_OnPartInsertEventHandler OnPartInsert;
	}

	/// <summary>
	/// The event half of the provider: each event forwards to the provider's add_ and remove_
	/// methods, which advise and unadvise one sink helper per handler.
	/// </summary>
	internal sealed partial class _ITableEvents_EventProvider
	{
		/// <summary>
		/// Each accessor passes the handler straight to the matching add_ or remove_ method.
		/// Removing a handler that was never added goes to the same remove_ call.
		/// </summary>
		event _ITableEvents_OnDataEventHandler _ITableEvents_Event.OnData
		{
			add { add_OnData(value); }
			remove { remove_OnData(value); }
		}

		event _ITableEvents_OnDataCompleteEventHandler _ITableEvents_Event.OnDataComplete
		{
			add { add_OnDataComplete(value); }
			remove { remove_OnDataComplete(value); }
		}

		event _ITableEvents_OnClearEventHandler _ITableEvents_Event.OnClear
		{
			add { add_OnClear(value); }
			remove { remove_OnClear(value); }
		}

		event _ITableEvents_OnCloseEventHandler _ITableEvents_Event.OnClose
		{
			add { add_OnClose(value); }
			remove { remove_OnClose(value); }
		}

		event _ITableEvents_OnInsertEventHandler _ITableEvents_Event.OnInsert
		{
			add { add_OnInsert(value); }
			remove { remove_OnInsert(value); }
		}

		event _ITableEvents_OnModifyEventHandler _ITableEvents_Event.OnModify
		{
			add { add_OnModify(value); }
			remove { remove_OnModify(value); }
		}

		event _ITableEvents_OnDeleteEventHandler _ITableEvents_Event.OnDelete
		{
			add { add_OnDelete(value); }
			remove { remove_OnDelete(value); }
		}

		event _ITableEvents_OnPartInsertEventHandler _ITableEvents_Event.OnPartInsert
		{
			add { add_OnPartInsert(value); }
			remove { remove_OnPartInsert(value); }
		}
	}

	/// <summary>
	/// This interface has a single method with DispId 4, the same id as OnClose on _ITableEvents.
	/// DispIds are scoped to their interface, so the two do not clash.
	/// </summary>
	[Guid("A3454F96-0C0C-4B9B-B87F-FD6C46E18697")]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface _ITransactionEvents
	{
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void OnClose();
	}



	/// <summary>
	/// The transaction's close event carries no arguments. Unlike the table's OnClose, it does not
	/// say which object closed.
	/// </summary>
	[ComVisible(false)]
	public delegate void _ITransactionEvents_OnCloseEventHandler();

	/// <summary>
	/// The .NET face of the transaction's source interface, joined through its provider.
	/// </summary>
	[ComEventInterface(typeof(_ITransactionEvents), typeof(_ITransactionEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ComVisible(false)]
	public interface _ITransactionEvents_Event
	{
		event _ITransactionEvents_OnCloseEventHandler OnClose;
	}

	/// <summary>
	/// The event half of the provider: each event forwards to the provider's add_ and remove_
	/// methods, which advise and unadvise one sink helper per handler.
	/// </summary>
	internal sealed partial class _ITransactionEvents_EventProvider
	{
		/// <summary>
		/// This is the provider's only event. Its accessors forward to add_OnClose and
		/// remove_OnClose.
		/// </summary>
		event _ITransactionEvents_OnCloseEventHandler _ITransactionEvents_Event.OnClose
		{
			add { add_OnClose(value); }
			remove { remove_OnClose(value); }
		}
	}

}
