using System;
using System.Drawing;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;
using RssScannerLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Subscribes to a news feed: Next reads the feed at the address (RSS, then RDF), Finish
	/// subscribes to it through the news watcher, reads its items and shows its folder in the
	/// folder that the wizard was opened on.
	/// </summary>
	public class RSSWizard : System.Windows.Forms.Form
	{
		private MetaDatabase db;
		private string folderId;
		private bool rdfFeed = false;

		private System.Windows.Forms.Label labelUrl;
		private System.Windows.Forms.TextBox textBoxUrl;
		private System.Windows.Forms.Label labelName;
		private System.Windows.Forms.TextBox textBoxName;
		private System.Windows.Forms.Label labelFeed;
		private System.Windows.Forms.Button buttonNext;
		private System.Windows.Forms.Button buttonFinish;
		private System.Windows.Forms.Button buttonCancel;

		public RSSWizard(MetaDatabase database, string targetFolderId)
		{
			InitializeComponent();
			this.db = database;
			this.folderId = targetFolderId;
		}

		private void InitializeComponent()
		{
			this.labelUrl = new System.Windows.Forms.Label();
			this.textBoxUrl = new System.Windows.Forms.TextBox();
			this.labelName = new System.Windows.Forms.Label();
			this.textBoxName = new System.Windows.Forms.TextBox();
			this.labelFeed = new System.Windows.Forms.Label();
			this.buttonNext = new System.Windows.Forms.Button();
			this.buttonFinish = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelUrl
			// 
			this.labelUrl.Location = new System.Drawing.Point(12, 16);
			this.labelUrl.Name = "labelUrl";
			this.labelUrl.Size = new System.Drawing.Size(80, 20);
			this.labelUrl.Text = "Feed address:";
			// 
			// textBoxUrl
			// 
			this.textBoxUrl.Location = new System.Drawing.Point(96, 12);
			this.textBoxUrl.Name = "textBoxUrl";
			this.textBoxUrl.Size = new System.Drawing.Size(288, 20);
			this.textBoxUrl.TabIndex = 0;
			// 
			// labelName
			// 
			this.labelName.Location = new System.Drawing.Point(12, 48);
			this.labelName.Name = "labelName";
			this.labelName.Size = new System.Drawing.Size(80, 20);
			this.labelName.Text = "Name:";
			// 
			// textBoxName
			// 
			this.textBoxName.Enabled = false;
			this.textBoxName.Location = new System.Drawing.Point(96, 44);
			this.textBoxName.Name = "textBoxName";
			this.textBoxName.Size = new System.Drawing.Size(288, 20);
			this.textBoxName.TabIndex = 1;
			// 
			// labelFeed
			// 
			this.labelFeed.Location = new System.Drawing.Point(12, 76);
			this.labelFeed.Name = "labelFeed";
			this.labelFeed.Size = new System.Drawing.Size(372, 36);
			this.labelFeed.Text = "Enter the address of the news feed and press Next.";
			// 
			// buttonNext
			// 
			this.buttonNext.Location = new System.Drawing.Point(147, 120);
			this.buttonNext.Name = "buttonNext";
			this.buttonNext.TabIndex = 2;
			this.buttonNext.Text = "Next >";
			this.buttonNext.Click += new System.EventHandler(this.buttonNext_Click);
			// 
			// buttonFinish
			// 
			this.buttonFinish.Enabled = false;
			this.buttonFinish.Location = new System.Drawing.Point(228, 120);
			this.buttonFinish.Name = "buttonFinish";
			this.buttonFinish.TabIndex = 3;
			this.buttonFinish.Text = "Finish";
			this.buttonFinish.Click += new System.EventHandler(this.buttonFinish_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(309, 120);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 4;
			this.buttonCancel.Text = "Cancel";
			// 
			// RSSWizard
			// 
			this.AcceptButton = this.buttonNext;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(396, 156);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonCancel,
																		  this.buttonFinish,
																		  this.buttonNext,
																		  this.labelFeed,
																		  this.textBoxName,
																		  this.labelName,
																		  this.textBoxUrl,
																		  this.labelUrl});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "RSSWizard";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "News Feed Wizard";
			this.ResumeLayout(false);
		}

		private void buttonNext_Click(object sender, System.EventArgs e)
		{
			Cursor.Current = Cursors.WaitCursor;
			string feedUrl = this.textBoxUrl.Text.Trim();
			// As a dropped link is read: a feed that is not RSS is read again as RDF.
			this.rdfFeed = false;
			RssFeed feed = RssReader.GetFeed(feedUrl);
			if (feed.ErrorMessage != null && feed.ErrorMessage.Equals("Unable to find root <rss> node"))
			{
				feed = RssReader.GetFeed(feedUrl, true);
				this.rdfFeed = true;
			}
			Cursor.Current = Cursors.Default;
			if (feed.ErrorMessage != null && feed.ErrorMessage.Trim().Length > 0)
			{
				this.labelFeed.Text = "Unable to read a news feed at this address: " + feed.ErrorMessage;
				return;
			}
			this.textBoxName.Text = feed.Title;
			this.textBoxName.Enabled = true;
			this.labelFeed.Text = feed.Items.Count + " news items found. Check the name and press Finish.";
			this.buttonFinish.Enabled = true;
			this.AcceptButton = this.buttonFinish;
		}

		private void buttonFinish_Click(object sender, System.EventArgs e)
		{
			try
			{
				string feedName = this.textBoxName.Text.Trim();
				if (feedName.Length == 0)
				{
					MessageBox.Show("Please enter a name for the news feed.", "News Feed Wizard", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return;
				}
				Cursor.Current = Cursors.WaitCursor;
				RssFeedInfo feedInfo = new RssFeedInfo(feedName, this.textBoxUrl.Text.Trim(), null, DateTime.Now.AddDays(-1).ToString(), this.rdfFeed);
				RssWatcher watcher = new RssWatcher(db);
				watcher.SubscribeToRssFeed(feedInfo);
				watcher.CheckNewsSite(feedInfo, false);

				// The feed's folder, made under News Sites, is shown in the chosen folder too.
				MetaDataAttr feedAttr = db.GetAttrByName(feedName);
				if (feedAttr != null && db.GetSubFolderByName(this.folderId, feedName) == null)
				{
					MetaDataManager dataMgr = new MetaDataManager(db, MetaDataRuleServer.GetRuleServer(), 0);
					dataMgr.QueryDatabaseForData = true;
					MetaDataFolder feedFolder = dataMgr.CreateFolder(feedName, MetaDataFolderType.MD_ATTR_INDEX, db.GetIndexFromAttrs(feedAttr, true));
					dataMgr.AttachSubFolderToFolder(this.folderId, feedFolder.FolderId);
				}
				this.DialogResult = DialogResult.OK;
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error subscribing to news feed", ex);
				MessageBox.Show("Error subscribing to news feed: " + ex.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}
	}
}
