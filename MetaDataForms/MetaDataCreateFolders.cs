using System;
using System.Collections;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Builds the standard metadata folders (MetaDataFolderCreate.CreateMetaDataFolders) with the
	/// chosen preset groups, on a thread handed to the caller through BackgroundThreadRequest.
	/// </summary>
	public class MetaDataCreateFolders : System.Windows.Forms.Form
	{
		public delegate void BackgroundThreadRequestHandler(object sender, BackgroundThreadRequestArgs e);
		public event BackgroundThreadRequestHandler BackgroundThreadRequest;

		public class BackgroundThreadRequestArgs : EventArgs
		{
			private Thread runningThread;

			public BackgroundThreadRequestArgs(Thread thread)
			{
				runningThread = thread;
			}

			public Thread RunningThread
			{
				get { return runningThread; }
			}
		}

		private MetaDatabase db;
		private MetaDataFolderCreate folderMaker;
		private System.Windows.Forms.Label labelGroups;
		private System.Windows.Forms.CheckedListBox checkedListBoxGroups;
		private System.Windows.Forms.ProgressBar progressBar;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.Button buttonCreate;
		private System.Windows.Forms.Button buttonClose;

		public MetaDataCreateFolders(MetaDatabase db)
		{
			InitializeComponent();
			this.db = db;
		}

		private void buttonCreate_Click(object sender, System.EventArgs e)
		{
			try
			{
				ArrayList groups = new ArrayList();
				foreach (object group in checkedListBoxGroups.CheckedItems)
					groups.Add(group.ToString());

				// Unbuffered, so that the preset groups find the folders made just before them.
				MetaDataManager dataMgr = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
				folderMaker = new MetaDataFolderCreate(db, dataMgr, (string[])groups.ToArray(typeof(string)));
				folderMaker.FolderScanStart += new MetaDataFolderCreate.FolderScanStartHandler(folderMaker_FolderScanStart);
				folderMaker.FolderItemScanStart += new MetaDataFolderCreate.FolderItemScanStartHandler(folderMaker_FolderItemScanStart);
				folderMaker.FolderFinishedScan += new MetaDataFolderCreate.FolderFinishedScanHandler(folderMaker_FolderFinishedScan);
				folderMaker.ThreadError += new ThreadErrorHandler(folderMaker_ThreadError);

				Thread thread = new Thread(new ThreadStart(folderMaker.CreateMetaDataFolders));
				if (BackgroundThreadRequest != null)
					BackgroundThreadRequest(this, new BackgroundThreadRequestArgs(thread));
				buttonCreate.Enabled = false;
				buttonClose.Enabled = false;
				thread.Start();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error creating metadata folders", ex);
				MessageBox.Show(ex.Message, "Create MetaData Folders", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void folderMaker_FolderScanStart(object sender, MetaDataFolderCreate.FolderStartScanArgs e)
		{
			BeginInvoke(new MethodInvoker(delegate { progressBar.Maximum = e.ItemsToProcess; }));
		}

		private void folderMaker_FolderItemScanStart(object sender, MetaDataFolderCreate.FolderItemScanStartArgs e)
		{
			BeginInvoke(new MethodInvoker(delegate
			{
				labelStatus.Text = e.Message;
				if (progressBar.Value < progressBar.Maximum)
					progressBar.Value++;
			}));
		}

		private void folderMaker_FolderFinishedScan(object sender, MetaDataFolderCreate.FolderFinishedScanArgs e)
		{
			BeginInvoke(new MethodInvoker(delegate
			{
				progressBar.Value = progressBar.Maximum;
				labelStatus.Text = e.ItemsProcessed + " folders created.";
				buttonClose.Enabled = true;
			}));
		}

		private void folderMaker_ThreadError(object sender, ThreadErrorArgs e)
		{
			BeginInvoke(new MethodInvoker(delegate
			{
				labelStatus.Text = e.ErrorMessage;
				buttonClose.Enabled = true;
			}));
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelGroups = new System.Windows.Forms.Label();
			this.checkedListBoxGroups = new System.Windows.Forms.CheckedListBox();
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonCreate = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.labelGroups.Location = new System.Drawing.Point(12, 12);
			this.labelGroups.Size = new System.Drawing.Size(320, 16);
			this.labelGroups.Text = "Preset groups to create with the folders:";
			this.checkedListBoxGroups.CheckOnClick = true;
			this.checkedListBoxGroups.Items.AddRange(new object[] {"Personal", "Marketing", "Finance", "Account Management", "HR", "Legal"});
			this.checkedListBoxGroups.Location = new System.Drawing.Point(12, 32);
			this.checkedListBoxGroups.Size = new System.Drawing.Size(320, 100);
			this.progressBar.Location = new System.Drawing.Point(12, 140);
			this.progressBar.Size = new System.Drawing.Size(320, 16);
			this.labelStatus.Location = new System.Drawing.Point(12, 162);
			this.labelStatus.Size = new System.Drawing.Size(320, 16);
			this.buttonCreate.Location = new System.Drawing.Point(176, 188);
			this.buttonCreate.Text = "&Create";
			this.buttonCreate.Click += new System.EventHandler(this.buttonCreate_Click);
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonClose.Location = new System.Drawing.Point(257, 188);
			this.buttonClose.Text = "Close";
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(344, 222);
			this.ControlBox = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.labelGroups, this.checkedListBoxGroups, this.progressBar, this.labelStatus, this.buttonCreate, this.buttonClose});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Create MetaData Folders";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
