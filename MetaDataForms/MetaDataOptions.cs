using System;
using System.Drawing;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Edits the preferences that the main window, the news watcher and the Outlook drop read.
	/// DoRefresh tells the caller that the folder tree must be rebuilt (after Clear All Data).
	/// </summary>
	public class MetaDataOptions : System.Windows.Forms.Form
	{
		// The STARTUP NODE values, in the order of the start folder list's items.
		private static readonly string[] startupNodes = new string[] {"", "LASTNODE", "HOME", "JALROLIO"};

		public bool DoRefresh = false;

		private MetaDatabase db;
		private MetaDataPref mdPref;

		private System.Windows.Forms.Label labelStartup;
		private System.Windows.Forms.ComboBox comboBoxStartup;
		private System.Windows.Forms.CheckBox checkBoxToolbarText;
		private System.Windows.Forms.CheckBox checkBoxClearFilters;
		private System.Windows.Forms.Label labelWebSearch;
		private System.Windows.Forms.TextBox textBoxWebSearch;
		private System.Windows.Forms.Label labelRssLookup;
		private System.Windows.Forms.TextBox textBoxRssLookup;
		private System.Windows.Forms.CheckBox checkBoxNewsOnStartup;
		private System.Windows.Forms.Label labelNewsInterval;
		private System.Windows.Forms.NumericUpDown numericUpDownNewsInterval;
		private System.Windows.Forms.CheckBox checkBoxNewsToCalendar;
		private System.Windows.Forms.CheckBox checkBoxDeleteNews;
		private System.Windows.Forms.NumericUpDown numericUpDownDeleteDays;
		private System.Windows.Forms.CheckBox checkBoxOutlookAttachments;
		private System.Windows.Forms.CheckBox checkBoxLicensePrompt;
		private System.Windows.Forms.Label labelHelpUrl;
		private System.Windows.Forms.TextBox textBoxHelpUrl;
		private System.Windows.Forms.Label labelNewsletterUrl;
		private System.Windows.Forms.TextBox textBoxNewsletterUrl;
		private System.Windows.Forms.Button buttonClearData;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		public MetaDataOptions(MetaDatabase database)
		{
			InitializeComponent();
			this.db = database;
			this.mdPref = MetaDataPref.GetMetaDataPref();

			this.comboBoxStartup.SelectedIndex = Math.Max(0, Array.IndexOf(startupNodes, mdPref.GetPref("STARTUP NODE")));
			this.checkBoxToolbarText.Checked = mdPref.GetPrefBool("TURN ON TOOLBAR TEXT", true);
			this.checkBoxClearFilters.Checked = mdPref.GetPrefBool("CLEAR FILTERS ON NEW", true);
			this.textBoxWebSearch.Text = mdPref.GetPref("WEB SEARCH SITE", "www.google.com");
			this.textBoxRssLookup.Text = mdPref.GetPref("RSS FEEDS LOOKUP SITE", "www.completerss.com");
			this.checkBoxNewsOnStartup.Checked = mdPref.GetPrefBool("CHECK NEWS ON STARTUP", true);
			// An interval of 0 means 30 minutes to the main window.
			int checkMins = mdPref.GetPrefInt("CHECK NEWS MINUTE INTERVAL");
			this.numericUpDownNewsInterval.Value = checkMins > 0 ? Math.Min(checkMins, 1440) : 30;
			this.checkBoxNewsToCalendar.Checked = mdPref.GetPrefBool("ADD NEWS TO CALENDAR", true);
			this.checkBoxDeleteNews.Checked = mdPref.GetPrefBool("DELETE OLD NEWS ITEMS", false);
			int deleteDays = mdPref.GetPrefInt("NUMBER OF DAYS BEFORE DELETE NEWS");
			this.numericUpDownDeleteDays.Value = deleteDays > 0 ? Math.Min(deleteDays, 365) : 30;
			this.checkBoxOutlookAttachments.Checked = mdPref.GetPrefBool("INCLUDE OUTLOOK ATTACHMENTS", true);
			// Main skips the register dialog for "NEVER", and only for a licence of 10 characters or more.
			this.checkBoxLicensePrompt.Checked = mdPref.GetPref("LICENSE PROMPT") != "NEVER";
			// Left empty, the Help menu opens its built-in addresses.
			this.textBoxHelpUrl.Text = mdPref.GetPref("JALROLIO ONLINE HELP URL");
			this.textBoxNewsletterUrl.Text = mdPref.GetPref("JALROLIO NEWSLETTER URL");
		}

		private void InitializeComponent()
		{
			this.labelStartup = new System.Windows.Forms.Label();
			this.comboBoxStartup = new System.Windows.Forms.ComboBox();
			this.checkBoxToolbarText = new System.Windows.Forms.CheckBox();
			this.checkBoxClearFilters = new System.Windows.Forms.CheckBox();
			this.labelWebSearch = new System.Windows.Forms.Label();
			this.textBoxWebSearch = new System.Windows.Forms.TextBox();
			this.labelRssLookup = new System.Windows.Forms.Label();
			this.textBoxRssLookup = new System.Windows.Forms.TextBox();
			this.checkBoxNewsOnStartup = new System.Windows.Forms.CheckBox();
			this.labelNewsInterval = new System.Windows.Forms.Label();
			this.numericUpDownNewsInterval = new System.Windows.Forms.NumericUpDown();
			this.checkBoxNewsToCalendar = new System.Windows.Forms.CheckBox();
			this.checkBoxDeleteNews = new System.Windows.Forms.CheckBox();
			this.numericUpDownDeleteDays = new System.Windows.Forms.NumericUpDown();
			this.checkBoxOutlookAttachments = new System.Windows.Forms.CheckBox();
			this.checkBoxLicensePrompt = new System.Windows.Forms.CheckBox();
			this.labelHelpUrl = new System.Windows.Forms.Label();
			this.textBoxHelpUrl = new System.Windows.Forms.TextBox();
			this.labelNewsletterUrl = new System.Windows.Forms.Label();
			this.textBoxNewsletterUrl = new System.Windows.Forms.TextBox();
			this.buttonClearData = new System.Windows.Forms.Button();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelStartup
			// 
			this.labelStartup.Location = new System.Drawing.Point(12, 16);
			this.labelStartup.Name = "labelStartup";
			this.labelStartup.Size = new System.Drawing.Size(150, 20);
			this.labelStartup.Text = "Start in:";
			// 
			// comboBoxStartup
			// 
			this.comboBoxStartup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxStartup.Items.AddRange(new object[] {"Today", "The last folder shown", "The home folder", "Jalrolio"});
			this.comboBoxStartup.Location = new System.Drawing.Point(168, 12);
			this.comboBoxStartup.Name = "comboBoxStartup";
			this.comboBoxStartup.Size = new System.Drawing.Size(200, 21);
			this.comboBoxStartup.TabIndex = 0;
			// 
			// checkBoxToolbarText
			// 
			this.checkBoxToolbarText.Location = new System.Drawing.Point(12, 44);
			this.checkBoxToolbarText.Name = "checkBoxToolbarText";
			this.checkBoxToolbarText.Size = new System.Drawing.Size(356, 20);
			this.checkBoxToolbarText.TabIndex = 1;
			this.checkBoxToolbarText.Text = "Show text on the toolbar buttons";
			// 
			// checkBoxClearFilters
			// 
			this.checkBoxClearFilters.Location = new System.Drawing.Point(12, 68);
			this.checkBoxClearFilters.Name = "checkBoxClearFilters";
			this.checkBoxClearFilters.Size = new System.Drawing.Size(356, 20);
			this.checkBoxClearFilters.TabIndex = 2;
			this.checkBoxClearFilters.Text = "Clear the list filters when another folder is shown";
			// 
			// labelWebSearch
			// 
			this.labelWebSearch.Location = new System.Drawing.Point(12, 100);
			this.labelWebSearch.Name = "labelWebSearch";
			this.labelWebSearch.Size = new System.Drawing.Size(150, 20);
			this.labelWebSearch.Text = "Web search site:";
			// 
			// textBoxWebSearch
			// 
			this.textBoxWebSearch.Location = new System.Drawing.Point(168, 96);
			this.textBoxWebSearch.Name = "textBoxWebSearch";
			this.textBoxWebSearch.Size = new System.Drawing.Size(200, 20);
			this.textBoxWebSearch.TabIndex = 3;
			// 
			// labelRssLookup
			// 
			this.labelRssLookup.Location = new System.Drawing.Point(12, 128);
			this.labelRssLookup.Name = "labelRssLookup";
			this.labelRssLookup.Size = new System.Drawing.Size(150, 20);
			this.labelRssLookup.Text = "News feed lookup site:";
			// 
			// textBoxRssLookup
			// 
			this.textBoxRssLookup.Location = new System.Drawing.Point(168, 124);
			this.textBoxRssLookup.Name = "textBoxRssLookup";
			this.textBoxRssLookup.Size = new System.Drawing.Size(200, 20);
			this.textBoxRssLookup.TabIndex = 4;
			// 
			// checkBoxNewsOnStartup
			// 
			this.checkBoxNewsOnStartup.Location = new System.Drawing.Point(12, 156);
			this.checkBoxNewsOnStartup.Name = "checkBoxNewsOnStartup";
			this.checkBoxNewsOnStartup.Size = new System.Drawing.Size(356, 20);
			this.checkBoxNewsOnStartup.TabIndex = 5;
			this.checkBoxNewsOnStartup.Text = "Check the news when Jalrolio starts";
			// 
			// labelNewsInterval
			// 
			this.labelNewsInterval.Location = new System.Drawing.Point(12, 184);
			this.labelNewsInterval.Name = "labelNewsInterval";
			this.labelNewsInterval.Size = new System.Drawing.Size(184, 20);
			this.labelNewsInterval.Text = "Check the news every (min):";
			// 
			// numericUpDownNewsInterval
			// 
			this.numericUpDownNewsInterval.Location = new System.Drawing.Point(200, 180);
			this.numericUpDownNewsInterval.Maximum = new System.Decimal(1440);
			this.numericUpDownNewsInterval.Minimum = new System.Decimal(1);
			this.numericUpDownNewsInterval.Name = "numericUpDownNewsInterval";
			this.numericUpDownNewsInterval.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownNewsInterval.TabIndex = 6;
			this.numericUpDownNewsInterval.Value = new System.Decimal(30);
			// 
			// checkBoxNewsToCalendar
			// 
			this.checkBoxNewsToCalendar.Location = new System.Drawing.Point(12, 208);
			this.checkBoxNewsToCalendar.Name = "checkBoxNewsToCalendar";
			this.checkBoxNewsToCalendar.Size = new System.Drawing.Size(356, 20);
			this.checkBoxNewsToCalendar.TabIndex = 7;
			this.checkBoxNewsToCalendar.Text = "Add news items to the calendar";
			// 
			// checkBoxDeleteNews
			// 
			this.checkBoxDeleteNews.Location = new System.Drawing.Point(12, 232);
			this.checkBoxDeleteNews.Name = "checkBoxDeleteNews";
			this.checkBoxDeleteNews.Size = new System.Drawing.Size(184, 20);
			this.checkBoxDeleteNews.TabIndex = 8;
			this.checkBoxDeleteNews.Text = "Delete news older than (days):";
			// 
			// numericUpDownDeleteDays
			// 
			this.numericUpDownDeleteDays.Location = new System.Drawing.Point(200, 232);
			this.numericUpDownDeleteDays.Maximum = new System.Decimal(365);
			this.numericUpDownDeleteDays.Minimum = new System.Decimal(1);
			this.numericUpDownDeleteDays.Name = "numericUpDownDeleteDays";
			this.numericUpDownDeleteDays.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownDeleteDays.TabIndex = 9;
			this.numericUpDownDeleteDays.Value = new System.Decimal(30);
			// 
			// checkBoxOutlookAttachments
			// 
			this.checkBoxOutlookAttachments.Location = new System.Drawing.Point(12, 260);
			this.checkBoxOutlookAttachments.Name = "checkBoxOutlookAttachments";
			this.checkBoxOutlookAttachments.Size = new System.Drawing.Size(356, 20);
			this.checkBoxOutlookAttachments.TabIndex = 10;
			this.checkBoxOutlookAttachments.Text = "Include the attachments of dropped Outlook mail";
			// 
			// checkBoxLicensePrompt
			// 
			this.checkBoxLicensePrompt.Location = new System.Drawing.Point(12, 284);
			this.checkBoxLicensePrompt.Name = "checkBoxLicensePrompt";
			this.checkBoxLicensePrompt.Size = new System.Drawing.Size(356, 20);
			this.checkBoxLicensePrompt.TabIndex = 11;
			this.checkBoxLicensePrompt.Text = "Remind me to register when Jalrolio starts";
			// 
			// labelHelpUrl
			// 
			this.labelHelpUrl.Location = new System.Drawing.Point(12, 316);
			this.labelHelpUrl.Name = "labelHelpUrl";
			this.labelHelpUrl.Size = new System.Drawing.Size(150, 20);
			this.labelHelpUrl.Text = "Online help address:";
			// 
			// textBoxHelpUrl
			// 
			this.textBoxHelpUrl.Location = new System.Drawing.Point(168, 312);
			this.textBoxHelpUrl.Name = "textBoxHelpUrl";
			this.textBoxHelpUrl.Size = new System.Drawing.Size(200, 20);
			this.textBoxHelpUrl.TabIndex = 12;
			// 
			// labelNewsletterUrl
			// 
			this.labelNewsletterUrl.Location = new System.Drawing.Point(12, 344);
			this.labelNewsletterUrl.Name = "labelNewsletterUrl";
			this.labelNewsletterUrl.Size = new System.Drawing.Size(150, 20);
			this.labelNewsletterUrl.Text = "Newsletter address:";
			// 
			// textBoxNewsletterUrl
			// 
			this.textBoxNewsletterUrl.Location = new System.Drawing.Point(168, 340);
			this.textBoxNewsletterUrl.Name = "textBoxNewsletterUrl";
			this.textBoxNewsletterUrl.Size = new System.Drawing.Size(200, 20);
			this.textBoxNewsletterUrl.TabIndex = 13;
			// 
			// buttonClearData
			// 
			this.buttonClearData.Location = new System.Drawing.Point(12, 376);
			this.buttonClearData.Name = "buttonClearData";
			this.buttonClearData.Size = new System.Drawing.Size(110, 23);
			this.buttonClearData.TabIndex = 14;
			this.buttonClearData.Text = "Clear All Data...";
			this.buttonClearData.Click += new System.EventHandler(this.buttonClearData_Click);
			// 
			// buttonOK
			// 
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Location = new System.Drawing.Point(212, 376);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.TabIndex = 15;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(293, 376);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.TabIndex = 16;
			this.buttonCancel.Text = "Cancel";
			// 
			// MetaDataOptions
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(380, 412);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonCancel,
																		  this.buttonOK,
																		  this.buttonClearData,
																		  this.textBoxNewsletterUrl,
																		  this.labelNewsletterUrl,
																		  this.textBoxHelpUrl,
																		  this.labelHelpUrl,
																		  this.checkBoxLicensePrompt,
																		  this.checkBoxOutlookAttachments,
																		  this.numericUpDownDeleteDays,
																		  this.checkBoxDeleteNews,
																		  this.checkBoxNewsToCalendar,
																		  this.numericUpDownNewsInterval,
																		  this.labelNewsInterval,
																		  this.checkBoxNewsOnStartup,
																		  this.textBoxRssLookup,
																		  this.labelRssLookup,
																		  this.textBoxWebSearch,
																		  this.labelWebSearch,
																		  this.checkBoxClearFilters,
																		  this.checkBoxToolbarText,
																		  this.comboBoxStartup,
																		  this.labelStartup});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MetaDataOptions";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Jalrolio Options";
			this.ResumeLayout(false);
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			try
			{
				mdPref.SetPref("STARTUP NODE", startupNodes[this.comboBoxStartup.SelectedIndex]);
				mdPref.SetPref("TURN ON TOOLBAR TEXT", this.checkBoxToolbarText.Checked);
				mdPref.SetPref("CLEAR FILTERS ON NEW", this.checkBoxClearFilters.Checked);
				mdPref.SetPref("WEB SEARCH SITE", this.textBoxWebSearch.Text.Trim());
				mdPref.SetPref("RSS FEEDS LOOKUP SITE", this.textBoxRssLookup.Text.Trim());
				mdPref.SetPref("CHECK NEWS ON STARTUP", this.checkBoxNewsOnStartup.Checked);
				mdPref.SetPref("CHECK NEWS MINUTE INTERVAL", (int)this.numericUpDownNewsInterval.Value);
				mdPref.SetPref("ADD NEWS TO CALENDAR", this.checkBoxNewsToCalendar.Checked);
				mdPref.SetPref("DELETE OLD NEWS ITEMS", this.checkBoxDeleteNews.Checked);
				mdPref.SetPref("NUMBER OF DAYS BEFORE DELETE NEWS", (int)this.numericUpDownDeleteDays.Value);
				mdPref.SetPref("INCLUDE OUTLOOK ATTACHMENTS", this.checkBoxOutlookAttachments.Checked);
				mdPref.SetPref("LICENSE PROMPT", this.checkBoxLicensePrompt.Checked ? "" : "NEVER");
				mdPref.SetPref("JALROLIO ONLINE HELP URL", this.textBoxHelpUrl.Text.Trim());
				mdPref.SetPref("JALROLIO NEWSLETTER URL", this.textBoxNewsletterUrl.Text.Trim());
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error saving options", ex);
				MessageBox.Show("Error saving options: " + ex.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void buttonClearData_Click(object sender, System.EventArgs e)
		{
			try
			{
				if (MessageBox.Show("This removes every folder and item that Jalrolio has gathered. Continue?", "Clear All Data",
					MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
				{
					db.ClearTables();
					this.DoRefresh = true;
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error clearing data", ex);
				MessageBox.Show("Error clearing data: " + ex.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}
	}
}
