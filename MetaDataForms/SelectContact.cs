using System;
using System.Drawing;
using System.Windows.Forms;

namespace MetaDataForms
{
	/// <summary>
	/// Lets the user choose one of the contacts linked to a mail item. ContactFolder is the chosen
	/// contact's name, or "" when none is chosen.
	/// </summary>
	public class SelectContact : System.Windows.Forms.Form
	{
		public string ContactFolder = "";

		private System.Windows.Forms.Label labelSelect;
		private System.Windows.Forms.ListBox listBoxContacts;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		/// <param name="selectFirst">Whether the first contact starts out selected.</param>
		public SelectContact(string[] contacts, bool selectFirst)
		{
			InitializeComponent();
			foreach (string contact in contacts)
			{
				if (contact != null && contact.Length > 0)
					this.listBoxContacts.Items.Add(contact);
			}
			if (selectFirst && this.listBoxContacts.Items.Count > 0)
				this.listBoxContacts.SelectedIndex = 0;
		}

		private void InitializeComponent()
		{
			this.labelSelect = new System.Windows.Forms.Label();
			this.listBoxContacts = new System.Windows.Forms.ListBox();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelSelect
			// 
			this.labelSelect.Location = new System.Drawing.Point(12, 12);
			this.labelSelect.Name = "labelSelect";
			this.labelSelect.Size = new System.Drawing.Size(280, 20);
			this.labelSelect.Text = "Select the contact to show:";
			// 
			// listBoxContacts
			// 
			this.listBoxContacts.Location = new System.Drawing.Point(12, 36);
			this.listBoxContacts.Name = "listBoxContacts";
			this.listBoxContacts.Size = new System.Drawing.Size(280, 134);
			this.listBoxContacts.TabIndex = 0;
			this.listBoxContacts.DoubleClick += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonOK
			// 
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(136, 180);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.TabIndex = 1;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(217, 180);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 2;
			this.buttonCancel.Text = "Cancel";
			// 
			// SelectContact
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(304, 216);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonCancel,
																		  this.buttonOK,
																		  this.listBoxContacts,
																		  this.labelSelect});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "SelectContact";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Select Contact";
			this.ResumeLayout(false);
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			if (this.listBoxContacts.SelectedItem != null)
				this.ContactFolder = this.listBoxContacts.SelectedItem.ToString();
			this.DialogResult = DialogResult.OK;
		}
	}
}
