// Stand-in for the PelnoLin COM component and its trading server: the line format both sides
// speak over TCP. A line is a list of tokens separated by tabs; backslash, tab and newline
// inside a token are escaped. A set of rows travels as: field count, field names, then the
// values of each row in that order.
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace PelnoLinStub
{
	public static class Wire
	{
		public static string Join(IEnumerable<string> tokens)
		{
			return string.Join("\t", tokens.Select(t => (t ?? "").Replace("\\", "\\\\").Replace("\t", "\\t").Replace("\n", "\\n")));
		}

		public static List<string> Split(string line)
		{
			var tokens = new List<string>();
			var token = new StringBuilder();
			for (int i = 0; i < line.Length; i++)
			{
				if (line[i] == '\t')
				{
					tokens.Add(token.ToString());
					token.Clear();
				}
				else if (line[i] == '\\' && i + 1 < line.Length)
				{
					char c = line[++i];
					token.Append(c == 't' ? '\t' : c == 'n' ? '\n' : c);
				}
				else
				{
					token.Append(line[i]);
				}
			}
			tokens.Add(token.ToString());
			return tokens;
		}

		/// <summary>Appends rows that share one list of field names.</summary>
		public static void AddRows(List<string> tokens, IList<string> fields, IEnumerable<IList<string>> rows)
		{
			tokens.Add(fields.Count.ToString());
			tokens.AddRange(fields);
			foreach (IList<string> row in rows)
				tokens.AddRange(row);
		}

		/// <summary>Reads the rows that AddRows wrote, starting at token index start.</summary>
		public static List<Dictionary<string, string>> ReadRows(List<string> tokens, int start)
		{
			int count = int.Parse(tokens[start]);
			var rows = new List<Dictionary<string, string>>();
			for (int at = start + 1 + count; count > 0 && at + count <= tokens.Count; at += count)
			{
				var row = new Dictionary<string, string>();
				for (int f = 0; f < count; f++)
					row[tokens[start + 1 + f]] = tokens[at + f];
				rows.Add(row);
			}
			return rows;
		}
	}
}
