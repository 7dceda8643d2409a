using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using MetaDataServices;
using MetaDataExceptionManagement;
using RssScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Shows the progress of an import of a news feed list (OPML): each outline with an xmlUrl
	/// is subscribed to through the news watcher.
	/// </summary>
	public class StatusForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.ProgressBar progressBarStatus;
		private System.Windows.Forms.Button buttonClose;

		public StatusForm()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.labelStatus = new System.Windows.Forms.Label();
			this.progressBarStatus = new System.Windows.Forms.ProgressBar();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelStatus
			// 
			this.labelStatus.Location = new System.Drawing.Point(12, 12);
			this.labelStatus.Name = "labelStatus";
			this.labelStatus.Size = new System.Drawing.Size(360, 40);
			// 
			// progressBarStatus
			// 
			this.progressBarStatus.Location = new System.Drawing.Point(12, 56);
			this.progressBarStatus.Name = "progressBarStatus";
			this.progressBarStatus.Size = new System.Drawing.Size(360, 20);
			// 
			// buttonClose
			// 
			this.buttonClose.Enabled = false;
			this.buttonClose.Location = new System.Drawing.Point(297, 88);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.TabIndex = 0;
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// StatusForm
			// 
			this.ClientSize = new System.Drawing.Size(384, 124);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonClose,
																		  this.progressBarStatus,
																		  this.labelStatus});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "StatusForm";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Jalrolio Status";
			this.ResumeLayout(false);
		}

		public void ImportOPMLFile(string fileName, MetaDatabase db)
		{
			try
			{
				XmlDocument opml = new XmlDocument();
				opml.Load(fileName);
				XmlNodeList outlines = opml.SelectNodes("//outline[@xmlUrl]");
				this.progressBarStatus.Maximum = outlines.Count;

				RssWatcher watcher = new RssWatcher(db);
				foreach (XmlElement outline in outlines)
				{
					string feedUrl = outline.GetAttribute("xmlUrl");
					string feedName = outline.GetAttribute("title");
					if (feedName.Length == 0)
						feedName = outline.GetAttribute("text");
					if (feedName.Length == 0)
						feedName = feedUrl;

					this.labelStatus.Text = "Subscribing to " + feedName + "...";
					Application.DoEvents();
					// As the scan wizard does: the first fetch brings in about the last day's items.
					watcher.SubscribeToRssFeed(new RssFeedInfo(feedName, feedUrl, null, DateTime.Now.AddDays(-1).ToString(), false));
					this.progressBarStatus.Value++;
				}
				this.labelStatus.Text = "Subscribed to " + outlines.Count + " news feeds from " + fileName + ".";
			}
			catch (Exception ex)
			{
				this.labelStatus.Text = "Error importing " + fileName + ": " + ex.Message;
				ExceptionHandler.HandleMethodException("Error importing OPML file", ex);
				throw ex;
			}
			finally
			{
				this.buttonClose.Enabled = true;
			}
		}

		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
