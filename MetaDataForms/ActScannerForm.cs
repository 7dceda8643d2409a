using System;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;
using ActScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Scans an ACT! database into the database with MetaActScanner, after deleting the folders
	/// of the previous ACT! scan (the "ACT! Data" root the caller found, if any).
	/// </summary>
	public class ActScannerForm : System.Windows.Forms.Form
	{
		private MetaDatabase db;
		private MetaDataManager dataMgr;
		private string actRootNode;
		private Thread scanThread;
		private System.Windows.Forms.Label labelFile;
		private System.Windows.Forms.TextBox textBoxFile;
		private System.Windows.Forms.Button buttonBrowse;
		private System.Windows.Forms.ProgressBar progressBar;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.Button buttonScan;
		private System.Windows.Forms.Button buttonClose;

		public ActScannerForm(MetaDatabase db, MetaDataManager dataMgr, string actRootNode)
		{
			InitializeComponent();
			this.db = db;
			this.dataMgr = dataMgr;
			this.actRootNode = actRootNode;
			this.textBoxFile.Text = MetaDataPref.GetMetaDataPref().GetPref("ACT! Database", "");
		}

		private void buttonBrowse_Click(object sender, System.EventArgs e)
		{
			OpenFileDialog dialog = new OpenFileDialog();
			dialog.Filter = "ACT! databases (*.dbf)|*.dbf|All files (*.*)|*.*";
			if (dialog.ShowDialog(this) == DialogResult.OK)
				textBoxFile.Text = dialog.FileName;
		}

		private void buttonScan_Click(object sender, System.EventArgs e)
		{
			try
			{
				if (!File.Exists(textBoxFile.Text))
				{
					MessageBox.Show("The database file " + textBoxFile.Text + " does not exist.  Please reselect your ACT! database.", "ACT! Scanner", MessageBoxButtons.OK, MessageBoxIcon.Information);
					return;
				}
				MetaDataPref.GetMetaDataPref().SetPref("ACT! Database", textBoxFile.Text);
				if (actRootNode != null)
				{
					db.DeleteFolder(actRootNode, true);
					actRootNode = null;
				}

				MetaActScanner scanner = new MetaActScanner(dataMgr, textBoxFile.Text);
				scanner.ActScanStart += new MetaActScanner.ActScanStartHandler(scanner_ActScanStart);
				scanner.ActContactScanStart += new MetaActScanner.ActContactScanStartHandler(scanner_ActContactScanStart);
				scanner.ActFinishedScan += new MetaActScanner.ActFinishedScanHandler(scanner_ActFinishedScan);
				scanner.ThreadError += new ThreadErrorHandler(scanner_ThreadError);
				buttonScan.Enabled = false;
				buttonClose.Text = "Cancel";
				scanThread = new Thread(new ThreadStart(scanner.ScanAct));
				scanThread.Start();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error starting ACT! scan", ex);
				MessageBox.Show(ex.Message, "ACT! Scanner", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void scanner_ActScanStart(object sender, MetaActScanner.ActScanStartArgs e)
		{
			BeginInvoke(new MethodInvoker(delegate { progressBar.Maximum = Math.Max(e.TotalItemCount, 1); }));
		}

		private void scanner_ActContactScanStart(object sender, MetaActScanner.ActContactScanStartArgs e)
		{
			BeginInvoke(new MethodInvoker(delegate
			{
				labelStatus.Text = e.ContactName;
				if (progressBar.Value < progressBar.Maximum)
					progressBar.Value++;
			}));
		}

		private void scanner_ActFinishedScan(object sender, MetaActScanner.ActFinishedScanArgs e)
		{
			SetFinished("Finished: " + e.ItemsProcessed + " records scanned.");
		}

		private void scanner_ThreadError(object sender, ThreadErrorArgs e)
		{
			SetFinished(e.ErrorMessage);
		}

		private void SetFinished(string text)
		{
			BeginInvoke(new MethodInvoker(delegate
			{
				labelStatus.Text = text;
				buttonScan.Enabled = true;
				buttonClose.Text = "Close";
			}));
		}

		private void ActScannerForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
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
			this.labelFile = new System.Windows.Forms.Label();
			this.textBoxFile = new System.Windows.Forms.TextBox();
			this.buttonBrowse = new System.Windows.Forms.Button();
			this.progressBar = new System.Windows.Forms.ProgressBar();
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonScan = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.labelFile.Location = new System.Drawing.Point(12, 12);
			this.labelFile.Size = new System.Drawing.Size(360, 16);
			this.labelFile.Text = "ACT! database:";
			this.textBoxFile.Location = new System.Drawing.Point(12, 32);
			this.textBoxFile.Size = new System.Drawing.Size(280, 20);
			this.buttonBrowse.Location = new System.Drawing.Point(300, 31);
			this.buttonBrowse.Text = "&Browse...";
			this.buttonBrowse.Click += new System.EventHandler(this.buttonBrowse_Click);
			this.progressBar.Location = new System.Drawing.Point(12, 64);
			this.progressBar.Size = new System.Drawing.Size(360, 16);
			this.labelStatus.Location = new System.Drawing.Point(12, 88);
			this.labelStatus.Size = new System.Drawing.Size(360, 32);
			this.buttonScan.Location = new System.Drawing.Point(216, 128);
			this.buttonScan.Text = "&Scan";
			this.buttonScan.Click += new System.EventHandler(this.buttonScan_Click);
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(297, 128);
			this.buttonClose.Text = "Close";
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(384, 162);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.labelFile, this.textBoxFile, this.buttonBrowse, this.progressBar, this.labelStatus, this.buttonScan, this.buttonClose});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "ACT! Scanner";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.ActScannerForm_Closing);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
