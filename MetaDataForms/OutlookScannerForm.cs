using System;
using System.Collections;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;
using OutlookLibraries;
using OutlookScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Lists the Outlook folders in a checked tree and scans the checked ones into the database
	/// with OutlookScanner.
	/// </summary>
	public class OutlookScannerForm : System.Windows.Forms.Form
	{
		private MetaDataManager dataMgr;
		private FileImageHandler iconHandler;
		private OutlookConnection outlookConn;
		private OutlookScanner scanner;
		private Thread scanThread;
		private System.Windows.Forms.TreeView treeViewFolders;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.Button buttonScan;
		private System.Windows.Forms.Button buttonClose;

		/// <summary>
		/// The folders of earlier scans stay: the manager looks for what is stored, so the scanner
		/// files its items under the same "Outlook Items" folder, and the root id is not needed here.
		/// </summary>
		public OutlookScannerForm(MetaDatabase db, MetaDataManager dataMgr, ImageList smallImageList, ImageList largeImageList, string outlookRootNode)
		{
			InitializeComponent();
			this.dataMgr = dataMgr;
			this.dataMgr.QueryDatabaseForData = true;
			this.iconHandler = new FileImageHandler(smallImageList, largeImageList);
			this.treeViewFolders.ImageList = smallImageList;
		}

		private void OutlookScannerForm_Load(object sender, System.EventArgs e)
		{
			try
			{
				outlookConn = new OutlookConnection();
				outlookConn.Open();
				AddFolderNodes(treeViewFolders.Nodes, outlookConn.GetFolderNameList());
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error listing outlook folders", ex);
				labelStatus.Text = "Outlook could not be opened: " + ex.Message;
				buttonScan.Enabled = false;
			}
		}

		private void AddFolderNodes(TreeNodeCollection nodes, OutlookFolderInfo[] folders)
		{
			foreach (OutlookFolderInfo folder in folders)
			{
				string iconKey = "Outlook MailItems";
				switch (folder.DefaultItemType)
				{
					case "AppointmentItem": iconKey = "Outlook Calendar"; break;
					case "ContactItem": iconKey = "Outlook Contacts"; break;
					case "JournalItem": iconKey = "Outlook Journal"; break;
					case "NoteItem": iconKey = "Outlook Notes"; break;
					case "TaskItem": iconKey = "Outlook Tasks"; break;
				}
				TreeNode node = new TreeNode(folder.FolderName);
				node.Tag = folder;
				node.ImageIndex = node.SelectedImageIndex = iconHandler.GetImageIndex(iconKey, folder.FolderName);
				// A placeholder shows the plus sign; the sub folders are read on expanding.
				if (folder.SubFolderCount > 0)
					node.Nodes.Add(new TreeNode("$CHILD$"));
				nodes.Add(node);
			}
		}

		private void treeViewFolders_BeforeExpand(object sender, TreeViewCancelEventArgs e)
		{
			try
			{
				if (e.Node.Nodes.Count == 1 && e.Node.FirstNode.Tag == null)
				{
					e.Node.Nodes.Clear();
					OutlookFolderInfo folder = (OutlookFolderInfo)e.Node.Tag;
					AddFolderNodes(e.Node.Nodes, outlookConn.GetSubFolderInfo(folder.EntryId, folder.StoreId));
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error listing outlook sub folders", ex);
				labelStatus.Text = ex.Message;
			}
		}

		private void AddCheckedFolders(TreeNodeCollection nodes, ArrayList folders)
		{
			foreach (TreeNode node in nodes)
			{
				if (node.Tag == null)
					continue;
				if (node.Checked)
				{
					OutlookFolderInfo info = (OutlookFolderInfo)node.Tag;
					OutlookScanner.OutlookScannerFolder folder = new OutlookScanner.OutlookScannerFolder();
					folder.FolderPath = node.FullPath;
					folder.EntryId = info.EntryId;
					folder.StoreId = info.StoreId;
					folder.ItemCount = info.ItemCount;
					folders.Add(folder);
				}
				AddCheckedFolders(node.Nodes, folders);
			}
		}

		private void buttonScan_Click(object sender, System.EventArgs e)
		{
			try
			{
				ArrayList folders = new ArrayList();
				AddCheckedFolders(treeViewFolders.Nodes, folders);
				if (folders.Count == 0)
				{
					labelStatus.Text = "Check the folders to scan.";
					return;
				}
				scanner = new OutlookScanner(outlookConn, dataMgr, (OutlookScanner.OutlookScannerFolder[])folders.ToArray(typeof(OutlookScanner.OutlookScannerFolder)));
				scanner.OutlookFolderScanStart += new OutlookScanner.OutlookFolderScanStartHandler(scanner_OutlookFolderScanStart);
				scanner.OutlookFinishedScan += new OutlookScanner.OutlookFinishedScanHandler(scanner_OutlookFinishedScan);
				scanner.ThreadError += new ThreadErrorHandler(scanner_ThreadError);
				buttonScan.Enabled = false;
				buttonClose.Text = "Cancel";
				scanThread = new Thread(new ThreadStart(scanner.Scan));
				scanThread.Start();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error starting outlook scan", ex);
				MessageBox.Show(ex.Message, "Outlook Scanner", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void scanner_OutlookFolderScanStart(object sender, OutlookScanner.OutlookFolderScanStartArgs e)
		{
			SetStatus(e.FolderName + " (" + e.ItemCount + " items)", false);
		}

		private void scanner_OutlookFinishedScan(object sender, OutlookScanner.OutlookFinishedScanArgs e)
		{
			dataMgr.AttachRootFoldersToStart();
			// The scanner reports the count times 10000, as the Add Content wizard reads it.
			SetStatus("Finished: " + e.FilesProcessed / 10000 + " items scanned.", true);
		}

		private void scanner_ThreadError(object sender, ThreadErrorArgs e)
		{
			SetStatus(e.ErrorMessage, true);
		}

		private void SetStatus(string text, bool finished)
		{
			BeginInvoke(new MethodInvoker(delegate
			{
				labelStatus.Text = text;
				if (finished)
					buttonClose.Text = "Close";
			}));
		}

		private void OutlookScannerForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// The scan ends before the window goes, so its last status call still finds the handle.
			if (scanThread != null && scanThread.IsAlive)
			{
				scanThread.Abort();
				scanThread.Join();
			}
			// The scanner closes the connection it was given; without a scan it is closed here.
			if (scanner != null)
				scanner.Dispose();
			else if (outlookConn != null && outlookConn.IsOpen())
				outlookConn.Close();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.treeViewFolders = new System.Windows.Forms.TreeView();
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonScan = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.treeViewFolders.CheckBoxes = true;
			this.treeViewFolders.Location = new System.Drawing.Point(12, 12);
			this.treeViewFolders.Size = new System.Drawing.Size(360, 240);
			this.treeViewFolders.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeViewFolders_BeforeExpand);
			this.labelStatus.Location = new System.Drawing.Point(12, 260);
			this.labelStatus.Size = new System.Drawing.Size(360, 32);
			this.buttonScan.Location = new System.Drawing.Point(216, 300);
			this.buttonScan.Text = "&Scan";
			this.buttonScan.Click += new System.EventHandler(this.buttonScan_Click);
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(297, 300);
			this.buttonClose.Text = "Close";
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(384, 334);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.treeViewFolders, this.labelStatus, this.buttonScan, this.buttonClose});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Outlook Scanner";
			this.Load += new System.EventHandler(this.OutlookScannerForm_Load);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.OutlookScannerForm_Closing);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
