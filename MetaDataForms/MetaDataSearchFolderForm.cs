using System;
using System.Collections;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Makes a search folder under the given folder (at the root without one): the attributes
	/// checked here form its index, and its list shows every item that carries all of them
	/// (MetaDatabase.GetSearchIndexItems for AllFiles folders). The folder's own attributes
	/// start checked, so the search stays within it.
	/// </summary>
	public class MetaDataSearchFolderForm : System.Windows.Forms.Form
	{
		private MetaDatabase db;
		private FileImageHandler imageHandler;
		private MetaDataFolder parentFolder;
		private System.Windows.Forms.Label labelName;
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.Label labelFind;
		private System.Windows.Forms.TextBox textBoxFind;
		private System.Windows.Forms.Button buttonFind;
		private System.Windows.Forms.ListView listViewAttrs;
		private System.Windows.Forms.ColumnHeader columnName;
		private System.Windows.Forms.ColumnHeader columnType;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		public MetaDataSearchFolderForm(MetaDatabase db, ImageList imageList, FileImageHandler imageHandler, MetaDataFolder folder)
		{
			InitializeComponent();
			this.db = db;
			this.imageHandler = imageHandler;
			this.parentFolder = folder;
			this.listViewAttrs.SmallImageList = imageList;
			if (folder != null)
			{
				this.Text = "New Search Folder in " + folder.FolderName;
				AddAttrs(db.GetAttrsByIndexId(folder.IndexId), true);
			}
		}

		private void AddAttrs(ArrayList attrs, bool check)
		{
			foreach (MetaDataAttr attr in attrs)
			{
				if (listViewAttrs.Items.ContainsKey(attr.AttrId))
					continue;
				ListViewItem item = new ListViewItem(new string[] {attr.AttrName, attr.AttrTypeString});
				item.Name = attr.AttrId;
				item.Checked = check;
				item.ImageIndex = imageHandler.GetImageIndex(MetaDataFolderType.MDSpecial_Search, attr.AttrName);
				listViewAttrs.Items.Add(item);
			}
		}

		private void buttonFind_Click(object sender, System.EventArgs e)
		{
			try
			{
				AddAttrs(db.GetAttrsBySearchString(textBoxFind.Text), false);
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error finding attributes", ex);
				MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			try
			{
				ArrayList attrIds = new ArrayList();
				foreach (ListViewItem item in listViewAttrs.CheckedItems)
					attrIds.Add(item.Name);
				if (textBoxName.Text.Trim().Length == 0 || attrIds.Count == 0)
				{
					MessageBox.Show("Enter a name and check at least one attribute.", this.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}

				MetaDataAttrIndex index = db.GetIndexFromAttrs((string[])attrIds.ToArray(typeof(string)), true);
				MetaDataFolder searchFolder = new MetaDataFolder(Guid.NewGuid().ToString(), textBoxName.Text.Trim(), MetaDataFolderType.AllFiles, index.AttrIndexId);
				db.InsertObject(searchFolder);
				string parentId = parentFolder == null ? "ROOT" : parentFolder.FolderId;
				db.InsertObject(new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), parentId, searchFolder.FolderId));
				this.DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating search folder", ex);
				MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelName = new System.Windows.Forms.Label();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.labelFind = new System.Windows.Forms.Label();
			this.textBoxFind = new System.Windows.Forms.TextBox();
			this.buttonFind = new System.Windows.Forms.Button();
			this.listViewAttrs = new System.Windows.Forms.ListView();
			this.columnName = new System.Windows.Forms.ColumnHeader();
			this.columnType = new System.Windows.Forms.ColumnHeader();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.labelName.Location = new System.Drawing.Point(12, 15);
			this.labelName.Size = new System.Drawing.Size(80, 16);
			this.labelName.Text = "Folder name:";
			this.textBoxName.Location = new System.Drawing.Point(96, 12);
			this.textBoxName.Size = new System.Drawing.Size(276, 20);
			this.textBoxName.Text = "Search";
			this.labelFind.Location = new System.Drawing.Point(12, 43);
			this.labelFind.Size = new System.Drawing.Size(80, 16);
			this.labelFind.Text = "Attributes:";
			this.textBoxFind.Location = new System.Drawing.Point(96, 40);
			this.textBoxFind.Size = new System.Drawing.Size(195, 20);
			this.buttonFind.Location = new System.Drawing.Point(297, 39);
			this.buttonFind.Text = "&Find";
			this.buttonFind.Click += new System.EventHandler(this.buttonFind_Click);
			this.columnName.Text = "Name";
			this.columnName.Width = 220;
			this.columnType.Text = "Type";
			this.columnType.Width = 110;
			this.listViewAttrs.CheckBoxes = true;
			this.listViewAttrs.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {this.columnName, this.columnType});
			this.listViewAttrs.Location = new System.Drawing.Point(12, 68);
			this.listViewAttrs.Size = new System.Drawing.Size(360, 200);
			this.listViewAttrs.View = System.Windows.Forms.View.Details;
			this.buttonOK.Location = new System.Drawing.Point(216, 276);
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(297, 276);
			this.buttonCancel.Text = "Cancel";
			this.AcceptButton = this.buttonFind;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(384, 310);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.labelName, this.textBoxName, this.labelFind, this.textBoxFind, this.buttonFind, this.listViewAttrs, this.buttonOK, this.buttonCancel});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "New Search Folder";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
