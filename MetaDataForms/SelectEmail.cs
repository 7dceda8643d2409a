using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using MetaDataServices;

namespace MetaDataForms
{
	/// <summary>
	/// Lets the user pick which of an item's email addresses a new mail goes to, and whether they
	/// go in TO, CC or BCC. emailAddressList stays empty when the dialog is cancelled.
	/// </summary>
	public class SelectEmail : System.Windows.Forms.Form
	{
		public ArrayList emailAddressList = new ArrayList();
		public string recipientFormat = "TO";

		private System.Windows.Forms.Label labelSelect;
		private System.Windows.Forms.CheckedListBox checkedListBoxEmail;
		private System.Windows.Forms.RadioButton radioButtonTo;
		private System.Windows.Forms.RadioButton radioButtonCc;
		private System.Windows.Forms.RadioButton radioButtonBcc;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		public SelectEmail(ArrayList emailAddresses, MetaDataFolderType itemType) : this(emailAddresses, itemType.ToString())
		{
		}

		public SelectEmail(ArrayList emailAddresses, string itemType)
		{
			InitializeComponent();
			this.labelSelect.Text = "Select the email addresses of this " + itemType + " to send to:";
			foreach (object address in emailAddresses)
			{
				this.checkedListBoxEmail.Items.Add(address.ToString(), true);
			}
		}

		private void InitializeComponent()
		{
			this.labelSelect = new System.Windows.Forms.Label();
			this.checkedListBoxEmail = new System.Windows.Forms.CheckedListBox();
			this.radioButtonTo = new System.Windows.Forms.RadioButton();
			this.radioButtonCc = new System.Windows.Forms.RadioButton();
			this.radioButtonBcc = new System.Windows.Forms.RadioButton();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelSelect
			// 
			this.labelSelect.Location = new System.Drawing.Point(12, 12);
			this.labelSelect.Name = "labelSelect";
			this.labelSelect.Size = new System.Drawing.Size(320, 32);
			// 
			// checkedListBoxEmail
			// 
			this.checkedListBoxEmail.CheckOnClick = true;
			this.checkedListBoxEmail.Location = new System.Drawing.Point(12, 48);
			this.checkedListBoxEmail.Name = "checkedListBoxEmail";
			this.checkedListBoxEmail.Size = new System.Drawing.Size(320, 124);
			this.checkedListBoxEmail.TabIndex = 0;
			// 
			// radioButtonTo
			// 
			this.radioButtonTo.Checked = true;
			this.radioButtonTo.Location = new System.Drawing.Point(12, 180);
			this.radioButtonTo.Name = "radioButtonTo";
			this.radioButtonTo.Size = new System.Drawing.Size(56, 24);
			this.radioButtonTo.TabIndex = 1;
			this.radioButtonTo.Text = "To";
			// 
			// radioButtonCc
			// 
			this.radioButtonCc.Location = new System.Drawing.Point(76, 180);
			this.radioButtonCc.Name = "radioButtonCc";
			this.radioButtonCc.Size = new System.Drawing.Size(56, 24);
			this.radioButtonCc.TabIndex = 2;
			this.radioButtonCc.Text = "Cc";
			// 
			// radioButtonBcc
			// 
			this.radioButtonBcc.Location = new System.Drawing.Point(140, 180);
			this.radioButtonBcc.Name = "radioButtonBcc";
			this.radioButtonBcc.Size = new System.Drawing.Size(56, 24);
			this.radioButtonBcc.TabIndex = 3;
			this.radioButtonBcc.Text = "Bcc";
			// 
			// buttonOK
			// 
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(176, 216);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.TabIndex = 4;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(257, 216);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 5;
			this.buttonCancel.Text = "Cancel";
			// 
			// SelectEmail
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(344, 252);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonCancel,
																		  this.buttonOK,
																		  this.radioButtonBcc,
																		  this.radioButtonCc,
																		  this.radioButtonTo,
																		  this.checkedListBoxEmail,
																		  this.labelSelect});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SelectEmail";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Select Email Addresses";
			this.ResumeLayout(false);
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			this.emailAddressList = new ArrayList(this.checkedListBoxEmail.CheckedItems);
			if (this.radioButtonCc.Checked)
				this.recipientFormat = "CC";
			else if (this.radioButtonBcc.Checked)
				this.recipientFormat = "BCC";
			else
				this.recipientFormat = "TO";
		}
	}
}
