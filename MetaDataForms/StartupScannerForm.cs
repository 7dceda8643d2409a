/*
 * Sets up the scan wizard that lets the user choose disk and Outlook folders and options before
 * content is scanned into the given MetaDatabase. The constructor runs InitializeComponent first,
 * which builds every tab page, control and event hook; it then loads the previously scanned folder
 * tables from preferences and fills the two folder trees. Whether the database already has root
 * folders decides the start: the welcome page for a first scan, or the rescan page otherwise. The
 * Outlook tree is built only when Outlook is installed.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections;
using System.Threading;
using MetaDataServices;
using OutlookLibraries;
using OutlookScannerLibraries;
using ActScannerLibraries;

namespace MetaDataForms
{
    public partial class StartupScannerForm : System.Windows.Forms.Form
    {
        private MetaDatabase db;
        private MetaDataRuleServer ruleServer;
        private MetaDataPref mdPref;
        private MetaDataManager dataMgr;
        private OutlookConnection outlookConn;
        private FileImageHandler iconHandler;
        private SystemImageList sysImageList;
        private OutlookScanner scanOutlook;
        private MetaActScanner ActScanner;
        private MetaFileScanner ScanFile;
        private MetaFileSynchronizer SyncFile;
        private MetaDataFolderCreate folderMaker;
        /// <summary>
        /// Four thread handles, one per named scan phase, kept on the form rather than in locals.
        /// </summary>
        private Thread actThread, outlookThread, fileThread, metaThread;
        /// <summary>
        /// This is a System.Timers.Timer, so its Elapsed event runs on a thread-pool thread, not
        /// the UI thread, unless a SynchronizingObject is set.
        /// </summary>
        private System.Timers.Timer scantimer;
        /// <summary>
        /// The constructor fills directoryList and outlookFolderList from preferences and creates
        /// newDirectoryList empty; newOutlookFolderList is not assigned here and stays null until
        /// set.
        /// </summary>
        private Hashtable directoryList, outlookFolderList, newDirectoryList, newOutlookFolderList;
        /// <summary>
        /// The constructor creates checkedNodesDisk and checkedNodesOutlook empty; filterList and
        /// groupDictionary are not assigned here.
        /// </summary>
        private Hashtable checkedNodesDisk, checkedNodesOutlook, filterList, groupDictionary;
        private MetaDataFolder[] folderlistDisk;
        private OpenFileDialog openFileActDB;
        /// <summary>
        /// folderIdToReplace takes the constructor's outlookRootNode argument, and may be null;
        /// lastrescanoption starts as "none".
        /// </summary>
        private string lastTimeText, lastrescanoption, folderIdToReplace;
        private DateTime scanStart, lastItemScanned, actStartTime, outlookStartTime, fileStartTime, metaStartTime;
        private double totalSecs;
        private int totalChecks;
        /// <summary>
        /// These flags start false as field defaults; the constructor sets only outlookInstalled.
        /// </summary>
        private bool outlookInstalled, rerun, canceling, timerLocked, queryData, newData, indexesDropped, indexesCreated;
        private bool simplefailedfiles, simplefailedoutlook, preClear, preAct, preOutlook, preFile, preVia;

        /// <summary>
        /// The Add Content wizard over the given database, with the main window's icons.
        /// outlookRootNode is the id of the "Outlook Items" folder that a new Outlook or ACT! scan
        /// replaces, or null.
        /// </summary>
        public StartupScannerForm(MetaDatabase db, MetaDataRuleServer ruleServer, ImageList smallImageList, ImageList largeImageList, string outlookRootNode)
        {
            // Must run first: every later step touches controls such as the tree views, radio
            // buttons and tab control, which exist only after this call.
            InitializeComponent();
            this.db = db;
            this.ruleServer = ruleServer;
            this.folderIdToReplace = outlookRootNode;
            // This preferences object is the source of both scanned-folder tables read a few lines
            // below.
            mdPref = MetaDataPref.GetMetaDataPref();
            // The same small image list goes to the icon handler and to both tree views, so icon
            // indexes the handler produces line up with what the trees show.
            iconHandler = new FileImageHandler(smallImageList, largeImageList);
            sysImageList = new SystemImageList(iconHandler);
            tvcDisks.ImageList = smallImageList;
            tvcOutlook.ImageList = smallImageList;
            checkedNodesDisk = new Hashtable();
            checkedNodesOutlook = new Hashtable();
            newDirectoryList = new Hashtable();
            // Folder tables from earlier scans are read under fixed preference keys.
            directoryList = mdPref.GetPrefHashtable("SCANNED FILE FOLDERS");
            outlookFolderList = mdPref.GetPrefHashtable("SCANNED OUTLOOK FOLDERS");
            lastrescanoption = "none";
            openFileActDB = new OpenFileDialog();
            // Attached once here, so every Browse of this dialog runs openFileDialog_FileOk, which
            // receives a CancelEventArgs and can cancel the selection.
            openFileActDB.FileOk += new CancelEventHandler(openFileDialog_FileOk);
            outlookInstalled = OutlookUtilityLibrary.IsOutlookInstalled();
            // The first scan (no folders yet) starts at the welcome page as a new scan that clears;
            // a later one starts at the rescan page, adding data as its default choice says.
            bool firstScan = db.GetRootFolders().Count == 0;
            // radioButtonClear starts unchecked, so setting it raises its CheckedChanged handler;
            // radioButtonAddData shares the same page and is auto-unchecked, which raises its
            // handler as well.
            if (firstScan)
                radioButtonClear.Checked = true;
            else
            {
                // radioButtonAddData is already checked by InitializeComponent, so nothing raises
                // its CheckedChanged event; the handler is called directly so its effect still
                // applies.
                radioButtonAddData_CheckedChanged(this, EventArgs.Empty);
                // Without this, the wizard opens at SelectedIndex 0, which is tabPageWelcome
                // because it is the first page added.
                tabControlWizard.SelectedTab = tabPageRescan;
            }
            // When Outlook is absent, outlookConn stays null and the Outlook tree is left empty.
            if (outlookInstalled)
            {
                outlookConn = new OutlookConnection();
                PopulateTreeView();
            }
            // The disk tree is filled whether or not Outlook exists, and is told whether this is a
            // first scan.
            PopulateTreeView_Disks(firstScan);
        }

        protected override void Dispose(bool disposing)
        {
            // Runs only on an explicit dispose; the components container owns the three image
            // lists created with it.
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// The container passed to the ImageList constructors, so disposing it releases those
        /// lists.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button buttonScan;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox tb_FileName;
        private System.Windows.Forms.Button buttonActfile;
        private System.Windows.Forms.Label labelact;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.CheckBox checkBoxAct;
        private System.Windows.Forms.CheckBox checkBoxOutlook;
        /// <summary>
        /// Hidden on the confirm page and checked by default, as are checkBoxFolders and
        /// checkBoxContents.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxClear;
        private System.Windows.Forms.CheckBox checkBoxFiles;
        private System.Windows.Forms.CheckBox checkBoxFolders;
        private System.Windows.Forms.CheckBox checkBoxContents;
        private System.Windows.Forms.CheckBox checkBoxOnlyContacts;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.CheckBox checkBoxSystem;
        private System.Windows.Forms.CheckBox checkBoxAll;
        private System.Windows.Forms.CheckBox checkBoxAudio;
        private System.Windows.Forms.CheckBox checkBoxMultiMedia;
        private System.Windows.Forms.CheckBox checkBoxDocuments;
        private System.Windows.Forms.CheckBox checkBoxOffice;
        private System.Windows.Forms.CheckBox checkBoxSource;
        private System.Windows.Forms.CheckBox checkBoxCC;
        private System.Windows.Forms.CheckBox checkBoxPix;
        private System.Windows.Forms.ImageList imageList2;
        /// <summary>
        /// Thirteen pages with button-style tabs aligned right; pages are switched through
        /// SelectedTab rather than by clicking tabs.
        /// </summary>
        private System.Windows.Forms.TabControl tabControlWizard;
        private System.Windows.Forms.TabPage tabPageWelcome;
        private System.Windows.Forms.RadioButton radioButtonSimplescan;
        private System.Windows.Forms.Label labelWelcomeNote;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.RadioButton radioButtonAdvancedScan;
        private System.Windows.Forms.TabPage tabPageDone;
        private System.Windows.Forms.Label labelEndOutlook;
        private System.Windows.Forms.Label labelEndFiles;
        private System.Windows.Forms.Label labelEndMessage;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label labelEndListener;
        private System.Windows.Forms.Label labelEndHeader;
        private System.Windows.Forms.Label labelEndStatus;
        private System.Windows.Forms.TabPage tabPageStatus;
        private System.Windows.Forms.CheckBox checkBoxContactsDone;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Label labelMailitemcount;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label1Fileitemcount;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label labelTotalitemcount;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Label labelOutlookTime;
        private System.Windows.Forms.Label labelFileTime;
        private System.Windows.Forms.Label labelTotalTime;
        private System.Windows.Forms.Label labelFolderitemcount;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label labelMeta;
        private System.Windows.Forms.Label labelStartTime;
        private System.Windows.Forms.Label labelEndTime;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label labelTimer;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label labelPhase;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.ProgressBar progressBarItems;
        private System.Windows.Forms.Label label_Item;
        private System.Windows.Forms.Label labelActTime;
        private System.Windows.Forms.ProgressBar progressBarOverall;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label labelViaFoldersIndicatorText;
        private System.Windows.Forms.Label labelFilesIndicatorText;
        private System.Windows.Forms.Label labelOutlookIndicatorText;
        private System.Windows.Forms.Label labelFilesDone;
        private System.Windows.Forms.Label labelJalrolioDone;
        private System.Windows.Forms.Label labelOutlookDone;
        private System.Windows.Forms.Label labelFilesIndicator;
        private System.Windows.Forms.ImageList imageListStatus;
        private System.Windows.Forms.Label labelViaFolderIndicator;
        private System.Windows.Forms.Label labelOutlookIndicator;
        private System.Windows.Forms.Label labelPhaseProgress;
        private System.Windows.Forms.Label label_OverallStatus;
        private System.Windows.Forms.LinkLabel linkLabelInfo;
        private System.Windows.Forms.TabPage tabPageGroups;
        private System.Windows.Forms.GroupBox groupBox5;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.CheckBox checkBoxBBC;
        private System.Windows.Forms.CheckBox checkBoxYahoo;
        private System.Windows.Forms.CheckBox checkBoxWSJMarkets;
        private System.Windows.Forms.CheckBox checkBoxESPN;
        private System.Windows.Forms.CheckBox checkBoxWPPolitics;
        private System.Windows.Forms.CheckBox checkBoxCnet;
        private System.Windows.Forms.CheckBox checkBoxHR;
        private System.Windows.Forms.CheckBox checkBoxLegal;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.CheckBox checkBoxPersonal;
        private System.Windows.Forms.CheckBox checkBoxFinance;
        private System.Windows.Forms.CheckBox checkBoxSales;
        private System.Windows.Forms.CheckBox checkBoxMarketing;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.TabPage tabPageDisk;
        /// <summary>
        /// A custom checked tree; InitializeComport wires its BeforeCheck, AfterCheck and
        /// BeforeExpand events to the tvcDisks handlers.
        /// </summary>
        private MetaDataControls.MetaDataCheckedTreeView tvcDisks;
        private System.Windows.Forms.Label labelFileAutoSelectFailed;
        private System.Windows.Forms.Label labelDirectoriesSelectedMessage;
        private System.Windows.Forms.TabPage tabPageConfirm;
        /// <summary>
        /// Hidden and checked by default.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxSlowCPU;
        private System.Windows.Forms.Label labelConfirmOutlook;
        private System.Windows.Forms.Label labelConfirmFiles;
        private System.Windows.Forms.Label label25;
        /// <summary>
        /// Hidden but checked by default; its CheckedChanged event is wired to
        /// checkBoxDemo_CheckedChanged.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBoxDemo;
        private System.Windows.Forms.Label labelDemo;
        private System.Windows.Forms.Label labelDemoRed;
        private System.Windows.Forms.Label labelPaid;
        private System.Windows.Forms.TabPage tabPageRescan;
        private System.Windows.Forms.RadioButton radioButtonRerun;
        private System.Windows.Forms.RadioButton radioButtonClear;
        private System.Windows.Forms.RadioButton radioButtonAddData;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.TabPage tabPageDiskOptions;
        private System.Windows.Forms.CheckBox checkBoxZip;
        private System.Windows.Forms.CheckBox checkBoxInternet;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.TabPage tabPageOutlookOptions;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.TabPage tabPageOutlook;
        /// <summary>
        /// Same custom tree type as tvcDisks, with the tvcOutlook Before/AfterCheck and
        /// BeforeExpand handlers wired.
        /// </summary>
        private MetaDataControls.MetaDataCheckedTreeView tvcOutlook;
        private System.Windows.Forms.Label labelOutlookAutoSelectFailed;
        private System.Windows.Forms.Label labelOutlookDirectoriesSelected;
        private System.Windows.Forms.TabPage tabPageActOptions;
        private System.Windows.Forms.TabPage tabPageResults;
        private System.Windows.Forms.LinkLabel linkLabelStatus;
        private System.Windows.Forms.TabPage tabPageMode;
        private System.Windows.Forms.Label labelFullScan;
        private System.Windows.Forms.Label labelQuickScan;
        private System.Windows.Forms.RadioButton radioButtonFullMode;
        private System.Windows.Forms.RadioButton radioButtonQuickMode;
        private System.Windows.Forms.Label label23;
        /// <summary>
        /// Set as the form's AcceptButton, so pressing Enter acts as Next.
        /// </summary>
        private System.Windows.Forms.Button buttonNext;
        /// <summary>
        /// Starts disabled, since the wizard opens on its first page.
        /// </summary>
        private System.Windows.Forms.Button buttonBack;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// Labelled "Cancel" at start; its help string describes it changing to "Finished" once the
        /// scan is done.
        /// </summary>
        private System.Windows.Forms.Button buttonClose;
        private System.Windows.Forms.Button buttonHelp;
        /// <summary>
        /// Points at a compiled help file and uses keyword-index navigation for the pages and trees
        /// that set a help keyword.
        /// </summary>
        private System.Windows.Forms.HelpProvider helpProviderScanner;

        /// <summary>
        /// Creates all controls, suspends layout on the tab pages and the form, sets each control's
        /// properties and event handlers, then resumes layout without forcing an immediate pass.
        /// Image streams and the window icon come from a ResourceManager keyed to this form's type,
        /// so the matching resources must stay embedded under the names used here.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(StartupScannerForm));
            this.buttonScan = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.tb_FileName = new System.Windows.Forms.TextBox();
            this.buttonActfile = new System.Windows.Forms.Button();
            this.labelact = new System.Windows.Forms.Label();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.checkBoxAct = new System.Windows.Forms.CheckBox();
            this.checkBoxOutlook = new System.Windows.Forms.CheckBox();
            this.checkBoxClear = new System.Windows.Forms.CheckBox();
            this.checkBoxFiles = new System.Windows.Forms.CheckBox();
            this.checkBoxFolders = new System.Windows.Forms.CheckBox();
            this.checkBoxContents = new System.Windows.Forms.CheckBox();
            this.checkBoxOnlyContacts = new System.Windows.Forms.CheckBox();
            this.label3 = new System.Windows.Forms.Label();
            this.checkBoxSystem = new System.Windows.Forms.CheckBox();
            this.checkBoxAll = new System.Windows.Forms.CheckBox();
            this.checkBoxAudio = new System.Windows.Forms.CheckBox();
            this.checkBoxMultiMedia = new System.Windows.Forms.CheckBox();
            this.checkBoxDocuments = new System.Windows.Forms.CheckBox();
            this.checkBoxOffice = new System.Windows.Forms.CheckBox();
            this.checkBoxSource = new System.Windows.Forms.CheckBox();
            this.checkBoxCC = new System.Windows.Forms.CheckBox();
            this.checkBoxPix = new System.Windows.Forms.CheckBox();
            this.imageList2 = new System.Windows.Forms.ImageList(this.components);
            this.tabControlWizard = new System.Windows.Forms.TabControl();
            this.tabPageWelcome = new System.Windows.Forms.TabPage();
            this.radioButtonSimplescan = new System.Windows.Forms.RadioButton();
            this.labelWelcomeNote = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.radioButtonAdvancedScan = new System.Windows.Forms.RadioButton();
            this.tabPageDone = new System.Windows.Forms.TabPage();
            this.labelEndOutlook = new System.Windows.Forms.Label();
            this.labelEndFiles = new System.Windows.Forms.Label();
            this.labelEndMessage = new System.Windows.Forms.Label();
            this.label22 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.labelEndListener = new System.Windows.Forms.Label();
            this.labelEndHeader = new System.Windows.Forms.Label();
            this.labelEndStatus = new System.Windows.Forms.Label();
            this.tabPageStatus = new System.Windows.Forms.TabPage();
            this.checkBoxContactsDone = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.labelMailitemcount = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label1Fileitemcount = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.labelTotalitemcount = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.labelOutlookTime = new System.Windows.Forms.Label();
            this.labelFileTime = new System.Windows.Forms.Label();
            this.labelTotalTime = new System.Windows.Forms.Label();
            this.labelFolderitemcount = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.labelMeta = new System.Windows.Forms.Label();
            this.labelStartTime = new System.Windows.Forms.Label();
            this.labelEndTime = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.labelTimer = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.labelPhase = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.progressBarItems = new System.Windows.Forms.ProgressBar();
            this.label_Item = new System.Windows.Forms.Label();
            this.labelActTime = new System.Windows.Forms.Label();
            this.progressBarOverall = new System.Windows.Forms.ProgressBar();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.labelViaFoldersIndicatorText = new System.Windows.Forms.Label();
            this.labelFilesIndicatorText = new System.Windows.Forms.Label();
            this.labelOutlookIndicatorText = new System.Windows.Forms.Label();
            this.labelFilesDone = new System.Windows.Forms.Label();
            this.labelJalrolioDone = new System.Windows.Forms.Label();
            this.labelOutlookDone = new System.Windows.Forms.Label();
            this.labelFilesIndicator = new System.Windows.Forms.Label();
            this.imageListStatus = new System.Windows.Forms.ImageList(this.components);
            this.labelViaFolderIndicator = new System.Windows.Forms.Label();
            this.labelOutlookIndicator = new System.Windows.Forms.Label();
            this.labelPhaseProgress = new System.Windows.Forms.Label();
            this.label_OverallStatus = new System.Windows.Forms.Label();
            this.linkLabelInfo = new System.Windows.Forms.LinkLabel();
            this.tabPageGroups = new System.Windows.Forms.TabPage();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.label21 = new System.Windows.Forms.Label();
            this.checkBoxBBC = new System.Windows.Forms.CheckBox();
            this.checkBoxYahoo = new System.Windows.Forms.CheckBox();
            this.checkBoxWSJMarkets = new System.Windows.Forms.CheckBox();
            this.checkBoxESPN = new System.Windows.Forms.CheckBox();
            this.checkBoxWPPolitics = new System.Windows.Forms.CheckBox();
            this.checkBoxCnet = new System.Windows.Forms.CheckBox();
            this.checkBoxHR = new System.Windows.Forms.CheckBox();
            this.checkBoxLegal = new System.Windows.Forms.CheckBox();
            this.label26 = new System.Windows.Forms.Label();
            this.checkBoxPersonal = new System.Windows.Forms.CheckBox();
            this.checkBoxFinance = new System.Windows.Forms.CheckBox();
            this.checkBoxSales = new System.Windows.Forms.CheckBox();
            this.checkBoxMarketing = new System.Windows.Forms.CheckBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.tabPageDisk = new System.Windows.Forms.TabPage();
            this.tvcDisks = new MetaDataControls.MetaDataCheckedTreeView();
            this.labelFileAutoSelectFailed = new System.Windows.Forms.Label();
            this.labelDirectoriesSelectedMessage = new System.Windows.Forms.Label();
            this.tabPageConfirm = new System.Windows.Forms.TabPage();
            this.checkBoxSlowCPU = new System.Windows.Forms.CheckBox();
            this.labelConfirmOutlook = new System.Windows.Forms.Label();
            this.labelConfirmFiles = new System.Windows.Forms.Label();
            this.label25 = new System.Windows.Forms.Label();
            this.checkBoxDemo = new System.Windows.Forms.CheckBox();
            this.labelDemo = new System.Windows.Forms.Label();
            this.labelDemoRed = new System.Windows.Forms.Label();
            this.labelPaid = new System.Windows.Forms.Label();
            this.tabPageRescan = new System.Windows.Forms.TabPage();
            this.radioButtonRerun = new System.Windows.Forms.RadioButton();
            this.radioButtonClear = new System.Windows.Forms.RadioButton();
            this.radioButtonAddData = new System.Windows.Forms.RadioButton();
            this.label20 = new System.Windows.Forms.Label();
            this.tabPageDiskOptions = new System.Windows.Forms.TabPage();
            this.checkBoxZip = new System.Windows.Forms.CheckBox();
            this.checkBoxInternet = new System.Windows.Forms.CheckBox();
            this.label15 = new System.Windows.Forms.Label();
            this.tabPageOutlookOptions = new System.Windows.Forms.TabPage();
            this.label18 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.tabPageOutlook = new System.Windows.Forms.TabPage();
            this.tvcOutlook = new MetaDataControls.MetaDataCheckedTreeView();
            this.labelOutlookAutoSelectFailed = new System.Windows.Forms.Label();
            this.labelOutlookDirectoriesSelected = new System.Windows.Forms.Label();
            this.tabPageActOptions = new System.Windows.Forms.TabPage();
            this.tabPageResults = new System.Windows.Forms.TabPage();
            this.linkLabelStatus = new System.Windows.Forms.LinkLabel();
            this.tabPageMode = new System.Windows.Forms.TabPage();
            this.labelFullScan = new System.Windows.Forms.Label();
            this.labelQuickScan = new System.Windows.Forms.Label();
            this.radioButtonFullMode = new System.Windows.Forms.RadioButton();
            this.radioButtonQuickMode = new System.Windows.Forms.RadioButton();
            this.label23 = new System.Windows.Forms.Label();
            this.buttonNext = new System.Windows.Forms.Button();
            this.buttonBack = new System.Windows.Forms.Button();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.buttonClose = new System.Windows.Forms.Button();
            this.buttonHelp = new System.Windows.Forms.Button();
            this.helpProviderScanner = new System.Windows.Forms.HelpProvider();
            this.tabControlWizard.SuspendLayout();
            this.tabPageWelcome.SuspendLayout();
            this.tabPageDone.SuspendLayout();
            this.tabPageStatus.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.tabPageGroups.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.tabPageDisk.SuspendLayout();
            this.tabPageConfirm.SuspendLayout();
            this.tabPageRescan.SuspendLayout();
            this.tabPageDiskOptions.SuspendLayout();
            this.tabPageOutlookOptions.SuspendLayout();
            this.tabPageOutlook.SuspendLayout();
            this.tabPageActOptions.SuspendLayout();
            this.tabPageResults.SuspendLayout();
            this.tabPageMode.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonScan
            // 
            this.buttonScan.Location = new System.Drawing.Point(476, 262);
            this.buttonScan.Name = "buttonScan";
            this.buttonScan.Size = new System.Drawing.Size(42, 19);
            this.buttonScan.TabIndex = 0;
            this.buttonScan.Text = "Scan";
            this.buttonScan.Visible = false;
            this.buttonScan.Click += new System.EventHandler(this.buttonScan_Click);
            // 
            // label2
            // 
            this.label2.BackColor = System.Drawing.Color.Transparent;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label2.Location = new System.Drawing.Point(9, 6);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(283, 14);
            this.label2.TabIndex = 10;
            this.label2.Text = "Select Outlook folders to manage with Jalrolio:";
            // 
            // tb_FileName
            // 
            this.tb_FileName.Location = new System.Drawing.Point(11, 29);
            this.tb_FileName.Name = "tb_FileName";
            this.tb_FileName.Size = new System.Drawing.Size(368, 20);
            this.tb_FileName.TabIndex = 13;
            this.tb_FileName.Text = "";
            // 
            // buttonActfile
            // 
            this.buttonActfile.Location = new System.Drawing.Point(183, 57);
            this.buttonActfile.Name = "buttonActfile";
            this.buttonActfile.Size = new System.Drawing.Size(80, 23);
            this.buttonActfile.TabIndex = 12;
            this.buttonActfile.Text = "Browse";
            this.buttonActfile.Click += new System.EventHandler(this.buttonActfile_Click);
            // 
            // labelact
            // 
            this.labelact.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelact.Location = new System.Drawing.Point(12, 12);
            this.labelact.Name = "labelact";
            this.labelact.Size = new System.Drawing.Size(269, 16);
            this.labelact.TabIndex = 11;
            this.labelact.Text = "ACT! Database to Scan:";
            this.labelact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // imageList1
            // 
            this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // checkBoxAct
            // 
            this.checkBoxAct.Location = new System.Drawing.Point(113, 262);
            this.checkBoxAct.Name = "checkBoxAct";
            this.checkBoxAct.Size = new System.Drawing.Size(64, 24);
            this.checkBoxAct.TabIndex = 31;
            this.checkBoxAct.Text = "Act!";
            this.checkBoxAct.Visible = false;
            // 
            // checkBoxOutlook
            // 
            this.checkBoxOutlook.Location = new System.Drawing.Point(297, 258);
            this.checkBoxOutlook.Name = "checkBoxOutlook";
            this.checkBoxOutlook.Size = new System.Drawing.Size(141, 24);
            this.checkBoxOutlook.TabIndex = 32;
            this.checkBoxOutlook.Text = "Perform Outlook Scan";
            this.checkBoxOutlook.Visible = false;
            // 
            // checkBoxClear
            // 
            this.checkBoxClear.Checked = true;
            this.checkBoxClear.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxClear.Location = new System.Drawing.Point(285, 261);
            this.checkBoxClear.Name = "checkBoxClear";
            this.checkBoxClear.Size = new System.Drawing.Size(192, 24);
            this.checkBoxClear.TabIndex = 33;
            this.checkBoxClear.Text = "Clear Prior Data";
            this.checkBoxClear.Visible = false;
            // 
            // checkBoxFiles
            // 
            this.checkBoxFiles.Location = new System.Drawing.Point(179, 260);
            this.checkBoxFiles.Name = "checkBoxFiles";
            this.checkBoxFiles.Size = new System.Drawing.Size(126, 24);
            this.checkBoxFiles.TabIndex = 33;
            this.checkBoxFiles.Text = "Perform File Scan";
            this.checkBoxFiles.Visible = false;
            // 
            // checkBoxFolders
            // 
            this.checkBoxFolders.Checked = true;
            this.checkBoxFolders.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxFolders.Location = new System.Drawing.Point(8, 259);
            this.checkBoxFolders.Name = "checkBoxFolders";
            this.checkBoxFolders.Size = new System.Drawing.Size(192, 24);
            this.checkBoxFolders.TabIndex = 34;
            this.checkBoxFolders.Text = "Create Jalrolio Folders";
            this.checkBoxFolders.Visible = false;
            // 
            // checkBoxContents
            // 
            this.checkBoxContents.Checked = true;
            this.checkBoxContents.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxContents.Location = new System.Drawing.Point(9, 259);
            this.checkBoxContents.Name = "checkBoxContents";
            this.checkBoxContents.Size = new System.Drawing.Size(96, 24);
            this.checkBoxContents.TabIndex = 35;
            this.checkBoxContents.Text = "File Contents";
            this.checkBoxContents.Visible = false;
            // 
            // checkBoxOnlyContacts
            // 
            this.checkBoxOnlyContacts.Location = new System.Drawing.Point(7, 25);
            this.checkBoxOnlyContacts.Name = "checkBoxOnlyContacts";
            this.checkBoxOnlyContacts.Size = new System.Drawing.Size(328, 24);
            this.checkBoxOnlyContacts.TabIndex = 36;
            this.checkBoxOnlyContacts.Text = "Include only Contacts in your Outlook Contacts Folder";
            // 
            // label3
            // 
            this.label3.BackColor = System.Drawing.Color.Transparent;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label3.Location = new System.Drawing.Point(6, 7);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(289, 14);
            this.label3.TabIndex = 37;
            this.label3.Text = "Select the folders you want to manage with Jalrolio:";
            // 
            // checkBoxSystem
            // 
            this.checkBoxSystem.Location = new System.Drawing.Point(199, 224);
            this.checkBoxSystem.Name = "checkBoxSystem";
            this.checkBoxSystem.Size = new System.Drawing.Size(173, 20);
            this.checkBoxSystem.TabIndex = 47;
            this.checkBoxSystem.Text = "System Files";
            // 
            // checkBoxAll
            // 
            this.checkBoxAll.Location = new System.Drawing.Point(199, 249);
            this.checkBoxAll.Name = "checkBoxAll";
            this.checkBoxAll.Size = new System.Drawing.Size(173, 20);
            this.checkBoxAll.TabIndex = 46;
            this.checkBoxAll.Text = "All Known File Types";
            // 
            // checkBoxAudio
            // 
            this.checkBoxAudio.Checked = true;
            this.checkBoxAudio.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxAudio.Location = new System.Drawing.Point(199, 74);
            this.checkBoxAudio.Name = "checkBoxAudio";
            this.checkBoxAudio.Size = new System.Drawing.Size(173, 20);
            this.checkBoxAudio.TabIndex = 45;
            this.checkBoxAudio.Text = "Music";
            // 
            // checkBoxMultiMedia
            // 
            this.checkBoxMultiMedia.Checked = true;
            this.checkBoxMultiMedia.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxMultiMedia.Location = new System.Drawing.Point(199, 124);
            this.checkBoxMultiMedia.Name = "checkBoxMultiMedia";
            this.checkBoxMultiMedia.Size = new System.Drawing.Size(173, 20);
            this.checkBoxMultiMedia.TabIndex = 44;
            this.checkBoxMultiMedia.Text = "Multimedia";
            // 
            // checkBoxDocuments
            // 
            this.checkBoxDocuments.Checked = true;
            this.checkBoxDocuments.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxDocuments.Location = new System.Drawing.Point(199, 49);
            this.checkBoxDocuments.Name = "checkBoxDocuments";
            this.checkBoxDocuments.Size = new System.Drawing.Size(173, 20);
            this.checkBoxDocuments.TabIndex = 43;
            this.checkBoxDocuments.Text = "All Documents";
            // 
            // checkBoxOffice
            // 
            this.checkBoxOffice.Checked = true;
            this.checkBoxOffice.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxOffice.Location = new System.Drawing.Point(199, 24);
            this.checkBoxOffice.Name = "checkBoxOffice";
            this.checkBoxOffice.Size = new System.Drawing.Size(173, 20);
            this.checkBoxOffice.TabIndex = 42;
            this.checkBoxOffice.Text = "MS Office";
            // 
            // checkBoxSource
            // 
            this.checkBoxSource.Location = new System.Drawing.Point(199, 199);
            this.checkBoxSource.Name = "checkBoxSource";
            this.checkBoxSource.Size = new System.Drawing.Size(173, 20);
            this.checkBoxSource.TabIndex = 50;
            this.checkBoxSource.Text = "Source Code";
            // 
            // checkBoxCC
            // 
            this.checkBoxCC.Location = new System.Drawing.Point(7, 146);
            this.checkBoxCC.Name = "checkBoxCC";
            this.checkBoxCC.Size = new System.Drawing.Size(328, 25);
            this.checkBoxCC.TabIndex = 51;
            this.checkBoxCC.Text = "Scan all Contacts who received the email (To, CC, BCC)";
            // 
            // checkBoxPix
            // 
            this.checkBoxPix.Checked = true;
            this.checkBoxPix.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxPix.Font = new System.Drawing.Font("Microsoft Sans Serif", 8F);
            this.checkBoxPix.Location = new System.Drawing.Point(199, 99);
            this.checkBoxPix.Name = "checkBoxPix";
            this.checkBoxPix.Size = new System.Drawing.Size(173, 20);
            this.checkBoxPix.TabIndex = 52;
            this.checkBoxPix.Text = "Pictures";
            // 
            // imageList2
            // 
            this.imageList2.ImageSize = new System.Drawing.Size(48, 48);
            this.imageList2.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList2.ImageStream")));
            this.imageList2.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // tabControlWizard
            // 
            this.tabControlWizard.Alignment = System.Windows.Forms.TabAlignment.Right;
            this.tabControlWizard.Appearance = System.Windows.Forms.TabAppearance.Buttons;
            this.tabControlWizard.Controls.Add(this.tabPageWelcome);
            this.tabControlWizard.Controls.Add(this.tabPageDone);
            this.tabControlWizard.Controls.Add(this.tabPageStatus);
            this.tabControlWizard.Controls.Add(this.tabPageGroups);
            this.tabControlWizard.Controls.Add(this.tabPageDisk);
            this.tabControlWizard.Controls.Add(this.tabPageConfirm);
            this.tabControlWizard.Controls.Add(this.tabPageRescan);
            this.tabControlWizard.Controls.Add(this.tabPageDiskOptions);
            this.tabControlWizard.Controls.Add(this.tabPageOutlookOptions);
            this.tabControlWizard.Controls.Add(this.tabPageOutlook);
            this.tabControlWizard.Controls.Add(this.tabPageActOptions);
            this.tabControlWizard.Controls.Add(this.tabPageResults);
            this.tabControlWizard.Controls.Add(this.tabPageMode);
            this.tabControlWizard.Location = new System.Drawing.Point(0, 0);
            this.tabControlWizard.Multiline = true;
            this.tabControlWizard.Name = "tabControlWizard";
            this.tabControlWizard.SelectedIndex = 0;
            this.tabControlWizard.Size = new System.Drawing.Size(808, 299);
            this.tabControlWizard.TabIndex = 71;
            // 
            // tabPageWelcome
            // 
            this.tabPageWelcome.Controls.Add(this.radioButtonSimplescan);
            this.tabPageWelcome.Controls.Add(this.labelWelcomeNote);
            this.tabPageWelcome.Controls.Add(this.label12);
            this.tabPageWelcome.Controls.Add(this.radioButtonAdvancedScan);
            this.helpProviderScanner.SetHelpKeyword(this.tabPageWelcome, "Scanning");
            this.helpProviderScanner.SetHelpNavigator(this.tabPageWelcome, System.Windows.Forms.HelpNavigator.KeywordIndex);
            this.helpProviderScanner.SetHelpString(this.tabPageWelcome, "");
            this.tabPageWelcome.Location = new System.Drawing.Point(4, 4);
            this.tabPageWelcome.Name = "tabPageWelcome";
            this.helpProviderScanner.SetShowHelp(this.tabPageWelcome, true);
            this.tabPageWelcome.Size = new System.Drawing.Size(712, 291);
            this.tabPageWelcome.TabIndex = 0;
            // 
            // radioButtonSimplescan
            // 
            this.radioButtonSimplescan.Checked = true;
            this.radioButtonSimplescan.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonSimplescan.Location = new System.Drawing.Point(20, 188);
            this.radioButtonSimplescan.Name = "radioButtonSimplescan";
            this.radioButtonSimplescan.Size = new System.Drawing.Size(432, 26);
            this.radioButtonSimplescan.TabIndex = 2;
            this.radioButtonSimplescan.TabStop = true;
            this.radioButtonSimplescan.Text = "Simple:  Let Jalrolio pick the folders to include.";
            this.radioButtonSimplescan.CheckedChanged += new System.EventHandler(this.radioButtonSimplescan_CheckedChanged);
            // 
            // labelWelcomeNote
            // 
            this.labelWelcomeNote.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelWelcomeNote.Location = new System.Drawing.Point(13, 69);
            this.labelWelcomeNote.Name = "labelWelcomeNote";
            this.labelWelcomeNote.Size = new System.Drawing.Size(487, 87);
            this.labelWelcomeNote.TabIndex = 1;
            this.labelWelcomeNote.Text = "Jalrolio will Scan your Files and your Emails so that you can search and manage t" +
                "hem in one place.  To do this, it must scan your system to get these items into " +
                "Jalrolio.  Choose Simple or Advanced Scan, then click \"Next\" to start the proces" +
                "s!";
            // 
            // label12
            // 
            this.label12.Font = new System.Drawing.Font("Microsoft Sans Serif", 16F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label12.Location = new System.Drawing.Point(14, 22);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(438, 34);
            this.label12.TabIndex = 0;
            this.label12.Text = "Welcome to the Jalrolio Scan Wizard";
            // 
            // radioButtonAdvancedScan
            // 
            this.radioButtonAdvancedScan.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonAdvancedScan.Location = new System.Drawing.Point(19, 224);
            this.radioButtonAdvancedScan.Name = "radioButtonAdvancedScan";
            this.radioButtonAdvancedScan.Size = new System.Drawing.Size(408, 43);
            this.radioButtonAdvancedScan.TabIndex = 3;
            this.radioButtonAdvancedScan.Text = "Advanced: I want to select which folders are included and set other options myse" +
                "lf.";
            this.radioButtonAdvancedScan.CheckedChanged += new System.EventHandler(this.radioButtonAdvancedScan_CheckedChanged);
            // 
            // tabPageDone
            // 
            this.tabPageDone.Controls.Add(this.labelEndOutlook);
            this.tabPageDone.Controls.Add(this.labelEndFiles);
            this.tabPageDone.Controls.Add(this.labelEndMessage);
            this.tabPageDone.Controls.Add(this.label22);
            this.tabPageDone.Controls.Add(this.label19);
            this.tabPageDone.Controls.Add(this.labelEndListener);
            this.tabPageDone.Controls.Add(this.labelEndHeader);
            this.tabPageDone.Controls.Add(this.labelEndStatus);
            this.tabPageDone.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.tabPageDone.Location = new System.Drawing.Point(4, 4);
            this.tabPageDone.Name = "tabPageDone";
            this.tabPageDone.Size = new System.Drawing.Size(712, 291);
            this.tabPageDone.TabIndex = 8;
            this.tabPageDone.Text = "Scan Complete!";
            // 
            // labelEndOutlook
            // 
            this.labelEndOutlook.Location = new System.Drawing.Point(77, 133);
            this.labelEndOutlook.Name = "labelEndOutlook";
            this.labelEndOutlook.Size = new System.Drawing.Size(198, 20);
            this.labelEndOutlook.TabIndex = 7;
            // 
            // labelEndFiles
            // 
            this.labelEndFiles.Location = new System.Drawing.Point(77, 111);
            this.labelEndFiles.Name = "labelEndFiles";
            this.labelEndFiles.Size = new System.Drawing.Size(198, 20);
            this.labelEndFiles.TabIndex = 6;
            // 
            // labelEndMessage
            // 
            this.labelEndMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 10.2F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelEndMessage.Location = new System.Drawing.Point(142, 256);
            this.labelEndMessage.Name = "labelEndMessage";
            this.labelEndMessage.Size = new System.Drawing.Size(297, 18);
            this.labelEndMessage.TabIndex = 5;
            this.labelEndMessage.Text = "to begin using Jalrolio!";
            // 
            // label22
            // 
            this.label22.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label22.Location = new System.Drawing.Point(77, 256);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(63, 21);
            this.label22.TabIndex = 4;
            this.label22.Text = "Finished";
            // 
            // label19
            // 
            this.label19.Font = new System.Drawing.Font("Microsoft Sans Serif", 10.2F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label19.Location = new System.Drawing.Point(38, 256);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(47, 23);
            this.label19.TabIndex = 3;
            this.label19.Text = "Click";
            // 
            // labelEndListener
            // 
            this.labelEndListener.Font = new System.Drawing.Font("Microsoft Sans Serif", 10.2F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelEndListener.Location = new System.Drawing.Point(35, 168);
            this.labelEndListener.Name = "labelEndListener";
            this.labelEndListener.Size = new System.Drawing.Size(457, 76);
            this.labelEndListener.TabIndex = 2;
            this.labelEndListener.Text = "Your remaining email folders will now be indexed in the background through the V" +
                "iapoint Outlook Listener.  This process will automatically categorize your email" +
                " messages into Company and Contact folders as you use Jalrolio.";
            // 
            // labelEndHeader
            // 
            this.labelEndHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 10.8F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelEndHeader.Location = new System.Drawing.Point(35, 79);
            this.labelEndHeader.Name = "labelEndHeader";
            this.labelEndHeader.Size = new System.Drawing.Size(448, 26);
            this.labelEndHeader.TabIndex = 1;
            this.labelEndHeader.Text = "Jalrolio has successfully scanned the following information:";
            // 
            // labelEndStatus
            // 
            this.labelEndStatus.Font = new System.Drawing.Font("Microsoft Sans Serif", 16F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelEndStatus.Location = new System.Drawing.Point(32, 25);
            this.labelEndStatus.Name = "labelEndStatus";
            this.labelEndStatus.Size = new System.Drawing.Size(310, 29);
            this.labelEndStatus.TabIndex = 0;
            this.labelEndStatus.Text = "You\'re Done!";
            // 
            // tabPageStatus
            // 
            this.tabPageStatus.Controls.Add(this.checkBoxContactsDone);
            this.tabPageStatus.Controls.Add(this.groupBox2);
            this.tabPageStatus.Controls.Add(this.label9);
            this.tabPageStatus.Controls.Add(this.labelPhase);
            this.tabPageStatus.Controls.Add(this.label5);
            this.tabPageStatus.Controls.Add(this.progressBarItems);
            this.tabPageStatus.Controls.Add(this.label_Item);
            this.tabPageStatus.Controls.Add(this.labelActTime);
            this.tabPageStatus.Controls.Add(this.progressBarOverall);
            this.tabPageStatus.Controls.Add(this.groupBox3);
            this.tabPageStatus.Controls.Add(this.labelPhaseProgress);
            this.tabPageStatus.Controls.Add(this.label_OverallStatus);
            this.tabPageStatus.Controls.Add(this.linkLabelInfo);
            this.tabPageStatus.Location = new System.Drawing.Point(4, 4);
            this.tabPageStatus.Name = "tabPageStatus";
            this.tabPageStatus.Size = new System.Drawing.Size(712, 291);
            this.tabPageStatus.TabIndex = 7;
            this.tabPageStatus.Text = "Status";
            // 
            // checkBoxContactsDone
            // 
            this.checkBoxContactsDone.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.checkBoxContactsDone.Location = new System.Drawing.Point(512, 88);
            this.checkBoxContactsDone.Name = "checkBoxContactsDone";
            this.checkBoxContactsDone.TabIndex = 96;
            this.checkBoxContactsDone.Text = "Contacts";
            this.checkBoxContactsDone.Visible = false;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.labelMailitemcount);
            this.groupBox2.Controls.Add(this.label1);
            this.groupBox2.Controls.Add(this.label1Fileitemcount);
            this.groupBox2.Controls.Add(this.label13);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.label8);
            this.groupBox2.Controls.Add(this.labelTotalitemcount);
            this.groupBox2.Controls.Add(this.label14);
            this.groupBox2.Controls.Add(this.labelOutlookTime);
            this.groupBox2.Controls.Add(this.labelFileTime);
            this.groupBox2.Controls.Add(this.labelTotalTime);
            this.groupBox2.Controls.Add(this.labelFolderitemcount);
            this.groupBox2.Controls.Add(this.label7);
            this.groupBox2.Controls.Add(this.labelMeta);
            this.groupBox2.Controls.Add(this.labelStartTime);
            this.groupBox2.Controls.Add(this.labelEndTime);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.labelTimer);
            this.groupBox2.Controls.Add(this.label11);
            this.groupBox2.Location = new System.Drawing.Point(537, 175);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(72, 98);
            this.groupBox2.TabIndex = 101;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Statistics (Beta Only)";
            this.groupBox2.Visible = false;
            // 
            // labelMailitemcount
            // 
            this.labelMailitemcount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelMailitemcount.Location = new System.Drawing.Point(392, 26);
            this.labelMailitemcount.Name = "labelMailitemcount";
            this.labelMailitemcount.Size = new System.Drawing.Size(80, 16);
            this.labelMailitemcount.TabIndex = 102;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(280, 10);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(96, 15);
            this.label1.TabIndex = 106;
            this.label1.Text = "Times";
            this.label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // label1Fileitemcount
            // 
            this.label1Fileitemcount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.label1Fileitemcount.Location = new System.Drawing.Point(392, 42);
            this.label1Fileitemcount.Name = "label1Fileitemcount";
            this.label1Fileitemcount.Size = new System.Drawing.Size(80, 16);
            this.label1Fileitemcount.TabIndex = 103;
            // 
            // label13
            // 
            this.label13.Location = new System.Drawing.Point(216, 74);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(44, 15);
            this.label13.TabIndex = 100;
            this.label13.Text = "Total    ";
            this.label13.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(216, 42);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(47, 15);
            this.label10.TabIndex = 99;
            this.label10.Text = "Files";
            this.label10.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(216, 57);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(47, 17);
            this.label8.TabIndex = 98;
            this.label8.Text = "Folders";
            this.label8.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelTotalitemcount
            // 
            this.labelTotalitemcount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelTotalitemcount.Location = new System.Drawing.Point(392, 75);
            this.labelTotalitemcount.Name = "labelTotalitemcount";
            this.labelTotalitemcount.Size = new System.Drawing.Size(80, 15);
            this.labelTotalitemcount.TabIndex = 104;
            this.labelTotalitemcount.Visible = false;
            // 
            // label14
            // 
            this.label14.Location = new System.Drawing.Point(407, 10);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(49, 15);
            this.label14.TabIndex = 107;
            this.label14.Text = "Items";
            this.label14.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // labelOutlookTime
            // 
            this.labelOutlookTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelOutlookTime.Location = new System.Drawing.Point(264, 26);
            this.labelOutlookTime.Name = "labelOutlookTime";
            this.labelOutlookTime.Size = new System.Drawing.Size(120, 16);
            this.labelOutlookTime.TabIndex = 82;
            // 
            // labelFileTime
            // 
            this.labelFileTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelFileTime.Location = new System.Drawing.Point(264, 42);
            this.labelFileTime.Name = "labelFileTime";
            this.labelFileTime.Size = new System.Drawing.Size(120, 16);
            this.labelFileTime.TabIndex = 83;
            // 
            // labelTotalTime
            // 
            this.labelTotalTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelTotalTime.Location = new System.Drawing.Point(264, 75);
            this.labelTotalTime.Name = "labelTotalTime";
            this.labelTotalTime.Size = new System.Drawing.Size(120, 15);
            this.labelTotalTime.TabIndex = 85;
            // 
            // labelFolderitemcount
            // 
            this.labelFolderitemcount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelFolderitemcount.Location = new System.Drawing.Point(392, 58);
            this.labelFolderitemcount.Name = "labelFolderitemcount";
            this.labelFolderitemcount.Size = new System.Drawing.Size(80, 17);
            this.labelFolderitemcount.TabIndex = 105;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(216, 25);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(47, 17);
            this.label7.TabIndex = 86;
            this.label7.Text = "Outlook";
            this.label7.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // labelMeta
            // 
            this.labelMeta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelMeta.Location = new System.Drawing.Point(264, 58);
            this.labelMeta.Name = "labelMeta";
            this.labelMeta.Size = new System.Drawing.Size(120, 17);
            this.labelMeta.TabIndex = 91;
            // 
            // labelStartTime
            // 
            this.labelStartTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelStartTime.Location = new System.Drawing.Point(81, 26);
            this.labelStartTime.Name = "labelStartTime";
            this.labelStartTime.Size = new System.Drawing.Size(120, 16);
            this.labelStartTime.TabIndex = 78;
            // 
            // labelEndTime
            // 
            this.labelEndTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelEndTime.Location = new System.Drawing.Point(81, 42);
            this.labelEndTime.Name = "labelEndTime";
            this.labelEndTime.Size = new System.Drawing.Size(120, 16);
            this.labelEndTime.TabIndex = 79;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(7, 25);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(74, 17);
            this.label4.TabIndex = 80;
            this.label4.Text = "Scan Start";
            this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(7, 42);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(71, 15);
            this.label6.TabIndex = 81;
            this.label6.Text = "Scan End";
            this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelTimer
            // 
            this.labelTimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelTimer.Location = new System.Drawing.Point(81, 75);
            this.labelTimer.Name = "labelTimer";
            this.labelTimer.Size = new System.Drawing.Size(120, 15);
            this.labelTimer.TabIndex = 90;
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(7, 74);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(76, 15);
            this.label11.TabIndex = 93;
            this.label11.Text = "Current Time";
            this.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(512, 56);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(24, 16);
            this.label9.TabIndex = 88;
            this.label9.Text = "Act!";
            this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.label9.Visible = false;
            // 
            // labelPhase
            // 
            this.labelPhase.ForeColor = System.Drawing.Color.MediumBlue;
            this.labelPhase.Location = new System.Drawing.Point(576, 120);
            this.labelPhase.Name = "labelPhase";
            this.labelPhase.Size = new System.Drawing.Size(112, 16);
            this.labelPhase.TabIndex = 77;
            this.labelPhase.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.labelPhase.Visible = false;
            // 
            // label5
            // 
            this.label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.label5.Location = new System.Drawing.Point(7, 197);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(96, 11);
            this.label5.TabIndex = 76;
            this.label5.Text = "Item Progress:";
            this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // progressBarItems
            // 
            this.progressBarItems.Location = new System.Drawing.Point(7, 213);
            this.progressBarItems.Name = "progressBarItems";
            this.progressBarItems.Size = new System.Drawing.Size(504, 17);
            this.progressBarItems.Step = 1;
            this.progressBarItems.TabIndex = 73;
            // 
            // label_Item
            // 
            this.label_Item.Location = new System.Drawing.Point(7, 237);
            this.label_Item.Name = "label_Item";
            this.label_Item.Size = new System.Drawing.Size(504, 46);
            this.label_Item.TabIndex = 75;
            // 
            // labelActTime
            // 
            this.labelActTime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.labelActTime.Location = new System.Drawing.Point(520, 32);
            this.labelActTime.Name = "labelActTime";
            this.labelActTime.Size = new System.Drawing.Size(24, 16);
            this.labelActTime.TabIndex = 84;
            this.labelActTime.Visible = false;
            // 
            // progressBarOverall
            // 
            this.progressBarOverall.Location = new System.Drawing.Point(7, 132);
            this.progressBarOverall.Name = "progressBarOverall";
            this.progressBarOverall.Size = new System.Drawing.Size(503, 16);
            this.progressBarOverall.Step = 1;
            this.progressBarOverall.TabIndex = 72;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.labelViaFoldersIndicatorText);
            this.groupBox3.Controls.Add(this.labelFilesIndicatorText);
            this.groupBox3.Controls.Add(this.labelOutlookIndicatorText);
            this.groupBox3.Controls.Add(this.labelFilesDone);
            this.groupBox3.Controls.Add(this.labelJalrolioDone);
            this.groupBox3.Controls.Add(this.labelOutlookDone);
            this.groupBox3.Controls.Add(this.labelFilesIndicator);
            this.groupBox3.Controls.Add(this.labelViaFolderIndicator);
            this.groupBox3.Controls.Add(this.labelOutlookIndicator);
            this.groupBox3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.groupBox3.Location = new System.Drawing.Point(8, 0);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(504, 108);
            this.groupBox3.TabIndex = 108;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Phase";
            // 
            // labelViaFoldersIndicatorText
            // 
            this.labelViaFoldersIndicatorText.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelViaFoldersIndicatorText.Location = new System.Drawing.Point(180, 69);
            this.labelViaFoldersIndicatorText.Name = "labelViaFoldersIndicatorText";
            this.labelViaFoldersIndicatorText.Size = new System.Drawing.Size(227, 19);
            this.labelViaFoldersIndicatorText.TabIndex = 9;
            this.labelViaFoldersIndicatorText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelFilesIndicatorText
            // 
            this.labelFilesIndicatorText.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelFilesIndicatorText.Location = new System.Drawing.Point(180, 45);
            this.labelFilesIndicatorText.Name = "labelFilesIndicatorText";
            this.labelFilesIndicatorText.Size = new System.Drawing.Size(227, 18);
            this.labelFilesIndicatorText.TabIndex = 8;
            this.labelFilesIndicatorText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelOutlookIndicatorText
            // 
            this.labelOutlookIndicatorText.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelOutlookIndicatorText.Location = new System.Drawing.Point(180, 21);
            this.labelOutlookIndicatorText.Name = "labelOutlookIndicatorText";
            this.labelOutlookIndicatorText.Size = new System.Drawing.Size(227, 18);
            this.labelOutlookIndicatorText.TabIndex = 7;
            this.labelOutlookIndicatorText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // labelFilesDone
            // 
            this.labelFilesDone.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelFilesDone.Location = new System.Drawing.Point(20, 45);
            this.labelFilesDone.Name = "labelFilesDone";
            this.labelFilesDone.Size = new System.Drawing.Size(128, 18);
            this.labelFilesDone.TabIndex = 2;
            this.labelFilesDone.Text = "File Scan";
            this.labelFilesDone.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelJalrolioDone
            // 
            this.labelJalrolioDone.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelJalrolioDone.Location = new System.Drawing.Point(20, 69);
            this.labelJalrolioDone.Name = "labelJalrolioDone";
            this.labelJalrolioDone.Size = new System.Drawing.Size(128, 19);
            this.labelJalrolioDone.TabIndex = 3;
            this.labelJalrolioDone.Text = "Jalrolio Folder Creation";
            this.labelJalrolioDone.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelOutlookDone
            // 
            this.labelOutlookDone.ForeColor = System.Drawing.SystemColors.ControlText;
            this.labelOutlookDone.Location = new System.Drawing.Point(20, 21);
            this.labelOutlookDone.Name = "labelOutlookDone";
            this.labelOutlookDone.Size = new System.Drawing.Size(128, 18);
            this.labelOutlookDone.TabIndex = 1;
            this.labelOutlookDone.Text = "Outlook Scan";
            this.labelOutlookDone.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // labelFilesIndicator
            // 
            this.labelFilesIndicator.ForeColor = System.Drawing.Color.White;
            this.labelFilesIndicator.ImageIndex = 1;
            this.labelFilesIndicator.ImageList = this.imageListStatus;
            this.labelFilesIndicator.Location = new System.Drawing.Point(153, 44);
            this.labelFilesIndicator.Name = "labelFilesIndicator";
            this.labelFilesIndicator.Size = new System.Drawing.Size(16, 19);
            this.labelFilesIndicator.TabIndex = 5;
            // 
            // imageListStatus
            // 
            this.imageListStatus.ImageSize = new System.Drawing.Size(24, 24);
            this.imageListStatus.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListStatus.ImageStream")));
            this.imageListStatus.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // labelViaFolderIndicator
            // 
            this.labelViaFolderIndicator.ForeColor = System.Drawing.Color.White;
            this.labelViaFolderIndicator.ImageIndex = 2;
            this.labelViaFolderIndicator.ImageList = this.imageListStatus;
            this.labelViaFolderIndicator.Location = new System.Drawing.Point(153, 68);
            this.labelViaFolderIndicator.Name = "labelViaFolderIndicator";
            this.labelViaFolderIndicator.Size = new System.Drawing.Size(16, 20);
            this.labelViaFolderIndicator.TabIndex = 6;
            // 
            // labelOutlookIndicator
            // 
            this.labelOutlookIndicator.ForeColor = System.Drawing.Color.White;
            this.labelOutlookIndicator.ImageIndex = 0;
            this.labelOutlookIndicator.ImageList = this.imageListStatus;
            this.labelOutlookIndicator.Location = new System.Drawing.Point(153, 20);
            this.labelOutlookIndicator.Name = "labelOutlookIndicator";
            this.labelOutlookIndicator.Size = new System.Drawing.Size(16, 19);
            this.labelOutlookIndicator.TabIndex = 4;
            // 
            // labelPhaseProgress
            // 
            this.labelPhaseProgress.Location = new System.Drawing.Point(7, 116);
            this.labelPhaseProgress.Name = "labelPhaseProgress";
            this.labelPhaseProgress.Size = new System.Drawing.Size(143, 16);
            this.labelPhaseProgress.TabIndex = 71;
            this.labelPhaseProgress.Text = "Phase Progress:";
            this.labelPhaseProgress.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // label_OverallStatus
            // 
            this.label_OverallStatus.Location = new System.Drawing.Point(7, 148);
            this.label_OverallStatus.Name = "label_OverallStatus";
            this.label_OverallStatus.Size = new System.Drawing.Size(503, 39);
            this.label_OverallStatus.TabIndex = 74;
            this.label_OverallStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // linkLabelInfo
            // 
            this.linkLabelInfo.Location = new System.Drawing.Point(306, 193);
            this.linkLabelInfo.Name = "linkLabelInfo";
            this.linkLabelInfo.Size = new System.Drawing.Size(222, 12);
            this.linkLabelInfo.TabIndex = 0;
            this.linkLabelInfo.TabStop = true;
            this.linkLabelInfo.Text = "Click to view online tutorials while you wait.";
            this.linkLabelInfo.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelInfo_LinkClicked);
            // 
            // tabPageGroups
            // 
            this.tabPageGroups.Controls.Add(this.groupBox5);
            this.tabPageGroups.Controls.Add(this.checkBoxHR);
            this.tabPageGroups.Controls.Add(this.checkBoxLegal);
            this.tabPageGroups.Controls.Add(this.label26);
            this.tabPageGroups.Controls.Add(this.checkBoxPersonal);
            this.tabPageGroups.Controls.Add(this.checkBoxFinance);
            this.tabPageGroups.Controls.Add(this.checkBoxSales);
            this.tabPageGroups.Controls.Add(this.checkBoxMarketing);
            this.tabPageGroups.Controls.Add(this.groupBox4);
            this.tabPageGroups.Location = new System.Drawing.Point(4, 4);
            this.tabPageGroups.Name = "tabPageGroups";
            this.tabPageGroups.Size = new System.Drawing.Size(712, 291);
            this.tabPageGroups.TabIndex = 10;
            this.tabPageGroups.Text = "Groups";
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.label21);
            this.groupBox5.Controls.Add(this.checkBoxBBC);
            this.groupBox5.Controls.Add(this.checkBoxYahoo);
            this.groupBox5.Controls.Add(this.checkBoxWSJMarkets);
            this.groupBox5.Controls.Add(this.checkBoxESPN);
            this.groupBox5.Controls.Add(this.checkBoxWPPolitics);
            this.groupBox5.Controls.Add(this.checkBoxCnet);
            this.groupBox5.Location = new System.Drawing.Point(4, 196);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(518, 92);
            this.groupBox5.TabIndex = 78;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "News at Startup";
            // 
            // label21
            // 
            this.label21.Location = new System.Drawing.Point(13, 15);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(488, 16);
            this.label21.TabIndex = 6;
            this.label21.Text = "Select the news you would like to view at startup. Add more news any time.";
            // 
            // checkBoxBBC
            // 
            this.checkBoxBBC.Location = new System.Drawing.Point(22, 69);
            this.checkBoxBBC.Name = "checkBoxBBC";
            this.checkBoxBBC.Size = new System.Drawing.Size(195, 18);
            this.checkBoxBBC.TabIndex = 5;
            this.checkBoxBBC.Tag = "";
            this.checkBoxBBC.Text = "BBC World News Front Page";
            // 
            // checkBoxYahoo
            // 
            this.checkBoxYahoo.Location = new System.Drawing.Point(22, 50);
            this.checkBoxYahoo.Name = "checkBoxYahoo";
            this.checkBoxYahoo.Size = new System.Drawing.Size(195, 18);
            this.checkBoxYahoo.TabIndex = 4;
            this.checkBoxYahoo.Tag = "";
            this.checkBoxYahoo.Text = "Yahoo Top Stories";
            // 
            // checkBoxWSJMarkets
            // 
            this.checkBoxWSJMarkets.Location = new System.Drawing.Point(248, 69);
            this.checkBoxWSJMarkets.Name = "checkBoxWSJMarkets";
            this.checkBoxWSJMarkets.Size = new System.Drawing.Size(256, 18);
            this.checkBoxWSJMarkets.TabIndex = 3;
            this.checkBoxWSJMarkets.Tag = "";
            this.checkBoxWSJMarkets.Text = "Wall Street Journal Market News";
            // 
            // checkBoxESPN
            // 
            this.checkBoxESPN.Location = new System.Drawing.Point(248, 31);
            this.checkBoxESPN.Name = "checkBoxESPN";
            this.checkBoxESPN.Size = new System.Drawing.Size(244, 18);
            this.checkBoxESPN.TabIndex = 2;
            this.checkBoxESPN.Tag = "";
            this.checkBoxESPN.Text = "ESPN Sports";
            // 
            // checkBoxWPPolitics
            // 
            this.checkBoxWPPolitics.Location = new System.Drawing.Point(248, 50);
            this.checkBoxWPPolitics.Name = "checkBoxWPPolitics";
            this.checkBoxWPPolitics.Size = new System.Drawing.Size(234, 18);
            this.checkBoxWPPolitics.TabIndex = 1;
            this.checkBoxWPPolitics.Tag = "";
            this.checkBoxWPPolitics.Text = "Washington Post Politics";
            // 
            // checkBoxCnet
            // 
            this.checkBoxCnet.Checked = true;
            this.checkBoxCnet.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxCnet.Location = new System.Drawing.Point(22, 31);
            this.checkBoxCnet.Name = "checkBoxCnet";
            this.checkBoxCnet.Size = new System.Drawing.Size(195, 18);
            this.checkBoxCnet.TabIndex = 0;
            this.checkBoxCnet.Tag = "CNET";
            this.checkBoxCnet.Text = "CNET Technology News";
            // 
            // checkBoxHR
            // 
            this.checkBoxHR.Location = new System.Drawing.Point(10, 151);
            this.checkBoxHR.Name = "checkBoxHR";
            this.checkBoxHR.Size = new System.Drawing.Size(282, 16);
            this.checkBoxHR.TabIndex = 34;
            this.checkBoxHR.Text = "Human Resources:  Candidates, Jobs ...";
            // 
            // checkBoxLegal
            // 
            this.checkBoxLegal.Location = new System.Drawing.Point(10, 170);
            this.checkBoxLegal.Name = "checkBoxLegal";
            this.checkBoxLegal.Size = new System.Drawing.Size(238, 16);
            this.checkBoxLegal.TabIndex = 33;
            this.checkBoxLegal.Text = "Legal:  Current Cases, Pending Cases...";
            // 
            // label26
            // 
            this.label26.Location = new System.Drawing.Point(8, 16);
            this.label26.Name = "label26";
            this.label26.Size = new System.Drawing.Size(493, 55);
            this.label26.TabIndex = 27;
            this.label26.Text = "Jalrolio Groupings and Projects Folders are used to organize your information. Yo" +
                "u will be able to put Companies, Contacts, email, and documents into Jalrolio Gr" +
                "oup and Project Folders.  This page lets you create some groups automatically. Y" +
                "ou can always create new groups and projects after you start using Jalrolio, and" +
                " you can always remove any you do not need. ";
            // 
            // checkBoxPersonal
            // 
            this.checkBoxPersonal.Location = new System.Drawing.Point(10, 75);
            this.checkBoxPersonal.Name = "checkBoxPersonal";
            this.checkBoxPersonal.Size = new System.Drawing.Size(416, 16);
            this.checkBoxPersonal.TabIndex = 20;
            this.checkBoxPersonal.Text = "Personal Folders: Friends, Family, Business Contacts...";
            // 
            // checkBoxFinance
            // 
            this.checkBoxFinance.Location = new System.Drawing.Point(10, 132);
            this.checkBoxFinance.Name = "checkBoxFinance";
            this.checkBoxFinance.Size = new System.Drawing.Size(318, 16);
            this.checkBoxFinance.TabIndex = 21;
            this.checkBoxFinance.Text = "Finance: Accounting, Strategic Planning, Budgeting...";
            // 
            // checkBoxSales
            // 
            this.checkBoxSales.Location = new System.Drawing.Point(10, 94);
            this.checkBoxSales.Name = "checkBoxSales";
            this.checkBoxSales.Size = new System.Drawing.Size(280, 16);
            this.checkBoxSales.TabIndex = 22;
            this.checkBoxSales.Text = "Account Management:  Leads, New Accounts ...";
            // 
            // checkBoxMarketing
            // 
            this.checkBoxMarketing.Location = new System.Drawing.Point(10, 113);
            this.checkBoxMarketing.Name = "checkBoxMarketing";
            this.checkBoxMarketing.Size = new System.Drawing.Size(412, 16);
            this.checkBoxMarketing.TabIndex = 23;
            this.checkBoxMarketing.Text = "Marketing:  Public Relations, Advertising, Trade Shows ...";
            // 
            // groupBox4
            // 
            this.groupBox4.Location = new System.Drawing.Point(4, 0);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(518, 193);
            this.groupBox4.TabIndex = 77;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Groupings and Projects at Startup";
            // 
            // tabPageDisk
            // 
            this.tabPageDisk.Controls.Add(this.tvcDisks);
            this.tabPageDisk.Controls.Add(this.labelFileAutoSelectFailed);
            this.tabPageDisk.Controls.Add(this.labelDirectoriesSelectedMessage);
            this.tabPageDisk.Controls.Add(this.label3);
            this.helpProviderScanner.SetHelpKeyword(this.tabPageDisk, "Disks and Folders");
            this.helpProviderScanner.SetHelpNavigator(this.tabPageDisk, System.Windows.Forms.HelpNavigator.KeywordIndex);
            this.helpProviderScanner.SetHelpString(this.tabPageDisk, "");
            this.tabPageDisk.Location = new System.Drawing.Point(4, 4);
            this.tabPageDisk.Name = "tabPageDisk";
            this.helpProviderScanner.SetShowHelp(this.tabPageDisk, true);
            this.tabPageDisk.Size = new System.Drawing.Size(712, 291);
            this.tabPageDisk.TabIndex = 1;
            this.tabPageDisk.Text = "Select Disk Folders";
            // 
            // tvcDisks
            // 
            this.tvcDisks.CheckBoxes = true;
            this.helpProviderScanner.SetHelpKeyword(this.tvcDisks, "Disks and Folders");
            this.helpProviderScanner.SetHelpNavigator(this.tvcDisks, System.Windows.Forms.HelpNavigator.KeywordIndex);
            this.helpProviderScanner.SetHelpString(this.tvcDisks, "");
            this.tvcDisks.ImageIndex = -1;
            this.tvcDisks.Location = new System.Drawing.Point(1, 24);
            this.tvcDisks.Name = "tvcDisks";
            this.tvcDisks.SelectedImageIndex = -1;
            this.helpProviderScanner.SetShowHelp(this.tvcDisks, true);
            this.tvcDisks.Size = new System.Drawing.Size(523, 251);
            this.tvcDisks.TabIndex = 41;
            this.tvcDisks.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvcDisks_BeforeCheck);
            this.tvcDisks.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvcDisks_AfterCheck);
            this.tvcDisks.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvcDisks_BeforeExpand);
            // 
            // labelFileAutoSelectFailed
            // 
            this.labelFileAutoSelectFailed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelFileAutoSelectFailed.ForeColor = System.Drawing.Color.Red;
            this.labelFileAutoSelectFailed.Location = new System.Drawing.Point(392, 6);
            this.labelFileAutoSelectFailed.Name = "labelFileAutoSelectFailed";
            this.labelFileAutoSelectFailed.Size = new System.Drawing.Size(126, 13);
            this.labelFileAutoSelectFailed.TabIndex = 45;
            this.labelFileAutoSelectFailed.Text = "No directories selected ";
            this.labelFileAutoSelectFailed.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.labelFileAutoSelectFailed.Visible = false;
            // 
            // labelDirectoriesSelectedMessage
            // 
            this.labelDirectoriesSelectedMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelDirectoriesSelectedMessage.ForeColor = System.Drawing.Color.Blue;
            this.labelDirectoriesSelectedMessage.Location = new System.Drawing.Point(101, 276);
            this.labelDirectoriesSelectedMessage.Name = "labelDirectoriesSelectedMessage";
            this.labelDirectoriesSelectedMessage.Size = new System.Drawing.Size(364, 20);
            this.labelDirectoriesSelectedMessage.TabIndex = 42;
            this.labelDirectoriesSelectedMessage.Text = "Blue folders have already been scanned and cannot be changed";
            // 
            // tabPageConfirm
            // 
            this.tabPageConfirm.Controls.Add(this.checkBoxSlowCPU);
            this.tabPageConfirm.Controls.Add(this.labelConfirmOutlook);
            this.tabPageConfirm.Controls.Add(this.labelConfirmFiles);
            this.tabPageConfirm.Controls.Add(this.label25);
            this.tabPageConfirm.Controls.Add(this.buttonScan);
            this.tabPageConfirm.Controls.Add(this.checkBoxDemo);
            this.tabPageConfirm.Controls.Add(this.checkBoxAct);
            this.tabPageConfirm.Controls.Add(this.checkBoxClear);
            this.tabPageConfirm.Controls.Add(this.checkBoxFolders);
            this.tabPageConfirm.Controls.Add(this.checkBoxContents);
            this.tabPageConfirm.Controls.Add(this.checkBoxFiles);
            this.tabPageConfirm.Controls.Add(this.checkBoxOutlook);
            this.tabPageConfirm.Controls.Add(this.labelDemo);
            this.tabPageConfirm.Controls.Add(this.labelDemoRed);
            this.tabPageConfirm.Controls.Add(this.labelPaid);
            this.tabPageConfirm.Location = new System.Drawing.Point(4, 4);
            this.tabPageConfirm.Name = "tabPageConfirm";
            this.tabPageConfirm.Size = new System.Drawing.Size(712, 291);
            this.tabPageConfirm.TabIndex = 6;
            this.tabPageConfirm.Text = "Confirm";
            // 
            // checkBoxSlowCPU
            // 
            this.checkBoxSlowCPU.Checked = true;
            this.checkBoxSlowCPU.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxSlowCPU.Location = new System.Drawing.Point(43, 259);
            this.checkBoxSlowCPU.Name = "checkBoxSlowCPU";
            this.checkBoxSlowCPU.Size = new System.Drawing.Size(434, 24);
            this.checkBoxSlowCPU.TabIndex = 51;
            this.checkBoxSlowCPU.Text = "Allow more time for scanning (do not select unless instructed by Jalrolio Support" +
                ")";
            this.checkBoxSlowCPU.Visible = false;
            // 
            // labelConfirmOutlook
            // 
            this.labelConfirmOutlook.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelConfirmOutlook.Location = new System.Drawing.Point(28, 80);
            this.labelConfirmOutlook.Name = "labelConfirmOutlook";
            this.labelConfirmOutlook.Size = new System.Drawing.Size(435, 22);
            this.labelConfirmOutlook.TabIndex = 53;
            this.labelConfirmOutlook.Text = "You have selected 123 Email folders to scan.";
            // 
            // labelConfirmFiles
            // 
            this.labelConfirmFiles.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelConfirmFiles.Location = new System.Drawing.Point(28, 45);
            this.labelConfirmFiles.Name = "labelConfirmFiles";
            this.labelConfirmFiles.Size = new System.Drawing.Size(435, 22);
            this.labelConfirmFiles.TabIndex = 52;
            this.labelConfirmFiles.Text = "You have selected 123 file folders to scan.";
            // 
            // label25
            // 
            this.label25.Font = new System.Drawing.Font("Microsoft Sans Serif", 14F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label25.Location = new System.Drawing.Point(15, 5);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(111, 24);
            this.label25.TabIndex = 50;
            this.label25.Text = "Ready?";
            // 
            // checkBoxDemo
            // 
            this.checkBoxDemo.Checked = true;
            this.checkBoxDemo.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxDemo.Location = new System.Drawing.Point(35, 233);
            this.checkBoxDemo.Name = "checkBoxDemo";
            this.checkBoxDemo.Size = new System.Drawing.Size(427, 24);
            this.checkBoxDemo.TabIndex = 48;
            this.checkBoxDemo.Text = "Demo Mode";
            this.checkBoxDemo.Visible = false;
            this.checkBoxDemo.CheckedChanged += new System.EventHandler(this.checkBoxDemo_CheckedChanged);
            // 
            // labelDemo
            // 
            this.labelDemo.BackColor = System.Drawing.SystemColors.Control;
            this.labelDemo.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelDemo.ForeColor = System.Drawing.Color.Blue;
            this.labelDemo.Location = new System.Drawing.Point(28, 173);
            this.labelDemo.Name = "labelDemo";
            this.labelDemo.Size = new System.Drawing.Size(465, 59);
            this.labelDemo.TabIndex = 54;
            this.labelDemo.Text = "The Demo Version samples recent emails and files. Many companies and contacts wil" +
                "l be excluded! To scan all your data, purchase the Full Version.";
            this.labelDemo.Visible = false;
            // 
            // labelDemoRed
            // 
            this.labelDemoRed.BackColor = System.Drawing.SystemColors.Control;
            this.labelDemoRed.Font = new System.Drawing.Font("Microsoft Sans Serif", 20F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelDemoRed.ForeColor = System.Drawing.Color.Red;
            this.labelDemoRed.Location = new System.Drawing.Point(28, 123);
            this.labelDemoRed.Name = "labelDemoRed";
            this.labelDemoRed.Size = new System.Drawing.Size(405, 38);
            this.labelDemoRed.TabIndex = 77;
            this.labelDemoRed.Text = "Demo Version";
            this.labelDemoRed.Visible = false;
            // 
            // labelPaid
            // 
            this.labelPaid.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelPaid.Location = new System.Drawing.Point(30, 112);
            this.labelPaid.Name = "labelPaid";
            this.labelPaid.Size = new System.Drawing.Size(467, 117);
            this.labelPaid.TabIndex = 49;
            this.labelPaid.Text = "This one-time Scan can take from 5 minutes to several  hours depending on how man" +
                "y files and emails you have and the speed of your computer.   Click Next to star" +
                "t the scan.";
            this.labelPaid.Visible = false;
            // 
            // tabPageRescan
            // 
            this.tabPageRescan.Controls.Add(this.radioButtonRerun);
            this.tabPageRescan.Controls.Add(this.radioButtonClear);
            this.tabPageRescan.Controls.Add(this.radioButtonAddData);
            this.tabPageRescan.Controls.Add(this.label20);
            this.tabPageRescan.Location = new System.Drawing.Point(4, 4);
            this.tabPageRescan.Name = "tabPageRescan";
            this.tabPageRescan.Size = new System.Drawing.Size(712, 291);
            this.tabPageRescan.TabIndex = 11;
            this.tabPageRescan.Text = "Add Data Or Rescan";
            // 
            // radioButtonRerun
            // 
            this.radioButtonRerun.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonRerun.Location = new System.Drawing.Point(32, 224);
            this.radioButtonRerun.Name = "radioButtonRerun";
            this.radioButtonRerun.Size = new System.Drawing.Size(408, 29);
            this.radioButtonRerun.TabIndex = 5;
            this.radioButtonRerun.Text = "Restart a cancelled scan with prior settings intact.";
            this.radioButtonRerun.Visible = false;
            this.radioButtonRerun.CheckedChanged += new System.EventHandler(this.radioButtonRerun_CheckedChanged);
            // 
            // radioButtonClear
            // 
            this.radioButtonClear.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonClear.Location = new System.Drawing.Point(33, 163);
            this.radioButtonClear.Name = "radioButtonClear";
            this.radioButtonClear.Size = new System.Drawing.Size(455, 29);
            this.radioButtonClear.TabIndex = 2;
            this.radioButtonClear.Text = "Clear all data from Jalrolio and start a new scan.";
            this.radioButtonClear.CheckedChanged += new System.EventHandler(this.radioButtonClear_CheckedChanged);
            // 
            // radioButtonAddData
            // 
            this.radioButtonAddData.Checked = true;
            this.radioButtonAddData.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonAddData.Location = new System.Drawing.Point(33, 102);
            this.radioButtonAddData.Name = "radioButtonAddData";
            this.radioButtonAddData.Size = new System.Drawing.Size(423, 29);
            this.radioButtonAddData.TabIndex = 1;
            this.radioButtonAddData.TabStop = true;
            this.radioButtonAddData.Text = "Add new folders or email to existing Jalrolio data";
            this.radioButtonAddData.CheckedChanged += new System.EventHandler(this.radioButtonAddData_CheckedChanged);
            // 
            // label20
            // 
            this.label20.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label20.Location = new System.Drawing.Point(20, 21);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(452, 59);
            this.label20.TabIndex = 0;
            this.label20.Text = "Jalrolio has found data already existing in the database.  Please select which of" +
                " the following options you would like to do:";
            // 
            // tabPageDiskOptions
            // 
            this.tabPageDiskOptions.Controls.Add(this.checkBoxZip);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxInternet);
            this.tabPageDiskOptions.Controls.Add(this.label15);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxOffice);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxSource);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxPix);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxSystem);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxAll);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxAudio);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxMultiMedia);
            this.tabPageDiskOptions.Controls.Add(this.checkBoxDocuments);
            this.tabPageDiskOptions.Location = new System.Drawing.Point(4, 4);
            this.tabPageDiskOptions.Name = "tabPageDiskOptions";
            this.tabPageDiskOptions.Size = new System.Drawing.Size(712, 291);
            this.tabPageDiskOptions.TabIndex = 5;
            this.tabPageDiskOptions.Text = "Disk Folder Options";
            // 
            // checkBoxZip
            // 
            this.checkBoxZip.Checked = true;
            this.checkBoxZip.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxZip.Location = new System.Drawing.Point(199, 174);
            this.checkBoxZip.Name = "checkBoxZip";
            this.checkBoxZip.Size = new System.Drawing.Size(173, 20);
            this.checkBoxZip.TabIndex = 55;
            this.checkBoxZip.Text = "Zip (Compressed) Files";
            // 
            // checkBoxInternet
            // 
            this.checkBoxInternet.Checked = true;
            this.checkBoxInternet.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxInternet.Location = new System.Drawing.Point(199, 149);
            this.checkBoxInternet.Name = "checkBoxInternet";
            this.checkBoxInternet.Size = new System.Drawing.Size(173, 20);
            this.checkBoxInternet.TabIndex = 54;
            this.checkBoxInternet.Text = "Internet Files";
            // 
            // label15
            // 
            this.label15.Location = new System.Drawing.Point(20, 51);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(165, 125);
            this.label15.TabIndex = 53;
            this.label15.Text = "Select the types of files you would like to include  in Jalrolio. You cannot chan" +
                "ge these settings once Jalrolio has been launched. However, you can always drag " +
                "or copy an item into Jalrolio regardless of its file type. ";
            // 
            // tabPageOutlookOptions
            // 
            this.tabPageOutlookOptions.Controls.Add(this.label18);
            this.tabPageOutlookOptions.Controls.Add(this.label17);
            this.tabPageOutlookOptions.Controls.Add(this.label16);
            this.tabPageOutlookOptions.Controls.Add(this.checkBoxCC);
            this.tabPageOutlookOptions.Controls.Add(this.checkBoxOnlyContacts);
            this.tabPageOutlookOptions.Location = new System.Drawing.Point(4, 4);
            this.tabPageOutlookOptions.Name = "tabPageOutlookOptions";
            this.tabPageOutlookOptions.Size = new System.Drawing.Size(712, 291);
            this.tabPageOutlookOptions.TabIndex = 4;
            this.tabPageOutlookOptions.Text = "Outlook Folder Options";
            // 
            // label18
            // 
            this.label18.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label18.Location = new System.Drawing.Point(8, 7);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(412, 14);
            this.label18.TabIndex = 54;
            this.label18.Text = "Advanced Outlook Scanning Options (Click Next to skip this page):";
            // 
            // label17
            // 
            this.label17.Location = new System.Drawing.Point(17, 176);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(374, 100);
            this.label17.TabIndex = 53;
            this.label17.Text = "This option allows you to include contacts who were CCd on emails you sent or rec" +
                "eived. If you check this option, be prepared for a lot of folders from people yo" +
                "u do not know - but who are known by someone who knows you - the proverbial \"one" +
                " degree of separation\". Some people like to see these folders, some people find " +
                "that there are too many folders created. You can always delete a folder created " +
                "by this option, but they cannot be added later. ";
            // 
            // label16
            // 
            this.label16.Location = new System.Drawing.Point(17, 53);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(368, 71);
            this.label16.TabIndex = 52;
            this.label16.Text = "This option ensures that Jalrolio only creates Contact and Company Folders for co" +
                "ntacts who are already in your Outlook Contact Folder. If you leave it unchecked" +
                ", Jalrolio will create a folder for every contact and company you have sent or r" +
                "eceived email from (assuming the email is in the folders you selected in the pre" +
                "vious step). ";
            // 
            // tabPageOutlook
            // 
            this.tabPageOutlook.Controls.Add(this.tvcOutlook);
            this.tabPageOutlook.Controls.Add(this.labelOutlookAutoSelectFailed);
            this.tabPageOutlook.Controls.Add(this.labelOutlookDirectoriesSelected);
            this.tabPageOutlook.Controls.Add(this.label2);
            this.helpProviderScanner.SetHelpKeyword(this.tabPageOutlook, "");
            this.helpProviderScanner.SetHelpString(this.tabPageOutlook, "");
            this.tabPageOutlook.Location = new System.Drawing.Point(4, 4);
            this.tabPageOutlook.Name = "tabPageOutlook";
            this.helpProviderScanner.SetShowHelp(this.tabPageOutlook, true);
            this.tabPageOutlook.Size = new System.Drawing.Size(712, 291);
            this.tabPageOutlook.TabIndex = 2;
            this.tabPageOutlook.Text = "Select Outlook Folders";
            // 
            // tvcOutlook
            // 
            this.tvcOutlook.CheckBoxes = true;
            this.helpProviderScanner.SetHelpKeyword(this.tvcOutlook, "Outlook Folders");
            this.helpProviderScanner.SetHelpNavigator(this.tvcOutlook, System.Windows.Forms.HelpNavigator.KeywordIndex);
            this.helpProviderScanner.SetHelpString(this.tvcOutlook, "");
            this.tvcOutlook.ImageIndex = -1;
            this.tvcOutlook.Location = new System.Drawing.Point(1, 24);
            this.tvcOutlook.Name = "tvcOutlook";
            this.tvcOutlook.SelectedImageIndex = -1;
            this.helpProviderScanner.SetShowHelp(this.tvcOutlook, true);
            this.tvcOutlook.Size = new System.Drawing.Size(523, 251);
            this.tvcOutlook.TabIndex = 9;
            this.tvcOutlook.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvcOutlook_BeforeCheck);
            this.tvcOutlook.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvcOutlook_AfterCheck);
            this.tvcOutlook.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvcOutlook_BeforeExpand);
            // 
            // labelOutlookAutoSelectFailed
            // 
            this.labelOutlookAutoSelectFailed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelOutlookAutoSelectFailed.ForeColor = System.Drawing.Color.Red;
            this.labelOutlookAutoSelectFailed.Location = new System.Drawing.Point(363, 3);
            this.labelOutlookAutoSelectFailed.Name = "labelOutlookAutoSelectFailed";
            this.labelOutlookAutoSelectFailed.Size = new System.Drawing.Size(155, 13);
            this.labelOutlookAutoSelectFailed.TabIndex = 44;
            this.labelOutlookAutoSelectFailed.Text = "No Outlook folders selected";
            this.labelOutlookAutoSelectFailed.Visible = false;
            // 
            // labelOutlookDirectoriesSelected
            // 
            this.labelOutlookDirectoriesSelected.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelOutlookDirectoriesSelected.ForeColor = System.Drawing.Color.Blue;
            this.labelOutlookDirectoriesSelected.Location = new System.Drawing.Point(101, 276);
            this.labelOutlookDirectoriesSelected.Name = "labelOutlookDirectoriesSelected";
            this.labelOutlookDirectoriesSelected.Size = new System.Drawing.Size(366, 16);
            this.labelOutlookDirectoriesSelected.TabIndex = 43;
            this.labelOutlookDirectoriesSelected.Text = "Blue folders have already been scanned and cannot be changed";
            // 
            // tabPageActOptions
            // 
            this.tabPageActOptions.Controls.Add(this.labelact);
            this.tabPageActOptions.Controls.Add(this.tb_FileName);
            this.tabPageActOptions.Controls.Add(this.buttonActfile);
            this.tabPageActOptions.Location = new System.Drawing.Point(4, 4);
            this.tabPageActOptions.Name = "tabPageActOptions";
            this.tabPageActOptions.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.tabPageActOptions.Size = new System.Drawing.Size(712, 291);
            this.tabPageActOptions.TabIndex = 3;
            this.tabPageActOptions.Text = "Act! Options";
            // 
            // tabPageResults
            // 
            this.tabPageResults.Controls.Add(this.linkLabelStatus);
            this.tabPageResults.Location = new System.Drawing.Point(4, 4);
            this.tabPageResults.Name = "tabPageResults";
            this.tabPageResults.Size = new System.Drawing.Size(712, 291);
            this.tabPageResults.TabIndex = 9;
            this.tabPageResults.Text = "Results";
            // 
            // linkLabelStatus
            // 
            this.linkLabelStatus.Location = new System.Drawing.Point(361, 269);
            this.linkLabelStatus.Name = "linkLabelStatus";
            this.linkLabelStatus.Size = new System.Drawing.Size(158, 15);
            this.linkLabelStatus.TabIndex = 0;
            this.linkLabelStatus.TabStop = true;
            this.linkLabelStatus.Text = "Return to Scan Status Page";
            this.linkLabelStatus.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            this.linkLabelStatus.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelStatus_LinkClicked);
            // 
            // tabPageMode
            // 
            this.tabPageMode.Controls.Add(this.labelFullScan);
            this.tabPageMode.Controls.Add(this.labelQuickScan);
            this.tabPageMode.Controls.Add(this.radioButtonFullMode);
            this.tabPageMode.Controls.Add(this.radioButtonQuickMode);
            this.tabPageMode.Controls.Add(this.label23);
            this.tabPageMode.Location = new System.Drawing.Point(4, 4);
            this.tabPageMode.Name = "tabPageMode";
            this.tabPageMode.Size = new System.Drawing.Size(712, 291);
            this.tabPageMode.TabIndex = 12;
            this.tabPageMode.Text = "Scanning Mode";
            // 
            // labelFullScan
            // 
            this.labelFullScan.Location = new System.Drawing.Point(53, 112);
            this.labelFullScan.Name = "labelFullScan";
            this.labelFullScan.Size = new System.Drawing.Size(403, 48);
            this.labelFullScan.TabIndex = 7;
            this.labelFullScan.Text = "Scan all emails and files from the selected folders.  Depending on the number of" +
                " files and emails on your system, this scan may take a long time to finish.  ";
            // 
            // labelQuickScan
            // 
            this.labelQuickScan.Location = new System.Drawing.Point(53, 210);
            this.labelQuickScan.Name = "labelQuickScan";
            this.labelQuickScan.Size = new System.Drawing.Size(418, 41);
            this.labelQuickScan.TabIndex = 6;
            this.labelQuickScan.Text = "Scan only the most recent emails and files from the selected folders   Easy way t" +
                "o get up and running fast.  Additional content can be added through the Tools m" +
                "enu in Jalrolio.";
            // 
            // radioButtonFullMode
            // 
            this.radioButtonFullMode.Checked = true;
            this.radioButtonFullMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonFullMode.Location = new System.Drawing.Point(34, 82);
            this.radioButtonFullMode.Name = "radioButtonFullMode";
            this.radioButtonFullMode.Size = new System.Drawing.Size(455, 30);
            this.radioButtonFullMode.TabIndex = 5;
            this.radioButtonFullMode.TabStop = true;
            this.radioButtonFullMode.Text = "Full Scan:  ";
            // 
            // radioButtonQuickMode
            // 
            this.radioButtonQuickMode.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.radioButtonQuickMode.Location = new System.Drawing.Point(34, 184);
            this.radioButtonQuickMode.Name = "radioButtonQuickMode";
            this.radioButtonQuickMode.Size = new System.Drawing.Size(432, 22);
            this.radioButtonQuickMode.TabIndex = 4;
            this.radioButtonQuickMode.Text = "Quick Scan: ";
            // 
            // label23
            // 
            this.label23.Font = new System.Drawing.Font("Microsoft Sans Serif", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label23.Location = new System.Drawing.Point(22, 21);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(451, 39);
            this.label23.TabIndex = 3;
            this.label23.Text = "Please select which of the following scans you would like to perform:";
            // 
            // buttonNext
            // 
            this.helpProviderScanner.SetHelpString(this.buttonNext, "Click this button when you have filled in the information on the page (choosing a" +
                    "mong radio buttons or filling in check boxes). When you get to the last page, th" +
                    "e scan will start.");
            this.buttonNext.Location = new System.Drawing.Point(273, 311);
            this.buttonNext.Name = "buttonNext";
            this.helpProviderScanner.SetShowHelp(this.buttonNext, true);
            this.buttonNext.Size = new System.Drawing.Size(96, 30);
            this.buttonNext.TabIndex = 72;
            this.buttonNext.Text = "Next >";
            this.buttonNext.Click += new System.EventHandler(this.buttonNext_Click);
            // 
            // buttonBack
            // 
            this.buttonBack.Enabled = false;
            this.buttonBack.Location = new System.Drawing.Point(169, 311);
            this.buttonBack.Name = "buttonBack";
            this.buttonBack.Size = new System.Drawing.Size(96, 30);
            this.buttonBack.TabIndex = 73;
            this.buttonBack.Text = "< Back";
            this.buttonBack.Click += new System.EventHandler(this.buttonBack_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Location = new System.Drawing.Point(6, 296);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(533, 8);
            this.groupBox1.TabIndex = 74;
            this.groupBox1.TabStop = false;
            // 
            // buttonClose
            // 
            this.helpProviderScanner.SetHelpString(this.buttonClose, "Use this button to cancel a scan that has started. When the scan is done and this" +
                    " button changes to \"Finished\", click it and start using Jalrolio.");
            this.buttonClose.Location = new System.Drawing.Point(429, 311);
            this.buttonClose.Name = "buttonClose";
            this.helpProviderScanner.SetShowHelp(this.buttonClose, true);
            this.buttonClose.Size = new System.Drawing.Size(95, 30);
            this.buttonClose.TabIndex = 75;
            this.buttonClose.Text = "Cancel";
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // buttonHelp
            // 
            this.helpProviderScanner.SetHelpKeyword(this.buttonHelp, "Jalrolio");
            this.helpProviderScanner.SetHelpString(this.buttonHelp, "Jalrolio");
            this.buttonHelp.Location = new System.Drawing.Point(14, 311);
            this.buttonHelp.Name = "buttonHelp";
            this.helpProviderScanner.SetShowHelp(this.buttonHelp, true);
            this.buttonHelp.Size = new System.Drawing.Size(95, 30);
            this.buttonHelp.TabIndex = 76;
            this.buttonHelp.Text = "Help";
            this.buttonHelp.Visible = false;
            this.buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
            // 
            // helpProviderScanner
            // 
            this.helpProviderScanner.HelpNamespace = "JalrolioHelp.chm";
            // 
            // StartupScannerForm
            // 
            this.AcceptButton = this.buttonNext;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(536, 346);
            this.Controls.Add(this.buttonHelp);
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.buttonBack);
            this.Controls.Add(this.buttonNext);
            this.Controls.Add(this.tabControlWizard);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.helpProviderScanner.SetHelpKeyword(this, "Scanning");
            this.helpProviderScanner.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.KeywordIndex);
            this.helpProviderScanner.SetHelpString(this, "");
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "StartupScannerForm";
            this.helpProviderScanner.SetShowHelp(this, true);
            this.Text = "Jalrolio Scan Wizard";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.StartupScannerForm_Closing);
            this.Load += new System.EventHandler(this.StartupScannerForm_Load);
            this.tabControlWizard.ResumeLayout(false);
            this.tabPageWelcome.ResumeLayout(false);
            this.tabPageDone.ResumeLayout(false);
            this.tabPageStatus.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.tabPageGroups.ResumeLayout(false);
            this.groupBox5.ResumeLayout(false);
            this.tabPageDisk.ResumeLayout(false);
            this.tabPageConfirm.ResumeLayout(false);
            this.tabPageRescan.ResumeLayout(false);
            this.tabPageDiskOptions.ResumeLayout(false);
            this.tabPageOutlookOptions.ResumeLayout(false);
            this.tabPageOutlook.ResumeLayout(false);
            this.tabPageActOptions.ResumeLayout(false);
            this.tabPageResults.ResumeLayout(false);
            this.tabPageMode.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
