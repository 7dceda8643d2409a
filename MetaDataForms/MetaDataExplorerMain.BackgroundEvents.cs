/*
 * Event handlers for the main form report background work in the UI: RSS site checks update the
 * status bar, and Google Desktop Search progress and completion update a result label and the
 * search button. The RSS handlers log their own errors only through ExceptionHandler, while the
 * Google handlers route errors through HandleEventException, which also shows a message box. A
 * link label opens a Google web search for the text box contents, or the Google home page when
 * that box is blank.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using MetaDataExceptionManagement;
using System.Diagnostics;
using SimpleMapiScannerLibraries;
using WebServiceLibraries;
using SimpleMapiLibrary;
using GoogleSearchLibraries;
using Win32Library;

namespace MetaDataForms
{
    public partial class MetaDataExplorerMain : System.Windows.Forms.Form
    {
		/// <summary>
		/// Static, so one value is shared by every instance of the form; it starts as Other with
		/// zero days left.
		/// </summary>
		public static JalrolioLicenseType LicenseType = JalrolioLicenseType.Other;
		public static int LicenseDaysLeft = 0;

        private void HandleEventException(string errorMessage, Exception exception)
        {
            // With no message the exception is published directly; otherwise the message and
            // exception go to ExceptionHandler.
            if (errorMessage == null)
            {
                ExceptionManager.Publish(exception);
            }
            else
            {
                //handle the errors gracefully
                ExceptionHandler.HandleMethodException(errorMessage, exception);
            }
            // The box appears in both branches, so a null message shows as the exception text
            // after a leading ": ".
            MessageBox.Show(errorMessage + ": " + exception.Message, "Jalrolio Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        private void rssWatcher_CheckSiteEvent(object sender, RssScannerLibraries.RssWatcherCheckSiteArgs e)
        {
            try
            {
                if (e.NewsSite == null)
                {
                    statusBar1.Panels[1].Text = "Checking News Site...";
                }
                else
                {
                    statusBar1.Panels[1].Text = "Checking " + e.NewsSite + " for new items...";
                }
                // Panel 0 takes the width left after panel 1 and a 15 pixel margin, e.g. 500 - 200
                // - 15 = 285; it is resized only when that result is positive.
                if (statusBar1.Width - statusBar1.Panels[1].Width - 15 > 0)
                {
                    statusBar1.Panels[0].Width = statusBar1.Width - statusBar1.Panels[1].Width - 15;
                }
            }
            catch (Exception ex)
            {
                //handle the errors gracefully
                ExceptionHandler.HandleMethodException("Error checking rss site", ex);
            }
        }

        private void rssWatcher_FinishedEvent(object sender, System.EventArgs e)
        {
            try
            {
                // Clearing the text empties the panel once the watcher reports it has finished.
                statusBar1.Panels[1].Text = "";
            }
            catch (Exception ex)
            {
                //handle the errors gracefully
                ExceptionHandler.HandleMethodException("Error checking rss site", ex);
            }
        }

        #region Google Search
        private void glv_GoogleSearchFinished(object sender, EventArgs e)
        {
            try
            {
                // Drops the form's reference to the search thread and restores the button caption
                // to Search.
                googleThread = null;
                buttonGoogleSearch.Text = "Search";
            }
            catch (Exception ex)
            {
                HandleEventException("Error finishing google search", ex);
            }
        }

        private void glv_GoogleSearchPageRetrieved(object sender, GoogleListViewHandler.GoogleSearchPageRetrievedEventArgs e)
        {
            try
            {
                if (dataGridGoogle.DataSource != null)
                {
                    System.Data.DataTable dt = (System.Data.DataTable)dataGridGoogle.DataSource;
                    // With no row filter the count comes from the event; with a filter it is the
                    // number of rows still visible in the default view.
                    if (dt.DefaultView.RowFilter == null || dt.DefaultView.RowFilter.Trim().Length == 0)
                    {
                        this.labelHold.Text = "Results from Google Desktop Search - " + e.RowsRetrieved.ToString() + " items";
                    }
                    else
                    {
                        this.labelHold.Text = "Results from Google Desktop Search - " + dt.DefaultView.Count.ToString() + " items";
                    }
                }
            }
            catch (Exception ex)
            {
                HandleEventException("Error retrieving page results", ex);
            }
        }

        private void googleLinkLabel_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                if (this.textBoxGoogle.Text != null && this.textBoxGoogle.Text.Trim().Length > 0)
                {
                    // URL-encoding keeps spaces and symbols in the typed text from breaking the
                    // query string.
                    string encodedContext = System.Web.HttpUtility.UrlEncode(this.textBoxGoogle.Text);
                    System.Diagnostics.Process.Start("www.google.com/search?q=" + encodedContext);
                }
                else
                {
                    System.Diagnostics.Process.Start("www.google.com");
                }

            }
            catch (Exception ex)
            {
                HandleEventException("Error searching web for google text", ex);
            }

        }
        #endregion
    }
}
