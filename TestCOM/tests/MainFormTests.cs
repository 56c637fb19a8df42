/*
 * Tests MainForm end to end against an in-process TradingServer, which is given port 0 and whose
 * actual port is read back from Port. Each test opens one or more forms, fills and clicks their
 * controls by name, and polls the grid, status label and message list with WaitFor, whose message
 * pumping lets the form handle the server's replies on the test thread. Modal dialogs are answered
 * by Answer, which has to be armed before the click that opens the dialog because that click does
 * not return until the dialog closes.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using PelnoLinServer;
using TestCOM;
using Xunit;

namespace TestCOM.Tests
{
	/// <summary>
	/// Drives the real MainForm on the test's thread against the server stand-in started in-process.
	/// </summary>
	public class MainFormTests
	{
		static TradingServer StartServer()
		{
			// Installs a WinForms synchronization context on the test thread so work posted to it
			// runs there when WaitFor pumps messages.
			SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
			var server = new TradingServer(0, "data.txt");
			server.Start();
			return server;
		}

		static T Find<T>(Form form, string name) where T : Control
		{
			// Searches child controls recursively; indexing [0] throws when no control has that
			// name.
			return (T)form.Controls.Find(name, true)[0];
		}

		static bool WaitFor(Func<bool> condition)
		{
			// Ten-second deadline, polling every 10 ms while pumping messages.
			DateTime until = DateTime.Now.AddSeconds(10);
			while (!condition() && DateTime.Now < until)
			{
				Application.DoEvents();
				Thread.Sleep(10);
			}
			// Checks once more after the loop, so it returns false only on timeout; callers assert
			// on the result.
			return condition();
		}

		static void Click(Form form, string button)
		{
			Find<Button>(form, button).PerformClick();
		}

		static string Status(Form form)
		{
			return Find<Label>(form, "lblConnectionStatuseMsg").Text;
		}

		static DataTable Tickers(Form form)
		{
			var grid = Find<DataGrid>(form, "dgTickers");
			var data = grid.DataSource as DataSet;
			// Null while no DataSet is bound or it has no Tickers table.
			return data == null ? null : data.Tables["Tickers"];
		}

		static int Rows(Form form)
		{
			DataTable tickers = Tickers(form);
			// -1 tells "nothing bound" apart from an empty table, as the wrong-password and
			// disconnect tests need.
			return tickers == null ? -1 : tickers.Rows.Count;
		}

		static int Messages(Form form, string text)
		{
			// Counts items containing the text, not exact matches.
			return Find<ListBox>(form, "lbMessages").Items.Cast<object>().Count(item => item.ToString().Contains(text));
		}

		/// <summary>Answers the next dialog that opens over the form with what a user would do in it.</summary>
		static void Answer(Form form, Action<Form> answer)
		{
			// Timer ticks still run inside the modal dialog's own message loop, which is how the
			// answer reaches a dialog opened by a blocking click.
			var timer = new System.Windows.Forms.Timer { Interval = 50 };
			timer.Tick += delegate
			{
				Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f != form && f.Visible && f.Modal);
				if (dialog != null)
				{
					// Stops first so the answer runs once, even if the dialog stays open a while.
					timer.Stop();
					answer(dialog);
				}
			};
			timer.Start();
		}

		/// <summary>Fills the connection settings and connects; before does what the user does first.</summary>
		static MainForm Connect(TradingServer server, string table, Action<MainForm> before = null)
		{
			var form = new MainForm();
			form.Show();
			// Runs after Show and before the fields are filled, so it can set other fields or pick
			// files; a password it sets would be overwritten below.
			if (before != null)
				before(form);
			Find<TextBox>(form, "tbServerAddress").Text = "127.0.0.1";
			Find<TextBox>(form, "tbPort").Text = server.Port.ToString();
			Find<TextBox>(form, "tbPassword").Text = "secret";
			Find<TextBox>(form, "tbTableName").Text = table;
			Click(form, "btnConnect");
			return form;
		}

		/// <summary>Connects to ORDERS with updates on and waits for its four orders.</summary>
		static MainForm ConnectWithUpdates(TradingServer server)
		{
			MainForm form = Connect(server, "ORDERS");
			// Waits for the initial rows before turning updates on.
			Assert.True(WaitFor(() => Rows(form) == 4));
			Click(form, "btnUpdates");
			return form;
		}

		/// <summary>
		/// Sends a transaction from the grid's current row, its first (Mono's read-only DataGrid keeps
		/// it there), and waits for the server's message about it, which comes after the row's update.
		/// </summary>
		static void Transaction(MainForm form)
		{
			// Counts messages beforehand so the wait targets exactly the one new reply; since it
			// arrives after the row update, callers can read rows right after.
			int before = Messages(form, "Message( [2], 0, ");
			Click(form, "btnTransaction");
			Assert.True(WaitFor(() => Messages(form, "Message( [2], 0, ") == before + 1));
		}

		/// <summary>Picks a file in the open-file dialog that the button shows, as a user types its path.</summary>
		static void ChooseFile(MainForm form, string button, string path)
		{
			Answer(form, dialog =>
			{
				// Types the path into the dialog's editable combo box and presses its Open button.
				dialog.Controls.OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
				dialog.Controls.OfType<Button>().First(b => b.Text == "Open").PerformClick();
			});
			Click(form, button);
		}

		/// <summary>Places orders from another session, as another client program would.</summary>
		static void OrdersFromAnotherSession(TradingServer server, params string[] tickers)
		{
			// Creates the COM objects by ProgID and logs in as trader, a session separate from any
			// form's.
			var session = (PelnoLin.SrvrSession)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.SrvrSession", "");
			session.ServerAddress = "127.0.0.1";
			session.ServerPort = server.Port;
			session.UserName = "trader";
			session.Password = "trader";
			session.Connect();
			var transaction = (PelnoLin.Transaction)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.Transaction", "");
			transaction.Open(session, "ORDERS", PelnoLin.ETableType.tabNoneAddr);
			foreach (string ticker in tickers)
			{
				var row = (PelnoLin.DataRow)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.DataRow", "");
				// Only I_NAME is set; each row is one Execute, so one order per ticker.
				row["I_NAME"] = ticker;
				transaction.Execute(row);
			}
		}

		static void SetFilter(MainForm form, params string[] tickers)
		{
			Answer(form, dialog =>
			{
				var list = Find<CheckedListBox>(dialog, "clbTickers");
				foreach (string ticker in tickers)
					list.SetItemChecked(list.Items.IndexOf(ticker), true);
				Click(dialog, "btnOK");
			});
			Click(form, "btSetFilter");
		}

		[Fact]
		public void Connect_OpensOrders_WithTheCatalogsColumns_AndItsRows()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = Connect(server, "ORDERS"))
			{
				Assert.True(WaitFor(() => Rows(form) == 4));
				Assert.Equal("Table Opened", Status(form));
				DataTable tickers = Tickers(form);
				Assert.Equal(new[] { "Order", "Ticker", "Column1", "Side", "Quantity", "Column2" }, tickers.Columns.Cast<DataColumn>().Select(c => c.ColumnName));
				Assert.Equal("LKOH", tickers.Rows[2]["Ticker"]);
				// The third order's values, read back as strings.
				Assert.Equal("2870.00", tickers.Rows[2]["Column2"]);
			}
		}

		[Fact]
		public void Connect_WithWrongPassword_ShowsTheRefusal_AndConnectWorksAgain()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = Connect(server, "ORDERS", f => Find<TextBox>(f, "tbLoginName").Text = "trader"))
			{
				// Login trader with password secret is refused with code 1.
				Assert.True(WaitFor(() => Status(form) == "Login failed: 1"));
				// A refused login binds no DataSet at all.
				Assert.Equal(-1, Rows(form));
				Find<TextBox>(form, "tbPassword").Text = "trader";
				Click(form, "btnConnect");
				Assert.True(WaitFor(() => Rows(form) == 4));
			}
		}

		[Fact]
		public void AnotherTable_IsRead_AndAnUnknownOneIsRefused()
		{
			using (TradingServer server = StartServer())
			using (MainForm accounts = Connect(server, "ACCOUNTS"))
			using (MainForm unknown = Connect(server, "NOSUCH"))
			{
				Assert.True(WaitFor(() => Rows(accounts) == 4));
				Assert.Equal(new[] { "Code", "Account", "Tradeboard" }, Tickers(accounts).Columns.Cast<DataColumn>().Select(c => c.ColumnName));
				Assert.True(WaitFor(() => Messages(unknown, "Message( [2], 1, Unknown table NOSUCH)") == 1));
				// The unknown table gets a bound table with no columns, not a null one.
				Assert.Equal(0, Tickers(unknown).Columns.Count);
			}
		}

		[Fact]
		public void ChosenCatalog_NamesTheColumns()
		{
			string catalog = Path.Combine(Path.GetTempPath(), "renamed-catalog.xml");
			// Copy of catalog.xml with Ticker shown as Instrument, written to the temp folder and
			// deleted after the form and server are disposed.
			File.WriteAllText(catalog, File.ReadAllText("catalog.xml").Replace("display=\"Ticker\"", "display=\"Instrument\""));
			using (TradingServer server = StartServer())
			using (MainForm form = Connect(server, "ORDERS", f => ChooseFile(f, "btnOpenCatalog", catalog)))
			{
				Assert.Equal(catalog, Find<TextBox>(form, "tbCatalogPath").Text);
				Assert.True(WaitFor(() => Rows(form) == 4));
				Assert.Equal("Instrument", Tickers(form).Columns[1].ColumnName);
			}
			File.Delete(catalog);
		}

		[Fact]
		public void Crypto_StartsBeforeConnect_WithTheKeyFields()
		{
			using (TradingServer server = StartServer())
			using (MainForm keyed = Connect(server, "ORDERS", f => Find<CheckBox>(f, "cbCrypto").Checked = true))
			using (MainForm keyless = Connect(server, "ORDERS", f =>
			{
				Find<TextBox>(f, "tbUserKey").Text = "";
				Find<CheckBox>(f, "cbCrypto").Checked = true;
			}))
			{
				Assert.True(Find<TextBox>(keyed, "tbUserKey").Enabled);
				Assert.True(Find<Button>(keyed, "btnKeyBase").Enabled);
				Assert.True(WaitFor(() => Rows(keyed) == 4));
				// With the user key emptied, crypto is refused with message code 5 and login code
				// 2.
				Assert.True(WaitFor(() => Messages(keyless, "Message( [2], 5, Crypto needs the node and remote names)") == 1));
				Assert.True(WaitFor(() => Status(keyless) == "Login failed: 2"));
			}
		}

		[Fact]
		public void Updates_On_BringNewRows_AndOff_BringNone()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = ConnectWithUpdates(server))
			{
				Assert.Equal("Updates off", Find<Button>(form, "btnUpdates").Text);
				Transaction(form);
				// With updates on, the order's row arrives as a fifth row; after updates are
				// turned off, the next order adds none.
				Assert.Equal(5, Rows(form));
				Click(form, "btnUpdates");
				Transaction(form);
				Assert.Equal(5, Rows(form));
			}
		}

		[Fact]
		public void Updates_FromAnotherSession_ModifyTheirRow()
		{
			using (TradingServer server = StartServer())
			using (MainForm sender = Connect(server, "PORTFOLIO"))
			using (MainForm watcher = Connect(server, "PORTFOLIO"))
			{
				Assert.True(WaitFor(() => Rows(sender) == 5 && Rows(watcher) == 5));
				Click(watcher, "btnUpdates");
				Transaction(sender);
				// Only the watcher has updates on: the sender's order changes Holding on the
				// watcher's first row from 100000 to 200000 without adding a row, while the
				// sender's own grid keeps the old value.
				Assert.True(WaitFor(() => "200000".Equals(Tickers(watcher).Rows[0]["Holding"])));
				Assert.Equal(5, Rows(watcher));
				Assert.Equal("100000", Tickers(sender).Rows[0]["Holding"]);
			}
		}

		[Fact]
		public void SetFilter_ListsTheTickers_AndLetsOnlyTheirUpdatesThrough()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = ConnectWithUpdates(server))
			{
				string[] listed = null;
				Answer(form, dialog =>
				{
					var list = Find<CheckedListBox>(dialog, "clbTickers");
					listed = list.Items.Cast<string>().ToArray();
					list.SetItemChecked(list.Items.IndexOf("SBER"), true);
					Click(dialog, "btnOK");
				});
				Click(form, "btSetFilter");
				// Lists the tickers of the four orders without duplicates, in their order.
				Assert.Equal(new[] { "GAZP", "SBER", "LKOH" }, listed);
				OrdersFromAnotherSession(server, "GAZP", "SBER");
				Assert.True(WaitFor(() => Rows(form) == 5));
				// Of GAZP and SBER only SBER passes the filter, landing after the four orders.
				Assert.Equal("SBER", Tickers(form).Rows[4]["Ticker"]);
			}
		}

		[Fact]
		public void SetFilter_Cancelled_OrRepeated_AddsOnlyNewChoices()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = ConnectWithUpdates(server))
			{
				SetFilter(form, "SBER");
				bool[] checkedBefore = null;
				Answer(form, dialog =>
				{
					var list = Find<CheckedListBox>(dialog, "clbTickers");
					checkedBefore = list.Items.Cast<object>().Select((item, i) => list.GetItemChecked(i)).ToArray();
					Click(dialog, "btnCancel");
				});
				Click(form, "btSetFilter");
				// Reopening shows SBER, chosen earlier, already checked; Cancel keeps the filter
				// as it was.
				Assert.Equal(new[] { false, true, false }, checkedBefore);
				SetFilter(form, "GAZP");
				OrdersFromAnotherSession(server, "LKOH", "GAZP");
				Assert.True(WaitFor(() => Rows(form) == 5));
				// The filter is now SBER and GAZP, so LKOH is held back and only GAZP's order
				// arrives.
				Assert.Equal("GAZP", Tickers(form).Rows[4]["Ticker"]);
			}
		}

		[Fact]
		public void ClearFilters_LetsEveryUpdateThrough()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = ConnectWithUpdates(server))
			{
				SetFilter(form, "SBER");
				Click(form, "btClearFilters");
				Transaction(form);
				// After clearing, the GAZP order from the first row gets through.
				Assert.Equal(5, Rows(form));
			}
		}

		[Fact]
		public void Transaction_PlacesAnOrderFromTheCurrentRow()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = ConnectWithUpdates(server))
			{
				Transaction(form);
				Transaction(form);
				Assert.Equal(1, Messages(form, "Message( [2], 0, 5)"));
				Assert.Equal(1, Messages(form, "Message( [2], 0, 6)"));
				DataTable tickers = Tickers(form);
				// Orders 5 and 6 follow the existing four, each copying the first row's values.
				Assert.Equal(new object[] { "5", "GAZP", "C001", "B", "10", "151.20" }, tickers.Rows[4].ItemArray);
				Assert.Equal(new object[] { "6", "GAZP", "C001", "B", "10", "151.20" }, tickers.Rows[5].ItemArray);
			}
		}

		[Fact]
		public void Disconnect_ClearsTheGrid_AndConnectWorksAgain()
		{
			using (TradingServer server = StartServer())
			using (MainForm form = ConnectWithUpdates(server))
			{
				SetFilter(form, "SBER");
				Click(form, "btnDisconnect");
				Assert.Equal("Disconnected", Status(form));
				// The grid stays bound but empty, so the count is 0, not -1.
				Assert.Equal(0, Rows(form));
				// Disconnect also turns updates back off.
				Assert.Equal("Updates on", Find<Button>(form, "btnUpdates").Text);
				Click(form, "btnConnect");
				Assert.True(WaitFor(() => Rows(form) == 4));
				Assert.Equal("Table Opened", Status(form));
			}
		}
	}
}
