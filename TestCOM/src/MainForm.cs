/*
 * A Windows Forms test client for a COM session library. Connect applies the form's settings to
 * one long-lived session and creates a fresh table object. The login event then opens the named
 * table, requests its data and binds an empty DataTable to the grid, and the table's data, insert
 * and modify events fill and update that DataTable. Other buttons turn online updates on and off,
 * build an update filter from the chosen tickers, and send a transaction built from the grid's
 * current row. The Connected flag gates most actions, and Disconnect clears the per-connection
 * objects so that Connect can rebuild them.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using PelnoLin;
using System.Data;

namespace TestCOM
{
	public partial class MainForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Created once in the constructor and reused by every connect and transaction; its
		/// settings are overwritten on each connect.
		/// </summary>
		SrvrSession SrvrSession;
		/// <summary>
		/// Replaced with a new object on each connect and set to null on disconnect, so code that
		/// uses it checks Connected or null first.
		/// </summary>
		Table tblFev;
		Filter myFiltr;
		Structure myStructure;
		/// <summary>
		/// Shared scratch row; each handler and the transaction button overwrite it with the row
		/// they are working on.
		/// </summary>
		PelnoLin.DataRow drFev;
		/// <summary>
		/// dtTickers is rebuilt on each successful login with one column per structure field, and
		/// row handlers copy fields into it by position.
		/// </summary>
		DataTable dtTickers, dtSelectedTickers;
		DataSet myDataSet;
		DataRowSet myDataRowSet;
		/// <summary>
		/// Connected turns true only on a successful login, so a failed login leaves Connect able
		/// to retry. SetFilter turns true once any ticker has been added to filter 0.
		/// </summary>
		bool UpdatesOn, Connected, SetFilter;
		/// <summary>
		/// Distinct values of field 1 from every received row; it is reset on each connect and
		/// offered to the filter picker.
		/// </summary>
		ArrayList tickersNameArray;
		/// <summary>
		/// Every ticker added to filter 0 since the last clear or disconnect, in the order it was
		/// chosen.
		/// </summary>
		string[] selectedTickersArray;
		Transaction niTransaction;

		string tableName;	

		/// <summary>
		/// transactNum counts executed transactions and connectionsNum counts successful logins.
		/// </summary>
		int transactNum = 0, connectionsNum = 0;
		/// <summary>
		/// Set by the crypto check box and read at connect time to choose between CryptoStart and
		/// CryptoStop.
		/// </summary>
		bool Crypto = false;
		string cryptoLibrary;
		string keyBase;
		string userKey;
		string serverKey;
		


		private System.Windows.Forms.Button btnConnect;
		private System.Windows.Forms.Button btnDisconnect;
		private System.Windows.Forms.GroupBox gbConnectionSettings;
		private System.Windows.Forms.Label lblServerAddress;
		private System.Windows.Forms.Label lblPort;
		private System.Windows.Forms.Label lblLoginName;
		private System.Windows.Forms.Label lblPassword;
		private System.Windows.Forms.Label lblConnectionStatus;
		private System.Windows.Forms.Label lblConnectionStatuseMsg;
		private System.Windows.Forms.TextBox tbServerAddress;
		private System.Windows.Forms.TextBox tbPort;
		private System.Windows.Forms.TextBox tbLoginName;
		private System.Windows.Forms.TextBox tbPassword;
		private System.Windows.Forms.DataGrid dgTickers;
		private System.Windows.Forms.Button btnUpdates;
		private System.Windows.Forms.Button btSetFilter;
		private System.Windows.Forms.Button btClearFilters;
		private System.Windows.Forms.ListBox lbMessages;
		private System.Windows.Forms.Label lblMessages;
		private System.Windows.Forms.TextBox tbTableName;
		private System.Windows.Forms.Label lblTableName;
		private System.Windows.Forms.Button btnTransaction;
		private System.Windows.Forms.Button btnOpenCatalog;
		private System.Windows.Forms.OpenFileDialog ofdCatalog;
		private System.Windows.Forms.TextBox tbCatalogPath;
		private System.Windows.Forms.Label lblServerKey;
		private System.Windows.Forms.Label lblUserKey;
		private System.Windows.Forms.CheckBox cbCrypto;
		private System.Windows.Forms.Button btnCryptoLibrary;
		private System.Windows.Forms.TextBox tbServerKey;
		private System.Windows.Forms.TextBox tbUserKey;
		private System.Windows.Forms.TextBox tbKeyBase;
		private System.Windows.Forms.TextBox tbCryptoLibrary;
		private System.Windows.Forms.Button btnKeyBase;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Builds the form and the session that every connect reuses, with its login and message
		/// handlers; status messages go to the same handler as server messages.
		/// </summary>
		public MainForm()
		{
			InitializeComponent();

			// Late-bound creation by ProgID; the empty server name creates the object on the local
			// machine.
			SrvrSession = (SrvrSession)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.SrvrSession", "");
			SrvrSession.OnLogin += new _ISrvrSessionEvents_OnLoginEventHandler(SrvrSession_OnLogin);
			SrvrSession.OnMessage += new _ISrvrSessionEvents_OnMessageEventHandler(SrvrSession_OnMessage);
			SrvrSession.OnStatusMessage += new _ISrvrSessionEvents_OnStatusMessageEventHandler(SrvrSession_OnMessage);
			// One filter object serves every connection; its Structure is reassigned at each
			// login.
			myFiltr = (Filter)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.Filter", "");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.btnConnect = new System.Windows.Forms.Button();
			this.btnDisconnect = new System.Windows.Forms.Button();
			this.gbConnectionSettings = new System.Windows.Forms.GroupBox();
			this.btnKeyBase = new System.Windows.Forms.Button();
			this.tbServerKey = new System.Windows.Forms.TextBox();
			this.tbUserKey = new System.Windows.Forms.TextBox();
			this.tbKeyBase = new System.Windows.Forms.TextBox();
			this.tbCryptoLibrary = new System.Windows.Forms.TextBox();
			this.btnCryptoLibrary = new System.Windows.Forms.Button();
			this.lblServerKey = new System.Windows.Forms.Label();
			this.lblUserKey = new System.Windows.Forms.Label();
			this.cbCrypto = new System.Windows.Forms.CheckBox();
			this.tbCatalogPath = new System.Windows.Forms.TextBox();
			this.btnOpenCatalog = new System.Windows.Forms.Button();
			this.lblTableName = new System.Windows.Forms.Label();
			this.tbTableName = new System.Windows.Forms.TextBox();
			this.tbPassword = new System.Windows.Forms.TextBox();
			this.tbLoginName = new System.Windows.Forms.TextBox();
			this.tbPort = new System.Windows.Forms.TextBox();
			this.tbServerAddress = new System.Windows.Forms.TextBox();
			this.lblPassword = new System.Windows.Forms.Label();
			this.lblLoginName = new System.Windows.Forms.Label();
			this.lblPort = new System.Windows.Forms.Label();
			this.lblServerAddress = new System.Windows.Forms.Label();
			this.lblConnectionStatus = new System.Windows.Forms.Label();
			this.lblConnectionStatuseMsg = new System.Windows.Forms.Label();
			this.dgTickers = new System.Windows.Forms.DataGrid();
			this.btnUpdates = new System.Windows.Forms.Button();
			this.btSetFilter = new System.Windows.Forms.Button();
			this.btClearFilters = new System.Windows.Forms.Button();
			this.lbMessages = new System.Windows.Forms.ListBox();
			this.lblMessages = new System.Windows.Forms.Label();
			this.btnTransaction = new System.Windows.Forms.Button();
			this.ofdCatalog = new System.Windows.Forms.OpenFileDialog();
			this.gbConnectionSettings.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dgTickers)).BeginInit();
			this.SuspendLayout();
			// 
			// btnConnect
			// 
			this.btnConnect.Location = new System.Drawing.Point(8, 294);
			this.btnConnect.Name = "btnConnect";
			this.btnConnect.Size = new System.Drawing.Size(89, 20);
			this.btnConnect.TabIndex = 0;
			this.btnConnect.Text = "Connect";
			this.btnConnect.Click += new System.EventHandler(this.btnConnect_Click);
			// 
			// btnDisconnect
			// 
			this.btnDisconnect.Location = new System.Drawing.Point(114, 295);
			this.btnDisconnect.Name = "btnDisconnect";
			this.btnDisconnect.Size = new System.Drawing.Size(89, 20);
			this.btnDisconnect.TabIndex = 1;
			this.btnDisconnect.Text = "Disconnect";
			this.btnDisconnect.Click += new System.EventHandler(this.btnDisconnect_Click);
			// 
			// gbConnectionSettings
			// 
			this.gbConnectionSettings.Controls.Add(this.btnKeyBase);
			this.gbConnectionSettings.Controls.Add(this.tbServerKey);
			this.gbConnectionSettings.Controls.Add(this.tbUserKey);
			this.gbConnectionSettings.Controls.Add(this.tbKeyBase);
			this.gbConnectionSettings.Controls.Add(this.tbCryptoLibrary);
			this.gbConnectionSettings.Controls.Add(this.btnCryptoLibrary);
			this.gbConnectionSettings.Controls.Add(this.lblServerKey);
			this.gbConnectionSettings.Controls.Add(this.lblUserKey);
			this.gbConnectionSettings.Controls.Add(this.cbCrypto);
			this.gbConnectionSettings.Controls.Add(this.tbCatalogPath);
			this.gbConnectionSettings.Controls.Add(this.btnOpenCatalog);
			this.gbConnectionSettings.Controls.Add(this.lblTableName);
			this.gbConnectionSettings.Controls.Add(this.tbTableName);
			this.gbConnectionSettings.Controls.Add(this.tbPassword);
			this.gbConnectionSettings.Controls.Add(this.tbLoginName);
			this.gbConnectionSettings.Controls.Add(this.tbPort);
			this.gbConnectionSettings.Controls.Add(this.tbServerAddress);
			this.gbConnectionSettings.Controls.Add(this.lblPassword);
			this.gbConnectionSettings.Controls.Add(this.lblLoginName);
			this.gbConnectionSettings.Controls.Add(this.lblPort);
			this.gbConnectionSettings.Controls.Add(this.lblServerAddress);
			this.gbConnectionSettings.Location = new System.Drawing.Point(8, 8);
			this.gbConnectionSettings.Name = "gbConnectionSettings";
			this.gbConnectionSettings.Size = new System.Drawing.Size(324, 280);
			this.gbConnectionSettings.TabIndex = 3;
			this.gbConnectionSettings.TabStop = false;
			this.gbConnectionSettings.Text = "Connection Settings";
			// 
			// btnKeyBase
			// 
			this.btnKeyBase.Enabled = false;
			this.btnKeyBase.Location = new System.Drawing.Point(6, 204);
			this.btnKeyBase.Name = "btnKeyBase";
			this.btnKeyBase.Size = new System.Drawing.Size(103, 20);
			this.btnKeyBase.TabIndex = 28;
			this.btnKeyBase.Text = "Choose key base";
			this.btnKeyBase.UseVisualStyleBackColor = true;
			this.btnKeyBase.Click += new System.EventHandler(this.btnKeyBase_Click);
			// 
			// tbServerKey
			// 
			this.tbServerKey.Enabled = false;
			this.tbServerKey.Location = new System.Drawing.Point(115, 253);
			this.tbServerKey.Name = "tbServerKey";
			this.tbServerKey.Size = new System.Drawing.Size(201, 20);
			this.tbServerKey.TabIndex = 27;
			this.tbServerKey.Text = "netinvestor";
			// 
			// tbUserKey
			// 
			this.tbUserKey.Enabled = false;
			this.tbUserKey.Location = new System.Drawing.Point(115, 229);
			this.tbUserKey.Name = "tbUserKey";
			this.tbUserKey.Size = new System.Drawing.Size(201, 20);
			this.tbUserKey.TabIndex = 26;
			this.tbUserKey.Text = "admin";
			// 
			// tbKeyBase
			// 
			this.tbKeyBase.Enabled = false;
			this.tbKeyBase.Location = new System.Drawing.Point(115, 205);
			this.tbKeyBase.Name = "tbKeyBase";
			this.tbKeyBase.Size = new System.Drawing.Size(201, 20);
			this.tbKeyBase.TabIndex = 25;
			this.tbKeyBase.Text = "admin.bin";
			// 
			// tbCryptoLibrary
			// 
			this.tbCryptoLibrary.Enabled = false;
			this.tbCryptoLibrary.Location = new System.Drawing.Point(116, 181);
			this.tbCryptoLibrary.Name = "tbCryptoLibrary";
			this.tbCryptoLibrary.Size = new System.Drawing.Size(201, 20);
			this.tbCryptoLibrary.TabIndex = 24;
			this.tbCryptoLibrary.Text = "NiSecure.dll";
			// 
			// btnCryptoLibrary
			// 
			this.btnCryptoLibrary.Enabled = false;
			this.btnCryptoLibrary.Location = new System.Drawing.Point(7, 180);
			this.btnCryptoLibrary.Name = "btnCryptoLibrary";
			this.btnCryptoLibrary.Size = new System.Drawing.Size(102, 20);
			this.btnCryptoLibrary.TabIndex = 23;
			this.btnCryptoLibrary.Text = "Choose Library";
			this.btnCryptoLibrary.UseVisualStyleBackColor = true;
			this.btnCryptoLibrary.Click += new System.EventHandler(this.btnCryptoLibrary_Click);
			// 
			// lblServerKey
			// 
			this.lblServerKey.Enabled = false;
			this.lblServerKey.Location = new System.Drawing.Point(4, 256);
			this.lblServerKey.Name = "lblServerKey";
			this.lblServerKey.Size = new System.Drawing.Size(88, 16);
			this.lblServerKey.TabIndex = 22;
			this.lblServerKey.Text = "Server key";
			// 
			// lblUserKey
			// 
			this.lblUserKey.Enabled = false;
			this.lblUserKey.Location = new System.Drawing.Point(4, 232);
			this.lblUserKey.Name = "lblUserKey";
			this.lblUserKey.Size = new System.Drawing.Size(88, 16);
			this.lblUserKey.TabIndex = 21;
			this.lblUserKey.Text = "User key";
			// 
			// cbCrypto
			// 
			this.cbCrypto.AutoSize = true;
			this.cbCrypto.Location = new System.Drawing.Point(4, 164);
			this.cbCrypto.Name = "cbCrypto";
			this.cbCrypto.Size = new System.Drawing.Size(123, 17);
			this.cbCrypto.TabIndex = 18;
			this.cbCrypto.Text = "Enable cryptography";
			this.cbCrypto.UseVisualStyleBackColor = true;
			this.cbCrypto.CheckedChanged += new System.EventHandler(this.cbCrypto_CheckedChanged);
			// 
			// tbCatalogPath
			// 
			this.tbCatalogPath.Location = new System.Drawing.Point(116, 139);
			this.tbCatalogPath.Name = "tbCatalogPath";
			this.tbCatalogPath.Size = new System.Drawing.Size(201, 20);
			this.tbCatalogPath.TabIndex = 17;
			this.tbCatalogPath.Text = "catalog.xml";
			// 
			// btnOpenCatalog
			// 
			this.btnOpenCatalog.Location = new System.Drawing.Point(6, 138);
			this.btnOpenCatalog.Name = "btnOpenCatalog";
			this.btnOpenCatalog.Size = new System.Drawing.Size(103, 20);
			this.btnOpenCatalog.TabIndex = 16;
			this.btnOpenCatalog.Text = "Choose catalog";
			this.btnOpenCatalog.UseVisualStyleBackColor = true;
			this.btnOpenCatalog.Click += new System.EventHandler(this.btnOpenCatalog_Click);
			// 
			// lblTableName
			// 
			this.lblTableName.Location = new System.Drawing.Point(8, 117);
			this.lblTableName.Name = "lblTableName";
			this.lblTableName.Size = new System.Drawing.Size(88, 16);
			this.lblTableName.TabIndex = 16;
			this.lblTableName.Text = "Table Name";
			// 
			// tbTableName
			// 
			this.tbTableName.Location = new System.Drawing.Point(116, 114);
			this.tbTableName.Name = "tbTableName";
			this.tbTableName.Size = new System.Drawing.Size(202, 20);
			this.tbTableName.TabIndex = 15;
			this.tbTableName.Text = "ORDERS";
			// 
			// tbPassword
			// 
			this.tbPassword.Location = new System.Drawing.Point(116, 88);
			this.tbPassword.Name = "tbPassword";
			this.tbPassword.Size = new System.Drawing.Size(202, 20);
			this.tbPassword.TabIndex = 7;
			this.tbPassword.Text = "<password>";
			// 
			// tbLoginName
			// 
			this.tbLoginName.Location = new System.Drawing.Point(116, 64);
			this.tbLoginName.Name = "tbLoginName";
			this.tbLoginName.Size = new System.Drawing.Size(202, 20);
			this.tbLoginName.TabIndex = 6;
			this.tbLoginName.Text = "tester";
			// 
			// tbPort
			// 
			this.tbPort.Location = new System.Drawing.Point(116, 40);
			this.tbPort.Name = "tbPort";
			this.tbPort.Size = new System.Drawing.Size(202, 20);
			this.tbPort.TabIndex = 5;
			this.tbPort.Text = "2900";
			// 
			// tbServerAddress
			// 
			this.tbServerAddress.Location = new System.Drawing.Point(116, 16);
			this.tbServerAddress.Name = "tbServerAddress";
			this.tbServerAddress.Size = new System.Drawing.Size(202, 20);
			this.tbServerAddress.TabIndex = 4;
			this.tbServerAddress.Text = "10.200.200.161";
			// 
			// lblPassword
			// 
			this.lblPassword.Location = new System.Drawing.Point(8, 96);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(88, 16);
			this.lblPassword.TabIndex = 3;
			this.lblPassword.Text = "Password";
			// 
			// lblLoginName
			// 
			this.lblLoginName.Location = new System.Drawing.Point(8, 72);
			this.lblLoginName.Name = "lblLoginName";
			this.lblLoginName.Size = new System.Drawing.Size(88, 16);
			this.lblLoginName.TabIndex = 2;
			this.lblLoginName.Text = "Login Name";
			// 
			// lblPort
			// 
			this.lblPort.Location = new System.Drawing.Point(8, 48);
			this.lblPort.Name = "lblPort";
			this.lblPort.Size = new System.Drawing.Size(88, 16);
			this.lblPort.TabIndex = 1;
			this.lblPort.Text = "Port";
			// 
			// lblServerAddress
			// 
			this.lblServerAddress.Location = new System.Drawing.Point(8, 24);
			this.lblServerAddress.Name = "lblServerAddress";
			this.lblServerAddress.Size = new System.Drawing.Size(88, 16);
			this.lblServerAddress.TabIndex = 0;
			this.lblServerAddress.Text = "Server Address";
			// 
			// lblConnectionStatus
			// 
			this.lblConnectionStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.lblConnectionStatus.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblConnectionStatus.Location = new System.Drawing.Point(335, 8);
			this.lblConnectionStatus.Name = "lblConnectionStatus";
			this.lblConnectionStatus.Size = new System.Drawing.Size(120, 16);
			this.lblConnectionStatus.TabIndex = 4;
			this.lblConnectionStatus.Text = "Connection Status:";
			// 
			// lblConnectionStatuseMsg
			// 
			this.lblConnectionStatuseMsg.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.lblConnectionStatuseMsg.ForeColor = System.Drawing.SystemColors.ActiveCaption;
			this.lblConnectionStatuseMsg.Location = new System.Drawing.Point(335, 28);
			this.lblConnectionStatuseMsg.Name = "lblConnectionStatuseMsg";
			this.lblConnectionStatuseMsg.Size = new System.Drawing.Size(120, 16);
			this.lblConnectionStatuseMsg.TabIndex = 5;
			// 
			// dgTickers
			// 
			this.dgTickers.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.dgTickers.DataMember = "";
			this.dgTickers.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dgTickers.Location = new System.Drawing.Point(6, 342);
			this.dgTickers.Name = "dgTickers";
			this.dgTickers.ReadOnly = true;
			this.dgTickers.Size = new System.Drawing.Size(822, 349);
			this.dgTickers.TabIndex = 6;
			// 
			// btnUpdates
			// 
			this.btnUpdates.Location = new System.Drawing.Point(8, 316);
			this.btnUpdates.Name = "btnUpdates";
			this.btnUpdates.Size = new System.Drawing.Size(89, 20);
			this.btnUpdates.TabIndex = 10;
			this.btnUpdates.Text = "Updates on";
			this.btnUpdates.Click += new System.EventHandler(this.btnUpdates_Click);
			// 
			// btSetFilter
			// 
			this.btSetFilter.Location = new System.Drawing.Point(114, 316);
			this.btSetFilter.Name = "btSetFilter";
			this.btSetFilter.Size = new System.Drawing.Size(89, 20);
			this.btSetFilter.TabIndex = 11;
			this.btSetFilter.Text = "Set Filter";
			this.btSetFilter.Click += new System.EventHandler(this.btSetFilter_Click);
			// 
			// btClearFilters
			// 
			this.btClearFilters.Location = new System.Drawing.Point(223, 316);
			this.btClearFilters.Name = "btClearFilters";
			this.btClearFilters.Size = new System.Drawing.Size(89, 20);
			this.btClearFilters.TabIndex = 12;
			this.btClearFilters.Text = "Clear Filters";
			this.btClearFilters.UseVisualStyleBackColor = true;
			this.btClearFilters.Click += new System.EventHandler(this.btClearFilters_Click);
			// 
			// lbMessages
			// 
			this.lbMessages.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lbMessages.FormattingEnabled = true;
			this.lbMessages.HorizontalScrollbar = true;
			this.lbMessages.Location = new System.Drawing.Point(338, 73);
			this.lbMessages.Name = "lbMessages";
			this.lbMessages.Size = new System.Drawing.Size(490, 264);
			this.lbMessages.TabIndex = 13;
			// 
			// lblMessages
			// 
			this.lblMessages.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(204)));
			this.lblMessages.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblMessages.Location = new System.Drawing.Point(335, 54);
			this.lblMessages.Name = "lblMessages";
			this.lblMessages.Size = new System.Drawing.Size(120, 16);
			this.lblMessages.TabIndex = 14;
			this.lblMessages.Text = "Messages:";
			// 
			// btnTransaction
			// 
			this.btnTransaction.Location = new System.Drawing.Point(223, 294);
			this.btnTransaction.Name = "btnTransaction";
			this.btnTransaction.Size = new System.Drawing.Size(89, 20);
			this.btnTransaction.TabIndex = 15;
			this.btnTransaction.Text = "Transaction";
			this.btnTransaction.UseVisualStyleBackColor = true;
			this.btnTransaction.Click += new System.EventHandler(this.btnTransaction_Click);
			// 
			// ofdCatalog
			// 
			this.ofdCatalog.FileName = "openFileDialog1";
			// 
			// MainForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(832, 703);
			this.Controls.Add(this.btnTransaction);
			this.Controls.Add(this.lblMessages);
			this.Controls.Add(this.lbMessages);
			this.Controls.Add(this.btClearFilters);
			this.Controls.Add(this.btSetFilter);
			this.Controls.Add(this.btnUpdates);
			this.Controls.Add(this.dgTickers);
			this.Controls.Add(this.lblConnectionStatuseMsg);
			this.Controls.Add(this.lblConnectionStatus);
			this.Controls.Add(this.gbConnectionSettings);
			this.Controls.Add(this.btnDisconnect);
			this.Controls.Add(this.btnConnect);
			this.Name = "MainForm";
			this.Text = "TestCom Application";
			this.gbConnectionSettings.ResumeLayout(false);
			this.gbConnectionSettings.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dgTickers)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			// Runs the message loop until the form closes; the STAThread attribute gives the COM
			// objects and the form a single-threaded apartment.
			Application.Run(new MainForm());
		}


		/// <summary>
		/// Handles a server message in two possible shapes. It first tries it as a StatusMessage
		/// wrapping a Message, then as a bare Message. If neither cast nor formatting works, the
		/// message is dropped without a log line.
		/// </summary>
		private void SrvrSession_OnMessage(object Msg)
		{
			try
			{				
				// Throws InvalidCastException when Msg is not a StatusMessage, which sends control
				// to the bare-Message attempt below.
				StatusMessage Response = (StatusMessage)Msg;

				PelnoLin.Message pMsg = (PelnoLin.Message)Response.Message;
				
				// The header shows the value count, the command and value 1, followed by
				// separator/value pairs.
				string line = " Message( [" + pMsg.Count().ToString() + "], " + pMsg.Command().ToString() + ", " + pMsg.Value(1).ToString() + ") ";

				// The loop runs Count()-1 times from index 0. With Count() 3 it appends the pairs
				// for indexes 0 and 1, and with Count() 0 or 1 it appends none.
				for (int i = 0; i < (pMsg.Count() - 1); i++)
				{
					line += " : " + pMsg.Separator(i) + " : " + pMsg.Value(i);
				}

				lbMessages.Items.Add(line);
			}
			catch (Exception)
			{
				try
				{
					// Same formatting as above, applied to Msg itself.
					PelnoLin.Message pMsg = (PelnoLin.Message)Msg;

					string line = " Message( [" + pMsg.Count().ToString() + "], " +
						pMsg.Command().ToString() + ", " + pMsg.Value(1).ToString() + ") ";

					for (int i = 0; i < (pMsg.Count() - 1); i++)
					{
						line += " : " + pMsg.Separator(i) + " : " + pMsg.Value(i);
					}

					lbMessages.Items.Add(line);
				}
				catch (Exception)
				{
				}
			}
		}

		/// <summary>
		/// Runs after login. A refused login only shows its result. Otherwise it opens the table
		/// named in the text box, requests its data and builds an empty grid with one column per
		/// structure field.
		/// </summary>
		private void SrvrSession_OnLogin(int LoginResult)
		{
			// Any non-zero result counts as a failure, and the code shown here is shown with it.
			if (LoginResult != 0)
			{
				lblConnectionStatuseMsg.Text = "Login failed: " + LoginResult.ToString();
				return;
			}

			Connected = true;
			connectionsNum++;
			lblConnectionStatuseMsg.Text = "Logged";
			
			// The table name is read from the text box at login time, not at connect, and
			// transactions later reuse it.
			tableName = tbTableName.Text;

			// An "ORDERS" table is opened as a filter request and read with GetData. Any other
			// name is opened as an open request and read with GetSlice. Both branches below must
			// test the same name.
			if(tableName == "ORDERS")
			{
				tblFev.Open(SrvrSession, tableName, ETableType.tabAdrr);
			}
			else
			{
				tblFev.Open(SrvrSession, tableName, ETableType.tabNoneAddr);
			}

			lblConnectionStatuseMsg.Text = "Table Opened";
			// The structure is only read after Open, and the filter gets it before the data
			// request that uses it.
			myStructure = (Structure)tblFev.Structure;
			myFiltr.Structure = tblFev.Structure;

			if(tableName == "ORDERS")
			{
				tblFev.GetData(myFiltr);
			}
			else
			{
				tblFev.GetSlice(myFiltr);
			}

			// A new table per login. myDataSet was created fresh at connect, so the name "Tickers"
			// is added once per connection.
			dtTickers = new DataTable("Tickers");

			System.Console.WriteLine("myStructure.Count: " + myStructure.Count.ToString());

			// Columns are added by position. A field with an empty display name keeps the
			// DataTable default name, such as "Column1".
			for (int i = 0; i < myStructure.Count; i++)
			{
				dtTickers.Columns.Add();
				if (myStructure.FieldDispName(i) != "")
				{
					dtTickers.Columns[i].ColumnName = myStructure.FieldDispName(i);
				}
			}


			// The grid is bound after the columns exist, so it shows one column per field.
			myDataSet.Tables.Add(dtTickers);
      
			dgTickers.DataSource = myDataSet;
			// The DataMember must match the "Tickers" table name given above.
			dgTickers.DataMember = "Tickers";
		}
		

		/// <summary>
		/// Connects the session with the form's settings and a new table object, whose data and
		/// update events fill the grid. SrvrSession_OnLogin opens the table.
		/// </summary>
		private void btnConnect_Click(object sender, System.EventArgs e)
		{
			// A second click while connected does nothing, which keeps the current table and its
			// event handlers in place.
			if (!Connected)
			{
				// Each connect gets its own table object, and the four handlers below are attached
				// to that new object only.
				tblFev = (Table)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.Table", "");
				tblFev.OnData += new _ITableEvents_OnDataEventHandler(tblFev_OnData);
				tblFev.OnDataComplete += new _ITableEvents_OnDataCompleteEventHandler(tblFev_OnDataComplete);
				tblFev.OnInsert += new _ITableEvents_OnInsertEventHandler(tblFev_OnInsert);
				tblFev.OnModify += new _ITableEvents_OnModifyEventHandler(tblFev_OnModify);
				// Disconnect sets myDataSet to null, so it must be recreated before the login
				// handler adds the Tickers table.
				myDataSet = new DataSet();
				tickersNameArray = new ArrayList();

				SrvrSession.ServerAddress = tbServerAddress.Text;
				// int.Parse throws FormatException on a non-numeric port, before any connection
				// attempt.
				SrvrSession.ServerPort = int.Parse(tbPort.Text);
				SrvrSession.UserName = tbLoginName.Text;
				SrvrSession.Password = tbPassword.Text;
				SrvrSession.CatalogName = tbCatalogPath.Text;
				// Uses the values copied when the crypto box was checked or a browse button was
				// used, not the current text box contents.
				if (Crypto)
				{
					SrvrSession.CryptoStart(cryptoLibrary, keyBase, userKey, serverKey);
				}
				else
				{
					SrvrSession.CryptoStop();
				}
				// The login result arrives later through SrvrSession_OnLogin, which does the table
				// setup.
				SrvrSession.Connect();
			}
		}

		/// <summary>
		/// Adds the rows to the grid's table and their tickers (field 1) to the ticker list.
		/// </summary>
		private void tblFev_OnData(int Code, object DataRowSet, string TableName)
		{
			// Code and TableName are not used; each row in the set goes through AddTicker in index
			// order, starting at 0.
			myDataRowSet = (DataRowSet)DataRowSet;
			for (int i = 0; i < myDataRowSet.Count; i++)
			{
				drFev = (PelnoLin.DataRow)myDataRowSet.GetRow(i);
				AddTicker(drFev);
			}
		}

		/// <summary>
		/// Adds a single inserted row the same way a received data row is added.
		/// </summary>
		private void tblFev_OnInsert(object NiDataRow, string TableName)
		{
			drFev = (PelnoLin.DataRow)NiDataRow;
			AddTicker(drFev);
		}

		/// <summary>
		/// Replaces the values of the grid's row that has the same record id (field 0).
		/// </summary>
		private void tblFev_OnModify(object NiDataRow, string TableName)
		{
			drFev = (PelnoLin.DataRow)NiDataRow;
			foreach (System.Data.DataRow row in dtTickers.Rows)
			{
				// Every grid row whose field 0 equals the incoming one is overwritten. A row with
				// no match is ignored, not inserted.
				if (row[0].Equals(drFev[0]))
				{
					for (int i = 0; i < myStructure.Count; i++)
						row[i] = drFev[i];
				}
			}
		}

		/// <summary>
		/// Copies the first myStructure.Count fields by position into a new grid row, then records
		/// field 1 as a ticker.
		/// </summary>
		private void AddTicker(PelnoLin.DataRow dataRow)
		{
			System.Data.DataRow row = dtTickers.NewRow();
			for (int i = 0; i < myStructure.Count; i++)
				row[i] = dataRow[i];
			dtTickers.Rows.Add(row);

			// Contains compares with Equals, so rows with tickers A, B, A leave the list as A, B.
			if (!tickersNameArray.Contains(dataRow[1]))
				tickersNameArray.Add(dataRow[1]);
		}

		/// <summary>
		/// Sends a transaction that places a new record built from the grid's current row.
		/// </summary>
		private void btnTransaction_Click(object sender, System.EventArgs e)
		{
			// The row check keeps Rows[] below from indexing an empty table.
			if (Connected && dtTickers.Rows.Count > 0)
			{
				niTransaction = (Transaction)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.Transaction", "");
				// Always opened with tabNoneAddr, whatever type the table was opened with at
				// login.
				niTransaction.Open(SrvrSession, tableName, ETableType.tabNoneAddr);

				drFev = (PelnoLin.DataRow)Microsoft.VisualBasic.Interaction.CreateObject("PelnoLin.DataRow", "");
				System.Data.DataRow current = dtTickers.Rows[dgTickers.CurrentRowIndex];
				// Fields are set by structure field name, while the grid row is read by column
				// position.
				for (int i = 0; i < myStructure.Count; i++)
					drFev[myStructure.FieldName(i)] = current[i];

				niTransaction.Execute(drFev);
				transactNum++;
			}
		}

		private void btnDisconnect_Click(object sender, System.EventArgs e)
		{
   			// Updates are switched off and filter 0 is deleted before Disconnect, while tblFev is
   			// still set. After this, tblFev and myDataSet are null.
   			if(Connected)
			{
				// Switching off updates also resets the toggle, so after reconnecting the button
				// offers "Updates on" again.
				tblFev.SetOnlineUpdates(ESubscribtion.subDisabled);
				UpdatesOn = false;
				btnUpdates.Text = "Updates on";
				if(SetFilter)
				{
					tblFev.DeleteUpdateFilter(0);
					selectedTickersArray = null;
				}
					
				SrvrSession.Disconnect();
				lblConnectionStatuseMsg.Text = "Disconnected";
				tblFev = null;
				// The grid stays bound to this DataSet object, so clearing it empties the shown
				// rows before the reference is dropped.
				myDataSet.Clear();
				myDataSet = null;
				// Lets the next Connect click build a new table and DataSet.
				Connected = false;
			}
		}

		/// <summary>
		/// Completion needs no action here; rows have already been added as each OnData arrived.
		/// </summary>
		private void tblFev_OnDataComplete(int Code, string TableName)
		{
		}

		/// <summary>
		/// Toggles online updates. The button text always names the next action, not the current
		/// state.
		/// </summary>
		private void btnUpdates_Click(object sender, System.EventArgs e)
		{
			// The null check covers the time after disconnect, when tblFev has been cleared.
			if(tblFev != null && Connected)
			{
				if (!UpdatesOn)
				{
					tblFev.SetOnlineUpdates(ESubscribtion.subEnabled);
					UpdatesOn = true;
					btnUpdates.Text = "Updates off";
				}
				else
				{
					tblFev.SetOnlineUpdates(ESubscribtion.subDisabled);
					UpdatesOn = false;
					btnUpdates.Text = "Updates on";
				}
			}
		}

		/// <summary>
		/// Shows the ticker picker and appends the new choices to any earlier ones. For example, 2
		/// earlier and 3 new tickers give an array of 5, with the new ones at indexes 2 to 4.
		/// </summary>
		private void btSetFilter_Click(object sender, System.EventArgs e)
		{
			SetFilterForm set;
			
			int k;
			
			
			if(Connected)
			{
				string[] temp;
				set = new SetFilterForm();
				// The picker gets its own copy of the ticker list, so changes made in the dialog
				// do not alter tickersNameArray.
				set.tickersArray = new ArrayList();
				for(k = 0; k < tickersNameArray.Count; k++)
					set.tickersArray.Add(tickersNameArray[k]);

				if(selectedTickersArray != null)
				{
					set.previousSelectedTickers = new string[selectedTickersArray.Length];
					for(k = 0; k < selectedTickersArray.Length; k++)
						set.previousSelectedTickers[k] = selectedTickersArray[k];
				}
				
					
				// Modal; the code below runs only after the picker closes.
				set.ShowDialog();
				
				// When the picker leaves selectedTickersArrey null, neither the stored selection
				// nor filter 0 changes.
				if(set.selectedTickersArrey != null)
				{
					// k is the offset where the new tickers start. It is 0 when nothing was
					// selected before.
					k = 0;
					if(selectedTickersArray != null)
					{
						k = selectedTickersArray.Length;
						
						temp = new string[k + set.selectedTickersArrey.Length];
						for(int i = 0; i < k ; i++)
							temp[i] = selectedTickersArray[i];
						selectedTickersArray = null;
						selectedTickersArray = temp;
					}
					else
					{
						selectedTickersArray =new string[set.selectedTickersArrey.Length];
					}

					// The same field argument is passed for every ticker. Each ticker is added to
					// update filter 0 as an OR'ed equality condition.
					object field=1;
					for(int i = 0; i < set.selectedTickersArrey.Length; i++)
					{
						// Stores each new ticker after the earlier ones, at index k + i.
						selectedTickersArray[k + i] = set.selectedTickersArrey[i];
						
						object ticker = set.selectedTickersArrey[i];
						// The COM method takes the field and value by ref, so both are passed
						// through object locals.
						tblFev.AddUpdateFilter(0, ELogicalOperation.logOr, ref field, ECondition.conEqual, ref ticker);
					}
					SetFilter = true;	
				}
			}
		}

		private void btClearFilters_Click(object sender, System.EventArgs e)
		{
			if(Connected)
			{
				// Removes the whole of filter 0 and forgets the selections. SetFilter stays true.
				tblFev.DeleteUpdateFilter(0);
				// The next Set Filter then starts a fresh array at offset 0.
				selectedTickersArray = null;
			}
		}

		private void btnOpenCatalog_Click(object sender, System.EventArgs e)
		{
			if (ofdCatalog.ShowDialog() == DialogResult.OK)
			{
				// The catalog is applied to the session straight away, not at the next connect.
				SrvrSession.CatalogName = ofdCatalog.FileName;
				// Keeps the text box in step, so the next connect, which reads the text box, uses
				// the same path.
				tbCatalogPath.Text = ofdCatalog.FileName;
			}
		}

		private void cbCrypto_CheckedChanged(object sender, System.EventArgs e)
		{
			// Key and library values are copied from the text boxes only at the moment the box is
			// checked. Later typing in those boxes is not picked up, but the browse buttons do
			// update the fields.
			if (cbCrypto.Checked)
			{
				btnKeyBase.Enabled = true;
				lblUserKey.Enabled = true;
				lblServerKey.Enabled = true;
				btnCryptoLibrary.Enabled = true;
				tbCryptoLibrary.Enabled = true;
				tbKeyBase.Enabled = true;
				tbUserKey.Enabled = true;
				tbServerKey.Enabled = true;

				Crypto = true;

				keyBase = tbKeyBase.Text;
				userKey = tbUserKey.Text;
				serverKey = tbServerKey.Text;
				cryptoLibrary = tbCryptoLibrary.Text;
			}
			else
			{
				btnKeyBase.Enabled = false;
				lblUserKey.Enabled = false;
				lblServerKey.Enabled = false;
				btnCryptoLibrary.Enabled = false;
				tbCryptoLibrary.Enabled = false;
				tbKeyBase.Enabled = false;
				tbUserKey.Enabled = false;
				tbServerKey.Enabled = false;

				// The copied values stay in the fields, but Connect checks this flag and calls
				// CryptoStop.
				Crypto = false;
			}
		}

		private void btnCryptoLibrary_Click(object sender, System.EventArgs e)
		{
			// Reuses the catalog file dialog, so its last folder and file name carry over between
			// the three browse buttons.
			if (ofdCatalog.ShowDialog() == DialogResult.OK)
			{
				string dllPath = ofdCatalog.FileName;
				
				tbCryptoLibrary.Text = dllPath;
				// Updates the field directly, so the new path is used even though the box was
				// checked earlier.
				cryptoLibrary = dllPath;
			}
		}

		private void btnKeyBase_Click(object sender, System.EventArgs e)
		{
				if (ofdCatalog.ShowDialog() == DialogResult.OK)
				{
					string keyBasePath = ofdCatalog.FileName;

					tbKeyBase.Text = keyBasePath;
					// Like the library button, it writes the field that Connect passes to
					// CryptoStart.
					keyBase = keyBasePath;
				}	
		}
	}
}
