using System;
using System.Drawing;
using System.Windows.Forms;

namespace MetaDataForms
{
	/// <summary>
	/// The Getting Started window: a welcome that fits how the program was set up ("demo" data,
	/// a "firstscan", or "" when opened from the Help menu), with the main window's first steps.
	/// </summary>
	public class GettingStarted : System.Windows.Forms.Form
	{
		private MetaDataExplorerMain mainWindow;

		private System.Windows.Forms.Label labelTitle;
		private System.Windows.Forms.Label labelWelcome;
		private System.Windows.Forms.Button buttonFolderWizard;
		private System.Windows.Forms.Button buttonRSSWizard;
		private System.Windows.Forms.Button buttonHelp;
		private System.Windows.Forms.Button buttonClose;

		public GettingStarted(string startupType, MetaDataExplorerMain explorerMain)
		{
			InitializeComponent();
			this.mainWindow = explorerMain;
			switch (startupType)
			{
				case "demo":
					this.labelWelcome.Text = "Jalrolio has been filled with demo data. Browse the folders on the left: the calendar, companies, contacts, groupings, projects and news all show what Jalrolio found.";
					break;
				case "firstscan":
					this.labelWelcome.Text = "Your first scan is finished. Jalrolio has sorted what it found into the folders on the left: by date in the calendar, by company, contact, grouping and project.";
					break;
				default:
					this.labelWelcome.Text = "Jalrolio sorts your files, mail, contacts and news into the folders on the left. Add content from the Tools menu, then organize it with the steps below.";
					break;
			}
		}

		private void InitializeComponent()
		{
			this.labelTitle = new System.Windows.Forms.Label();
			this.labelWelcome = new System.Windows.Forms.Label();
			this.buttonFolderWizard = new System.Windows.Forms.Button();
			this.buttonRSSWizard = new System.Windows.Forms.Button();
			this.buttonHelp = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelTitle
			// 
			this.labelTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Bold);
			this.labelTitle.Location = new System.Drawing.Point(12, 12);
			this.labelTitle.Name = "labelTitle";
			this.labelTitle.Size = new System.Drawing.Size(376, 28);
			this.labelTitle.Text = "Getting Started";
			// 
			// labelWelcome
			// 
			this.labelWelcome.Location = new System.Drawing.Point(12, 48);
			this.labelWelcome.Name = "labelWelcome";
			this.labelWelcome.Size = new System.Drawing.Size(376, 56);
			// 
			// buttonFolderWizard
			// 
			this.buttonFolderWizard.Location = new System.Drawing.Point(12, 112);
			this.buttonFolderWizard.Name = "buttonFolderWizard";
			this.buttonFolderWizard.Size = new System.Drawing.Size(376, 24);
			this.buttonFolderWizard.TabIndex = 0;
			this.buttonFolderWizard.Text = "Create groupings and projects";
			this.buttonFolderWizard.Click += new System.EventHandler(this.buttonFolderWizard_Click);
			// 
			// buttonRSSWizard
			// 
			this.buttonRSSWizard.Location = new System.Drawing.Point(12, 142);
			this.buttonRSSWizard.Name = "buttonRSSWizard";
			this.buttonRSSWizard.Size = new System.Drawing.Size(376, 24);
			this.buttonRSSWizard.TabIndex = 1;
			this.buttonRSSWizard.Text = "Subscribe to a news feed in the selected folder";
			this.buttonRSSWizard.Click += new System.EventHandler(this.buttonRSSWizard_Click);
			// 
			// buttonHelp
			// 
			this.buttonHelp.Location = new System.Drawing.Point(12, 172);
			this.buttonHelp.Name = "buttonHelp";
			this.buttonHelp.Size = new System.Drawing.Size(376, 24);
			this.buttonHelp.TabIndex = 2;
			this.buttonHelp.Text = "Open the help";
			this.buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.Location = new System.Drawing.Point(313, 208);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.TabIndex = 3;
			this.buttonClose.Text = "Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// GettingStarted
			// 
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(400, 244);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonClose,
																		  this.buttonHelp,
																		  this.buttonRSSWizard,
																		  this.buttonFolderWizard,
																		  this.labelWelcome,
																		  this.labelTitle});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "GettingStarted";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Getting Started with Jalrolio";
			this.ResumeLayout(false);
		}

		// The main window's openers log and rethrow; the error is shown here.
		private void ShowError(string errorMessage, Exception exception)
		{
			MessageBox.Show(errorMessage + ": " + exception.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
		}

		private void buttonFolderWizard_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.mainWindow.OpenFolderWizard();
			}
			catch (Exception ex)
			{
				ShowError("Error opening the groupings and projects wizard", ex);
			}
		}

		private void buttonRSSWizard_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.mainWindow.OpenRSSWizard();
			}
			catch (Exception ex)
			{
				ShowError("Error opening the news feed wizard; select a folder first", ex);
			}
		}

		private void buttonHelp_Click(object sender, System.EventArgs e)
		{
			try
			{
				this.mainWindow.OpenHelp();
			}
			catch (Exception ex)
			{
				ShowError("Error opening help", ex);
			}
		}

		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
