// Stand-in for the PelnoLin COM component: the filter (ProgId PelnoLin.Filter), the data row
// (ProgId PelnoLin.DataRow) and the objects that the session and tables hand out: row sets,
// structures read from the catalog file, server messages and status messages.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml;
using PelnoLin;

namespace PelnoLinStub
{
	[ProgId("PelnoLin.Filter")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StubFilter : Filter
	{
		internal readonly List<object[]> Conditions = new List<object[]>();

		public object Structure { get; set; }

		public void Clear()
		{
			Conditions.Clear();
		}

		public void Add(ref object pIndexVar, ECondition Condition, ref object pVal)
		{
			Conditions.Add(new object[] { pIndexVar, Condition, pVal });
		}
	}

	[ProgId("PelnoLin.DataRow")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StubDataRow : DataRow
	{
		internal readonly List<string> Names = new List<string>();
		internal readonly List<object> Values = new List<object>();
		readonly StubStructure structure;

		public StubDataRow()
		{
		}

		internal StubDataRow(Dictionary<string, string> fields, StubStructure structure)
		{
			Names.AddRange(fields.Keys);
			Values.AddRange(fields.Values);
			this.structure = structure;
		}

		/// <summary>A field by its name, or by its index in the table's structure.</summary>
		public object this[object Index]
		{
			get
			{
				int at = Names.IndexOf(Name(Index));
				if (at < 0)
					throw new ArgumentException("No field " + Index);
				return Values[at];
			}
			set
			{
				string name = Name(Index);
				int at = Names.IndexOf(name);
				if (at < 0)
				{
					Names.Add(name);
					Values.Add(value);
				}
				else
				{
					Values[at] = value;
				}
			}
		}

		string Name(object index)
		{
			if (index is string)
				return (string)index;
			if (structure == null)
				throw new ArgumentException("A new row has no structure: name its fields");
			return structure.FieldName(Convert.ToInt32(index));
		}
	}

	[ClassInterface(ClassInterfaceType.None)]
	public class StubDataRowSet : DataRowSet
	{
		readonly List<StubDataRow> rows;

		internal StubDataRowSet(List<StubDataRow> rows)
		{
			this.rows = rows;
		}

		public int Count { get { return rows.Count; } }

		public object GetRow(int Index)
		{
			return rows[Index];
		}
	}

	/// <summary>A table's fields as the catalog file lists them.</summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class StubStructure : Structure
	{
		readonly List<XmlElement> fields;

		StubStructure(List<XmlElement> fields)
		{
			this.fields = fields;
		}

		/// <summary>A relative catalog name is taken beside the program. A table the catalog lacks has no fields.</summary>
		internal static StubStructure Load(string catalogName, string table)
		{
			var catalog = new XmlDocument();
			catalog.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, catalogName));
			return new StubStructure(catalog.SelectNodes("/catalog/table[@name='" + table.Replace("'", "") + "']/field").Cast<XmlElement>().ToList());
		}

		public int Count { get { return fields.Count; } }
		public string FieldName(int Index) { return fields[Index].GetAttribute("name"); }
		public string FieldAcronym(int Index) { return fields[Index].GetAttribute("acronym"); }
		public string FieldDispName(int Index) { return fields[Index].GetAttribute("display"); }
		public int FieldType(int Index) { return int.Parse(fields[Index].GetAttribute("type")); }
		public int FieldNum(int i) { throw new NotSupportedException(); }
		public int FieldVisible(int Index) { throw new NotSupportedException(); }
		public int FieldLinked(int Index) { throw new NotSupportedException(); }
		public int FieldCalculate(int Index) { throw new NotSupportedException(); }
	}

	/// <summary>A server message: a command code and its values.</summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class StubMessage : Message
	{
		readonly int command;
		readonly List<string> values;

		StubMessage(int command, List<string> values)
		{
			this.command = command;
			this.values = values;
		}

		/// <summary>Reads the command at token index start and the values after it.</summary>
		internal static StubMessage Read(List<string> tokens, int start)
		{
			return new StubMessage(int.Parse(tokens[start]), tokens.Skip(start + 1).ToList());
		}

		public int Count() { return values.Count; }
		public object Value(int Index) { return values[Index]; }
		public int Separator(int Index) { return 0; }
		public int Command() { return command; }
	}

	[ClassInterface(ClassInterfaceType.None)]
	public class StubStatusMessage : StatusMessage
	{
		internal StubStatusMessage(int code, int @class, string description, StubMessage message)
		{
			Code = code;
			Class = @class;
			Description = description;
			Message = message;
		}

		public int Code { get; private set; }
		public int Class { get; private set; }
		public string Description { get; private set; }
		public object Message { get; private set; }
	}
}
