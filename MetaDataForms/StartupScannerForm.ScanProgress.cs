/*
 * Keeps the scan wizard's progress display in step with background scanners and drives the
 * wizard's page flow. The Outlook scanner, the file scanner and the folder creator raise events on
 * their own threads. Each scanner-event handler first re-posts itself to the UI thread with
 * BeginInvoke, then sets ranges on progressBarOverall and progressBarItems, steps them and updates
 * status labels. Each source-finished event sets that source's indicator to image 3 and unchecks
 * its checkbox. buttonNext_Click picks the next tab from the selected tab's name and starts the
 * scan from the confirm page, and the Closing handler detaches the Outlook handlers and releases
 * the scanners.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Win32Library;
using MetaDataServices;
using MetaDataExceptionManagement;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using ActScannerLibraries;
using OutlookScannerLibraries;


namespace MetaDataForms
{
	public partial class StartupScannerForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Runs when one Outlook folder is done. It fills the item bar, adds the folder's new items
		/// to the mail count and rebuilds lastTimeText, the remaining-time estimate. Quick mode
		/// estimates from bar positions against a fixed ten-minute budget; the other mode estimates
		/// from measured time between folder finishes.
		/// </summary>
		private void outlookFolderScanFinish(object sender, OutlookScannerLibraries.OutlookScanner.OutlookFolderScanFinishArgs e)
		{
			// The scanner raises this on its own thread, and controls may only be touched on the
			// UI thread. BeginInvoke queues the same handler there without blocking the scanner,
			// and the return stops the off-thread call from touching any control.
			if (InvokeRequired) { BeginInvoke(new OutlookScanner.OutlookFolderScanFinishHandler(outlookFolderScanFinish), sender, e); return; }
			
			try
			{
				progressBarItems.Value = progressBarItems.Maximum;
				
				// An empty or blank label starts the total at this folder's count; otherwise the
				// label's number is parsed and this folder's count is added to it.
				if (labelMailitemcount.Text != null && !labelMailitemcount.Text.Trim().Equals(""))
				    labelMailitemcount.Text = (Convert.ToInt32(labelMailitemcount.Text) + e.AddedItemCount).ToString();
				else
				    labelMailitemcount.Text = e.AddedItemCount.ToString();
				
				label_OverallStatus.Text = "Finished processing folder " + e.FolderName;
				
                try
                {
                    if (radioButtonQuickMode.Checked)
                    {
                        int interval = 600000;
                        int totalSteps = progressBarOverall.Maximum;
                        // Quick mode budgets ten minutes (600000 ms) across the overall bar, one
                        // slice per 10000 units of Maximum. With Maximum 50000 that gives 5 slices
                        // of 120000 ms each.
                        double overallStepTime = interval / (totalSteps / 10000.0);
                        // Each item on progressBarItems gets an equal share of the current
                        // folder's slice, for example 120000 / 200 = 600 ms for a 200-step item
                        // bar.
                        double itemStepTime = overallStepTime / progressBarItems.Maximum;
                        // Value / 10000 is integer division, so whole folder slices already passed
                        // are counted before the cast, and Floor changes nothing: a Value of 25000
                        // gives 2.
                        double floorOverall = Math.Floor((double)(progressBarOverall.Value / 10000));
                        // Time used so far is the full slices plus the items done in the current
                        // one. With 2 slices of 120000 ms and 100 of 200 items at 600 ms, that is
                        // 240000 + 60000 = 300000 ms.
                        double currentAccumulation = floorOverall * overallStepTime + itemStepTime * progressBarItems.Value;
                        TimeSpan ts = new TimeSpan(0,0,10,0,0);
                        TimeSpan ts2 = new TimeSpan(0,0,0,0,Convert.ToInt32(currentAccumulation));
                        // Remaining time is ten minutes less the time used: 600000 - 300000 ms
                        // leaves 5 minutes. If the time used passes ten minutes the span goes
                        // negative, no part below is positive, and only the prefix text remains.
                        ts = ts.Subtract(ts2);
                        lastTimeText = "Time remaining in Outlook scan: ";
                        if (ts.Days > 0)
                        {
                            lastTimeText += ts.Days.ToString() + " day ";
                        }

                        if (ts.Hours > 0)
                        {
                            lastTimeText += ts.Hours.ToString() + " hr ";
                        }

                        // Minutes show only when there are no hours. Seconds show only under five
                        // minutes, so the 5-minute example reads "5 min " with no seconds part.
                        if ((ts.Hours == 0) && (ts.Minutes > 0))
                        {
                            lastTimeText += ts.Minutes.ToString() + " min ";
                        }

                        if ((ts.Hours == 0) && (ts.Minutes < 5) && (ts.Seconds > 0))
                        {
                            lastTimeText += ts.Seconds.ToString() + " sec ";
                        }
                    }
                    else
                    {
                        // totalChecks and totalSecs persist across calls, so secsPerInterval is
                        // the mean gap over every folder finish so far, not only the last one.
                        totalChecks++;
                        // lastItemScanned holds the time of the previous call, reset at the end of
                        // this branch, so ts is the time this folder took.
                        TimeSpan ts = DateTime.Now.Subtract(lastItemScanned);
                        // The subtraction is integer and is divided by 10 before rounding, so the
                        // remaining overall-bar units become whole intervals: Maximum 1000 and
                        // Value 400 give 60.
                        double intervalsRemaining = Math.Round((double)((progressBarOverall.Maximum - progressBarOverall.Value) / 10),0);                      
                        int bigIntervalsRemaining = Convert.ToInt32(intervalsRemaining);                   
                        double intervalTime = Math.Round(ts.TotalMilliseconds,0);
                        totalSecs += intervalTime / 1000;
                        double secsPerInterval = totalSecs / totalChecks;
                        // Mean seconds per interval times intervals left, in milliseconds: a 2 s
                        // mean over 60 intervals gives 120000 ms, shown as "2 min ".
                        double timeremaining = Math.Round(secsPerInterval * 1000 * bigIntervalsRemaining, 0);
                        int trint = Convert.ToInt32(timeremaining);
                        TimeSpan ts2 = new TimeSpan(0, 0, 0, 0, trint);
                        lastTimeText = "Time remaining in Outlook scan: ";
                        if (ts2.Days > 0)
                        {
                            lastTimeText += ts2.Days.ToString() + " day ";
                        }

                        if (ts2.Hours > 0)
                        {
                            lastTimeText += ts2.Hours.ToString() + " hr ";
                        }

                        if ((ts2.Hours == 0) && (ts2.Minutes > 0))
                        {
                            lastTimeText += ts2.Minutes.ToString() + " min ";
                        }

                        if ((ts2.Hours == 0) && (ts2.Minutes < 5) && (ts2.Seconds > 0))
                        {
                            lastTimeText += ts2.Seconds.ToString() + " sec ";
                        }
                        
                        // This reset comes after the estimate, so the next call measures only its
                        // own folder's duration.
                        lastItemScanned = DateTime.Now;
                    }

                }
                catch { }
			}	
			catch(Exception ex)
			{
				HandleErrorExceptions("Error start of scan of item",ex);
			}
		}
        /// <summary>
        /// Runs as an Outlook folder begins. In quick mode it splits a 10000-unit slice of the
        /// overall bar among the folder's items. In both modes it sizes the item bar to the
        /// folder's item count and shows the folder name.
        /// </summary>
        public void outlookFolderScanStart(object sender, OutlookScannerLibraries.OutlookScanner.OutlookFolderScanStartArgs e)
        {
        	if (InvokeRequired) { BeginInvoke(new OutlookScanner.OutlookFolderScanStartHandler(outlookFolderScanStart), sender, e); return; }
            try
            {
                if (radioButtonQuickMode.Checked)
                {

                    if (e.ItemCount > 0)
                    {
                        // 10000 / e.ItemCount is integer division, so Ceiling has no effect: 3
                        // items give a step of 3333. More than 10000 items give a step of 0.
                        int stepIncrement = Convert.ToInt32(Math.Ceiling((double)(10000 / e.ItemCount)));
                        progressBarOverall.Step = stepIncrement;
                    }
                    else
                    {
                        // An empty folder has no item events to advance the bar, so its whole
                        // 10000-unit slice is stepped at once.
                        progressBarOverall.Step = 10000;
                        progressBarOverall.PerformStep();
                    }
                }

                progressBarItems.Value = 0;
                progressBarItems.Minimum = 0;
                int itemCount = e.ItemCount;
                if (checkBoxDemo.Checked)
                {
                    // With checkBoxDemo checked, the item bar is sized for 25 items whatever the
                    // folder holds. The quick-mode step above still uses e.ItemCount.
                    itemCount = 25;
                }

                // Counts from 1 to 99 are scaled by ten with a step of 10, so 25 items give
                // Maximum 250. Zero items show a full bar at 100 of 100. Larger counts use one
                // unit per item.
                if (itemCount < 100 && itemCount > 0)
                {
                    progressBarItems.Maximum = itemCount * 10;
                    progressBarItems.Step = 10;
                }
                else if (itemCount == 0)
                {
                    progressBarItems.Maximum = 100;
                    progressBarItems.Value = 100;
                }
                else
                {
                    progressBarItems.Maximum = itemCount;
                    progressBarItems.Step = 1;
                }

                label_OverallStatus.Text = "Processing folder " + e.FolderName;
            }
			catch(Exception ex)
			{
				HandleErrorExceptions("Error start of scan of item",ex);
			}
		}
		
		/// <summary>
		/// Shown while the scanner writes its collected items to the database. The same wait text
		/// is copied into label_Item so both status lines agree.
		/// </summary>
		private void outlookDatabaseInsert(object sender, EventArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new OutlookScanner.OutlookDatabaseInsertHandler(outlookDatabaseInsert), sender, e); return; }
			
			try
			{
				label_OverallStatus.Text = "Please wait while Jalrolio inserts all items from Outlook...";
				label_Item.Text = label_OverallStatus.Text;
			}	
			catch(Exception ex)
			{
				HandleErrorExceptions("Error after database insert for outlook",ex);
			}
		}
		
		/// <summary>
		/// Final Outlook event: marks the Outlook source finished, fills both bars and unchecks
		/// checkBoxOutlook so the source no longer shows as selected.
		/// </summary>
		public void outlookFinishedScan(object sender, OutlookScannerLibraries.OutlookScanner.OutlookFinishedScanArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new OutlookScanner.OutlookFinishedScanHandler(outlookFinishedScan), sender, e); return; }
			
			try
			{
				labelOutlookIndicator.ImageIndex = 3;
				labelOutlookIndicatorText.Text = "Finished";
				label_Item.Text = "Finished scanning items.";
				// The scanner reports the count times 10000, so the status line and the label below
				// both divide it back.
				label_OverallStatus.Text = "Finished processing " + Convert.ToInt32(Math.Ceiling((double)(e.FilesProcessed / 10000))).ToString() + " Items";
				// The "#,###" format writes nothing for zero, so an empty result leaves this label
				// blank, not "0".
				labelMailitemcount.Text = (e.FilesProcessed / 10000).ToString("#,###");
				progressBarItems.Value = progressBarItems.Maximum;
				progressBarOverall.Value =  progressBarOverall.Maximum;
				
				checkBoxOutlook.CheckState = CheckState.Unchecked;
			}	
			catch(Exception ex)
			{
				HandleErrorExceptions("Error finishing scan",ex);
			}
		}
		
		/// <summary>
		/// Each file started steps both bars by their current Step, as sized by
		/// fileDirectoryScanEvent.
		/// </summary>
		public void ScanFile_FileScanStart(object sender, FileScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new FileScanStartHandler(ScanFile_FileScanStart), sender, e); return; }
			try
			{
				progressBarOverall.PerformStep();
				progressBarItems.PerformStep();
			}	
			catch(Exception ex)
			{
				HandleErrorExceptions("Error start of scan of item",ex);
			}
		}
		
		
		/// <summary>
		/// Runs as each directory begins. It sizes the item bar from e.FilesProcessed with the same
		/// ten-times scaling used for Outlook folders, and shows the directory name and that count.
		/// </summary>
		public void fileDirectoryScanEvent(object sender, DirectoryScanStartArgs e )
		{
			if (InvokeRequired) { BeginInvoke(new DirectoryScanStartHandler(fileDirectoryScanEvent), sender, e); return; }
			
			try
			{
				progressBarItems.Value = 0;
				progressBarItems.Minimum = 0;
				if (e.FilesProcessed < 100 && e.FilesProcessed > 0)
				{
					progressBarItems.Maximum = e.FilesProcessed * 10;
					progressBarItems.Step = 10;
				}
				else if (e.FilesProcessed == 0)
				{
					progressBarItems.Maximum = 100;
					progressBarItems.Value = 100;
				}
				else
				{
					progressBarItems.Maximum = e.FilesProcessed;
					progressBarItems.Step = 1;
				}
				label_Item.Text = "Processing folder " + e.DirectoryName;
				// Refresh repaints at once instead of waiting for the message loop, which the
				// scan's stream of queued calls may keep busy.
				label_OverallStatus.Refresh();
				// The label takes this directory's count as it stands, not a running total;
				// fileFinishedScanEvent later writes the final figure.
				label1Fileitemcount.Text = Convert.ToString(e.FilesProcessed);
				label_Item.Refresh();
				
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error processing file directory scan event",ex);
			}
		}
		
		public void fileFinishedScanEvent(object sender, FileScanFinishedArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new FileScanFinishedHandler(fileFinishedScanEvent), sender, e); return; }
			// A cancelled scan's thread reports as it dies: the selection stays for the rescan.
			if (buttonNext.Text == "Rescan")
				return;
			
			// "#,###" renders zero as an empty string, so a scan that found no files leaves the
			// count label blank.
			try
			{
				labelFilesIndicator.ImageIndex = 3;
				labelFilesIndicatorText.Text = "Finished";
				label_OverallStatus.Text = "Found " + e.FilesProcessed + " files.";
				label1Fileitemcount.Text = e.FilesProcessed.ToString("#,###");
				checkBoxFiles.CheckState = CheckState.Unchecked;					
			}	
			catch(Exception ex)
			{
				HandleErrorExceptions("Error processing file finished scan event",ex);
			}
		}
		
		//metadata folder creator event handlers
		private void MetaDataFolderItemGroupScanFinish(object sender, System.EventArgs e)
		{
			// Steps the overall bar once per finished item group. MetaDataFolderScanStart sized
			// that bar from the number of items to process.
			if (InvokeRequired) { BeginInvoke(new MetaDataServices.MetaDataFolderCreate.FolderItemGroupScanFinishHandler(MetaDataFolderItemGroupScanFinish), sender, e); return; }
			try
			{
				progressBarOverall.PerformStep();			
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error while processing group stop",ex);
			}
		}
		


		private void MetaDataFolderItemGroupScanStart(object sender, MetaDataServices.MetaDataFolderCreate.FolderItemGroupScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaDataServices.MetaDataFolderCreate.FolderItemGroupScanStartHandler(MetaDataFolderItemGroupScanStart), sender, e); return; }
			try
			{
				// Unlike the other start handlers, this one does not scale small counts: the item
				// bar runs one unit per item, whatever the count.
				progressBarItems.Maximum = e.ItemCount;
				progressBarItems.Value = 0;
				progressBarItems.Minimum = 0;
				progressBarItems.Step = 1;
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error while starting folder scan item",ex);
			}
		}


		/// <summary>
		/// Starts the virtual-folder phase. It sizes the overall bar from e.ItemsToProcess: 1 to 99
		/// are scaled by ten with a step of 10, zero shows a full bar, and larger counts use one
		/// unit each.
		/// </summary>
		private void MetaDataFolderScanStart(object sender, MetaDataServices.MetaDataFolderCreate.FolderStartScanArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaDataServices.MetaDataFolderCreate.FolderScanStartHandler(MetaDataFolderScanStart), sender, e); return; }
			try
			{
				label_OverallStatus.Text = "Creating Jalrolio Folders...";
				progressBarOverall.Minimum = 0;
				progressBarOverall.Value = 0;
				if (e.ItemsToProcess < 100 && e.ItemsToProcess> 0)
				{
					progressBarOverall.Maximum = e.ItemsToProcess * 10;
					progressBarOverall.Step = 10;
				}
				else if (e.ItemsToProcess == 0)
				{
					progressBarOverall.Maximum = 100;
					progressBarOverall.Value = 100;
				}
				else
				{
					progressBarOverall.Maximum = e.ItemsToProcess;
					progressBarOverall.Step = 1;
				}
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error while starting folder scan start",ex);
			}
		}
		private void MetaDataFolderScanFinish(object sender, MetaDataServices.MetaDataFolderCreate.FolderFinishedScanArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaDataServices.MetaDataFolderCreate.FolderFinishedScanHandler(MetaDataFolderScanFinish), sender, e); return; }
			try
			{
				labelViaFolderIndicator.ImageIndex = 3;
				labelViaFoldersIndicatorText.Text = "Finished";
				progressBarOverall.Value = progressBarOverall.Maximum;
				progressBarItems.Value = progressBarItems.Maximum;
				label_OverallStatus.Text = "Processed " + e.ItemsProcessed+ " Virtual Folders";
				labelFolderitemcount.Text = e.ItemsProcessed.ToString("#,###");
				checkBoxFolders.CheckState = CheckState.Unchecked;
				// scanStart is the scan's start time, so this shows the whole scan's elapsed time
				// in TimeSpan's default text form, such as 00:03:12.5000000.
				label_Item.Text = "Elapsed time: " + Convert.ToString(DateTime.Now - scanStart);
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error while starting folder scan finish",ex);
			}
		}
		
		/// <summary>
		/// Each folder item steps the item bar by one and shows the creator's message for that
		/// item.
		/// </summary>
		private void MetaDataFolderItemScan(object sender, MetaDataServices.MetaDataFolderCreate.FolderItemScanStartArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaDataServices.MetaDataFolderCreate.FolderItemScanStartHandler(MetaDataFolderItemScan), sender, e); return; }
			try
			{
				progressBarItems.PerformStep();
				label_Item.Text = e.Message;
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error while starting folder scan item",ex);
			}
		}


		private void MetaDataScanMessage(object sender, MetaDataServices.MetaDataFolderCreate.ScanMessageArgs e)
		{
			if (InvokeRequired) { BeginInvoke(new MetaDataServices.MetaDataFolderCreate.ScanMessageHandler(MetaDataScanMessage), sender, e); return; }
			try
			{
				label_Item.Text = e.Message;
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error while processing scan message",ex);
			}
		}
	
	
		private void StartupScannerForm_Load(object sender, System.EventArgs e)
		{
			try
			{
				WinXpStyle.FormLoad(sender,e,this);
			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error loadding current act file",ex);
			}

		}
		
		/// <summary>
		/// Asks before closing while a scan runs: buttonNext is disabled during a scan, and
		/// buttonClose reads "Finished" once it is done. Answering No cancels the close. Otherwise
		/// the handler detaches and releases the scanner resources.
		/// </summary>
		private void StartupScannerForm_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				if (!buttonClose.Text.Equals("Finished") && !buttonNext.Enabled)
				{
					if (MessageBox.Show("Your scan is not finished. Are you sure you want to close this window?","Scan",MessageBoxButtons.YesNo,MessageBoxIcon.Question)==DialogResult.No)
					{
						e.Cancel = true;
						return;
					}
				}

				// Every cleanup step has its own empty catch, so a failure in one still lets the
				// later steps run.
				try
				{
					//remove event handlers for outlook scan
					scanOutlook.OutlookScanStart -= new OutlookScanner.OutlookScanStartHandler(outlookScanStart);
					// Removing with a new delegate works because delegates compare equal when they
					// share target and method.
					scanOutlook.OutlookFolderScanStart -= new OutlookScanner.OutlookFolderScanStartHandler(outlookFolderScanStart);
					scanOutlook.OutlookItemScanStart-=new OutlookScanner.OutlookItemScanStartHandler(outlookItemScanStart);
					scanOutlook.OutlookFinishedScan -= new OutlookScanner.OutlookFinishedScanHandler(outlookFinishedScan);
					scanOutlook.OutlookDatabaseInsert-=new OutlookScanner.OutlookDatabaseInsertHandler(outlookDatabaseInsert);
					scanOutlook.OutlookFolderScanFinish -= new OutlookScanner.OutlookFolderScanFinishHandler(outlookFolderScanFinish);
					scanOutlook.ThreadError -= new ThreadErrorHandler(ThreadError);
				}
				catch
				{
				}

				try
				{
					// Disposing comes after the handlers are detached, so later events from this
					// scanner no longer reach the closing form.
					scanOutlook.Dispose();
				}
				catch
				{
				}

				try
				{
					// The timer is stopped before the reference is dropped, which ends its ticks.
					if (scantimer != null)
					{
						scantimer.Stop();
						scantimer = null;
					}
				}
				catch
				{
				}
				
				try
				{
					outlookConn.Close();
				}
				catch
				{
				}
				
				//clean up local vars
				scanOutlook = null;
				outlookConn = null;
				fileThread = null;
				outlookThread = null;
				actThread = null;
				metaThread = null;
				scantimer = null;
				folderlistDisk = null;
				ActScanner = null;
				scanOutlook = null;
				ScanFile = null;
				folderMaker = null;
				checkedNodesOutlook = null;
				checkedNodesDisk = null;
				filterList = null;
				mdPref = null;
				outlookFolderList = null;
				directoryList = null;
				newOutlookFolderList = null;
				newDirectoryList = null;
				// All the form's scan fields are cleared just above, so this collection can
				// reclaim what they held.
				GC.Collect();
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error on closing startup scanner form", ex);
			}
		}


		/// <summary>
		/// Once the dialog returns a file name, that path goes into tb_FileName and buttonScan
		/// becomes enabled.
		/// </summary>
		private void openFileDialog_FileOk(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try{
				
				if (openFileActDB.FileName != null)
				{
					tb_FileName.Text = openFileActDB.FileName;
					buttonScan.Enabled = true;
				}
			}
			catch(Exception ex)
			{
				ExceptionManager.Publish(ex);
				MessageBox.Show("Error getting file path to ACT! database: " + ex.Message);
			}
		}

		
		/// <summary>
		/// Any selection change in the list marks the file scan as selected.
		/// </summary>
		private void listView1_SelectedIndexChanged_1(object sender, System.EventArgs e)
		{
			
			try
			{
				checkBoxFiles.CheckState = CheckState.Checked;

			}
			catch(Exception ex)
			{
				HandleErrorExceptions("Error processing selected index changed event",ex);
			}
		}

		/// <summary>
		/// Drives the wizard by buttonNext's caption and the selected tab. "Finish" closes the
		/// form, "Rescan" starts a scan at once, and otherwise each tab's case picks the next tab
		/// and sets checkboxes and labels on the way.
		/// </summary>
		private void buttonNext_Click(object sender, System.EventArgs e)
		{
			if (buttonNext.Text == "Finish")
			{
				this.Close();
				return;
			}
			
			// A rescan skips the pages and calls buttonScan_Click. Next is disabled, which also
			// makes the Closing handler ask before closing, and Enter goes to buttonClose.
			if (buttonNext.Text == "Rescan")
			{
				tabControlWizard.Update();
				buttonNext.Text = "Starting...";
				labelPhase.Text = "Starting ... please wait before clicking any buttons.";
				buttonNext.Enabled = false;
				this.AcceptButton = buttonClose;
				buttonScan_Click(sender,e);
				return;
			}
			
			//check if we are doing the simple scan, and if all the values are auto-selected, if they are, then move ahead to the confirm wizard, there are no long operations
			if (radioButtonSimplescan.Checked)
			{
				//check if we are doing the file scan
				if (checkBoxFiles.CheckState == CheckState.Checked
				    && checkBoxOutlook.CheckState == CheckState.Checked
				    && tabControlWizard.SelectedTab != tabPageMode
				    && tabControlWizard.SelectedTab != tabPageConfirm)
				{
					// When both sources were auto-selected there is nothing for the user to
					// choose, so the simple scan goes straight to confirmation with the counts
					// filled in.
					tabControlWizard.SelectedTab = tabPageConfirm;
					// the simple scan's groups, as the welcome page's case sets them
					checkBoxPersonal.Checked = true;
					//mode selection - only modes in this scan type are quick and slow, so set the appropiate message before showing the confirm page.
					setModeText();
					buttonBack.Enabled = true;
					buttonNext.Text = "Next";

					setConfirmCounts();

					buttonNext.Text = "Start";
					this.AcceptButton = buttonNext;
					tabControlWizard.Update();
					return;
				}
			}
			
			// Tabs are matched by their Name property, so renaming a tab page breaks its case
			// here.
			string currentname = tabControlWizard.SelectedTab.Name;
			switch(currentname)
			{   
				case "tabPageWelcome":
					//reset hidden controls and show different screens
					labelDirectoriesSelectedMessage.Hide();
					labelOutlookDirectoriesSelected.Hide();
					

					if (radioButtonSimplescan.Checked)
					{
						checkBoxPersonal.Checked = true;
						//go straight to disk selection
						if (checkBoxFiles.CheckState != CheckState.Checked)
						{
							// The file failure label is shown, but the code goes on below to the
							// disk page so the user can pick directories.
							labelFileAutoSelectFailed.Show();
						}
						else if (outlookInstalled)
						{
							//Outlook is installed, do those separate then
							labelOutlookAutoSelectFailed.Show();
							tabControlWizard.SelectedTab = tabPageOutlook;
							buttonBack.Enabled = true;
							simplefailedoutlook = true;
							return;
						}
						else   // skip the outlook selection
						{
							setModeText();
							// goto case runs the tabPageMode code, which fills the confirm counts
							// and shows the confirm page.
							goto case "tabPageMode";
						}
					}
					else if (radioButtonAdvancedScan.Checked)
					{
						checkBoxPersonal.Checked = false;
						checkBoxSlowCPU.Visible = false;
					}

					tabControlWizard.SelectedTab = tabPageDisk;
					checkBoxFiles.CheckState = CheckState.Unchecked;
					buttonBack.Enabled = true;
					this.AcceptButton = buttonNext;
					break;
				
				case "tabPageRescan":
					buttonBack.Enabled = true;
					this.AcceptButton = buttonNext;
					
					// lastrescanoption records the last choice so that going back and forth on
					// this tab rebuilds the trees only when the choice changes.
					if (radioButtonClear.Checked)
					{
						//clear old values
						//make sure screen gets cleared only once
						if (lastrescanoption == "none" || lastrescanoption == "add")
						{								
							if (outlookInstalled)
							{
								outlookFolderList.Clear();
								checkedNodesOutlook.Clear();
								tvcOutlook.Nodes.Clear();
								checkBoxOutlook.CheckState = CheckState.Unchecked;
								//populate items in folder list
								PopulateTreeView();
							}
							
							//now make sure Directory lists are cleared out
							directoryList.Clear();
							checkedNodesDisk.Clear();
							tvcDisks.Nodes.Clear();
							checkBoxFiles.CheckState = CheckState.Unchecked;
							// The trees are refilled after their lists are emptied.
							// PopulateTreeView_Disks gets true here for the clear choice and false
							// below for the add choice.
							PopulateTreeView_Disks(true);
						}
						
						//now make sure the display is reset for the disk treeview
						labelDirectoriesSelectedMessage.Hide();							
						labelOutlookDirectoriesSelected.Hide();
						lastrescanoption = "clear";
					}
					else
					{
						//to make sure screen isn't cleared more than once
						if (lastrescanoption == "none" || lastrescanoption == "clear")
						{							
							// The nodes of the trees shown before go with them, so that the
							// checked nodes are those of the trees filled in anew.
							checkedNodesDisk.Clear();
							tvcDisks.Nodes.Clear();
							
							//Get last scanned directory list
							directoryList = mdPref.GetPrefHashtable("SCANNED FILE FOLDERS");
							
							//get last scanned outlook folders
							if (outlookInstalled)
							{
								checkedNodesOutlook.Clear();
								outlookFolderList = mdPref.GetPrefHashtable("SCANNED OUTLOOK FOLDERS");
								//populate items in folder list
								PopulateTreeView();
							}
							
							PopulateTreeView_Disks(false);
						}
						
						//setup display for the directory selection
						labelDirectoriesSelectedMessage.Show();
						labelOutlookDirectoriesSelected.Show();
						lastrescanoption = "add";
					}

					tabControlWizard.SelectedTab = tabPageDisk;
					checkBoxFiles.CheckState = CheckState.Unchecked;
					break;
				
				case "tabPageDisk":
					// The files checkbox follows whether any disk node is checked, and the steps
					// below branch on it.
					if (checkedNodesDisk.Count > 0)
					{
						checkBoxFiles.CheckState = CheckState.Checked;
					}
					else
					{
						checkBoxFiles.CheckState = CheckState.Unchecked;
					}
					
					// With no files chosen, or in add-data mode, an Outlook install sends the user
					// to the Outlook page. Without Outlook the code falls through to the checks
					// below.
					if ((checkBoxFiles.CheckState != CheckState.Checked) || (radioButtonAddData.Checked))
					{
						if (outlookInstalled)
						{
							if (newData == false)
							{
								checkBoxOutlook.CheckState = CheckState.Unchecked;
								tabControlWizard.SelectedTab = tabPageOutlook;
							}
							else
							{
								checkBoxOutlook.CheckState = CheckState.Unchecked;
								tabControlWizard.SelectedTab = tabPageOutlook;
							}
							break;
						}
					}

					// A simple scan whose Outlook folders were not auto-selected shows the failure
					// label and asks for them. If they were selected, it goes straight to
					// confirmation.
					if (radioButtonSimplescan.Checked && checkBoxOutlook.CheckState != CheckState.Checked && outlookInstalled)
					{

						labelOutlookAutoSelectFailed.Show();
						tabControlWizard.SelectedTab = tabPageOutlook;
						checkBoxOutlook.CheckState = CheckState.Unchecked;
					}
					else if (radioButtonSimplescan.Checked && checkBoxOutlook.CheckState == CheckState.Checked)
					{
						goto case "tabPageMode";
					}
					else
					{
						tabControlWizard.SelectedTab = tabPageDiskOptions;
					}
					break;
				
				case "tabPageDiskOptions":
					// The Outlook checkbox is cleared before its page so that only folders picked
					// there will check it again. Without Outlook the flow skips to the groups
					// page.
					checkBoxOutlook.CheckState = CheckState.Unchecked;
					if (outlookInstalled)
					{
						tabControlWizard.SelectedTab = tabPageOutlook;
					}
					else
					{
						tabControlWizard.SelectedTab = tabPageGroups;
					}
					break;
				
				case "tabPageOutlook":
					// The Outlook checkbox follows whether any new Outlook folder is selected.
					if (this.IsNewOutlookFolderSelected())
					{
						checkBoxOutlook.CheckState = CheckState.Checked;
					}
					else
					{
						checkBoxOutlook.CheckState = CheckState.Unchecked;
					}
					
					if ((checkBoxOutlook.CheckState != CheckState.Checked) && (!radioButtonAddData.Checked))
					{
						if (!newData)
						{
							if (radioButtonSimplescan.Checked)
							{
								//Don't show personal info tab for simple scans
								checkBoxCnet.Checked = true;
								tabControlWizard.SelectedTab = tabPageGroups;
							}
							else
							{
								checkBoxCnet.Checked = false;
								tabControlWizard.SelectedTab = tabPageGroups;
							}
						}
						else
						{
							// With newData set, an empty Outlook choice must be confirmed. Yes
							// leads to the groups page in advanced scans, or to confirmation
							// otherwise. No keeps the user on this page.
							if (MessageBox.Show("You did not select any Outlook folders to scan. Are you sure you want to continue?","Continue?",MessageBoxButtons.YesNo,MessageBoxIcon.Question) == DialogResult.Yes)
							{
								if (radioButtonAdvancedScan.Checked)
								{
									//Don't show personal info tab for simple scans
									if (radioButtonSimplescan.Checked)
									{
										checkBoxCnet.Checked = true;
										tabControlWizard.SelectedTab = tabPageGroups;
									}
									else
									{
										checkBoxCnet.Checked = false;
										tabControlWizard.SelectedTab = tabPageGroups;
									}
								}
								else
								{
									setModeText();
									goto case "tabPageMode";
								}
								
							}
							
						}
					}
					else if (radioButtonAddData.Checked || radioButtonSimplescan.Checked)
					{
						setModeText();
						goto case "tabPageMode";
					}
					else
					{
						tabControlWizard.SelectedTab = tabPageOutlookOptions;
					}
					break;
				
				case "tabPageOutlookOptions":
					//Don't show personal info tab for simple scans
					if (radioButtonSimplescan.Checked)
					{							
						checkBoxCnet.Checked = true;
						tabControlWizard.SelectedTab = tabPageGroups;
					}
					else
					{
						checkBoxCnet.Checked = false;
						tabControlWizard.SelectedTab = tabPageGroups;
					}
					break;
				
				case "tabPageActOptions":
					//Don't show personal info tab for simple scans
					if (radioButtonSimplescan.Checked)
					{
						checkBoxCnet.Checked = true;
						tabControlWizard.SelectedTab = tabPageGroups;
					}
					else
					{
						checkBoxCnet.Checked = false;
						tabControlWizard.SelectedTab = tabPageGroups;
					}
					break;
				
				// Leaving the groups page sets the mode text first, as the other ways into
				// tabPageMode do.
				case "tabPageGroups":
					setModeText();
					goto case "tabPageMode";
				
				case "tabPageMode":
					//confirm selection of items
					//set items in confirm panel
                    setConfirmCounts();

					buttonNext.Text = "Start";
					tabControlWizard.SelectedTab = tabPageConfirm;	
					break;
				
				case "tabPageConfirm":
					// Next is disabled for the whole scan. Each source's indicator shows image 1
					// and "Scheduled" if its box is checked, otherwise image 0 and "Not
					// Scheduled".
					buttonNext.Enabled = false;
					//now set status panel images as to whether or not a scan is scheduled
					
					if (checkBoxFiles.CheckState == CheckState.Checked)
					{
						labelFilesIndicator.ImageIndex = 1;
						labelFilesIndicatorText.Text = "Scheduled";
					}
					else
					{
						labelFilesIndicator.ImageIndex = 0;
						labelFilesIndicatorText.Text = "Not Scheduled";
					}

					if (checkBoxOutlook.CheckState == CheckState.Checked)
					{
						labelOutlookIndicator.ImageIndex = 1;
						labelOutlookIndicatorText.Text = "Scheduled";
					}
					else
					{
						labelOutlookIndicator.ImageIndex = 0;
						labelOutlookIndicatorText.Text = "Not Scheduled";
					}

					if (checkBoxFolders.CheckState == CheckState.Checked)
					{
						labelViaFolderIndicator.ImageIndex = 1;
						labelViaFoldersIndicatorText.Text = "Scheduled";
					}
					else
					{
						labelViaFolderIndicator.ImageIndex = 0;
						labelViaFoldersIndicatorText.Text = "Not Scheduled";
					}
					
					this.AcceptButton = buttonClose;
					//begin scanning and updating
					buttonScan_Click(sender,e);
					tabControlWizard.Update();
					tabControlWizard.SelectedTab = tabPageStatus;
					tabControlWizard.Update();



					break;
				// After the scan the pages run on from status to done to results, and the other
				// tabs take no action.
				case "tabPageStatus":
					tabControlWizard.SelectedTab = tabPageDone;
					break;
				case "tabPageDone":
					tabControlWizard.SelectedTab = tabPageResults;
					break;
				default:
					break;
			}
		}
	}
}
