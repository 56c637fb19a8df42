// Stand-in for the PelnoLin COM component: the table (ProgId PelnoLin.Table) and the transaction
// (ProgId PelnoLin.Transaction). A table takes its structure from the catalog file, sends its
// requests through the session and raises its data and update events.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using PelnoLin;

namespace PelnoLinStub
{
	[ProgId("PelnoLin.Table")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StubTable : EventSource<_ITableEvents, _ITableEvents_Event>, Table
	{
		StubSession session;
		StubStructure structure;
		string name, handle;

		public object Structure { get { return structure; } }

		public void Open(object SrvrSession, string Name, ETableType Type)
		{
			session = (StubSession)SrvrSession;
			name = Name;
			structure = StubStructure.Load(session.CatalogName, Name);
			handle = session.Register(this);
			session.Send("OPEN", handle, Name);
		}

		public int GetData(object Filter)
		{
			var tokens = new List<string> { "GET", handle };
			var filter = Filter as StubFilter;
			if (filter != null)
				foreach (object[] condition in filter.Conditions)
					tokens.AddRange(new[] { FieldName(condition[0]), ((int)condition[1]).ToString(), Text(condition[2]) });
			session.Send(tokens.ToArray());
			return 0;
		}

		public int GetSlice(object Filter)
		{
			return GetData(Filter);
		}

		public void SetOnlineUpdates(ESubscribtion Val)
		{
			session.Send("UPD", handle, ((int)Val).ToString());
		}

		public int AddUpdateFilter(int ParentId, ELogicalOperation Operation, ref object Field, ECondition Condition, ref object Value)
		{
			session.Send("UFADD", handle, ParentId.ToString(), ((int)Operation).ToString(), FieldName(Field), ((int)Condition).ToString(), Text(Value));
			return ParentId;
		}

		public void DeleteUpdateFilter(int FilterId)
		{
			session.Send("UFDEL", handle, FilterId.ToString());
		}

		public void Clear() { throw new NotSupportedException(); }
		public void Insert(object NiDataRow) { throw new NotSupportedException(); }
		public void Modify(object NiDataRow) { throw new NotSupportedException(); }
		public void Delete(int Recid) { throw new NotSupportedException(); }
		public void RetrieveField(ref object Field) { throw new NotSupportedException(); }
		public void ClearRetrieveFields() { throw new NotSupportedException(); }
		public void RetrieveUpdateField(ref object pIndexVar) { throw new NotSupportedException(); }
		public void ClearRetrieveUpdateFields() { throw new NotSupportedException(); }

		public event _ITableEvents_OnDataEventHandler OnData { add { Events.OnData += value; } remove { Events.OnData -= value; } }
		public event _ITableEvents_OnDataCompleteEventHandler OnDataComplete { add { Events.OnDataComplete += value; } remove { Events.OnDataComplete -= value; } }
		public event _ITableEvents_OnClearEventHandler OnClear { add { Events.OnClear += value; } remove { Events.OnClear -= value; } }
		public event _ITableEvents_OnCloseEventHandler OnClose { add { Events.OnClose += value; } remove { Events.OnClose -= value; } }
		public event _ITableEvents_OnInsertEventHandler OnInsert { add { Events.OnInsert += value; } remove { Events.OnInsert -= value; } }
		public event _ITableEvents_OnModifyEventHandler OnModify { add { Events.OnModify += value; } remove { Events.OnModify -= value; } }
		public event _ITableEvents_OnDeleteEventHandler OnDelete { add { Events.OnDelete += value; } remove { Events.OnDelete -= value; } }
		public event _ITableEvents_OnPartInsertEventHandler OnPartInsert { add { Events.OnPartInsert += value; } remove { Events.OnPartInsert -= value; } }

		internal void Receive(List<string> t)
		{
			switch (t[0])
			{
				case "DATA":
					var rows = new StubDataRowSet(Wire.ReadRows(t, 2).Select(r => new StubDataRow(r, structure)).ToList());
					Raise(s => s.OnData(0, rows, name));
					break;
				case "DONE":
					Raise(s => s.OnDataComplete(0, name));
					break;
				case "INS":
					StubDataRow inserted = new StubDataRow(Wire.ReadRows(t, 2)[0], structure);
					Raise(s => s.OnInsert(inserted, name));
					break;
				case "MOD":
					StubDataRow modified = new StubDataRow(Wire.ReadRows(t, 2)[0], structure);
					Raise(s => s.OnModify(modified, name));
					break;
			}
		}

		/// <summary>A field given by name stays as it is; one given by index is named by the structure.</summary>
		string FieldName(object field)
		{
			return field is string ? (string)field : structure.FieldName(Convert.ToInt32(field));
		}

		internal static string Text(object value)
		{
			return Convert.ToString(value, CultureInfo.InvariantCulture);
		}
	}

	[ProgId("PelnoLin.Transaction")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StubTransaction : EventSource<_ITransactionEvents, _ITransactionEvents_Event>, Transaction
	{
		StubSession session;
		string name;

		public void Open(object SrvrSession, string Name, ETableType Type)
		{
			session = (StubSession)SrvrSession;
			name = Name;
		}

		/// <summary>Sends the row's fields by name; the server applies them to the table.</summary>
		public void Execute(object NiDataRow)
		{
			var row = (StubDataRow)NiDataRow;
			var tokens = new List<string> { "TRX", name };
			for (int i = 0; i < row.Names.Count; i++)
				tokens.AddRange(new[] { row.Names[i], StubTable.Text(row.Values[i]) });
			session.Send(tokens.ToArray());
		}

		public event _ITransactionEvents_OnCloseEventHandler OnClose { add { Events.OnClose += value; } remove { Events.OnClose -= value; } }
	}
}
