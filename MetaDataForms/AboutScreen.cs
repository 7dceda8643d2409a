using System;
using System.Drawing;
using System.Windows.Forms;
using Win32Library;

namespace MetaDataForms
{
	/// <summary>
	/// The About window: program version and registration state, over the window whose handle
	/// is passed in.
	/// </summary>
	public class AboutScreen : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelTitle;
		private System.Windows.Forms.Label labelVersion;
		private System.Windows.Forms.Label labelLicense;
		private System.Windows.Forms.Button buttonOK;

		public AboutScreen(IntPtr ownerHandle)
		{
			InitializeComponent();
			this.Owner = Control.FromHandle(ownerHandle) as Form;
			this.labelVersion.Text = "Version " + Application.ProductVersion;
			// Same reading as Main: a licence shorter than 10 characters is no registration.
			string license = new GetVol().GetLicense();
			if (license == null || license.Length < 10)
				this.labelLicense.Text = "Unregistered copy";
			else
				this.labelLicense.Text = "Registered copy";
		}

		private void InitializeComponent()
		{
			this.labelTitle = new System.Windows.Forms.Label();
			this.labelVersion = new System.Windows.Forms.Label();
			this.labelLicense = new System.Windows.Forms.Label();
			this.buttonOK = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelTitle
			// 
			this.labelTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 16F, System.Drawing.FontStyle.Bold);
			this.labelTitle.Location = new System.Drawing.Point(16, 16);
			this.labelTitle.Name = "labelTitle";
			this.labelTitle.Size = new System.Drawing.Size(296, 32);
			this.labelTitle.Text = "Jalrolio";
			// 
			// labelVersion
			// 
			this.labelVersion.Location = new System.Drawing.Point(16, 56);
			this.labelVersion.Name = "labelVersion";
			this.labelVersion.Size = new System.Drawing.Size(296, 20);
			// 
			// labelLicense
			// 
			this.labelLicense.Location = new System.Drawing.Point(16, 80);
			this.labelLicense.Name = "labelLicense";
			this.labelLicense.Size = new System.Drawing.Size(296, 20);
			// 
			// buttonOK
			// 
			this.buttonOK.Location = new System.Drawing.Point(237, 112);
			this.buttonOK.Name = "buttonOK";
			this.buttonOK.TabIndex = 0;
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// AboutScreen
			// 
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonOK;
			this.ClientSize = new System.Drawing.Size(328, 148);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonOK,
																		  this.labelLicense,
																		  this.labelVersion,
																		  this.labelTitle});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AboutScreen";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "About Jalrolio";
			this.ResumeLayout(false);
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
