// Stand-in for the trading server behind the PelnoLin component: loads users and tables from a
// plain data file, checks logins, answers table reads with the rows that match the filter, keeps
// each session's online updates and update filters, applies transactions and pushes the changed
// or new rows to the subscribed sessions. Start: PelnoLinServer.exe [port] [data file].
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using PelnoLinStub;

namespace PelnoLinServer
{
	public class TradingServer : IDisposable
	{
		class ServerTable
		{
			public List<string> Fields;
			public List<List<string>> Rows = new List<List<string>>();
		}

		/// <summary>A table that one session opened: its updates switch and its update filters by id.</summary>
		class Subscription
		{
			public string Table;
			public bool Updates;
			public Dictionary<int, List<string[]>> Filters = new Dictionary<int, List<string[]>>();
		}

		class Session
		{
			public TcpClient Client;
			public StreamWriter Writer;
			public Dictionary<string, Subscription> Tables = new Dictionary<string, Subscription>();
		}

		readonly Dictionary<string, ServerTable> tables = new Dictionary<string, ServerTable>();
		readonly Dictionary<string, string> users = new Dictionary<string, string>();
		readonly List<Session> sessions = new List<Session>();
		readonly TcpListener listener;

		public TradingServer(int port, string dataFile)
		{
			ServerTable table = null;
			foreach (string line in File.ReadAllLines(dataFile, Encoding.UTF8))
			{
				if (line.StartsWith("#") || line.Trim() == "")
					continue;
				if (line.StartsWith("table "))
					tables[line.Substring(6).Trim()] = table = new ServerTable();
				else if (table.Fields == null)
					table.Fields = line.Split('\t').ToList();
				else
					table.Rows.Add(line.Split('\t').ToList());
			}
			foreach (List<string> user in tables["USERS"].Rows)
				users[user[0]] = user[1];
			tables.Remove("USERS");
			listener = new TcpListener(IPAddress.Loopback, port);
		}

		public int Port { get { return ((IPEndPoint)listener.LocalEndpoint).Port; } }

		public void Start()
		{
			listener.Start();
			new Thread(() =>
			{
				try
				{
					while (true)
					{
						var session = new Session { Client = listener.AcceptTcpClient() };
						new Thread(() => Serve(session)) { IsBackground = true }.Start();
					}
				}
				catch (SocketException)
				{
				}
			}) { IsBackground = true }.Start();
		}

		public void Dispose()
		{
			listener.Stop();
			lock (this)
				foreach (Session session in sessions.ToList())
					session.Client.Close();
		}

		public static void Main(string[] args)
		{
			string data = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.txt");
			var server = new TradingServer(args.Length > 0 ? int.Parse(args[0]) : 2900, data);
			server.Start();
			Console.WriteLine("PelnoLin server stand-in listening on 127.0.0.1:" + server.Port);
			Thread.Sleep(Timeout.Infinite);
		}

		void Serve(Session session)
		{
			session.Writer = new StreamWriter(session.Client.GetStream(), new UTF8Encoding(false)) { AutoFlush = true };
			try
			{
				var reader = new StreamReader(session.Client.GetStream(), Encoding.UTF8);
				string line;
				while ((line = reader.ReadLine()) != null)
					lock (this)
						if (!Handle(session, Wire.Split(line)))
							break;
			}
			catch (IOException)
			{
			}
			catch (ObjectDisposedException)
			{
			}
			lock (this)
				sessions.Remove(session);
			session.Client.Close();
		}

		/// <summary>Handles one request; false ends the session.</summary>
		bool Handle(Session session, List<string> t)
		{
			if (t[0] == "LOGIN")
			{
				string password;
				if (t[3] == "1" && (t[4] == "" || t[5] == ""))
				{
					Status(session, 5, 2, "Crypto needs the node and remote names", t[1]);
					Send(session, "LOGIN", "2");
					return false;
				}
				if (!users.TryGetValue(t[1], out password) || password != t[2])
				{
					Send(session, "LOGIN", "1");
					return false;
				}
				sessions.Add(session);
				Send(session, "LOGIN", "0");
				return true;
			}
			if (!sessions.Contains(session))
				return false;
			if (t[0] == "OPEN")
			{
				session.Tables[t[1]] = new Subscription { Table = t[2] };
				return true;
			}
			if (t[0] == "TRX")
			{
				Execute(session, t);
				return true;
			}
			Subscription subscription = session.Tables[t[1]];
			ServerTable table;
			if (!tables.TryGetValue(subscription.Table, out table))
			{
				Status(session, 1, 1, "Unknown table " + subscription.Table, subscription.Table);
				return true;
			}
			switch (t[0])
			{
				case "GET":
					var conditions = new List<string[]>();
					for (int i = 2; i + 2 < t.Count; i += 3)
						conditions.Add(new[] { "0", t[i], t[i + 1], t[i + 2] });
					if (!KnownFields(session, subscription.Table, table, conditions))
						break;
					var reply = new List<string> { "DATA", t[1] };
					Wire.AddRows(reply, table.Fields, table.Rows.Where(row => conditions.All(c => Test(table, row, c))));
					Send(session, reply.ToArray());
					Send(session, "DONE", t[1]);
					break;
				case "UPD":
					subscription.Updates = t[2] == "0";
					break;
				case "UFADD":
					var condition = new[] { t[3], t[4], t[5], t[6] };
					if (!KnownFields(session, subscription.Table, table, new[] { condition }))
						break;
					int id = int.Parse(t[2]);
					if (!subscription.Filters.ContainsKey(id))
						subscription.Filters[id] = new List<string[]>();
					subscription.Filters[id].Add(condition);
					break;
				case "UFDEL":
					subscription.Filters.Remove(int.Parse(t[2]));
					break;
			}
			return true;
		}

