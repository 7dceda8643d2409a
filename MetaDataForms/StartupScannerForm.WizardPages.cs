/*
 * Handles the scan wizard's Back and Close buttons, its end-of-run and confirmation texts, and the
 * setup of its worker threads. Back looks up the current tab's name in a lazily built Hashtable to
 * get a page number. It then picks the previous tab from the mode radio buttons, the source check
 * boxes and the simplefailed flags. Close either closes the form or, while a scan runs, aborts the
 * worker threads and restores the wizard. The Create...ScanningThread methods attach scanner
 * events to handlers on this form and build STA threads without starting them, so a caller must
 * start them afterwards. SetFinished, setModeText and setConfirmCounts fill labels from shared
 * fields such as checkedNodesOutlook, newDirectoryList and scanOutlook.
 */
namespace MetaDataForms
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.Windows.Forms;
	using System.IO;
	using System.Threading;

	using MetaDataServices;
	using ActScannerLibraries;
	using OutlookScannerLibraries;
	using MetaDataExceptionManagement;
	using Microsoft.ApplicationBlocks.ExceptionManagement;
	using Label = System.Windows.Forms.Label;

	using Microsoft.Office.Interop;
	using OutlookLibraries;

	public partial class StartupScannerForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// The previous page is not fixed: it depends on the scan mode, on which sources are
		/// ticked, on whether Outlook is installed, and on whether an earlier simple scan step
		/// failed.
		/// </summary>
		private void buttonBack_Click(object sender, System.EventArgs e)
		{
			if(groupDictionary == null)
			{
				// Built on the first Back click and kept for the form's lifetime. The numbers are
				// the case labels of the switch below, so a new tab needs both an entry here and a
				// matching case. A tab whose name is missing from the table makes Back do nothing.
				groupDictionary = new Hashtable(28,0.5f);
				groupDictionary.Add("tabPageWelcome",0);
				groupDictionary.Add("tabPageRescan",1);
				groupDictionary.Add("tabPageDisk",2);
				groupDictionary.Add("tabPageDiskOptions",3);
				groupDictionary.Add("tabPageOutlook",4);
				groupDictionary.Add("tabPageOutlookOptions",5);
				groupDictionary.Add("tabPageActOptions",6);
                groupDictionary.Add("tabPageGroups", 7);
				groupDictionary.Add("tabPageMode",8);
				groupDictionary.Add("tabPageConfirm",9);
				groupDictionary.Add("tabPageStatus",10);
				groupDictionary.Add("tabPageDone",11);
                groupDictionary.Add("tabPageResults", 12);
			}

            // The first tab has no previous page.
            if (tabControlWizard.SelectedIndex == 0)
            {
                return;
            }

            // This runs before the switch, so for the status page case 10 below then overwrites
            // the text with "Start".
            if (tabControlWizard.SelectedTab == tabPageStatus)
            {
                buttonNext.Text = "Next >";
            }

			/* Check to see if the tab is inside the hashtable */
			string sTab = tabControlWizard.SelectedTab.Name;
			object oTab = sTab;

			if(oTab !=null)
			{
				// Replaces the tab name with its page number. An unknown name gives null, and the
				// switch is skipped.
				oTab = groupDictionary[oTab];
				/* Only go to a previous page if there is one */
				if(oTab != null)
				{
					// Every value in groupDictionary is a boxed int, so the cast cannot fail for a
					// key that is found.
					switch((int)oTab)
					{
						/* Welcome Page for scanner */
						case 0:
						/* Rescan Page for scanner */
						case 1:
						/* Rescan Results for scanner */
						case 12:
							// On the welcome, rescan and results pages Back does nothing.
							break;
						
						/* Selection From Rescan Option Page for scanner */
						case 2:
							// Back is disabled because the target page is the start of the path.
							// With neither AddData nor Clear selected the target is the welcome
							// page; otherwise it is the rescan page.
							this.buttonBack.Enabled = false;							
							if((!this.radioButtonAddData.Checked)
								&&(!this.radioButtonClear.Checked))
							{
								this.tabControlWizard.SelectedTab = this.tabPageWelcome;
							}
							else
							{
								this.tabControlWizard.SelectedTab = this.tabPageRescan;
							}							
							break;

						/* From Disk Scan Page to Advanced Options */
						case 3:
							this.tabControlWizard.SelectedTab = this.tabPageDisk;							
							break;

						/* From Page Disk Page to Either Advanced Options if files is checks or Rescan */
						case 4:

							// The disk options page counts as the previous page only when files
							// are ticked in a scan that is neither add-data nor simple. Otherwise
							// Back falls to the disk page, either after a failed simple file scan
							// or in add-data mode, and to the welcome page in any other case.
							// Cases 7 and 8 repeat this same chain.
							if((this.checkBoxFiles.CheckState == CheckState.Checked)
								&&(!this.radioButtonAddData.Checked)
                                && (!this.radioButtonSimplescan.Checked))
							{
								this.tabControlWizard.SelectedTab = this.tabPageDiskOptions;
							}
							else
							{
								if (this.simplefailedfiles)
								{
									this.tabControlWizard.SelectedTab = this.tabPageDisk;
								}
								else
								{
									if (this.radioButtonAddData.Checked)
										this.tabControlWizard.SelectedTab = this.tabPageDisk;
									else
										this.tabControlWizard.SelectedTab = this.tabPageWelcome;
								}								
							}
							break;

						/* From Outlook Page to Disk Page */
						case 5:
							this.tabControlWizard.SelectedTab = this.tabPageOutlook;
							break;

						/* From Outlook Advanced Page options to Outlook Folders */
						case 6:
							this.tabControlWizard.SelectedTab = this.tabPageOutlookOptions;
							break;

						
						/* From Group Page to Outlook Options Page as Page*/
						case 7:
							// With Outlook installed, Back from the groups page goes to the
							// Outlook options page when Outlook is ticked outside add-data mode,
							// and to the Outlook folder page otherwise. Without Outlook it follows
							// the disk chain.
							if(outlookInstalled == true)
							{
								if((this.checkBoxOutlook.CheckState == CheckState.Checked)
									&&(!this.radioButtonAddData.Checked))
								{
									this.tabControlWizard.SelectedTab = this.tabPageOutlookOptions;							
								}
								else
								{
									this.tabControlWizard.SelectedTab = this.tabPageOutlook;
								}
							}
							else
							{
                                if ((this.checkBoxFiles.CheckState == CheckState.Checked)
                                    && (!this.radioButtonAddData.Checked)
                                    && (!this.radioButtonSimplescan.Checked))
								{
									this.tabControlWizard.SelectedTab = this.tabPageDiskOptions;
								}
								else
								{
									if (this.simplefailedfiles)
									{
										this.tabControlWizard.SelectedTab = this.tabPageDisk;
									}
									else
									{
										if(this.radioButtonAddData.Checked)
											this.tabControlWizard.SelectedTab = this.tabPageDisk;
										else
											 this.tabControlWizard.SelectedTab = this.tabPageWelcome;
									}
								}							
							}
							break;
								
						/* From Scan Mode Page to Either Group Page or Outlook Page*/
						case 8:

                            // In a simple scan, Back returns to the Outlook page only if a simple
                            // Outlook step failed and Outlook is present. Otherwise it returns to
                            // the welcome page.
                            if (radioButtonSimplescan.Checked)
                            {
                                if (this.simplefailedoutlook && outlookInstalled)
                                {
                                    this.tabControlWizard.SelectedTab = this.tabPageOutlook;
                                }
                                else
                                {
                                    this.tabControlWizard.SelectedTab = this.tabPageWelcome;
                                }
                            }
                            else 
                            {
                                if (!this.radioButtonAddData.Checked)
                                {
                                    // A clear or advanced scan goes back to the groups page.
                                    // Otherwise Back goes to the Outlook page when Outlook is
                                    // installed, and to the disk chain when it is not.
                                    if (this.radioButtonClear.Checked || this.radioButtonAdvancedScan.Checked)
                                    {
                                        if (radioButtonSimplescan.Checked)
                                        {
                                            this.checkBoxCnet.Checked = true;
                                        }
                                        else
                                        {
                                            this.checkBoxCnet.Checked = false;
                                        }
                                        this.tabControlWizard.SelectedTab = this.tabPageGroups;
                                    }
                                    else if (this.outlookInstalled)
                                    {
                                        this.tabControlWizard.SelectedTab = this.tabPageOutlook;
                                    }
                                    else
                                    {
                                        if ((this.checkBoxFiles.CheckState == CheckState.Checked)
                                            && (!this.radioButtonAddData.Checked)
                                            && (!this.radioButtonSimplescan.Checked))
                                        {
                                            this.tabControlWizard.SelectedTab = this.tabPageDiskOptions;
                                        }
                                        else
                                        {
                                            if (this.simplefailedfiles)
                                            {
                                                this.tabControlWizard.SelectedTab = this.tabPageDisk;
                                            }
                                            else
                                            {
                                                if (this.radioButtonAddData.Checked)
                                                    this.tabControlWizard.SelectedTab = this.tabPageDisk;
                                                else
                                                    this.tabControlWizard.SelectedTab = this.tabPageWelcome;
                                            }
                                        }
                                    }
                                }
                                else if (this.outlookInstalled)
                                {
                                    // In add-data mode the groups page is skipped, so Back goes
                                    // straight to the Outlook page when Outlook is installed.
                                    this.tabControlWizard.SelectedTab = this.tabPageOutlook;
                                }
                                else
                                {
                                    if ((this.checkBoxFiles.CheckState == CheckState.Checked)
                                        && (!this.radioButtonAddData.Checked)
                                        && (!this.radioButtonSimplescan.Checked))
                                    {
                                        this.tabControlWizard.SelectedTab = this.tabPageDiskOptions;
                                    }
                                    else
                                    {
                                        if (this.simplefailedfiles)
                                        {
                                            this.tabControlWizard.SelectedTab = this.tabPageDisk;
                                        }
                                        else
                                        {
                                            if (this.radioButtonAddData.Checked)
                                                this.tabControlWizard.SelectedTab = this.tabPageDisk;
                                            else
                                                this.tabControlWizard.SelectedTab = this.tabPageWelcome;
                                        }
                                    }
                                }
                            }
							break;
						/* From Confirm Page to Advanced Rescan Page if quick scan is selected or Mode Page if advanced options are selected */
						case 9:
							// The confirm page shows "Start" on Next, so the label is reset first.
							// The jump then reuses the mode page's routing, since the page before
							// the confirm page is chosen the same way.
							buttonNext.Text = "Next >";
							goto case 8;
							
						/* From Status Page to Confirm Page */
						case 10:
							// Back from the status page returns to the confirm page with Next
							// reading "Start" again. It also clears every source indicator, so a
							// restarted scan does not show the old results.
							this.tabControlWizard.SelectedTab = this.tabPageConfirm;
							buttonNext.Text = "Start";

							// Each indicator is reset to image index 0 and its text is blanked.
							labelViaFolderIndicator.ImageIndex = 0;
							labelFilesIndicator.ImageIndex = 0;
							labelOutlookIndicator.ImageIndex = 0;

							labelViaFoldersIndicatorText.Text = "";
							labelFilesIndicatorText.Text = "";
							labelOutlookIndicatorText.Text = "";
							break;

						/* From Status Page Done Page no Back Needed*/
						case 11:
							break;
					}
				}
			}		
		}

		/// <summary>
		/// The button texts double as state. SetFinished sets Close to "Finished", and a Next
		/// button reading "Scan" while disabled means a scan is in progress.
		/// </summary>
		private void buttonClose_Click(object sender, System.EventArgs e)
		{
			// Do not exit until the overall item process is finished (or cancelled in progress)

			if(buttonClose.Text.Equals("Finished"))
			{
				this.Close();
			}
			else
			{
				// Outside a running scan, Close simply closes the form.
				if(buttonNext.Text.Equals("Scan") && (!buttonNext.Enabled))
				{
					try
					{
						if(MessageBox.Show("Canceling the scan now may leave your Jalrolio database in an unrecoverable state.  Are you sure you want to cancel your scan?","Cancel Scan",MessageBoxButtons.YesNo) == DialogResult.Yes)
						{
							// canceling is true only while the threads are aborted and the
							// connection is closed, and it is reset once that teardown is done.
							canceling = true;

							if(fileThread != null && fileThread.IsAlive)
							{
								try
								{
									// Abort raises ThreadAbortException in the worker. Any
									// exception from the call itself is swallowed, so the
									// remaining threads are still stopped.
									fileThread.Abort();
								}
								catch{}
							}

							if(outlookThread != null && outlookThread.IsAlive)
							{
								try
								{
									outlookThread.Abort();
								}
								catch{}
							}

							if(metaThread != null && metaThread.IsAlive)
							{
								try
								{
									metaThread.Abort();
								}
								catch{}
							}
							if(actThread != null && actThread.IsAlive)
							{
								try
								{
									actThread.Abort();
								}
								catch{}
							}

							// Stops scantimer so it no longer fires after the workers are gone.
							if(scantimer != null)
							{
								scantimer.Stop();
							}
							// Closes the Outlook connection only if it is open.
							// CreateOutlookScanningThread reopens it on the next run.
							if(outlookConn != null && outlookConn.IsOpen())
							{
								outlookConn.Close();
							}

							canceling = false;

							// Next becomes "Rescan" so the wizard can be run again, and Back is
							// re-enabled.
							this.buttonNext.Text = "Rescan";
							this.buttonBack.Enabled = true;

							// Each pre flag re-ticks its box. A false flag leaves that box as it
							// is, so these lines only ever tick boxes and never untick them.
							if(preClear)
							{
								this.checkBoxClear.CheckState = CheckState.Checked;
							}
							if(preAct)
							{
								this.checkBoxAct.CheckState = CheckState.Checked;
							}
							if(preOutlook)
							{
								this.checkBoxOutlook.CheckState = CheckState.Checked;
							}
                            if (preFile)
                            {
                                this.checkBoxFiles.CheckState = CheckState.Checked;
                            }
							if(preVia)
							{
								this.checkBoxFolders.CheckState = CheckState.Checked;
							}

							// Next becomes the form's AcceptButton again, and both progress bars
							// return to zero.
							labelPhase.Text = "Scan cancelled by user.";
							buttonNext.Enabled = true;
							AcceptButton = buttonNext;
							this.progressBarItems.Value = 0;
							this.progressBarOverall.Value = 0;
						}
					}
					catch(Exception ex)
					{
						// Errors from the dialog or from the teardown go to HandleErrorExceptions
						// instead of leaving the handler.
						HandleErrorExceptions("Error canceling running thread",ex);
					}
				}
				else
				{
					this.Close();
				}
			}
		}

		/// <summary>
		/// Each mode handler acts only when its own button becomes checked. Unchecking does
		/// nothing, and the newly checked button sets the flags. Add-data mode queries the existing
		/// data, leaves checkBoxClear unticked and marks the data as not new.
		/// </summary>
		private void radioButtonAddData_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{				
				if(radioButtonAddData.Checked)
				{
					queryData = true;
					checkBoxClear.Checked = false;
					newData = false;
				}
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error hitting add data radio button",ex);
			}
		}

		/// <summary>
		/// Clear mode is the opposite of add-data: queryData is false, checkBoxClear is ticked and
		/// newData is true.
		/// </summary>
		private void radioButtonClear_CheckedChanged(object sender, System.EventArgs e)
		{						
			try
			{
				if(radioButtonClear.Checked)
				{
					queryData = false;
					checkBoxClear.Checked = true;
					newData = true;
				}
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error hitting add data radio button",ex);
			}
		}

		/// <summary>
		/// Restarting a cancelled scan runs it anew, clearing as a new scan does, over the folders
		/// that it had saved, which the folder pages check again (not blue, so they are scanned).
		/// </summary>
		private void radioButtonRerun_CheckedChanged(object sender, System.EventArgs e)
		{
			// Unlike the other mode handlers, rerun follows the button both ways, so unchecking it
			// clears the flag. When set, rerun uses the same flags as clear mode.
			rerun = radioButtonRerun.Checked;
			if(rerun)
			{
				queryData = false;
				checkBoxClear.Checked = true;
				newData = true;
			}
		}

		/// <summary>
		/// The Help button has no action.
		/// </summary>
		private void buttonHelp_Click(object sender, System.EventArgs e)
		{
		}

		private void checkBoxDemo_CheckedChanged(object sender, System.EventArgs e)
		{
			// A checked demo box shows both demo labels and hides the paid label. An unchecked box
			// does the reverse.
			if(checkBoxDemo.Checked)
			{
				labelDemo.Show();
				labelDemoRed.Show();
				labelPaid.Hide();
			}
			else
			{
				labelPaid.Show();
				labelDemo.Hide();
				labelDemoRed.Hide();
			}
		}

		/// <summary>
		/// Chooses the done-page texts from the mode and the scan results, then moves to the done
		/// tab. The tab change at the end runs only if no exception is raised first.
		/// </summary>
		private void SetFinished()
		{
			try
			{
				int folderCount=0;
				int i = 0;
				
				// Clear and rerun share one summary. Add-data has its own. In any other mode the
				// labels keep their current text.
				if(radioButtonClear.Checked || rerun)
				{
					folderCount=0;
					
					if(scanOutlook !=null)
					{
						// These are the checked Outlook folders that the scanner did not take. For
						// example, 10 checked folders with NumberOfFoldersToScan at 4 gives 6
						// folders left to the listener. When scanOutlook is null the count stays
						// 0.
						folderCount = checkedNodesOutlook.Count-scanOutlook.NumberOfFoldersToScan;
					}

					if(folderCount > 0)
					{
						labelEndListener.Text = "Your remaining "+folderCount.ToString()+" email folders will now be indexed in the background through the Jalrolio Outlook Listener.  This process will automatically categorize your email messages into Company and Contact folders as you use Jalrolio.";
					}
					else if(checkedNodesOutlook.Count > 0)
					{
						labelEndListener.Text = "Your email folders will now be indexed in the background through the Jalrolio Outlook Listener.  This process will automatically categorize your email messages into Company and Contact folders as you use Jalrolio.";
					}
					else
					{
						labelEndListener.Text = "You can add more content to Jalrolio at any time by going to the Tools pulldown menu and selecting Add Content.  This will allow you to add file folders or outlook folders to your existing Jalrolio data.";
					}



					/* Figure out which message to print back to the user about what was scanned */
					if(newDirectoryList.Count > 0)
					{
						// When file folders were scanned, the files label shows their count and
						// the Outlook label shows the scanner's folder count or nothing. When no
						// file folders were scanned, the Outlook count moves up into the files
						// label.
						labelEndFiles.Text = newDirectoryList.Count.ToString()+" File Folders";

						if(scanOutlook !=null && scanOutlook.NumberOfFoldersToScan > 0)
						{
							labelEndOutlook.Text = scanOutlook.NumberOfFoldersToScan.ToString()+" Outlook Contact Folders";
						}
						else
						{
							labelEndOutlook.Text = "";
						}
					}
					else if(scanOutlook !=null && scanOutlook.NumberOfFoldersToScan > 0)
					{
						labelEndFiles.Text = scanOutlook.NumberOfFoldersToScan.ToString()+" Outlook Contact Folders";
						labelEndOutlook.Text = "";
					}
					else if(checkedNodesOutlook.Count > 0)
					{
						// This falls back to the checked-node count when the scanner is null or
						// scanned no folders. With nothing checked at all, these labels are left
						// unchanged.
						labelEndFiles.Text = checkedNodesOutlook.Count.ToString()+" Outlook Folders";
						labelEndOutlook.Text = "";
					}
				}
				else if(radioButtonAddData.Checked)
				{
					
					/* Figure out which message to print back to the user about what was scanned */
					if(newDirectoryList.Count > 0 || (scanOutlook !=null && scanOutlook.NumberOfFoldersToScan > 0))
					{
						// The "scanned" header is used when either scanner did work. The "added"
						// header is used when only checked Outlook folders exist.
						labelEndHeader.Text = "Jalrolio has successfully scanned the following:";
						
						if(newDirectoryList.Count > 0)
						{
							labelEndFiles.Text = newDirectoryList.Count.ToString()+" File Folders";

							if(scanOutlook !=null && scanOutlook.NumberOfFoldersToScan > 0)
							{
								labelEndOutlook.Text = scanOutlook.NumberOfFoldersToScan.ToString()+" Outlook Contact Folders";
							}
							else
							{
								labelEndOutlook.Text = "";
							}
						}
						else if(scanOutlook !=null && scanOutlook.NumberOfFoldersToScan > 0)
						{
							labelEndFiles.Text = scanOutlook.NumberOfFoldersToScan.ToString()+" Outlook Contact Folders";
							labelEndOutlook.Text = "";
						}
					}
					/* Figure out which message to print back to the user about what was added */
					else if(checkedNodesOutlook.Count > 0)
					{
						labelEndHeader.Text = "Jalrolio has successfully added the following:";
						
						i = 0;
						// Counts only the checked nodes that are not drawn in blue, which per the
						// comment above rerun are the ones still to be scanned. For example, 5
						// checked nodes of which 2 are blue give "3 Outlook Mail Folders".
						foreach(OutlookScannerFormNode tempNode in checkedNodesOutlook.Values)
						{
							if(!tempNode.ForeColor.Equals(Color.Blue))
							{
								i=i+1;
							}
						}

						labelEndFiles.Text = i.ToString()+" Outlook Mail Folders";
						labelEndOutlook.Text = "";
					}

					// The listener message is chosen in priority order: checked Outlook nodes
					// first, then both saved lists, then the Outlook list alone, then the
					// directory list alone, and otherwise a generic hint.
					if(checkedNodesOutlook.Count > 0)
					{
						labelEndListener.Text = "The newly added email folders will now be indexed in the background through the Jalrolio Outlook Listener.  This process will automatically categorize your email messages into Company and Contact folders as you use Jalrolio.";
					}
					else if(directoryList.Count > 0 && outlookFolderList.Count > 0)
					{
						labelEndListener.Text = "Jalrolio will continue to monitor your file and email folders in the background through the Jalrolio Listeners.  These listeners will automatically add, update, and categorize any new content from Outlook and your file system.";
					}
					else if(outlookFolderList.Count > 0)
					{
						labelEndListener.Text = "Jalrolio will continue to monitor your email folders in the background through the Jalrolio Outlook Listener.  This process will automatically categorize new email messages into Company and Contact folders as you use Jalrolio.";
					}
					else if(directoryList.Count > 0)
					{
						labelEndListener.Text = "The newly added file folders will now be added to the watched folders list in the Jalrolio File Listener.  This process will automatically add and update files as you use Jalrolio.";
					}
					else
					{
						labelEndListener.Text = "You can add more content to Jalrolio at any time by going to the Tools pulldown menu and selecting Add Content.  This will allow you to add file folders or outlook folders to your existing Jalrolio data.";
					}
					labelEndMessage.Text = "to continue using Jalrolio!";
				}

				// This is the wizard's final state. Back and Next are disabled, and the "Finished"
				// text on Close makes buttonClose_Click close the form. DoEvents repaints the page
				// at once.
				this.buttonBack.Enabled = false;
				this.buttonNext.Enabled = false;
				this.tabControlWizard.SelectedTab = this.tabPageDone;
				this.buttonClose.Text = "Finished";
				this.buttonClose.Font = new Font(this.buttonClose.Font.FontFamily,this.buttonClose.Font.Size,FontStyle.Bold);
				Application.DoEvents();
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error setting scanner form to finished",ex);
			}
		}
		
		/// <summary>
		/// Builds the quick-scan and full-scan descriptions from the ticked sources. For example,
		/// Outlook and files both ticked give " Outlook contacts and files", and files alone give "
		/// files". Outlook counts only when it is installed. Outside add-data mode, if neither
		/// advanced nor simple scan is selected, both labels are left unchanged.
		/// </summary>
		private void setModeText()
		{
			try
			{
				if(radioButtonAddData.Checked)
				{
					string foldersOutlook = "";
					string foldersFiles = "";
					if(outlookInstalled && checkBoxOutlook.CheckState == CheckState.Checked)
					{
						foldersOutlook = " Outlook contacts";
					}
					if(checkBoxFiles.CheckState == CheckState.Checked)
					{
						// A non-blank Outlook part means the files phrase needs the joining "and".
						if(foldersOutlook.Trim().Length > 0)
						{
							foldersFiles = " and files";
						}
						else
						{
							foldersFiles = " files";
						}
					}

					this.labelQuickScan.Text = "Scan only the most recent"+foldersOutlook+foldersFiles;
					this.labelFullScan.Text = "Scan all"+foldersOutlook+foldersFiles;

					this.labelQuickScan.Text += " from the selected folders.  Easy way to add the most recent content from these folders to Jalrolio.";
					this.labelFullScan.Text += " from the selected folders.  This scan may take a long time if the selected folders contain a large number of items.";
				}
				else
				{
					if(radioButtonAdvancedScan.Checked)
                    {
                        string foldersOutlook = "";
                        string foldersFiles = "";
                        if (outlookInstalled && checkBoxOutlook.CheckState == CheckState.Checked)
                        {
                            foldersOutlook = " Outlook contacts";
                        }
                        if (checkBoxFiles.CheckState == CheckState.Checked)
                        {
                            if (foldersOutlook.Trim().Length > 0)
                            {
                                foldersFiles = " and files";
                            }
                            else
                            {
                                foldersFiles = " files";
                            }
                        }

                        this.labelQuickScan.Text = "Scan only the most recent" + foldersOutlook + foldersFiles;
                        this.labelFullScan.Text = "Scan all" + foldersOutlook + foldersFiles;
                        this.labelQuickScan.Text += " from the selected folders.  Easy way to get up and running fast if you have a lot of content.  Additional content can be added through the Tools menu in Jalrolio.";
                        // The full-scan text repeats the source phrase, for example "Depending on
                        // the number of Outlook contacts and files on your system".
                        this.labelFullScan.Text += " from the selected folders.  Depending on the number of"+foldersOutlook+foldersFiles+" on your system, this scan may take a long time to finish.";
                    }
                    else if (radioButtonSimplescan.Checked)
                    {
                        string foldersOutlook = "";
                        string foldersFiles = "";
                        if (outlookInstalled && checkBoxOutlook.CheckState == CheckState.Checked)
                        {
                            foldersOutlook = " Outlook contacts";
                        }
                        if (checkBoxFiles.CheckState == CheckState.Checked)
                        {
                            if (foldersOutlook.Trim().Length > 0)
                            {
                                foldersFiles = " and files";
                            }
                            else
                            {
                                foldersFiles = " files";
                            }
                        }

                        this.labelQuickScan.Text = "Scan only the most recent" + foldersOutlook + foldersFiles;
                        this.labelFullScan.Text = "Scan all" + foldersOutlook + foldersFiles;
                        // The simple-scan texts leave out "from the selected folders" and end
                        // right after the source phrase.
                        this.labelQuickScan.Text += ".  Easy way to get up and running fast.  Additional content can be added through the Tools menu in Jalrolio.";
                        this.labelFullScan.Text += ".  Depending on the number of" + foldersOutlook + foldersFiles + " on your system, this scan may take a long time to finish.";
 
                    }
				}
			}
			catch(Exception ex)
			{
				// The error is logged and then rethrown, so the caller still sees the failure.
				ExceptionHandler.HandleMethodException("Error setting quick mode text",ex);
				throw ex;
			}
		}

		/// <summary>
		/// Fills the confirm page with singular or plural wording. For example, a count of 1 gives
		/// "1 file folder", and 0 or 2 give "folders".
		/// </summary>
		private void setConfirmCounts()
		{
			try
			{
				string type = "folders";
				if(checkedNodesDisk.Count == 1)
				{
					type = "folder";
				}
				this.labelConfirmFiles.Text = "You have selected "+checkedNodesDisk.Count.ToString()+" file "+type+" to scan.";


				type = "folders";
				// The email line is blank when Outlook is not installed. The type text is reset to
				// "folders" first so the disk count's wording does not carry over.
				if(outlookInstalled)
				{
					if(checkedNodesOutlook.Count == 1)
					{
						type = "folder";
					}
					this.labelConfirmOutlook.Text = "You have selected "+checkedNodesOutlook.Count.ToString()+" email "+type+" to scan.";
				}
				else
				{
					this.labelConfirmOutlook.Text = "";
				}

				// Quick mode quotes the shorter time estimate, and any other mode quotes the
				// longer one.
				if(radioButtonQuickMode.Checked)
				{
					this.labelPaid.Text = "This one-time Scan can take up to 10 minutes depending on how many files and emails you have and the speed of your computer.   Click Start to start the scan.";
				}
				else
				{
					this.labelPaid.Text = "This one-time Scan can take from 5 minutes to several  hours depending on how many files and emails you have and the speed of your computer.   Click Start to start the scan.";
				}
			}
			catch(Exception ex)
			{
				// The error is logged and rethrown to the caller.
				ExceptionHandler.HandleMethodException("Error getting groups to create",ex);
				throw ex;
			}
		}

		/// <summary>
		/// Prepares the ACT scan thread but does not start it. If the database file is missing
		/// there is no thread, and the ACT box is unticked so that the scan goes on without it.
		/// </summary>
		private void CreateACTScanningThread()
		{
			try
			{
				// The database path comes straight from the text box and is checked for existence
				// before anything else happens.
				FileInfo mdbFile = new FileInfo(this.tb_FileName.Text);
				if(mdbFile.Exists)
				{
					// save these for next time

					mdPref.SetPref("ACT! Database",tb_FileName.Text);

					// Remove partial db entries build by failed scan before update
					if(this.folderIdToReplace !=null)
					{
						db.DeleteFolder(folderIdToReplace,true);
					}

					// Handlers are attached before the thread exists, so every event that
					// runActScanner raises reaches this form.
					ActScanner = new MetaActScanner(this.dataMgr,this.tb_FileName.Text);
					ActScanner.ActContactItemsScanStart += new MetaActScanner.ActContactItemsScanStartHandler(ActContactItemsScanStart);
					ActScanner.ActContactScanStart +=new MetaActScanner.ActContactScanStartHandler(ActContactScanStart);
					ActScanner.ActFinishedScan +=new MetaActScanner.ActFinishedScanHandler(ActFinishedScan);
					ActScanner.ActItemScanStart += new MetaActScanner.ActItemScanStartHandler(ActItemScanStart);
					ActScanner.ActScanStart +=new MetaActScanner.ActScanStartHandler(ActScanStart);
					ActScanner.ThreadError += new ThreadErrorHandler(ThreadError);

					this.label_OverallStatus.Text = "Starting Act Scan...";
                    actThread = new Thread(new ThreadStart(runActScanner));
					// The apartment state can only be set before the thread starts. This method
					// leaves actThread unstarted, so the caller must start it.
					actThread.ApartmentState = ApartmentState.STA;
				}
				else
				{
					MessageBox.Show("The database file "+this.tb_FileName.Text+" does not exist.  Please reselect your ACT! database.","ACT! Scanner",MessageBoxButtons.OKCancel, MessageBoxIcon.Information);
					// Unticking the box drops this source from the current run. The dialog's
					// result is not read.
					this.checkBoxAct.CheckState = CheckState.Unchecked;
				}
			}
			catch(Exception ex)
			{
				// Failures are reported through HandleErrorExceptions. In that case actThread may
				// stay at its earlier value.
				HandleErrorExceptions("Error occurred while scanning act database",ex);
			}
		}

		private void CreateMetaDataScanningThread()
		{
			try
			{
				// The group queries from GetGroupsToCreate decide which folders
				// MetaDataFolderCreate builds.
				string[] query = GetGroupsToCreate();

                if (checkBoxSlowCPU.Checked)
                {
                    // When the slow CPU box is ticked, db.QueryTimeout is raised to 200 for every
                    // later query on db. Otherwise the timeout is left as it is.
                    db.QueryTimeout = 200;
                }

                folderMaker = new MetaDataServices.MetaDataFolderCreate(this.db, this.dataMgr, query);
                folderMaker.ThreadError += new ThreadErrorHandler(ThreadError);
                folderMaker.FolderItemGroupScanStart += new MetaDataServices.MetaDataFolderCreate.FolderItemGroupScanStartHandler(MetaDataFolderItemGroupScanStart);
                folderMaker.FolderFinishedScan += new MetaDataServices.MetaDataFolderCreate.FolderFinishedScanHandler(MetaDataFolderScanFinish);
                folderMaker.FolderItemScanStart += new MetaDataServices.MetaDataFolderCreate.FolderItemScanStartHandler(MetaDataFolderItemScan);
                folderMaker.FolderScanStart += new MetaDataServices.MetaDataFolderCreate.FolderScanStartHandler(MetaDataFolderScanStart);
                folderMaker.ScanMessage += new MetaDataServices.MetaDataFolderCreate.ScanMessageHandler(MetaDataScanMessage);
                folderMaker.FolderItemGroupScanFinish += new MetaDataServices.MetaDataFolderCreate.FolderItemGroupScanFinishHandler(MetaDataFolderItemGroupScanFinish);

                // Like the other workers, metaThread is only created here, as an STA thread, and
                // must be started by the caller.
                metaThread = new Thread(new ThreadStart(runFolderScan));
                metaThread.ApartmentState = ApartmentState.STA;
            }
            catch (Exception ex)
            {
                HandleErrorExceptions("Error processing create folders", ex);
            }
        }

        

		private void CreateOutlookScanningThread()
		{
			try
			{
				// When the scanning list is null or empty, nothing is built, and outlookThread and
				// scanOutlook keep their earlier values.
				OutlookScanner.OutlookScannerFolder[] folders = GetOutlookScanningList();

				if(folders !=null && folders.Length>0)
				{
					// The connection must be open before OutlookScanner receives it. The cancel
					// path in buttonClose_Click closes it again.
					if(!outlookConn.IsOpen())
					{
						outlookConn.Open();
					}

					// Remove partial db entries build by failed scan before update
					if(this.folderIdToReplace !=null)
					{
						db.DeleteFolder(folderIdToReplace,true);
					}

					// Quick mode passes a cutoff one month before now, so only newer items are
					// scanned. A run on the 15th, for example, reaches back to the 15th of the
					// month before. Full mode passes no date.
					if(this.radioButtonQuickMode.Checked)
					{
						scanOutlook = new OutlookScanner(outlookConn,this.dataMgr,folders,DateTime.Now.AddMonths(-1));
					}
					else
					{
						scanOutlook = new OutlookScanner(outlookConn,this.dataMgr,folders);
					}

					scanOutlook.OnlyScanContactMailItems = this.checkBoxOnlyContacts.Checked;
					scanOutlook.IncludeAllToCCBcc = this.checkBoxCC.Checked;
					scanOutlook.OutlookScanStart +=new OutlookScanner.OutlookScanStartHandler(outlookScanStart);
					scanOutlook.OutlookFolderScanStart +=new OutlookScanner.OutlookFolderScanStartHandler(outlookFolderScanStart);
					scanOutlook.OutlookItemScanStart +=new OutlookScanner.OutlookItemScanStartHandler(outlookItemScanStart);
					scanOutlook.OutlookFinishedScan +=new OutlookScanner.OutlookFinishedScanHandler(outlookFinishedScan);
					scanOutlook.OutlookDatabaseInsert +=new OutlookScanner.OutlookDatabaseInsertHandler(outlookDatabaseInsert);
					scanOutlook.OutlookFolderScanFinish +=new OutlookScanner.OutlookFolderScanFinishHandler(outlookFolderScanFinish);
					scanOutlook.ThreadError += new ThreadErrorHandler(ThreadError);

					// These preferences are saved when the thread is prepared, before any scanning
					// runs, so a failed scan still keeps these choices.
					mdPref.SetPref("LIMIT EMAILS TO OUTLOOK CONTACTS",this.checkBoxOnlyContacts.Checked);
					mdPref.SetPref("OUTLOOK CC INCLUDE",this.checkBoxCC.Checked);
					mdPref.SetPref("SCANNED OUTLOOK FOLDERS",this.outlookFolderList);

					outlookThread = new Thread(new ThreadStart(runOutlookScan));
					outlookThread.ApartmentState = ApartmentState.STA;
				}
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error found scanning outlook items",ex);
			}
		}

		/// <summary>
		/// Turns scanner folders into preference records keyed by EntryId, holding the store id,
		/// sync mode name, path, item count and last sync time as strings. A null or empty array
		/// returns null rather than an empty table. When EntryIds repeat, the first folder is kept.
		/// </summary>
		private Hashtable WriteOutlookFoldersToHashtable(OutlookScanner.OutlookScannerFolder[] folderList)
		{
			try
			{
				MetaDataPrefListValue prefListValue;

				
				if(folderList == null || folderList.GetLength(0) == 0)
				{
					return null;
				}

				Hashtable returnList = new Hashtable();

				foreach (OutlookScanner.OutlookScannerFolder tempFolder in folderList)
				{
					prefListValue = new MetaDataPrefListValue();
					prefListValue.PrefKey = tempFolder.EntryId;
					prefListValue.PrefValue1 = tempFolder.StoreId;
					// Enum.GetName stores the mode's name rather than its number, and returns null
					// for a value that has no name.
					prefListValue.PrefValue2 = Enum.GetName(typeof(OutlookSynchronizationMode),tempFolder.SynchronizationMode);
					prefListValue.PrefValue3 = tempFolder.FolderPath;
					prefListValue.PrefValue4 = tempFolder.ItemCount.ToString();
					prefListValue.PrefValue5 = tempFolder.LastSynced.ToString();

					if(!returnList.Contains(tempFolder.EntryId))
					{
						returnList.Add(tempFolder.EntryId,prefListValue);
					}
				}

				return returnList;
			}
			catch(Exception ex)
			{
				// Errors are logged and rethrown to the caller.
				ExceptionHandler.HandleMethodException("Error writing outlook folders to hashtable",ex);
				throw ex;
			}
		}
	}
}
