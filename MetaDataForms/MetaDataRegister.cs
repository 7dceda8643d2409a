using System;
using System.Drawing;
using System.Windows.Forms;
using MetaDataExceptionManagement;
using Win32Library;

namespace MetaDataForms
{
	/// <summary>
	/// The register dialog: the key that the user types is handed to the licence check
	/// (GetVol.SetLicense), which alone decides whether it is accepted.
	/// </summary>
	public class MetaDataRegister : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label labelInfo;
		private System.Windows.Forms.Label labelKey;
		private System.Windows.Forms.TextBox textBoxKey;
		private System.Windows.Forms.Button buttonRegister;
		private System.Windows.Forms.Button buttonClose;

		public MetaDataRegister()
		{
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.labelInfo = new System.Windows.Forms.Label();
			this.labelKey = new System.Windows.Forms.Label();
			this.textBoxKey = new System.Windows.Forms.TextBox();
			this.buttonRegister = new System.Windows.Forms.Button();
			this.buttonClose = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// labelInfo
			// 
			this.labelInfo.Location = new System.Drawing.Point(16, 16);
			this.labelInfo.Name = "labelInfo";
			this.labelInfo.Size = new System.Drawing.Size(360, 40);
			this.labelInfo.Text = "This copy of Jalrolio is not registered. Enter your registration key and press Register.";
			// 
			// labelKey
			// 
			this.labelKey.Location = new System.Drawing.Point(16, 68);
			this.labelKey.Name = "labelKey";
			this.labelKey.Size = new System.Drawing.Size(100, 20);
			this.labelKey.Text = "Registration key:";
			// 
			// textBoxKey
			// 
			this.textBoxKey.Location = new System.Drawing.Point(120, 64);
			this.textBoxKey.Name = "textBoxKey";
			this.textBoxKey.Size = new System.Drawing.Size(256, 20);
			this.textBoxKey.TabIndex = 0;
			// 
			// buttonRegister
			// 
			this.buttonRegister.Location = new System.Drawing.Point(208, 104);
			this.buttonRegister.Name = "buttonRegister";
			this.buttonRegister.TabIndex = 1;
			this.buttonRegister.Text = "&Register";
			this.buttonRegister.Click += new System.EventHandler(this.buttonRegister_Click);
			// 
			// buttonClose
			// 
			this.buttonClose.Location = new System.Drawing.Point(296, 104);
			this.buttonClose.Name = "buttonClose";
			this.buttonClose.TabIndex = 2;
			this.buttonClose.Text = "&Close";
			this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
			// 
			// MetaDataRegister
			// 
			this.AcceptButton = this.buttonRegister;
			this.CancelButton = this.buttonClose;
			this.ClientSize = new System.Drawing.Size(392, 140);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.buttonClose,
																		  this.buttonRegister,
																		  this.textBoxKey,
																		  this.labelKey,
																		  this.labelInfo});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MetaDataRegister";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Register Jalrolio";
			this.ResumeLayout(false);
		}

		private void buttonRegister_Click(object sender, System.EventArgs e)
		{
			try
			{
				GetVol licenseCheck = new GetVol();
				if (licenseCheck.SetLicense(this.textBoxKey.Text))
				{
					MessageBox.Show("Thank you for registering Jalrolio.", "Jalrolio", MessageBoxButtons.OK, MessageBoxIcon.Information);
					this.Close();
				}
				else
				{
					MessageBox.Show("The registration key was not accepted.", "Jalrolio", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error registering Jalrolio", ex);
				MessageBox.Show("Error registering Jalrolio: " + ex.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
	}
}
