/*
 * Form logic that turns the wizard's checkbox and radio-button choices into work. It builds a
 * file-extension filter and a folder tree and prepares a background disk-scanning thread. It also
 * creates the chosen category groups, subscribes the chosen news feeds and emails the log file to
 * support. The disk scan either starts over from a fresh directory table with a full scanner or,
 * in add mode, builds a synchronizer over only the folders that GetFileScannerTree reports as new.
 * Both paths wire their progress, finish and error events to the same form handlers. Nested
 * tree-node classes carry mail-folder and disk-folder identifiers for the selection trees, and a
 * database insert event drives a live status label.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Web.Mail;
using System.Drawing.Imaging;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.ServiceProcess;

using Microsoft.Win32;

using MetaDataForms;
using MetaDataServices;
using ActDatabaseLibraries;
using ActScannerLibraries;
using MetaDataControls;
using MetaDataExceptionManagement;
using SimpleMapiLibrary;
using SimpleMapiScannerLibraries;
using RssScannerLibraries;
using OutlookLibraries;
using OutlookScannerLibraries;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using Win32Library;

namespace MetaDataForms
{
	/// <summary>
	/// Summary description for StartupScannerForm.
	/// </summary>
	public partial class StartupScannerForm : System.Windows.Forms.Form
	{
        /// <summary>
        /// Prepares but does not start fileThread. It does nothing unless at least one disk folder
        /// is checked, and it returns early, leaving fileThread as it was, when the tree has no
        /// nodes or add mode finds no new folders. Any exception, including a bad flag string in
        /// newDirectoryList, is routed to HandleErrorExceptions rather than propagated.
        /// </summary>
        private void CreateFileScanningThread()
		{
            try
            {
                if (checkedNodesDisk.Count > 0)
                {

                    label_OverallStatus.Text = "Scanning selected directories...";

                    // When a folder is being replaced, its existing records are deleted before
                    // scanning so the rescan does not sit beside the old data.
                    if (folderIdToReplace != null)
                    {
                        db.DeleteFolder(folderIdToReplace, true);
                    }

                    // The extension table is rebuilt on every call, so filters from an earlier run
                    // never leak into this one. Each checked group's getter adds its extensions
                    // into the same Hashtable, making the filter the union of the selected groups.
                    filterList = new Hashtable();
                    MetaUtilityLibrary.CommonFileExtensions extGetter = new MetaUtilityLibrary.CommonFileExtensions();
                    ArrayList includegroups = new ArrayList();
                    
                    // The All box takes precedence: when it is checked, the individual group boxes
                    // are ignored and only "All" is recorded as the include group.
                    if (checkBoxAll.Checked)
                    {
                        extGetter.GetAllKnownExtensions(filterList);
                        includegroups.Add("All");
                    }
                    else
                    {
                        if (checkBoxAudio.Checked)
                        {
                            extGetter.GetAudioExtensions(filterList);
                            includegroups.Add("Audio");
                        }

                        if (checkBoxOffice.Checked)
                        {
                            extGetter.GetMicrosoftOfficeExtensions(filterList);
                            includegroups.Add("Office");
                        }

                        if (checkBoxSystem.Checked)
                        {
                            extGetter.GetSystemExtensions(filterList);
                            includegroups.Add("System");
                        }

                        if (checkBoxDocuments.Checked)
                        {
                            extGetter.GetDocumentExtensions(filterList);
                            includegroups.Add("Documents");
                        }

                        if (checkBoxSource.Checked)
                        {
                            extGetter.GetProgrammingExtensions(filterList);
                            includegroups.Add("Programming");
                        }

                        if (checkBoxMultiMedia.Checked)
                        {
                            extGetter.GetMultimediaExtensions(filterList);
                            includegroups.Add("Multimedia");
                        }

                        if (checkBoxPix.Checked)
                        {
                            extGetter.GetCommonPictureExtensions(filterList);
                            includegroups.Add("Pictures");
                        }

                        if (checkBoxInternet.Checked)
                        {
                            extGetter.GetInternetExtensions(filterList);
                            includegroups.Add("Internet");
                        }

                        if (checkBoxZip.Checked)
                        {
                            extGetter.GetZipExtensions(filterList);
                            includegroups.Add("Zip");
                        }
                    }

                    // store the groups created
                    mdPref.SetPref("FILE INCLUDE GROUPS", (string[])includegroups.ToArray(typeof(string)));

                    // Clear mode, a rerun, or no prior table all force an empty directory table,
                    // so every folder counts as new. In add mode, the table from the previous scan
                    // is kept, letting GetFileScannerTree separate already-scanned folders from
                    // new ones.
                    if (radioButtonClear.Checked || rerun || directoryList == null)
                    {
                        // create empty directory list
                        directoryList = new Hashtable(100);
                    }

                    // Both tables are passed by reference, so GetFileScannerTree may replace them
                    // as well as fill them. newDirectoryList is what add mode reads below.
                    MetaFileScannerTree tree = GetFileScannerTree(ref directoryList, ref newDirectoryList);
                    Hashtable searchTokens = db.GetSearchTokens();

                    // An empty tree means there is nothing left to scan. The files box is
                    // unchecked so the wizard treats the step as skipped. The include groups were
                    // already saved above, but the folder and filter preferences are not.
                    if (tree.Nodes.Count == 0)
                    {
                        checkBoxFiles.CheckState = CheckState.Unchecked;
                        label_OverallStatus.Text = "No new directories to scan.";
                        return;
                    }

                    if (radioButtonClear.Checked || rerun)
                    {
                        // Quick mode passes a cutoff one calendar month before now.
                        // DateTime.AddMonths clamps the day, so from the last day of a long month
                        // it lands on the last day of the shorter previous month.
                        if (radioButtonQuickMode.Checked)
                        {
                            ScanFile = new MetaFileScanner(dataMgr, tree, filterList, searchTokens, DateTime.Now.AddMonths(-1));
                        }
                        else
                        {
                            ScanFile = new MetaFileScanner(dataMgr, tree, filterList, searchTokens);
                        }

                        // Only file metadata is gathered by this scanner; file contents are not
                        // read.
                        ScanFile.ScanContents = false;
                        // These handlers are shared with the synchronizer branch below, so the
                        // form reports progress the same way whichever engine runs.
                        ScanFile.DirectoryScanStart += new DirectoryScanStartHandler(fileDirectoryScanEvent);
                        ScanFile.FileScanStart += new FileScanStartHandler(ScanFile_FileScanStart);
                        ScanFile.FinishedScan += new FileScanFinishedHandler(fileFinishedScanEvent);
                        ScanFile.ThreadError += new ThreadErrorHandler(ThreadError);

                        // store the directory hastable
                        mdPref.SetPref("SCANNED FILE FOLDERS", directoryList);
                        mdPref.SetPref("FILE INCLUDE LIST", filterList);
                    }
                    else if (radioButtonAddData.Checked)
                    {
                        // Add mode needs at least one new folder. Otherwise the method returns
                        // without creating a thread, and the preferences keep their previous
                        // values.
                        if (newDirectoryList != null && newDirectoryList.Count > 0)
                        {
                            // store the directory hastable
                            mdPref.SetPref("SCANNED FILE FOLDERS", directoryList);
                            mdPref.SetPref("FILE INCLUDE LIST", filterList);
                            
                            // create a tree only for the folders not scanned fully last time
                            MetaFileScannerNode[] scanFolders = new MetaFileScannerNode[newDirectoryList.Count];
                            int i = 0;
                            foreach (DictionaryEntry de in newDirectoryList)
                            {
                                // Each entry's key, a folder path, is used as both the node's name
                                // and its identifier. The value string is parsed by
                                // Convert.ToBoolean, which accepts "True" or "False" in any case
                                // and returns false for null, while any other text throws into the
                                // outer catch.
                                MetaFileScannerNode scanner_node = new MetaFileScannerNode((string)de.Key, (string)de.Key, true, Convert.ToBoolean((string)de.Value));
                                scanFolders[i] = scanner_node;
                                i++;
                            }
 
                            // create the metafilesynchronizer
                            SyncFile = new MetaFileSynchronizer(dataMgr, filterList, mdPref);
                            SyncFile.ScanFolders = scanFolders;
                            // With no quick mode, LastSyncDate is left at whatever
                            // MetaFileSynchronizer sets by default. Quick mode narrows it to the
                            // past month, the same window the full scanner uses.
                            if (radioButtonQuickMode.Checked)
                            {
                                SyncFile.LastSyncDate = DateTime.Now.AddMonths(-1);
                            }

                            // bind events
                            SyncFile.DirectoryScanStart += new DirectoryScanStartHandler(fileDirectoryScanEvent);
                            SyncFile.FileScanStart += new FileScanStartHandler(ScanFile_FileScanStart);
                            SyncFile.FinishedScan += new FileScanFinishedHandler(fileFinishedScanEvent);
                            SyncFile.ThreadError += new ThreadErrorHandler(ThreadError);
                        }
                        else
                        {
                            // quit
                            return;
                        }
                    }

                    // The apartment state must be set before the thread is started, since it
                    // cannot be changed once the thread runs. The thread is marked single-threaded
                    // apartment here.
                    fileThread = new Thread(new ThreadStart(runFileScan));
                    fileThread.ApartmentState = ApartmentState.STA;
                }
            }
            catch (Exception ex)
            {
                // handle the top level exceptions
                HandleErrorExceptions("Error scanning file system", ex);
            }
		}

        /// <summary>
        /// Creates the category folder groups picked in the wizard. The guard checks the same six
        /// boxes that GetGroupsToCreate reads, so whenever execution passes it, at least one group
        /// name is returned and AutoGroups never receives null. It also assigns the form's dataMgr
        /// field, replacing any earlier manager, with a rule server and a final argument of zero.
        /// </summary>
        private void createGroups()
        {
            if (checkBoxPersonal.Checked == false && checkBoxMarketing.Checked == false && checkBoxFinance.Checked == false && checkBoxSales.Checked == false && checkBoxHR.Checked == false && checkBoxLegal.Checked == false)
            {
                return;
            }
           
            // The wait cursor is reset only on the normal path; an exception from AutoGroups
            // leaves it set and propagates to the caller.
            Cursor.Current = Cursors.WaitCursor;

            // get user groups
            string[] groups = GetGroupsToCreate();

            // get the MetaDataManager
            MetaDataRuleServer ruleserver = MetaDataRuleServer.GetRuleServer();
            dataMgr = new MetaDataManager(db, ruleserver, 0);

            // create the auto groups
            MetaDataFolderCreate folderCreator = new MetaDataFolderCreate(db, dataMgr);
            folderCreator.AutoGroups(groups);

             // done
            Cursor.Current = Cursors.Default;

        }

        /// <summary>
        /// Maps checked boxes to group names in a fixed order. For example, Finance and Sales
        /// checked yield {"Finance", "Account Management"}, since the Sales box maps to that name.
        /// With nothing checked, it returns null rather than an empty array. Errors are logged and
        /// rethrown.
        /// </summary>
        private string[] GetGroupsToCreate()
        {
            try
            {
                ArrayList return_groups = new ArrayList();

                if (checkBoxPersonal.Checked)
                {
                    return_groups.Add("Personal");
                }

                if (checkBoxMarketing.Checked)
                {
                    return_groups.Add("Marketing");
                }

                if (checkBoxFinance.Checked)
                {
                    return_groups.Add("Finance");
                }

                if (checkBoxHR.Checked)
                {
                    return_groups.Add("HR");
                }

                if (checkBoxLegal.Checked)
                {
                    return_groups.Add("Legal");
                }

                if (checkBoxSales.Checked)
                {
                    return_groups.Add("Account Management");
                }

                if (return_groups.Count == 0)
                {
                    // none
                    return null;
                }
                else
                {
                    return (string[])return_groups.ToArray(typeof(string));
                }


            }
            catch (Exception error)
            {
                ExceptionHandler.HandleMethodException("Error getting groups to create", error);
                throw error;
            }
        }

        /// <summary>
        /// Opens a support email with the log file attached, trying three transports in turn. If
        /// Outlook is installed, the mail goes through the Outlook connection. Otherwise a Simple
        /// MAPI session is opened with its compose dialog. If that throws, the message is sent
        /// directly with System.Web.Mail, using sender and port values from the application
        /// settings.
        /// </summary>
        private void sendLog()
        {
            try
            {
                // need a wait cursor here now if it takes time
                // when Outlook is installed and the message is big, this can take a few seconds...
                Cursor.Current = Cursors.WaitCursor;
                
                // default recipients
                string strTo = "support@organizer.example";
                // Copy and blind-copy recipients are null, so every transport sends only to the
                // single To address.
                string strCC = null;
                string strBcc = null;

                // default subject
                string strSubject = "Jalrolio Organizer Support Request";

                //default message body
                string strBody = "Jalrolio Technical Support Request<br><br>Description:<br><br>Can you reproduce the problem(Yes/No)?<br><br>Does the application crash(Yes/No)?";
                // The empty signature is passed only to the Outlook transport; the other two take
                // no signature argument.
                string strSignature = "";

                //attachments
                string strAttachFiles = MetaUtilityLibrary.GetLogFile();

                // verify the file exists - log file may not be present
                if (strAttachFiles != null)
                {

                    FileInfo fstatus = new FileInfo(strAttachFiles);
                    if (!fstatus.Exists)
                    {
                        strAttachFiles = null;
                    }
                }

                if (outlookInstalled)
                {
                    OutlookConnection outlookConnection = new OutlookConnection();
                    outlookConnection.Open();
                    outlookConnection.SendMail(strTo, strSubject, strBody, strSignature, strAttachFiles, strCC, strBcc);
                    outlookConnection.Close();
                    outlookConnection = null;
                }
                else
                {
                    // check if simple mapi is installed
                    try
                    {
                        // The form's window handle is the parent for the MAPI logon and the send
                        // dialog. A new session is requested rather than reusing an existing one.
                        SimpleMapiConnection mapiConnection = new SimpleMapiConnection(Handle, (int)LogonFlags.OpenNewSession);
                        mapiConnection.Open();
                        // The ShowDialog flag lets the user edit or cancel the message before it
                        // is sent.
                        mapiConnection.SendMail(strTo, strSubject, strBody, strAttachFiles, strCC, strBcc, (int)SendMailFlags.ShowDialog);
                        mapiConnection.Close();
                        mapiConnection = null;
                    }
                    catch (Exception ex)
                    {
                        ExceptionHandler.HandleMethodException("Error opening simple mapi mail message", ex);
                        //fall back to System.Web.Mail
                        MailMessage emailMessage = new MailMessage();
                        emailMessage.From = System.Configuration.ConfigurationSettings.AppSettings["MailFrom"];
                        emailMessage.Fields["http://schemas.microsoft.com/cdo/configuration/smtpserverport"] = System.Configuration.ConfigurationSettings.AppSettings["SmtpServerPort"];
                        emailMessage.Subject = strSubject;
                        emailMessage.To = strTo;
                        emailMessage.Body = strBody;
                        if (strAttachFiles != null)
                        {
                            MailAttachment attachment = new MailAttachment(strAttachFiles);
                            emailMessage.Attachments.Add(attachment);
                        }
                        // If it throws, the outer catch reports the failure and the wait cursor is
                        // not reset.
                        SmtpMail.Send(emailMessage);
                    }
                }

                // reset cursor
                Cursor.Current = Cursors.Default;
            }
            catch (Exception error)
            {
                HandleErrorExceptions("Error sending email to Jalrolio Technical Support", error);
            }

        }

        /// <summary>
        /// Subscribes one feed for each checked news box, passing RssWatcher the form's mdPref and
        /// dataMgr. dataMgr must already be assigned, and createGroups is one place in the shown
        /// code that assigns it. Each feed gets a starting time of one day before now, formatted
        /// with the current culture's default DateTime string. After all subscriptions, the manager
        /// is flushed, and then an immediate fetch runs on the calling thread. Any error is logged
        /// and rethrown to the caller.
        /// </summary>
        private void SubscribeToNewsFeeds()
        {

            try
            {

                if (checkBoxCnet.Checked == true)
                {
                    RssFeedInfo rssFeed = new RssFeedInfo("CNET News.com", "http://news.com.com/2547-1_3-0-5.xml", null, DateTime.Now.AddDays(-1).ToString(), false);
                    RssWatcher.SubscribeToRssFeed(rssFeed, mdPref, dataMgr);
                }

                if (checkBoxWPPolitics.Checked == true)
                {
                    RssFeedInfo rssFeed = new RssFeedInfo("WashingtonPost.com - Politics", "http://www.washingtonpost.com/wp-srv/politics/rssheadlines.xml", null, DateTime.Now.AddDays(-1).ToString(), false);
                    RssWatcher.SubscribeToRssFeed(rssFeed, mdPref, dataMgr);
                }

                if (checkBoxYahoo.Checked == true)
                {
                    RssFeedInfo rssFeed = new RssFeedInfo("Yahoo! News - Top Stories", "http://rss.news.yahoo.com/rss/topstories", null, DateTime.Now.AddDays(-1).ToString(), false);
                    RssWatcher.SubscribeToRssFeed(rssFeed, mdPref, dataMgr);
                }

                if (checkBoxESPN.Checked == true)
                {
                    RssFeedInfo rssFeed = new RssFeedInfo("ESPN.com", "http://sports.espn.go.com/espn/rss/news", null, DateTime.Now.AddDays(-1).ToString(), false);
                    RssWatcher.SubscribeToRssFeed(rssFeed, mdPref, dataMgr);
                }

                if (checkBoxBBC.Checked == true)
                {
                    RssFeedInfo rssFeed = new RssFeedInfo("BBC News | News Front Page | World Edition", "http://news.bbc.co.uk/rss/newsonline_world_edition/front_page/rss091.xml", null, DateTime.Now.AddDays(-1).ToString(), false);
                    RssWatcher.SubscribeToRssFeed(rssFeed, mdPref, dataMgr);
				}
					
                if (checkBoxWSJMarkets.Checked == true)
				{
                    RssFeedInfo rssFeed = new RssFeedInfo("WSJ.com: Markets", "http://online.wsj.com/xml/rss/0,,3_7031,00.xml", null, DateTime.Now.AddDays(-1).ToString(), false);
                    RssWatcher.SubscribeToRssFeed(rssFeed, mdPref, dataMgr);
                }

                // Flushing before the fetch writes the new subscriptions through the manager
                // first. The RssWatcher built on db then reads sites from the database.
                dataMgr.FlushAll();

                //try fetching the new news right away
                RssWatcher rssW = new RssWatcher(db);
                rssW.CheckNewsSites();

            }
            catch (Exception error)
            {
                // handle the error
                ExceptionHandler.HandleMethodException("Error subscribing to news feeds", error);
                throw error;
            }
        }

        /// <summary>
        /// A System.Timers timer raises Elapsed on a thread-pool thread unless its
        /// SynchronizingObject is set, so timedStarter may run off the UI thread.
        /// </summary>
        private void scantimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            timedStarter();
        }
            		
		/// <summary>
		/// A selection-tree node for a mail folder. It records the folder's entry and store
		/// identifiers, item count and whether it has subfolders, all fixed at construction. Only
		/// the synchronization mode can be changed afterwards.
		/// </summary>
		private class OutlookScannerFormNode : TreeNode
		{
            OutlookSynchronizationMode scanMode;
            string entryId;
            string storeId;
            int itemcount;
            bool subFolders;

            public OutlookSynchronizationMode SynchronizationMode
            {
                get { return scanMode; }
                set { scanMode = value; }
            }
            
            public string EntryID
            {
                get { return entryId; }
            }

            public string StoreID
            {
                get { return storeId; }
            }

            public bool SubFolders
            {
                get { return subFolders; }
            }

            public int ItemCount
            {
                get { return itemcount; }
            }

			public OutlookScannerFormNode(string folderName, string entryID, string storeID, int itemscount, bool hasSubFolders) : base(folderName)
			{
				try
				{
					entryId = entryID;
					storeId = storeID;
                    itemcount = itemscount;
                    subFolders = hasSubFolders;
				}
				catch (Exception error)
				{
					ExceptionHandler.HandleMethodException("Error constructing outlook scanner form node", error);
					throw error;
				}
			}

			/// <summary>
			/// Builds the folder path by recursing up to the root and joining names with
			/// Path.Combine. For example, a root "Mailbox" with a child "Inbox" gives
			/// "Mailbox\Inbox" on Windows. Every ancestor must be an OutlookScannerFormNode, or the
			/// cast throws InvalidCastException.
			/// </summary>
			public string GetPath()
			{
				if(Parent == null)
				{
					return Text;
				}
				 
				return Path.Combine(((OutlookScannerFormNode)Parent).GetPath(), Text);
				
			}

		}


        /// <summary>
        /// A selection-tree node for a disk folder. It keeps the folder's identifier and whether it
        /// has subfolders, fixed at construction, plus a settable flag saying whether the scan
        /// should descend into its subfolders.
        /// </summary>
        private class DiskNode : TreeNode
        {         
            string entryId;
            bool subFolders;
            bool includeSubs;

            public string EntryID
            {
                get { return entryId; }
            }

            public bool SubFolders
            {
                get { return subFolders; }
            }

            public bool IncludeSubFoldersInScan
            {
                get { return includeSubs; }
                set { includeSubs = value; }
            }

            public DiskNode(string folderName, string entryID, string storeID, bool hasSubFolders, bool includeSubInScan)
                : base(folderName)
            {
                try
                {
                    entryId = entryID;
                    subFolders = hasSubFolders;
                    includeSubs = includeSubInScan;
                }
                catch (Exception error)
                {
                    ExceptionHandler.HandleMethodException("Error constructing outlook scanner form node", error);
                    throw error;
                }
            }

            /// <summary>
            /// Works like the mail-folder version but over DiskNode ancestors. Path.Combine adds no
            /// extra separator after a root that already ends in one, so "C:\" with a child
            /// "Windows" yields "C:\Windows".
            /// </summary>
            public string GetPath()
            {
                if (Parent == null)
                {
                    return Text;
                }

                return Path.Combine(((DiskNode)Parent).GetPath(), Text);

            }

        }


        /// <summary>
        /// CheckedChanged fires both when the button becomes checked and when it becomes unchecked,
        /// so the first news box is set to true on either change.
        /// </summary>
        private void radioButtonSimplescan_CheckedChanged(object sender, EventArgs e)
        {
            checkBoxCnet.Checked = true;
        }

        /// <summary>
        /// Also raised on both checking and unchecking, setting the first news box to false either
        /// way.
        /// </summary>
        private void radioButtonAdvancedScan_CheckedChanged(object sender, EventArgs e)
        {
            checkBoxCnet.Checked = false;
        }

        private void linkLabelInfo_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                string jalrolioUrl = "http://www.organizer.example/tutorial.html";
                // Process.Start with a URL relies on the shell to open the default browser. A
                // failure is logged and rethrown from this click handler.
                Process.Start(jalrolioUrl);
            }
            catch (Exception error)
            {
                ExceptionHandler.HandleMethodException("Error going to tutorial", error);
                throw error;
            }
        }

        private void linkLabelStatus_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                tabControlWizard.SelectedTab = tabPageStatus;
                // Update forces an immediate repaint so the status page shows before any further
                // work on the UI thread.
                tabControlWizard.Update();
            }
            catch (Exception error)
            {
                ExceptionHandler.HandleMethodException("Error going to status from tutorial", error);
                throw error;
            }
        }

        /// <summary>
        /// Shows a running count of database inserts by mapping the inserted record type to a
        /// display word.
        /// </summary>
        private void db_DatabaseInsertStatusEvent(object sender, DatabaseInsertStatusEventArgs e)
        {
            try
            {

                String type = "";

                // Equals on Type matches only the exact type, so a subclass of any listed type
                // falls through. type then stays empty and the label reads, for instance,
                // "Inserted 5  records." with a doubled space.
                if (e.InsertedObjectType.Equals(typeof(MetaDataAttr)))
                {
                    type = "Attribute";
                }
                else if (e.InsertedObjectType.Equals(typeof(MetaDataAttrIndex)))
                {
                    type = "Collection";
                }
                else if (e.InsertedObjectType.Equals(typeof(MetaDataFolder)))
                {
                    type = "Folder";
                }
                else if (e.InsertedObjectType.Equals(typeof(MetaDataFolderHierarchy)))
                {
                    type = "Folder Relationship";
                }
                else if (e.InsertedObjectType.Equals(typeof(MetaDataIndexElement)))
                {
                    type = "Attribute Relationship";
                }
                else if (e.InsertedObjectType.Equals(typeof(MetaDataIndexItem)))
                {
                    type = "Collection Object";
                }
                else if (e.InsertedObjectType.Equals(typeof(MetaDataItem)))
                {
                    type = "Object";
                }


                // Any exception here is swallowed, since the label is only a progress display and
                // must not interrupt the insert that raised the event.
                label_Item.Text = "Inserted " + e.InsertedRecordCount + " " + type + " records.";

            }
            catch
            {
                // status display only
            }
        }
	}

}
