// Stand-in for the PelnoLin COM component: the session object (ProgId PelnoLin.SrvrSession).
// It speaks to the trading-server stand-in (PelnoLinServer) over TCP and raises the session's
// events; crypto only records its names and marks the session encrypted.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using PelnoLin;

namespace PelnoLinStub
{
	[ProgId("PelnoLin.SrvrSession")]
	[ClassInterface(ClassInterfaceType.None)]
	public class StubSession : EventSource<_ISrvrSessionEvents, _ISrvrSessionEvents_Event>, SrvrSession, IDisposable
	{
		readonly Dictionary<string, StubTable> tables = new Dictionary<string, StubTable>();
		TcpClient client;
		StreamWriter writer;
		bool crypto;
		string cryptoNode, cryptoRemote;

		public string ServerAddress { get; set; }
		public int ServerPort { get; set; }
		public string UserName { get; set; }
		public string Password { get; set; }
		public string CatalogName { get; set; } = "catalog.xml";
		public string JournalName { get; set; }

		public void Connect()
		{
			tables.Clear();
			try
			{
				client = new TcpClient(ServerAddress, ServerPort);
			}
			catch (SocketException e)
			{
				Journal("CONNECT FAILED " + e.Message);
				Raise(s => s.OnConnectionLost());
				return;
			}
			writer = new StreamWriter(client.GetStream(), new UTF8Encoding(false)) { AutoFlush = true };
			var reader = new StreamReader(client.GetStream(), Encoding.UTF8);
			new Thread(() => Listen(reader)) { IsBackground = true }.Start();
			Send("LOGIN", UserName, Password, crypto ? "1" : "0", cryptoNode, cryptoRemote);
		}

		public void Disconnect()
		{
			if (client != null)
				client.Close();
		}

		public void CryptoStart(string FileName, string BaseName, string NodeName, string RemoteName)
		{
			crypto = true;
			cryptoNode = NodeName;
			cryptoRemote = RemoteName;
		}

		public void CryptoStop()
		{
			crypto = false;
		}

		public void Dispose()
		{
			Disconnect();
		}

		public event _ISrvrSessionEvents_OnLoginEventHandler OnLogin { add { Events.OnLogin += value; } remove { Events.OnLogin -= value; } }
		public event _ISrvrSessionEvents_OnConnectionLostEventHandler OnConnectionLost { add { Events.OnConnectionLost += value; } remove { Events.OnConnectionLost -= value; } }
		public event _ISrvrSessionEvents_OnMessageEventHandler OnMessage { add { Events.OnMessage += value; } remove { Events.OnMessage -= value; } }
		public event _ISrvrSessionEvents_OnStatusMessageEventHandler OnStatusMessage { add { Events.OnStatusMessage += value; } remove { Events.OnStatusMessage -= value; } }

		internal string Register(StubTable table)
		{
			lock (tables)
			{
				string handle = (tables.Count + 1).ToString();
				tables[handle] = table;
				return handle;
			}
		}

		/// <summary>A request on a lost connection goes nowhere; OnConnectionLost has told of the loss.</summary>
		internal void Send(params string[] tokens)
		{
			try
			{
				lock (this)
					writer.WriteLine(Wire.Join(tokens));
			}
			catch (IOException)
			{
			}
			catch (ObjectDisposedException)
			{
			}
		}

		void Listen(StreamReader reader)
		{
			try
			{
				string line;
				while ((line = reader.ReadLine()) != null)
				{
					Journal(line.Replace('\t', ' '));
					Receive(Wire.Split(line));
				}
			}
			catch (IOException)
			{
			}
			catch (ObjectDisposedException)
			{
			}
			reader.Dispose();
			Journal("CONNECTION LOST");
			Raise(s => s.OnConnectionLost());
		}

		void Receive(List<string> t)
		{
			switch (t[0])
			{
				case "LOGIN":
					int result = int.Parse(t[1]);
					Raise(s => s.OnLogin(result));
					break;
				case "MSG":
					StubMessage message = StubMessage.Read(t, 1);
					Raise(s => s.OnMessage(message));
					break;
				case "STATUS":
					var status = new StubStatusMessage(int.Parse(t[1]), int.Parse(t[2]), t[3], StubMessage.Read(t, 4));
					Raise(s => s.OnStatusMessage(status));
					break;
				default:
					StubTable table;
					lock (tables)
						tables.TryGetValue(t[1], out table);
					if (table != null)
						table.Receive(t);
					break;
			}
		}

		void Journal(string line)
		{
			if (!string.IsNullOrEmpty(JournalName))
				lock (tables)
					File.AppendAllText(JournalName, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") + line + Environment.NewLine);
		}
	}
}
