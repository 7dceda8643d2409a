using System;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Scans one disk folder into the database with MetaFileScanner, the files of the known
	/// extensions, and their contents for the search tokens when asked.
	/// </summary>
	public class MetaScannerForm : System.Windows.Forms.Form
	{
		private MetaDatabase db;
		private MetaDataManager dataMgr;
		private Thread scanThread;
		private System.Windows.Forms.Label labelFolder;
		private System.Windows.Forms.TextBox textBoxFolder;
		private System.Windows.Forms.Button buttonBrowse;
		private System.Windows.Forms.CheckBox checkBoxSubFolders;
		private System.Windows.Forms.CheckBox checkBoxContents;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.Button buttonScan;
		private System.Windows.Forms.Button buttonClose;

		public MetaScannerForm(MetaDatabase db, MetaDataManager dataMgr)
		{
			InitializeComponent();
			this.db = db;
			this.dataMgr = dataMgr;
		}

		private void buttonBrowse_Click(object sender, System.EventArgs e)
		{
			FolderBrowserDialog dialog = new FolderBrowserDialog();
			dialog.SelectedPath = textBoxFolder.Text;
			if (dialog.ShowDialog(this) == DialogResult.OK)
				textBoxFolder.Text = dialog.SelectedPath;
		}

		private void buttonScan_Click(object sender, System.EventArgs e)
		{
			try
			{
				MetaFileScanner scanner = new MetaFileScanner(dataMgr, textBoxFolder.Text,
					new MetaUtilityLibrary.CommonFileExtensions().GetAllKnownExtensions(),
					checkBoxContents.Checked ? db.GetSearchTokens() : null, checkBoxSubFolders.Checked);
				scanner.DirectoryScanStart += new DirectoryScanStartHandler(scanner_DirectoryScanStart);
				scanner.FinishedScan += new FileScanFinishedHandler(scanner_FinishedScan);
				scanner.ThreadError += new ThreadErrorHandler(scanner_ThreadError);
				buttonScan.Enabled = false;
				buttonClose.Text = "Cancel";
				scanThread = new Thread(new ThreadStart(scanner.Scan));
				scanThread.Start();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error starting file scan", ex);
				MessageBox.Show(ex.Message, "File Scanner", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void scanner_DirectoryScanStart(object sender, DirectoryScanStartArgs e)
		{
			SetStatus(e.DirectoryName + " (" + e.FilesProcessed + " files)", false);
		}

		private void scanner_FinishedScan(object sender, FileScanFinishedArgs e)
		{
			dataMgr.AttachRootFoldersToStart();
			SetStatus("Finished: " + e.FilesProcessed + " files scanned.", true);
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
				{
					buttonScan.Enabled = true;
					buttonClose.Text = "Close";
				}
			}));
		}

		private void MetaScannerForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// The scan ends before the window goes, so its last status call still finds the handle.
			if (scanThread != null && scanThread.IsAlive)
			{
				scanThread.Abort();
				scanThread.Join();
			}
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelFolder = new System.Windows.Forms.Label();
			this.textBoxFolder = new System.Windows.Forms.TextBox();
			this.buttonBrowse = new System.Windows.Forms.Button();
			this.checkBoxSubFolders = new System.Windows.Forms.CheckBox();
			this.checkBoxContents = new System.Windows.Forms.CheckBox();
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonScan = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.labelFolder.Location = new System.Drawing.Point(12, 12);
			this.labelFolder.Size = new System.Drawing.Size(360, 16);
			this.labelFolder.Text = "Folder to scan:";
			this.textBoxFolder.Location = new System.Drawing.Point(12, 32);
			this.textBoxFolder.Size = new System.Drawing.Size(280, 20);
			this.buttonBrowse.Location = new System.Drawing.Point(300, 31);
			this.buttonBrowse.Text = "&Browse...";
			this.buttonBrowse.Click += new System.EventHandler(this.buttonBrowse_Click);
			this.checkBoxSubFolders.Checked = true;
			this.checkBoxSubFolders.Location = new System.Drawing.Point(12, 60);
			this.checkBoxSubFolders.Size = new System.Drawing.Size(360, 20);
			this.checkBoxSubFolders.Text = "Include sub folders";
			this.checkBoxContents.Location = new System.Drawing.Point(12, 82);
			this.checkBoxContents.Size = new System.Drawing.Size(360, 20);
			this.checkBoxContents.Text = "Scan file contents for keywords";
			this.labelStatus.Location = new System.Drawing.Point(12, 110);
			this.labelStatus.Size = new System.Drawing.Size(360, 32);
			this.buttonScan.Location = new System.Drawing.Point(216, 150);
			this.buttonScan.Text = "&Scan";
			this.buttonScan.Click += new System.EventHandler(this.buttonScan_Click);
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(297, 150);
			this.buttonClose.Text = "Close";
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(384, 184);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.labelFolder, this.textBoxFolder, this.buttonBrowse, this.checkBoxSubFolders, this.checkBoxContents, this.labelStatus, this.buttonScan, this.buttonClose});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "File Scanner";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.MetaScannerForm_Closing);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
