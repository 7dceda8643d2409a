using System;
using System.Data;
using System.Windows.Forms;
using MetaDataExceptionManagement;
using WebServiceLibraries;

namespace MetaDataForms
{
	/// <summary>
	/// Shows the news that the web service set up in WebServiceSetup returns for a topic
	/// (WebServiceManager.Consume), one grid per table of the answer.
	/// </summary>
	public class WebServiceResultsForm : System.Windows.Forms.Form
	{
		private string topic;
		private System.Windows.Forms.Label labelStatus;
		private System.Windows.Forms.DataGrid dataGridResults;

		public WebServiceResultsForm(string topic)
		{
			InitializeComponent();
			this.topic = topic;
			this.Text = "News for " + topic;
		}

		private void WebServiceResultsForm_Load(object sender, System.EventArgs e)
		{
			try
			{
				Cursor.Current = Cursors.WaitCursor;
				DataSet results = new WebServiceManager(WebServiceSetup.GetServiceUrl()).Consume(topic);
				dataGridResults.DataSource = results;
				labelStatus.Text = results.Tables.Count == 0 ? "No news found for " + topic + "." : "";
			}
			catch (Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error showing web service results", ex);
				labelStatus.Text = "The news service could not be reached: " + ex.Message;
			}
			finally
			{
				Cursor.Current = Cursors.Default;
			}
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.labelStatus = new System.Windows.Forms.Label();
			this.dataGridResults = new System.Windows.Forms.DataGrid();
			((System.ComponentModel.ISupportInitialize)(this.dataGridResults)).BeginInit();
			this.SuspendLayout();
			this.labelStatus.Dock = System.Windows.Forms.DockStyle.Top;
			this.labelStatus.Size = new System.Drawing.Size(592, 20);
			this.dataGridResults.DataMember = "";
			this.dataGridResults.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridResults.ReadOnly = true;
			this.ClientSize = new System.Drawing.Size(592, 366);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.dataGridResults, this.labelStatus});
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Load += new System.EventHandler(this.WebServiceResultsForm_Load);
			((System.ComponentModel.ISupportInitialize)(this.dataGridResults)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
