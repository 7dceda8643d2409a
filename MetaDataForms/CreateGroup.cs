using System;
using System.Drawing;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Creates a company, contact, grouping or project: its attribute and its folder under
	/// Companies, Contacts, Groupings or Projects, through MetaDataFolderCreate.AddGroup.
	/// </summary>
	public class CreateGroup : System.Windows.Forms.Form
	{
		// In the order of the type list's items.
		private static readonly MetaDataAttr.AttrTypes[] groupTypes = new MetaDataAttr.AttrTypes[] {
			MetaDataAttr.AttrTypes.Company, MetaDataAttr.AttrTypes.Person, MetaDataAttr.AttrTypes.Grouping, MetaDataAttr.AttrTypes.Project};

		private MetaDatabase db;

		private System.Windows.Forms.Label labelType;
		private System.Windows.Forms.ComboBox comboBoxType;
		private System.Windows.Forms.Label labelName;
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		/// <param name="createType">COMPANY, CONTACT or PERSON, GROUP, PROJECT; null or any other
		/// value starts on Grouping.</param>
		public CreateGroup(MetaDatabase database, string createType)
		{
			InitializeComponent();
			this.db = database;
			switch (createType == null ? "" : createType.ToUpper())
			{
				case "COMPANY":
					this.comboBoxType.SelectedIndex = 0;
					break;
				case "CONTACT":
				case "PERSON":
					this.comboBoxType.SelectedIndex = 1;
					break;
				case "PROJECT":
					this.comboBoxType.SelectedIndex = 3;
					break;
				default:
					this.comboBoxType.SelectedIndex = 2;
					break;
			}
		}

		private void InitializeComponent()
		{
			this.labelType = new System.Windows.Forms.Label();
			this.comboBoxType = new System.Windows.Forms.ComboBox();
			this.labelName = new System.Windows.Forms.Label();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelType
			// 
			this.labelType.Location = new System.Drawing.Point(16, 20);
			this.labelType.Name = "labelType";
			this.labelType.Size = new System.Drawing.Size(56, 20);
			this.labelType.Text = "Type:";
			// 
			// comboBoxType
			// 
			this.comboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxType.Items.AddRange(new object[] {"Company", "Contact", "Grouping", "Project"});
			this.comboBoxType.Location = new System.Drawing.Point(80, 16);
			this.comboBoxType.Name = "comboBoxType";
			this.comboBoxType.Size = new System.Drawing.Size(208, 21);
			this.comboBoxType.TabIndex = 0;
			// 
			// labelName
			// 
			this.labelName.Location = new System.Drawing.Point(16, 52);
			this.labelName.Name = "labelName";
			this.labelName.Size = new System.Drawing.Size(56, 20);
			this.labelName.Text = "Name:";
			// 
			// textBoxName
			// 
			this.textBoxName.Location = new System.Drawing.Point(80, 48);
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.Size = new System.Drawing.Size(208, 20);
			this.textBoxName.TabIndex = 1;
			// 
			// buttonOK
			// 
			this.buttonOK.Location = new System.Drawing.Point(132, 84);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.TabIndex = 2;
			this.buttonOK.Text = "Create";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(213, 84);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 3;
			this.buttonCancel.Text = "Cancel";
			// 
			// CreateGroup
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(304, 120);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonCancel,
																		  this.buttonOK,
																		  this.textBoxName,
																		  this.labelName,
																		  this.comboBoxType,
																		  this.labelType});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "CreateGroup";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Create New";
			this.ResumeLayout(false);
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			try
			{
				string groupName = this.textBoxName.Text.Trim();
				if (groupName.Length == 0)
				{
					MessageBox.Show("Please enter a name.", "Create New", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				MetaDataAttr.AttrTypes groupType = groupTypes[this.comboBoxType.SelectedIndex];

				// A name that exists under another type is retyped by AddGroup, after asking.
				MetaDataAttr existingAttr = db.GetAttrByName(groupName);
				if (existingAttr != null && existingAttr.AttrType != groupType)
				{
					if (MessageBox.Show("\"" + groupName + "\" already exists as a " + existingAttr.AttrType + ". Change it to a " + this.comboBoxType.Text + "?",
						"Create New", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
						return;
				}

				MetaDataFolderCreate folderCreate = new MetaDataFolderCreate(db, new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0));
				int result = folderCreate.AddGroup(groupType, groupName);
				if (result == 0)
				{
					MessageBox.Show("\"" + groupName + "\" cannot be changed from a " + existingAttr.AttrType + " to a " + this.comboBoxType.Text + ".", "Create New", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				if (result < 0)
				{
					MessageBox.Show("Unable to create \"" + groupName + "\". See the error log for details.", "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					return;
				}
				this.DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating group", ex);
				MessageBox.Show("Error creating group: " + ex.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
	}
}
