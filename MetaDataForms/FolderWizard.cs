using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Adds groupings and projects: one by name, and the preset sets of business areas that
	/// MetaDataFolderCreate.AutoGroups knows.
	/// </summary>
	public class FolderWizard : System.Windows.Forms.Form
	{
		private MetaDatabase db;

		private System.Windows.Forms.RadioButton radioButtonGrouping;
		private System.Windows.Forms.RadioButton radioButtonProject;
		private System.Windows.Forms.Label labelName;
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.Label labelPresets;
		private System.Windows.Forms.CheckedListBox checkedListBoxPresets;
		private System.Windows.Forms.Button buttonFinish;
		private System.Windows.Forms.Button buttonCancel;

		public FolderWizard(MetaDatabase database)
		{
			InitializeComponent();
			this.db = database;
		}

		/// <summary>Whether the name is added as a project rather than a grouping.</summary>
		public bool ProjectChosen
		{
			get { return this.radioButtonProject.Checked; }
		}

		private void InitializeComponent()
		{
			this.radioButtonGrouping = new System.Windows.Forms.RadioButton();
			this.radioButtonProject = new System.Windows.Forms.RadioButton();
			this.labelName = new System.Windows.Forms.Label();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.labelPresets = new System.Windows.Forms.Label();
			this.checkedListBoxPresets = new System.Windows.Forms.CheckedListBox();
			this.buttonFinish = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// radioButtonGrouping
			// 
			this.radioButtonGrouping.Checked = true;
			this.radioButtonGrouping.Location = new System.Drawing.Point(16, 12);
			this.radioButtonGrouping.Name = "radioButtonGrouping";
			this.radioButtonGrouping.Size = new System.Drawing.Size(100, 24);
			this.radioButtonGrouping.TabIndex = 0;
			this.radioButtonGrouping.Text = "New grouping";
			// 
			// radioButtonProject
			// 
			this.radioButtonProject.Location = new System.Drawing.Point(128, 12);
			this.radioButtonProject.Name = "radioButtonProject";
			this.radioButtonProject.Size = new System.Drawing.Size(100, 24);
			this.radioButtonProject.TabIndex = 1;
			this.radioButtonProject.Text = "New project";
			// 
			// labelName
			// 
			this.labelName.Location = new System.Drawing.Point(16, 44);
			this.labelName.Name = "labelName";
			this.labelName.Size = new System.Drawing.Size(48, 20);
			this.labelName.Text = "Name:";
			// 
			// textBoxName
			// 
			this.textBoxName.Location = new System.Drawing.Point(72, 40);
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.Size = new System.Drawing.Size(232, 20);
			this.textBoxName.TabIndex = 2;
			// 
			// labelPresets
			// 
			this.labelPresets.Location = new System.Drawing.Point(16, 76);
			this.labelPresets.Name = "labelPresets";
			this.labelPresets.Size = new System.Drawing.Size(288, 20);
			this.labelPresets.Text = "Also add the groupings and projects of:";
			// 
			// checkedListBoxPresets
			// 
			this.checkedListBoxPresets.CheckOnClick = true;
			this.checkedListBoxPresets.Items.AddRange(new object[] {"Personal", "Marketing", "HR", "Finance", "Legal", "Account Management"});
			this.checkedListBoxPresets.Location = new System.Drawing.Point(16, 100);
			this.checkedListBoxPresets.Name = "checkedListBoxPresets";
			this.checkedListBoxPresets.Size = new System.Drawing.Size(288, 94);
			this.checkedListBoxPresets.TabIndex = 3;
			// 
			// buttonFinish
			// 
			this.buttonFinish.Location = new System.Drawing.Point(148, 204);
			this.buttonFinish.Name = "buttonFinish";
			this.buttonFinish.TabIndex = 4;
			this.buttonFinish.Text = "Finish";
			this.buttonFinish.Click += new System.EventHandler(this.buttonFinish_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(229, 204);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 5;
			this.buttonCancel.Text = "Cancel";
			// 
			// FolderWizard
			// 
			this.AcceptButton = this.buttonFinish;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(320, 240);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonCancel,
																		  this.buttonFinish,
																		  this.checkedListBoxPresets,
																		  this.labelPresets,
																		  this.textBoxName,
																		  this.labelName,
																		  this.radioButtonProject,
																		  this.radioButtonGrouping});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FolderWizard";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Groupings and Projects Wizard";
			this.ResumeLayout(false);
		}

		private void buttonFinish_Click(object sender, System.EventArgs e)
		{
			try
			{
				string folderName = this.textBoxName.Text.Trim();
				if (folderName.Length == 0 && this.checkedListBoxPresets.CheckedItems.Count == 0)
				{
					MessageBox.Show("Enter a name or choose a set to add.", "Groupings and Projects Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				Cursor.Current = Cursors.WaitCursor;
				MetaDataFolderCreate folderCreate = new MetaDataFolderCreate(db, new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0));
				if (folderName.Length > 0)
				{
					MetaDataAttr.AttrTypes folderType = this.radioButtonProject.Checked ? MetaDataAttr.AttrTypes.Project : MetaDataAttr.AttrTypes.Grouping;
					if (folderCreate.AddGroup(folderType, folderName) < 1)
					{
						MessageBox.Show("Unable to create \"" + folderName + "\". A folder of another kind may have that name.", "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
						return;
					}
				}
				if (this.checkedListBoxPresets.CheckedItems.Count > 0)
				{
					ArrayList presets = new ArrayList(this.checkedListBoxPresets.CheckedItems);
					folderCreate.AutoGroups((string[])presets.ToArray(typeof(string)));
				}
				this.DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating groupings and projects", ex);
				MessageBox.Show("Error creating groupings and projects: " + ex.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}
	}
}
