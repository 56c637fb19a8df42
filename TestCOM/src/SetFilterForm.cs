/*
 * The caller sets tickersArray and previousSelectedTickers before showing the form, because Load
 * reads both to fill the list and check the earlier choices; a null previousSelectedTickers leaves
 * everything unchecked.
 */
using System;
using System.Collections;
using System.Linq;
using System.Windows.Forms;

namespace TestCOM
{
	/// <summary>
	/// Lists the tickers for the update filter. The tickers chosen before come checked, and OK
	/// returns only the new choices in selectedTickersArrey; Cancel leaves it null.
	/// </summary>
	public class SetFilterForm : System.Windows.Forms.Form
	{
		public ArrayList tickersArray;
		public string[] previousSelectedTickers;
		public string[] selectedTickersArrey;

		private System.Windows.Forms.CheckedListBox clbTickers;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.Button btnCancel;

		public SetFilterForm()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.clbTickers = new System.Windows.Forms.CheckedListBox();
			this.btnOK = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// clbTickers
			// 
			this.clbTickers.CheckOnClick = true;
			this.clbTickers.Location = new System.Drawing.Point(8, 8);
			this.clbTickers.Name = "clbTickers";
			this.clbTickers.Size = new System.Drawing.Size(200, 214);
			this.clbTickers.TabIndex = 0;
			// 
			// btnOK
			// 
			this.btnOK.Location = new System.Drawing.Point(8, 230);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(89, 20);
			this.btnOK.TabIndex = 1;
			this.btnOK.Text = "OK";
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// btnCancel
			// 
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Location = new System.Drawing.Point(119, 230);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(89, 20);
			this.btnCancel.TabIndex = 2;
			this.btnCancel.Text = "Cancel";
			// 
			// SetFilterForm
			// 
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(216, 258);
			this.Controls.Add(this.clbTickers);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.Name = "SetFilterForm";
			this.Text = "Set Filter";
			this.Load += new System.EventHandler(this.SetFilterForm_Load);
			this.ResumeLayout(false);
		}

		private void SetFilterForm_Load(object sender, System.EventArgs e)
		{
			foreach (object ticker in tickersArray)
				clbTickers.Items.Add(ticker, previousSelectedTickers != null && previousSelectedTickers.Contains(ticker.ToString()));
		}

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			// Example: with earlier choices {SBER} and SBER and GAZP checked, the result is
			// {GAZP}; checking only earlier choices gives an empty array, not null.
			selectedTickersArrey = clbTickers.CheckedItems.Cast<object>().Select(ticker => ticker.ToString())
				.Where(ticker => previousSelectedTickers == null || !previousSelectedTickers.Contains(ticker)).ToArray();
			DialogResult = DialogResult.OK;
		}
	}
}
