using System;
using System.Configuration;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataExceptionManagement;

namespace MetaDataForms
{
	/// <summary>
	/// Sets the address of the news web service that WebServiceResultsForm asks, kept in the
	/// preference "WEB SERVICE URL"; the default is App.config's "Web Service URL", the service on
	/// this machine.
	/// </summary>
	public class WebServiceSetup : System.Windows.Forms.Form
	{
		public const string UrlPreference = "WEB SERVICE URL";

		private System.Windows.Forms.Label labelUrl;
		private System.Windows.Forms.TextBox textBoxUrl;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;

		public WebServiceSetup()
		{
			InitializeComponent();
			this.textBoxUrl.Text = GetServiceUrl();
		}

		public static string GetServiceUrl()
		{
			return MetaDataPref.GetMetaDataPref().GetPref(UrlPreference, ConfigurationSettings.AppSettings["Web Service URL"]);
		}

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			try
			{
				MetaDataPref.GetMetaDataPref().SetPref(UrlPreference, textBoxUrl.Text.Trim());
				this.Close();
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error saving web service setup", ex);
				MessageBox.Show(ex.Message, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}
		}

		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelUrl = new System.Windows.Forms.Label();
			this.textBoxUrl = new System.Windows.Forms.TextBox();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			this.labelUrl.Location = new System.Drawing.Point(12, 12);
			this.labelUrl.Size = new System.Drawing.Size(360, 16);
			this.labelUrl.Text = "News web service address:";
			this.textBoxUrl.Location = new System.Drawing.Point(12, 32);
			this.textBoxUrl.Size = new System.Drawing.Size(360, 20);
			this.buttonOK.Location = new System.Drawing.Point(216, 64);
			this.buttonOK.Text = "OK";
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			this.buttonCancel.Location = new System.Drawing.Point(297, 64);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(384, 98);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.labelUrl, this.textBoxUrl, this.buttonOK, this.buttonCancel});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Web Service Setup";
			this.ResumeLayout(false);
		}
		#endregion
	}
}
