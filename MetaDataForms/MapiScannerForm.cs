using System;
using System.Threading;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;
using SimpleMapiLibrary;
using SimpleMapiScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Scans the messages of the Simple MAPI mail client into the database with
	/// SimpleMapiScanner.
	/// </summary>
	public class MapiScannerForm : System.Windows.Forms.Form
	{
		private MetaDataManager dataMgr;
		private Thread scanThread;
		private int itemsScanned;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.Button buttonScan;
		private System.Windows.Forms.Button buttonClose;

		/// <summary>
		/// The scanner files the messages under a root folder named after the mail client, so the
		/// root id is not needed here.
		/// </summary>
		public MapiScannerForm(MetaDatabase db, MetaDataManager dataMgr, string mapiRootNode)
		{
			InitializeComponent();
			this.dataMgr = dataMgr;
		}

		private void buttonScan_Click(object sender, System.EventArgs e)
		{
			try
			{
				SimpleMapiScanner scanner = new SimpleMapiScanner(new SimpleMapiConnection(this.Handle, (int)LogonFlags.OpenNewSession), dataMgr);
				scanner.MapiItemScanStart += new SimpleMapiScanner.MapiItemScanStartHandler(scanner_MapiItemScanStart);
				scanner.MapiFinishedScan += new SimpleMapiScanner.MapiFinishedScanHandler(scanner_MapiFinishedScan);
				scanner.ThreadError += new ThreadErrorHandler(scanner_ThreadError);
				itemsScanned = 0;
				buttonScan.Enabled = false;
				buttonClose.Text = "Cancel";
				scanThread = new Thread(new ThreadStart(scanner.Scan));
				scanThread.Start();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error starting mapi scan", ex);
				MessageBox.Show(ex.Message, "MAPI Scanner", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void scanner_MapiItemScanStart(object sender, SimpleMapiScanner.MapiItemScanStartArgs e)
		{
			itemsScanned++;
			SetStatus(itemsScanned + ": " + e.ItemName, false);
		}

		private void scanner_MapiFinishedScan(object sender, SimpleMapiScanner.MapiFinishedScanArgs e)
		{
			SetStatus("Finished: " + e.ItemsProcessed + " messages scanned.", true);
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

		private void MapiScannerForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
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
			this.labelStatus = new System.Windows.Forms.Label();
			this.buttonScan = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.labelStatus.Location = new System.Drawing.Point(12, 12);
			this.labelStatus.Size = new System.Drawing.Size(360, 48);
			this.labelStatus.Text = "Scan the messages of your mail client.";
			this.buttonScan.Location = new System.Drawing.Point(216, 68);
			this.buttonScan.Text = "&Scan";
			this.buttonScan.Click += new System.EventHandler(this.buttonScan_Click);
			this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonClose.Location = new System.Drawing.Point(297, 68);
			this.buttonClose.Text = "Close";
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(384, 102);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.labelStatus, this.buttonScan, this.buttonClose});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "MAPI Scanner";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.MapiScannerForm_Closing);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