		/// <summary>
		/// A PORTFOLIO row adds its signed I_CURRENT_PORTFOLIO to the holding of its client,
		/// tradeboard and instrument, inserting the row when there is none; any other table gets
		/// the row as a new record. Then the sender gets a Message: command 0, table and record id.
		/// </summary>
		void Execute(Session session, List<string> t)
		{
			string name = t[1];
			ServerTable table;
			if (!tables.TryGetValue(name, out table))
			{
				Status(session, 1, 1, "Unknown table " + name, name);
				return;
			}
			var values = new Dictionary<string, string>();
			for (int i = 2; i + 1 < t.Count; i += 2)
				values[t[i]] = t[i + 1];
			string unknown = values.Keys.FirstOrDefault(f => !table.Fields.Contains(f));
			if (unknown != null)
			{
				Status(session, 2, 1, "Unknown field " + unknown, name);
				return;
			}
			string instrument;
			if (!values.TryGetValue("I_NAME", out instrument) || instrument.Trim() == "")
			{
				Status(session, 3, 1, "No instrument given", name);
				return;
			}
			int rid = table.Fields.IndexOf("I_RID");
			List<string> row = null;
			if (name == "PORTFOLIO")
			{
				decimal amount;
				string text;
				if (!values.TryGetValue("I_CURRENT_PORTFOLIO", out text) || !decimal.TryParse(text, NumberStyles.Number, CultureInfo.InvariantCulture, out amount))
				{
					Status(session, 4, 1, "No amount given", name);
					return;
				}
				int holding = table.Fields.IndexOf("I_CURRENT_PORTFOLIO");
				row = table.Rows.FirstOrDefault(r => new[] { "I_CLIENT_NAME", "TRADEBOARD", "I_NAME" }.All(f => r[table.Fields.IndexOf(f)] == (values.ContainsKey(f) ? values[f] : "")));
				if (row != null)
				{
					row[holding] = (decimal.Parse(row[holding], CultureInfo.InvariantCulture) + amount).ToString(CultureInfo.InvariantCulture);
					Push(name, table, row, "MOD");
				}
			}
			if (row == null)
			{
				row = table.Fields.Select(f => values.ContainsKey(f) ? values[f] : "").ToList();
				row[rid] = (table.Rows.Select(r => int.Parse(r[rid])).DefaultIfEmpty(0).Max() + 1).ToString();
				table.Rows.Add(row);
				Push(name, table, row, "INS");
			}
			Send(session, "MSG", "0", name, row[rid]);
		}

		/// <summary>Sends a changed or new row to every session with updates on whose filters pass it.</summary>
		void Push(string name, ServerTable table, List<string> row, string kind)
		{
			foreach (Session session in sessions)
				foreach (KeyValuePair<string, Subscription> open in session.Tables)
					if (open.Value.Table == name && open.Value.Updates && open.Value.Filters.Values.All(filter => Passes(table, row, filter)))
					{
						var update = new List<string> { kind, open.Key };
						Wire.AddRows(update, table.Fields, new[] { row });
						Send(session, update.ToArray());
					}
		}

		/// <summary>Joins each condition to the ones before it by its own logical operation (0 and, 1 or).</summary>
		static bool Passes(ServerTable table, List<string> row, List<string[]> filter)
		{
			bool result = Test(table, row, filter[0]);
			foreach (string[] condition in filter.Skip(1))
				result = condition[0] == "1" ? result || Test(table, row, condition) : result && Test(table, row, condition);
			return result;
		}

		/// <summary>A condition is {operation, field, condition, value}; numbers compare as numbers.</summary>
		static bool Test(ServerTable table, List<string> row, string[] condition)
		{
			string value = row[table.Fields.IndexOf(condition[1])];
			decimal a, b;
			int order = decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, out a) && decimal.TryParse(condition[3], NumberStyles.Number, CultureInfo.InvariantCulture, out b)
				? a.CompareTo(b) : string.CompareOrdinal(value, condition[3]);
			switch (condition[2])
			{
				case "0": return order == 0;
				case "1": return order != 0;
				case "2": return order < 0;
				case "3": return order <= 0;
				case "4": return order > 0;
				default: return order >= 0;
			}
		}

		bool KnownFields(Session session, string name, ServerTable table, IEnumerable<string[]> conditions)
		{
			string unknown = conditions.Select(c => c[1]).FirstOrDefault(f => !table.Fields.Contains(f));
			if (unknown != null)
				Status(session, 2, 1, "Unknown field " + unknown, name);
			return unknown == null;
		}

		/// <summary>A refused request: code, class, description, and a Message with the code, subject and description.</summary>
		void Status(Session session, int code, int @class, string description, string subject)
		{
			Send(session, "STATUS", code.ToString(), @class.ToString(), description, code.ToString(), subject, description);
		}

		static void Send(Session session, params string[] tokens)
		{
			try
			{
				session.Writer.WriteLine(Wire.Join(tokens));
			}
			catch (IOException)
			{
			}
			catch (ObjectDisposedException)
			{
			}
		}
	}
}
