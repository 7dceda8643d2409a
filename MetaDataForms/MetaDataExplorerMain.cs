/*
 * Defines the application's main window: a navigation tree on the left, a find list in the middle
 * and a right-hand holding panel, which also hosts a Google results grid, under a main menu,
 * toolbar and status bar. The constructor builds every control through InitializeComponent, then
 * opens a MetaDatabase from App.config settings. It hands the tree and list view to handler
 * objects that fill them, and attaches the tree's events itself. Menu, toolbar and list events are
 * attached inside InitializeComponent. Stored view preferences pick which folders show. If the
 * tree gets no root nodes, the startup scanner runs before the two timers are started.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Configuration;
using System.Threading;
using MetaDataServices;
using RssScannerLibraries;


namespace MetaDataForms
{
	/// <summary>
	/// The MetaDataExplorerMain form is the main form for MetaData.
	/// </summary>
	public partial class MetaDataExplorerMain : System.Windows.Forms.Form
	{
		private static SplashScreen splash;
		private MetaDatabase db;
		private MetaDataRuleServer ruleServer;
		private MetaDataPref mdPref;
		private FileImageHandler imageHandler;
		private TreeViewDataHandler treeViewHandler;
		/// <summary>
		/// listViewHandler is declared as ListViewHandler but holds a MetaDataListViewDataHandler,
		/// so that type must be assignable to ListViewHandler.
		/// </summary>
		private ListViewHandler listViewHandler, listViewHandlerHold;
		private GoogleListViewHandler glv;
		private RssWatcher rssWatcher;
		/// <summary>
		/// refreshTimer fires every 5 seconds on the form's thread and checkListenersTimer every 60
		/// seconds on a pool thread; both are created and started only in the constructor.
		/// </summary>
		private System.Timers.Timer refreshTimer, checkListenersTimer, newsTimer;
		private Thread holdingThread, googleThread;
		private Point contextMenuPos;
		private DragEventArgs dragDropArgs;
		private int dragKeyState;
		/// <summary>
		/// getStarted is set only when the tree comes up with no root nodes; scanresult then keeps
		/// what openStartupScanner returned, and useToolBarText mirrors the toolbar-text
		/// preference.
		/// </summary>
		private bool getStarted, scanresult, googleAdvancedVisible, textBoxClear, useToolBarText;

		/// <summary>
		/// Opens the database of App.config, joins the tree and list handlers to the window and
		/// fills the tree; on a first start, with no folders yet, it runs the Add Content wizard.
		/// </summary>
		public MetaDataExplorerMain()
		{
			// This must run first: every control used below, including treeViewMain, listViewMain
			// and both image lists, is created here and is null until then.
			InitializeComponent();
			// The three App.config keys are read as given; a missing key yields null from
			// AppSettings, which is passed on unchanged.
			db = new MetaDatabase(ConfigurationSettings.AppSettings["Server"], ConfigurationSettings.AppSettings["Database"], ConfigurationSettings.AppSettings["DBType"]);
			ruleServer = MetaDataRuleServer.GetRuleServer();
			mdPref = MetaDataPref.GetMetaDataPref();
			// The small (16x16) and large (32x32) image lists loaded in InitializeComponent are
			// shared with both data handlers through this one FileImageHandler.
			imageHandler = new FileImageHandler(smallImageList, largeImageList);
			treeViewHandler = new TreeViewDataHandler(treeViewMain, db, imageHandler, ruleServer);
			// The delegate lets the tree handler call back into this form through
			// TreeViewUpdateCaller whenever it needs the window updated.
			treeViewHandler.UpdateCaller = new TreeViewDataHandler.UpdateCallerHandler(TreeViewUpdateCaller);
			listViewHandler = new MetaDataListViewDataHandler(listViewMain, db, ruleServer, imageHandler);
			// Tree events are attached here rather than in InitializeComponent; each is attached
			// once, so a second attachment would run its handler twice per event.
			this.treeViewMain.MouseDown += new MouseEventHandler(this.treeViewMain_MouseDown);
			this.treeViewMain.DragOver += new DragEventHandler(this.treeViewMain_DragOver);
			this.treeViewMain.AfterSelect += new TreeViewEventHandler(this.treeViewMain_AfterSelect);
			this.treeViewMain.BeforeSelect += new TreeViewCancelEventHandler(this.treeViewMain_BeforeSelect);
			this.treeViewMain.BeforeExpand += new TreeViewCancelEventHandler(this.treeViewMain_BeforeExpand);
			this.treeViewMain.DragEnter += new DragEventHandler(this.treeViewMain_DragEnter);
			this.treeViewMain.ItemDrag += new ItemDragEventHandler(this.treeViewMain_ItemDrag);
			this.treeViewMain.DragLeave += new EventHandler(this.treeViewMain_DragLeave);
			this.treeViewMain.DragDrop += new DragEventHandler(this.treeViewMain_DragDrop);
			this.treeViewMain.GiveFeedback += new GiveFeedbackEventHandler(this.treeViewMain_GiveFeedback);
			this.treeViewMain.AfterLabelEdit += new NodeLabelEditEventHandler(this.treeViewMain_AfterLabelEdit);
			this.treeViewMain.KeyDown += new KeyEventHandler(this.treeViewMain_KeyDown);
			refreshTimer = new System.Timers.Timer(5000);
			refreshTimer.Elapsed += new System.Timers.ElapsedEventHandler(refreshTimer_Elapsed);
			// With SynchronizingObject set to the form, Elapsed is marshalled onto the UI thread,
			// so refreshTimer_Elapsed may touch controls directly. checkListenersTimer gets no
			// such object, so its handler runs on a thread-pool thread.
			refreshTimer.SynchronizingObject = this;
			checkListenersTimer = new System.Timers.Timer(60000);
			checkListenersTimer.Elapsed += new System.Timers.ElapsedEventHandler(checkListenersTimer_Elapsed);
			// A stored value of 0 is treated as "nothing saved yet".
			int activeFolders = mdPref.GetPrefInt("ACTIVE VIRTUAL FOLDERS");
			// a first start takes the View menu's checks as they are
			if (activeFolders != 0)
				SetViewMenu((VirtualFolders)activeFolders);
			else
				UpdateVirtualFoldersToDisplay();
			// Defaults to true, so toolbar labels show unless the preference was saved as false.
			useToolBarText = mdPref.GetPrefBool("TURN ON TOOLBAR TEXT", true);
			SetToolBarText(useToolBarText);
			// PopulateRootNodes returns the number of root nodes it added; 0 means the database
			// holds no folders yet.
			if (treeViewHandler.PopulateRootNodes() == 0)
			{
				getStarted = true;
				scanresult = openStartupScanner();
			}
			// Both timers start only after the tree is filled and any startup scanner call has
			// returned, so neither can fire during construction.
			refreshTimer.Start();
			checkListenersTimer.Start();
		}

		/// <summary>
		/// components owns only the parts built with it: the four image lists and the tool tip. The
		/// other controls are children of the form and are disposed by base.Dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// On a finalizer call (disposing false), managed components are left alone and only
			// the base class runs.
			if (disposing && components != null)
				components.Dispose();
			base.Dispose(disposing);
		}

		/// <summary>
		/// Container passed to each ImageList and the ToolTip when they are constructed, which ties
		/// their lifetime to Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem menuItemNewGroup;
		private System.Windows.Forms.MenuItem menuItemNew;
		private System.Windows.Forms.MenuItem menuItemNewMetaFolder;
		private System.Windows.Forms.MenuItem menuItemNewOutlookItem;
		private System.Windows.Forms.MenuItem menuItemNewEmail;
		private System.Windows.Forms.MenuItem menuItemNewAppt;
		private System.Windows.Forms.MenuItem menuItemNewContact;
		private System.Windows.Forms.MenuItem menuItemNewTask;
		private System.Windows.Forms.MenuItem menuItemNewNote;
		private System.Windows.Forms.MenuItem menuItem9;
		private System.Windows.Forms.MenuItem menuItemExit;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.MenuItem menuItemNodeLabelEdit;
		private System.Windows.Forms.MenuItem menuItemCut;
		private System.Windows.Forms.MenuItem menuItemCopy;
		private System.Windows.Forms.MenuItem menuItemPaste;
		private System.Windows.Forms.MenuItem menuItem3;
		private System.Windows.Forms.MenuItem menuItemSelectAll;
		private System.Windows.Forms.MenuItem menuItemDelete;
		private System.Windows.Forms.MenuItem menuItemView;
		/// <summary>
		/// All twelve submenu items share menuItemVFolders_Click. Every one except Keywords starts
		/// checked, and those checks become the folder set on a first start.
		/// </summary>
		private System.Windows.Forms.MenuItem menuItemViaFolders;
		private System.Windows.Forms.MenuItem menuItemVCalendar;
		private System.Windows.Forms.MenuItem menuItemVCompanies;
		private System.Windows.Forms.MenuItem menuItemVContacts;
		private System.Windows.Forms.MenuItem menuItemVEmail;
		private System.Windows.Forms.MenuItem menuItemVWorkspace;
		private System.Windows.Forms.MenuItem menuItemVGroupings;
		private System.Windows.Forms.MenuItem menuItemVApplications;
		private System.Windows.Forms.MenuItem menuItemVKeywords;
		private System.Windows.Forms.MenuItem menuItemVProjects;
		private System.Windows.Forms.MenuItem menuItemVFolders;
		private System.Windows.Forms.MenuItem menuItemVWebsites;
		private System.Windows.Forms.MenuItem menuItemVNews;
		private System.Windows.Forms.MenuItem menuItem14;
		private System.Windows.Forms.MenuItem menuItemLarge;
		private System.Windows.Forms.MenuItem menuItemSmall;
		private System.Windows.Forms.MenuItem menuItemList;
		private System.Windows.Forms.MenuItem menuItemDetails;
		private System.Windows.Forms.MenuItem menuItem7;
		private System.Windows.Forms.MenuItem menuItemRefresh;
		private System.Windows.Forms.MenuItem menuItemRefreshAll;
		private System.Windows.Forms.MenuItem menuItemUnassigned;
		private System.Windows.Forms.MenuItem menuItem4;
		private System.Windows.Forms.MenuItem menuItemShowAll;
		private System.Windows.Forms.MenuItem menuItem5;
		private System.Windows.Forms.MenuItem menuItemWorkspace;
		private System.Windows.Forms.MenuItem menuItemGoToFavs;
		private System.Windows.Forms.MenuItem menuItemAddToFavs;
		private System.Windows.Forms.MenuItem menuItemTools;
		private System.Windows.Forms.MenuItem menuItemHome;
		private System.Windows.Forms.MenuItem menuItemSetHome;
		private System.Windows.Forms.MenuItem menuItemSendMail;
		private System.Windows.Forms.MenuItem menuItem15;
		private System.Windows.Forms.MenuItem menuItemFirstScan;
		private System.Windows.Forms.MenuItem menuItem18;
		private System.Windows.Forms.MenuItem menuItemScan;
		private System.Windows.Forms.MenuItem menuItemActScanner;
		private System.Windows.Forms.MenuItem menuItemOutlookScanner;
		private System.Windows.Forms.MenuItem menuItemCreateMetaData;
		private System.Windows.Forms.MenuItem menuItemMapiScanner;
		private System.Windows.Forms.MenuItem menuItemOptions;
		private System.Windows.Forms.MenuItem menuItemLinks;
		private System.Windows.Forms.MenuItem menuItemWebService;
		private System.Windows.Forms.MenuItem menuItemRefer;
		private System.Windows.Forms.MenuItem menuItemGotoWeb;
		private System.Windows.Forms.MenuItem menuItemHelp;
		private System.Windows.Forms.MenuItem menuItemClearData;
		private System.Windows.Forms.MenuItem menuItemReIndex;
		private System.Windows.Forms.MenuItem menuItemDropIndexes;
		private System.Windows.Forms.MenuItem menuItemClearRules;
		private System.Windows.Forms.MenuItem menuItemCleanUpIndexes;
		private System.Windows.Forms.MenuItem menuItemServices;
		private System.Windows.Forms.MenuItem menuItem20;
		private System.Windows.Forms.MenuItem menuItemOpenHelp;
		private System.Windows.Forms.MenuItem menuItemHelpOnline;
		private System.Windows.Forms.MenuItem menuItemNews;
		private System.Windows.Forms.MenuItem menuItemGettingStarted;
		private System.Windows.Forms.MenuItem menuItemTechSupport;
		private System.Windows.Forms.MenuItem menuItem19;
		private System.Windows.Forms.MenuItem menuItemAbout;
		private System.Windows.Forms.MenuItem menuItemRegister;
		private System.Windows.Forms.MenuItem menuItemShowContact;
		private System.Windows.Forms.MenuItem menuItemListviewTips;
		private System.Windows.Forms.StatusBar statusBar1;
		private System.Windows.Forms.StatusBarPanel statusBarPanelTV;
		private System.Windows.Forms.StatusBarPanel statusBarPanelLV;
		/// <summary>
		/// Main toolbar. Every button goes through the single ButtonClick and ButtonDropDown
		/// handlers, and each ImageIndex is a position in tbImageList.
		/// </summary>
		private System.Windows.Forms.ToolBar tbTreeView;
		private System.Windows.Forms.ToolBarButton tbBack;
		private System.Windows.Forms.ToolBarButton tbForward;
		private System.Windows.Forms.ToolBarButton tbHome;
		private System.Windows.Forms.ToolBarButton tbGoTo;
		/// <summary>
		/// The ten Go To items share menuItemContextGoTo_Click. This menu is the drop-down of
		/// tbGoTo and tbSeparator1 and the context menu of toolBarListViewMain.
		/// </summary>
		private System.Windows.Forms.ContextMenu contextMenuGoTo;
		private System.Windows.Forms.MenuItem menuItemContextGoToToday;
		private System.Windows.Forms.MenuItem menuItemContextGoToCompanies;
		private System.Windows.Forms.MenuItem menuItemContextGoToContacts;
		private System.Windows.Forms.MenuItem menuItemContextGoToGroup;
		private System.Windows.Forms.MenuItem menuItemContextGoToNews;
		private System.Windows.Forms.MenuItem menuItemContextGoToProject;
		private System.Windows.Forms.MenuItem menuItemContextGoToScan;
		private System.Windows.Forms.MenuItem menuItemContextGoToTypes;
		private System.Windows.Forms.MenuItem menuItemContextGoToWeb;
		private System.Windows.Forms.MenuItem menuItemContextGoToFav;
		private System.Windows.Forms.ToolBarButton tbSeparator1;
		private System.Windows.Forms.ToolBarButton tbCreateNew;
		private System.Windows.Forms.ToolBarButton tbShowAll;
		private System.Windows.Forms.ToolBarButton tbWorkspace;
		private System.Windows.Forms.ToolBarButton tbWebSearch;
		private System.Windows.Forms.ToolBarButton tbSeparator2;
		private System.Windows.Forms.ToolBarButton tbOrganize;
		private System.Windows.Forms.ToolBarButton tbGoogle;
		private System.Windows.Forms.ToolBarButton tbSeparator4;
		private System.Windows.Forms.ToolBarButton tbCompanies;
		private System.Windows.Forms.ToolBarButton tbContacts;
		private System.Windows.Forms.ToolBarButton tbSeparator3;
		private System.Windows.Forms.ToolBarButton tbCut;
		private System.Windows.Forms.ToolBarButton tbCopy;
		private System.Windows.Forms.ToolBarButton tbPaste;
		private System.Windows.Forms.ToolBarButton tbMetaDataSearch;
		private System.Windows.Forms.ToolBarButton tbWebService;
		private System.Windows.Forms.ToolBarButton tbCheckNews;
		private System.Windows.Forms.ToolBarButton tbAddNews;
		private System.Windows.Forms.ToolBarButton tbBuyNow;
		private System.Windows.Forms.ContextMenu contextMenuToolBar;
		private System.Windows.Forms.MenuItem menuItemTBText;
		private System.Windows.Forms.ImageList tbImageList;
		private System.Windows.Forms.Panel panel1;
		/// <summary>
		/// Only layout and its context menu are set in InitializeComponent; its behaviour comes
		/// from the handlers attached in the constructor.
		/// </summary>
		private System.Windows.Forms.TreeView treeViewMain;
		private System.Windows.Forms.ContextMenu contextMenuTreeView;
		private System.Windows.Forms.MenuItem menuItemContextTVOpen;
		private System.Windows.Forms.MenuItem menuItem11;
		private System.Windows.Forms.MenuItem menuItemContextTVDelete;
		private System.Windows.Forms.MenuItem menuItemContextTVCopy;
		private System.Windows.Forms.MenuItem menuItemContextTVPaste;
		private System.Windows.Forms.MenuItem menuItem17;
		private System.Windows.Forms.MenuItem menuItemContextTVShowAll;
		private System.Windows.Forms.MenuItem menuItemContextTVSendEmail;
		private System.Windows.Forms.MenuItem menuItemContextTVAttachNew;
		private System.Windows.Forms.MenuItem menuItemContextTVNewAppt;
		private System.Windows.Forms.MenuItem menuItemContextTVNewNote;
		private System.Windows.Forms.MenuItem menuItemContextTVNewTask;
		private System.Windows.Forms.MenuItem menuItemContextTVSearchWeb;
		private System.Windows.Forms.MenuItem menuItem13;
		private System.Windows.Forms.MenuItem menuItemContextTVGoTo;
		private System.Windows.Forms.MenuItem menuItemContextTVAddNew;
		private System.Windows.Forms.Label labelTreeView;
		private System.Windows.Forms.ToolBar toolBarTreeView;
		private System.Windows.Forms.ContextMenu contextMenuListview;
		private System.Windows.Forms.MenuItem menuItemOpenItem;
		private System.Windows.Forms.MenuItem menuItem6;
		private System.Windows.Forms.MenuItem menuItemContextDelete;
		private System.Windows.Forms.MenuItem menuItemContextCopy;
		private System.Windows.Forms.MenuItem menuItemContextPaste;
		private System.Windows.Forms.MenuItem menuItem8;
		private System.Windows.Forms.MenuItem menuItemContextSendEmail;
		private System.Windows.Forms.MenuItem menuItemContextSearchWeb;
		private System.Windows.Forms.MenuItem menuItem16;
		private System.Windows.Forms.MenuItem menuItemContextLVGoTo;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Label labelItemType;
		private System.Windows.Forms.Label labelFindbox;
		private System.Windows.Forms.PictureBox pbMain;
		private System.Windows.Forms.ComboBox comboBoxTypes;
		private System.Windows.Forms.Label labelListViewMain;
		/// <summary>
		/// Starts in Details view. Unlike the tree, all of its events are attached in
		/// InitializeComponent, and listViewHold has a matching set of handlers.
		/// </summary>
		private System.Windows.Forms.ListView listViewMain;
		/// <summary>
		/// The placeholder text is assigned before TextChanged is attached, so setting it does not
		/// run textBoxFilter_TextChanged.
		/// </summary>
		private System.Windows.Forms.TextBox textBoxFilter;
		private System.Windows.Forms.Button buttonClear;
		private System.Windows.Forms.ToolBar toolBarListViews;
		private System.Windows.Forms.ToolBar toolBarListViewMain;
		private System.Windows.Forms.Panel panelGoogle;
		/// <summary>
		/// Read-only results grid, filled elsewhere; it sits in panelGoogle, which starts hidden
		/// inside the also hidden panelHold.
		/// </summary>
		private GoogleSearchLibraries.GoogleSearchResultDataGrid dataGridGoogle;
		private System.Windows.Forms.Panel panelGoogleTop;
		private System.Windows.Forms.LinkLabel googleLinkLabel;
		private System.Windows.Forms.PictureBox pictureBoxGoogle;
		private System.Windows.Forms.TextBox textBoxGoogleFilter;
		private System.Windows.Forms.Label labelGoogleType;
		private MetaDataControls.IconComboBox comboBoxGoogleTypes;
		private System.Windows.Forms.ImageList googleImageList;
		private System.Windows.Forms.Button buttonGoogleClear;
		private System.Windows.Forms.Label labelGoogleFind;
		private System.Windows.Forms.Button buttonGoogleSearch;
		private System.Windows.Forms.TextBox textBoxGoogle;
		private System.Windows.Forms.PictureBox pbAdvGoogle;
		private System.Windows.Forms.ImageList smallImageList;
		private System.Windows.Forms.ImageList largeImageList;
		/// <summary>
		/// Copy Here and Move Here have click handlers; Cancel has none, so choosing it only closes
		/// the menu.
		/// </summary>
		private System.Windows.Forms.ContextMenu rightButtonDragMenu;
		private System.Windows.Forms.MenuItem menuItemCopyHere;
		private System.Windows.Forms.MenuItem menuItemMoveHere;
		private System.Windows.Forms.MenuItem menuItem10;
		private System.Windows.Forms.MenuItem menuItemDragCancel;
		private System.Windows.Forms.MainMenu mainMenu2;
		/// <summary>
		/// Docks right inside panelListViews and starts hidden. It holds both listViewHold and
		/// panelGoogle.
		/// </summary>
		private System.Windows.Forms.Panel panelHold;
		private System.Windows.Forms.Label labelHold;
		private System.Windows.Forms.PictureBox pbHold;
		/// <summary>
		/// Shares contextMenuListview with listViewMain, so that menu's handlers serve both lists.
		/// </summary>
		private System.Windows.Forms.ListView listViewHold;
		private System.Windows.Forms.ToolBar toolBarHold;
		private System.Windows.Forms.ToolTip toolTipMain;
		private System.Windows.Forms.TextBox textBox1;
		private System.Windows.Forms.Panel panelListViews;
		private System.Windows.Forms.Splitter splitter2;
		private System.Windows.Forms.MenuItem menuItem12;
		/// <summary>
		/// Its HelpNamespace is a fixed absolute path to a compiled help file, and F1 help is
		/// switched on for the form, the tree, the main list and the find controls.
		/// </summary>
		private System.Windows.Forms.HelpProvider helpProviderJalrolio;

		/// <summary>
		/// Creates every control first, then calls BeginInit or SuspendLayout on the containers,
		/// sets properties, and resumes layout at the end so docking is calculated once. In each
		/// Controls.AddRange the last control docks first: on the form, tbTreeView takes the top 96
		/// pixels and statusBar1 takes the bottom 23. panel1 then takes 307 pixels on the left,
		/// splitter1 takes 4, and panelListViews fills the remaining 755 by 505 pixels.
		/// menuItemShowContact, menuItemListviewTips and menuItem12 have Index -1 and are added to
		/// no menu here.
		/// </summary>
		private void InitializeComponent()
		{
			 this.components = new System.ComponentModel.Container();
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(MetaDataExplorerMain));
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.menuItemNewGroup = new System.Windows.Forms.MenuItem();
			this.menuItemNew = new System.Windows.Forms.MenuItem();
			this.menuItemNewMetaFolder = new System.Windows.Forms.MenuItem();
			this.menuItemNewOutlookItem = new System.Windows.Forms.MenuItem();
			this.menuItemNewEmail = new System.Windows.Forms.MenuItem();
			this.menuItemNewAppt = new System.Windows.Forms.MenuItem();
			this.menuItemNewContact = new System.Windows.Forms.MenuItem();
			this.menuItemNewTask = new System.Windows.Forms.MenuItem();
			this.menuItemNewNote = new System.Windows.Forms.MenuItem();
			this.menuItem9 = new System.Windows.Forms.MenuItem();
			this.menuItemExit = new System.Windows.Forms.MenuItem();
			this.menuItem2 = new System.Windows.Forms.MenuItem();
			this.menuItemNodeLabelEdit = new System.Windows.Forms.MenuItem();
			this.menuItemCut = new System.Windows.Forms.MenuItem();
			this.menuItemCopy = new System.Windows.Forms.MenuItem();
			this.menuItemPaste = new System.Windows.Forms.MenuItem();
			this.menuItem3 = new System.Windows.Forms.MenuItem();
			this.menuItemSelectAll = new System.Windows.Forms.MenuItem();
			this.menuItemDelete = new System.Windows.Forms.MenuItem();
			this.menuItemView = new System.Windows.Forms.MenuItem();
			this.menuItemViaFolders = new System.Windows.Forms.MenuItem();
			this.menuItemVCalendar = new System.Windows.Forms.MenuItem();
			this.menuItemVCompanies = new System.Windows.Forms.MenuItem();
			this.menuItemVContacts = new System.Windows.Forms.MenuItem();
			this.menuItemVEmail = new System.Windows.Forms.MenuItem();
			this.menuItemVWorkspace = new System.Windows.Forms.MenuItem();
			this.menuItemVGroupings = new System.Windows.Forms.MenuItem();
			this.menuItemVApplications = new System.Windows.Forms.MenuItem();
			this.menuItemVKeywords = new System.Windows.Forms.MenuItem();
			this.menuItemVProjects = new System.Windows.Forms.MenuItem();
			this.menuItemVFolders = new System.Windows.Forms.MenuItem();
			this.menuItemVWebsites = new System.Windows.Forms.MenuItem();
			this.menuItemVNews = new System.Windows.Forms.MenuItem();
			this.menuItem14 = new System.Windows.Forms.MenuItem();
			this.menuItemLarge = new System.Windows.Forms.MenuItem();
			this.menuItemSmall = new System.Windows.Forms.MenuItem();
			this.menuItemList = new System.Windows.Forms.MenuItem();
			this.menuItemDetails = new System.Windows.Forms.MenuItem();
			this.menuItem7 = new System.Windows.Forms.MenuItem();
			this.menuItemRefresh = new System.Windows.Forms.MenuItem();
			this.menuItemRefreshAll = new System.Windows.Forms.MenuItem();
			this.menuItemUnassigned = new System.Windows.Forms.MenuItem();
			this.menuItem4 = new System.Windows.Forms.MenuItem();
			this.menuItemShowAll = new System.Windows.Forms.MenuItem();
			this.menuItem5 = new System.Windows.Forms.MenuItem();
			this.menuItemWorkspace = new System.Windows.Forms.MenuItem();
			this.menuItemGoToFavs = new System.Windows.Forms.MenuItem();
			this.menuItemAddToFavs = new System.Windows.Forms.MenuItem();
			this.menuItemTools = new System.Windows.Forms.MenuItem();
			this.menuItemHome = new System.Windows.Forms.MenuItem();
			this.menuItemSetHome = new System.Windows.Forms.MenuItem();
			this.menuItemSendMail = new System.Windows.Forms.MenuItem();
			this.menuItem15 = new System.Windows.Forms.MenuItem();
			this.menuItemFirstScan = new System.Windows.Forms.MenuItem();
			this.menuItem18 = new System.Windows.Forms.MenuItem();
			this.menuItemScan = new System.Windows.Forms.MenuItem();
			this.menuItemActScanner = new System.Windows.Forms.MenuItem();
			this.menuItemOutlookScanner = new System.Windows.Forms.MenuItem();
			this.menuItemCreateMetaData = new System.Windows.Forms.MenuItem();
			this.menuItemMapiScanner = new System.Windows.Forms.MenuItem();
			this.menuItemOptions = new System.Windows.Forms.MenuItem();
			this.menuItemLinks = new System.Windows.Forms.MenuItem();
			this.menuItemWebService = new System.Windows.Forms.MenuItem();
			this.menuItemRefer = new System.Windows.Forms.MenuItem();
			this.menuItemGotoWeb = new System.Windows.Forms.MenuItem();
			this.menuItemHelp = new System.Windows.Forms.MenuItem();
			this.menuItemClearData = new System.Windows.Forms.MenuItem();
			this.menuItemReIndex = new System.Windows.Forms.MenuItem();
			this.menuItemDropIndexes = new System.Windows.Forms.MenuItem();
			this.menuItemClearRules = new System.Windows.Forms.MenuItem();
			this.menuItemCleanUpIndexes = new System.Windows.Forms.MenuItem();
			this.menuItemServices = new System.Windows.Forms.MenuItem();
			this.menuItem20 = new System.Windows.Forms.MenuItem();
			this.menuItemOpenHelp = new System.Windows.Forms.MenuItem();
			this.menuItemHelpOnline = new System.Windows.Forms.MenuItem();
			this.menuItemNews = new System.Windows.Forms.MenuItem();
			this.menuItemGettingStarted = new System.Windows.Forms.MenuItem();
			this.menuItemTechSupport = new System.Windows.Forms.MenuItem();
			this.menuItem19 = new System.Windows.Forms.MenuItem();
			this.menuItemAbout = new System.Windows.Forms.MenuItem();
			this.menuItemRegister = new System.Windows.Forms.MenuItem();
			this.menuItemShowContact = new System.Windows.Forms.MenuItem();
			this.menuItemListviewTips = new System.Windows.Forms.MenuItem();
			this.statusBar1 = new System.Windows.Forms.StatusBar();
			this.statusBarPanelTV = new System.Windows.Forms.StatusBarPanel();
			this.statusBarPanelLV = new System.Windows.Forms.StatusBarPanel();
			this.tbTreeView = new System.Windows.Forms.ToolBar();
			this.tbBack = new System.Windows.Forms.ToolBarButton();
			this.tbForward = new System.Windows.Forms.ToolBarButton();
			this.tbHome = new System.Windows.Forms.ToolBarButton();
			this.tbGoTo = new System.Windows.Forms.ToolBarButton();
			this.contextMenuGoTo = new System.Windows.Forms.ContextMenu();
			this.menuItemContextGoToToday = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToCompanies = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToContacts = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToGroup = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToNews = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToProject = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToScan = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToTypes = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToWeb = new System.Windows.Forms.MenuItem();
			this.menuItemContextGoToFav = new System.Windows.Forms.MenuItem();
			this.tbSeparator1 = new System.Windows.Forms.ToolBarButton();
			this.tbCreateNew = new System.Windows.Forms.ToolBarButton();
			this.tbShowAll = new System.Windows.Forms.ToolBarButton();
			this.tbWorkspace = new System.Windows.Forms.ToolBarButton();
			this.tbWebSearch = new System.Windows.Forms.ToolBarButton();
			this.tbSeparator2 = new System.Windows.Forms.ToolBarButton();
			this.tbOrganize = new System.Windows.Forms.ToolBarButton();
			this.tbGoogle = new System.Windows.Forms.ToolBarButton();
			this.tbSeparator4 = new System.Windows.Forms.ToolBarButton();
			this.tbCompanies = new System.Windows.Forms.ToolBarButton();
			this.tbContacts = new System.Windows.Forms.ToolBarButton();
			this.tbSeparator3 = new System.Windows.Forms.ToolBarButton();
			this.tbCut = new System.Windows.Forms.ToolBarButton();
			this.tbCopy = new System.Windows.Forms.ToolBarButton();
			this.tbPaste = new System.Windows.Forms.ToolBarButton();
			this.tbMetaDataSearch = new System.Windows.Forms.ToolBarButton();
			this.tbWebService = new System.Windows.Forms.ToolBarButton();
			this.tbCheckNews = new System.Windows.Forms.ToolBarButton();
			this.tbAddNews = new System.Windows.Forms.ToolBarButton();
			this.tbBuyNow = new System.Windows.Forms.ToolBarButton();
			this.contextMenuToolBar = new System.Windows.Forms.ContextMenu();
			this.menuItemTBText = new System.Windows.Forms.MenuItem();
			this.tbImageList = new System.Windows.Forms.ImageList(this.components);
			this.panel1 = new System.Windows.Forms.Panel();
			this.treeViewMain = new System.Windows.Forms.TreeView();
			this.contextMenuTreeView = new System.Windows.Forms.ContextMenu();
			this.menuItemContextTVOpen = new System.Windows.Forms.MenuItem();
			this.menuItem11 = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVDelete = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVCopy = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVPaste = new System.Windows.Forms.MenuItem();
			this.menuItem17 = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVShowAll = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVSendEmail = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVAttachNew = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVNewAppt = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVNewNote = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVNewTask = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVSearchWeb = new System.Windows.Forms.MenuItem();
			this.menuItem13 = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVGoTo = new System.Windows.Forms.MenuItem();
			this.menuItemContextTVAddNew = new System.Windows.Forms.MenuItem();
			this.labelTreeView = new System.Windows.Forms.Label();
			this.toolBarTreeView = new System.Windows.Forms.ToolBar();
			this.contextMenuListview = new System.Windows.Forms.ContextMenu();
			this.menuItemOpenItem = new System.Windows.Forms.MenuItem();
			this.menuItem6 = new System.Windows.Forms.MenuItem();
			this.menuItemContextDelete = new System.Windows.Forms.MenuItem();
			this.menuItemContextCopy = new System.Windows.Forms.MenuItem();
			this.menuItemContextPaste = new System.Windows.Forms.MenuItem();
			this.menuItem8 = new System.Windows.Forms.MenuItem();
			this.menuItemContextSendEmail = new System.Windows.Forms.MenuItem();
			this.menuItemContextSearchWeb = new System.Windows.Forms.MenuItem();
			this.menuItem16 = new System.Windows.Forms.MenuItem();
			this.menuItemContextLVGoTo = new System.Windows.Forms.MenuItem();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panel2 = new System.Windows.Forms.Panel();
			this.labelItemType = new System.Windows.Forms.Label();
			this.labelFindbox = new System.Windows.Forms.Label();
			this.pbMain = new System.Windows.Forms.PictureBox();
			this.comboBoxTypes = new System.Windows.Forms.ComboBox();
			this.labelListViewMain = new System.Windows.Forms.Label();
			this.listViewMain = new System.Windows.Forms.ListView();
			this.textBoxFilter = new System.Windows.Forms.TextBox();
			this.buttonClear = new System.Windows.Forms.Button();
			this.toolBarListViews = new System.Windows.Forms.ToolBar();
			this.toolBarListViewMain = new System.Windows.Forms.ToolBar();
			this.panelGoogle = new System.Windows.Forms.Panel();
			this.dataGridGoogle = new GoogleSearchLibraries.GoogleSearchResultDataGrid();
			this.panelGoogleTop = new System.Windows.Forms.Panel();
			this.googleLinkLabel = new System.Windows.Forms.LinkLabel();
			this.pictureBoxGoogle = new System.Windows.Forms.PictureBox();
			this.textBoxGoogleFilter = new System.Windows.Forms.TextBox();
			this.labelGoogleType = new System.Windows.Forms.Label();
			this.comboBoxGoogleTypes = new MetaDataControls.IconComboBox();
			this.googleImageList = new System.Windows.Forms.ImageList(this.components);
			this.buttonGoogleClear = new System.Windows.Forms.Button();
			this.labelGoogleFind = new System.Windows.Forms.Label();
			this.buttonGoogleSearch = new System.Windows.Forms.Button();
			this.textBoxGoogle = new System.Windows.Forms.TextBox();
			this.pbAdvGoogle = new System.Windows.Forms.PictureBox();
			this.smallImageList = new System.Windows.Forms.ImageList(this.components);
			this.largeImageList = new System.Windows.Forms.ImageList(this.components);
			this.rightButtonDragMenu = new System.Windows.Forms.ContextMenu();
			this.menuItemCopyHere = new System.Windows.Forms.MenuItem();
			this.menuItemMoveHere = new System.Windows.Forms.MenuItem();
			this.menuItem10 = new System.Windows.Forms.MenuItem();
			this.menuItemDragCancel = new System.Windows.Forms.MenuItem();
			this.mainMenu2 = new System.Windows.Forms.MainMenu();
			this.panelHold = new System.Windows.Forms.Panel();
			this.labelHold = new System.Windows.Forms.Label();
			this.pbHold = new System.Windows.Forms.PictureBox();
			this.listViewHold = new System.Windows.Forms.ListView();
			this.toolBarHold = new System.Windows.Forms.ToolBar();
			this.toolTipMain = new System.Windows.Forms.ToolTip(this.components);
			this.textBox1 = new System.Windows.Forms.TextBox();
			this.panelListViews = new System.Windows.Forms.Panel();
			this.splitter2 = new System.Windows.Forms.Splitter();
			this.menuItem12 = new System.Windows.Forms.MenuItem();
			this.helpProviderJalrolio = new System.Windows.Forms.HelpProvider();
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanelTV)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanelLV)).BeginInit();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panelGoogle.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridGoogle)).BeginInit();
			this.panelGoogleTop.SuspendLayout();
			this.panelHold.SuspendLayout();
			this.panelListViews.SuspendLayout();
			this.SuspendLayout();
			// 
			// mainMenu1
			// 
			this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItem1,
																					  this.menuItem2,
																					  this.menuItemView,
																					  this.menuItemWorkspace,
																					  this.menuItemTools,
																					  this.menuItemLinks,
																					  this.menuItemHelp});
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 0;
			this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItemNewGroup,
																					  this.menuItemNew,
																					  this.menuItem9,
																					  this.menuItemExit});
			this.menuItem1.Text = "File";
			// 
			// menuItemNewGroup
			// 
			this.menuItemNewGroup.Index = 0;
			this.menuItemNewGroup.Shortcut = System.Windows.Forms.Shortcut.F2;
			this.menuItemNewGroup.Text = "New Grouping";
			this.menuItemNewGroup.Visible = false;
			this.menuItemNewGroup.Click += new System.EventHandler(this.menuItemNewGroup_Click);
			// 
			// menuItemNew
			// 
			this.menuItemNew.Index = 1;
			this.menuItemNew.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						this.menuItemNewMetaFolder,
																						this.menuItemNewOutlookItem});
			this.menuItemNew.Text = "New";
			// 
			// menuItemNewMetaFolder
			// 
			this.menuItemNewMetaFolder.Index = 0;
			this.menuItemNewMetaFolder.Text = "Jalrolio Folder";
			this.menuItemNewMetaFolder.Click += new System.EventHandler(this.menuItemNewMetaFolder_Click);
			// 
			// menuItemNewOutlookItem
			// 
			this.menuItemNewOutlookItem.Index = 1;
			this.menuItemNewOutlookItem.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								this.menuItemNewEmail,
																								this.menuItemNewAppt,
																								this.menuItemNewContact,
																								this.menuItemNewTask,
																								this.menuItemNewNote});
			this.menuItemNewOutlookItem.Text = "Outlook Item";
			// 
			// menuItemNewEmail
			// 
			this.menuItemNewEmail.Index = 0;
			this.menuItemNewEmail.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftM;
			this.menuItemNewEmail.Text = "Mail Message";
			this.menuItemNewEmail.Click += new System.EventHandler(this.menuItemNewEmail_Click);
			// 
			// menuItemNewAppt
			// 
			this.menuItemNewAppt.Index = 1;
			this.menuItemNewAppt.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftA;
			this.menuItemNewAppt.Text = "Appointment";
			this.menuItemNewAppt.Click += new System.EventHandler(this.menuItemNewAppt_Click);
			// 
			// menuItemNewContact
			// 
			this.menuItemNewContact.Index = 2;
			this.menuItemNewContact.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC;
			this.menuItemNewContact.Text = "Contact";
			this.menuItemNewContact.Click += new System.EventHandler(this.menuItemNewContact_Click);
			// 
			// menuItemNewTask
			// 
			this.menuItemNewTask.Index = 3;
			this.menuItemNewTask.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftK;
			this.menuItemNewTask.Text = "Task";
			this.menuItemNewTask.Click += new System.EventHandler(this.menuItemNewTask_Click);
			// 
			// menuItemNewNote
			// 
			this.menuItemNewNote.Index = 4;
			this.menuItemNewNote.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftN;
			this.menuItemNewNote.Text = "Note";
			this.menuItemNewNote.Click += new System.EventHandler(this.menuItemNewNote_Click);
			// 
			// menuItem9
			// 
			this.menuItem9.Index = 2;
			this.menuItem9.Text = "-";
			// 
			// menuItemExit
			// 
			this.menuItemExit.Index = 3;
			this.menuItemExit.Text = "Exit";
			this.menuItemExit.Click += new System.EventHandler(this.menuItemExit_Click);
			// 
			// menuItem2
			// 
			this.menuItem2.Index = 1;
			this.menuItem2.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																					  this.menuItemNodeLabelEdit,
																					  this.menuItemCut,
																					  this.menuItemCopy,
																					  this.menuItemPaste,
																					  this.menuItem3,
																					  this.menuItemSelectAll,
																					  this.menuItemDelete});
			this.menuItem2.Text = "Edit";
			// 
			// menuItemNodeLabelEdit
			// 
			this.menuItemNodeLabelEdit.Enabled = false;
			this.menuItemNodeLabelEdit.Index = 0;
			this.menuItemNodeLabelEdit.Shortcut = System.Windows.Forms.Shortcut.F4;
			this.menuItemNodeLabelEdit.Text = "Edit Label";
			this.menuItemNodeLabelEdit.Visible = false;
			this.menuItemNodeLabelEdit.Click += new System.EventHandler(this.menuItemNodeLabelEdit_Click);
			// 
			// menuItemCut
			// 
			this.menuItemCut.Index = 1;
			this.menuItemCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX;
			this.menuItemCut.Text = "Cut";
			this.menuItemCut.Visible = false;
			this.menuItemCut.Click += new System.EventHandler(this.menuItemCut_Click);
			// 
			// menuItemCopy
			// 
			this.menuItemCopy.Index = 2;
			this.menuItemCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC;
			this.menuItemCopy.Text = "Copy";
			this.menuItemCopy.Click += new System.EventHandler(this.menuItemCopy_Click);
			// 
			// menuItemPaste
			// 
			this.menuItemPaste.Index = 3;
			this.menuItemPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV;
			this.menuItemPaste.Text = "Paste";
			this.menuItemPaste.Click += new System.EventHandler(this.menuItemPaste_Click);
			// 
			// menuItem3
			// 
			this.menuItem3.Index = 4;
			this.menuItem3.Text = "-";
			// 
			// menuItemSelectAll
			// 
			this.menuItemSelectAll.Index = 5;
			this.menuItemSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA;
			this.menuItemSelectAll.Text = "Select All";
			this.menuItemSelectAll.Click += new System.EventHandler(this.menuItemSelectAll_Click);
			// 
			// menuItemDelete
			// 
			this.menuItemDelete.Index = 6;
			this.menuItemDelete.Shortcut = System.Windows.Forms.Shortcut.Del;
			this.menuItemDelete.Text = "Delete";
			this.menuItemDelete.Click += new System.EventHandler(this.menuItemDelete_Click);
			// 
			// menuItemView
			// 
			this.menuItemView.Index = 2;
			this.menuItemView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemViaFolders,
																						 this.menuItem14,
																						 this.menuItemLarge,
																						 this.menuItemSmall,
																						 this.menuItemList,
																						 this.menuItemDetails,
																						 this.menuItem7,
																						 this.menuItemRefresh,
																						 this.menuItemRefreshAll,
																						 this.menuItemUnassigned,
																						 this.menuItem4,
																						 this.menuItemShowAll,
																						 this.menuItem5});
			this.menuItemView.Text = "View";
			// 
			// menuItemViaFolders
			// 
			this.menuItemViaFolders.Index = 0;
			this.menuItemViaFolders.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							   this.menuItemVCalendar,
																							   this.menuItemVCompanies,
																							   this.menuItemVContacts,
																							   this.menuItemVEmail,
																							   this.menuItemVWorkspace,
																							   this.menuItemVGroupings,
																							   this.menuItemVApplications,
																							   this.menuItemVKeywords,
																							   this.menuItemVProjects,
																							   this.menuItemVFolders,
																							   this.menuItemVWebsites,
																							   this.menuItemVNews});
			this.menuItemViaFolders.Text = "Jalrolio Folders";
			// 
			// menuItemVCalendar
			// 
			this.menuItemVCalendar.Checked = true;
			this.menuItemVCalendar.Index = 0;
			this.menuItemVCalendar.Text = "Calendar";
			this.menuItemVCalendar.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVCompanies
			// 
			this.menuItemVCompanies.Checked = true;
			this.menuItemVCompanies.Index = 1;
			this.menuItemVCompanies.Text = "Companies";
			this.menuItemVCompanies.Visible = false;
			this.menuItemVCompanies.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVContacts
			// 
			this.menuItemVContacts.Checked = true;
			this.menuItemVContacts.Index = 2;
			this.menuItemVContacts.Text = "Contacts";
			this.menuItemVContacts.Visible = false;
			this.menuItemVContacts.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVEmail
			// 
			this.menuItemVEmail.Checked = true;
			this.menuItemVEmail.Index = 3;
			this.menuItemVEmail.Text = "Email";
			this.menuItemVEmail.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVWorkspace
			// 
			this.menuItemVWorkspace.Checked = true;
			this.menuItemVWorkspace.Index = 4;
			this.menuItemVWorkspace.Text = "Workspace";
			this.menuItemVWorkspace.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVGroupings
			// 
			this.menuItemVGroupings.Checked = true;
			this.menuItemVGroupings.Index = 5;
			this.menuItemVGroupings.Text = "Groupings";
			this.menuItemVGroupings.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVApplications
			// 
			this.menuItemVApplications.Checked = true;
			this.menuItemVApplications.Index = 6;
			this.menuItemVApplications.Text = "Item Types";
			this.menuItemVApplications.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVKeywords
			// 
			this.menuItemVKeywords.Index = 7;
			this.menuItemVKeywords.Text = "Keywords";
			this.menuItemVKeywords.Visible = false;
			this.menuItemVKeywords.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVProjects
			// 
			this.menuItemVProjects.Checked = true;
			this.menuItemVProjects.Index = 8;
			this.menuItemVProjects.Text = "Projects";
			this.menuItemVProjects.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVFolders
			// 
			this.menuItemVFolders.Checked = true;
			this.menuItemVFolders.Index = 9;
			this.menuItemVFolders.Text = "Scanned Content";
			this.menuItemVFolders.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVWebsites
			// 
			this.menuItemVWebsites.Checked = true;
			this.menuItemVWebsites.Index = 10;
			this.menuItemVWebsites.Text = "Websites";
			this.menuItemVWebsites.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItemVNews
			// 
			this.menuItemVNews.Checked = true;
			this.menuItemVNews.Index = 11;
			this.menuItemVNews.Text = "News Updates";
			this.menuItemVNews.Click += new System.EventHandler(this.menuItemVFolders_Click);
			// 
			// menuItem14
			// 
			this.menuItem14.Index = 1;
			this.menuItem14.Text = "-";
			// 
			// menuItemLarge
			// 
			this.menuItemLarge.Index = 2;
			this.menuItemLarge.Text = "Large Icon";
			this.menuItemLarge.Click += new System.EventHandler(this.menuItemViewItem_Click);
			// 
			// menuItemSmall
			// 
			this.menuItemSmall.Index = 3;
			this.menuItemSmall.Text = "Small Icon";
			this.menuItemSmall.Visible = false;
			this.menuItemSmall.Click += new System.EventHandler(this.menuItemViewItem_Click);
			// 
			// menuItemList
			// 
			this.menuItemList.Index = 4;
			this.menuItemList.Text = "List";
			this.menuItemList.Click += new System.EventHandler(this.menuItemViewItem_Click);
			// 
			// menuItemDetails
			// 
			this.menuItemDetails.Index = 5;
			this.menuItemDetails.Text = "Details";
			this.menuItemDetails.Click += new System.EventHandler(this.menuItemViewItem_Click);
			// 
			// menuItem7
			// 
			this.menuItem7.Index = 6;
			this.menuItem7.Text = "-";
			// 
			// menuItemRefresh
			// 
			this.menuItemRefresh.Index = 7;
			this.menuItemRefresh.Text = "Refresh";
			this.menuItemRefresh.Click += new System.EventHandler(this.menuItemRefresh_Click);
			// 
			// menuItemRefreshAll
			// 
			this.menuItemRefreshAll.Index = 8;
			this.menuItemRefreshAll.Text = "Refresh All";
			this.menuItemRefreshAll.Click += new System.EventHandler(this.menuItemRefreshAll_Click);
			// 
			// menuItemUnassigned
			// 
			this.menuItemUnassigned.Index = 9;
			this.menuItemUnassigned.Text = "Unassigned";
			this.menuItemUnassigned.Click += new System.EventHandler(this.menuItemUnassigned_Click);
			// 
			// menuItem4
			// 
			this.menuItem4.Index = 10;
			this.menuItem4.Text = "-";
			// 
			// menuItemShowAll
			// 
			this.menuItemShowAll.Index = 11;
			this.menuItemShowAll.Shortcut = System.Windows.Forms.Shortcut.CtrlS;
			this.menuItemShowAll.Text = "Show All";
			this.menuItemShowAll.Click += new System.EventHandler(this.menuItemShowAll_Click);
			// 
			// menuItem5
			// 
			this.menuItem5.Index = 12;
			this.menuItem5.Shortcut = System.Windows.Forms.Shortcut.CtrlG;
			this.menuItem5.Text = "Go to Contact";
			this.menuItem5.Visible = false;
			this.menuItem5.Click += new System.EventHandler(this.menuItem5_Click);
			// 
			// menuItemWorkspace
			// 
			this.menuItemWorkspace.Index = 3;
			this.menuItemWorkspace.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							   this.menuItemGoToFavs,
																							   this.menuItemAddToFavs});
			this.menuItemWorkspace.Text = "Workspace";
			this.menuItemWorkspace.Visible = false;
			// 
			// menuItemGoToFavs
			// 
			this.menuItemGoToFavs.Index = 0;
			this.menuItemGoToFavs.Text = "Go To Workspace";
			this.menuItemGoToFavs.Click += new System.EventHandler(this.menuItemGoToFavs_Click);
			// 
			// menuItemAddToFavs
			// 
			this.menuItemAddToFavs.Index = 1;
			this.menuItemAddToFavs.Text = "Add to Workspace";
			this.menuItemAddToFavs.Click += new System.EventHandler(this.menuItemAddToFavs_Click);
			// 
			// menuItemTools
			// 
			this.menuItemTools.Index = 4;
			this.menuItemTools.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						  this.menuItemHome,
																						  this.menuItemSetHome,
																						  this.menuItemSendMail,
																						  this.menuItem15,
																						  this.menuItemFirstScan,
																						  this.menuItem18,
																						  this.menuItemScan,
																						  this.menuItemActScanner,
																						  this.menuItemOutlookScanner,
																						  this.menuItemCreateMetaData,
																						  this.menuItemMapiScanner,
																						  this.menuItemOptions});
			this.menuItemTools.Text = "Tools";
			// 
			// menuItemHome
			// 
			this.menuItemHome.Index = 0;
			this.menuItemHome.Shortcut = System.Windows.Forms.Shortcut.CtrlF1;
			this.menuItemHome.Text = "Home";
			this.menuItemHome.Visible = false;
			this.menuItemHome.Click += new System.EventHandler(this.menuItemHome_Click);
			// 
			// menuItemSetHome
			// 
			this.menuItemSetHome.Index = 1;
			this.menuItemSetHome.Shortcut = System.Windows.Forms.Shortcut.CtrlH;
			this.menuItemSetHome.Text = "Set Home";
			this.menuItemSetHome.Click += new System.EventHandler(this.menuItemSetHome_Click);
			// 
			// menuItemSendMail
			// 
			this.menuItemSendMail.Index = 2;
			this.menuItemSendMail.Shortcut = System.Windows.Forms.Shortcut.CtrlE;
			this.menuItemSendMail.Text = "Send Email";
			this.menuItemSendMail.Click += new System.EventHandler(this.menuItemSendMail_Click_1);
			// 
			// menuItem15
			// 
			this.menuItem15.Index = 3;
			this.menuItem15.Text = "-";
			// 
			// menuItemFirstScan
			// 
			this.menuItemFirstScan.Index = 4;
			this.menuItemFirstScan.Text = "Add Content";
			this.menuItemFirstScan.Click += new System.EventHandler(this.menuItemFirstScan_Click);
			// 
			// menuItem18
			// 
			this.menuItem18.Index = 5;
			this.menuItem18.Text = "-";
			// 
			// menuItemScan
			// 
			this.menuItemScan.Index = 6;
			this.menuItemScan.Text = "File Scanner";
			this.menuItemScan.Visible = false;
			this.menuItemScan.Click += new System.EventHandler(this.menuItemScan_Click);
			// 
			// menuItemActScanner
			// 
			this.menuItemActScanner.Index = 7;
			this.menuItemActScanner.Text = "ACT! Scanner";
			this.menuItemActScanner.Visible = false;
			this.menuItemActScanner.Click += new System.EventHandler(this.menuItemActScanner_Click);
			// 
			// menuItemOutlookScanner
			// 
			this.menuItemOutlookScanner.Index = 8;
			this.menuItemOutlookScanner.Text = "Microsoft Outlook Scanner";
			this.menuItemOutlookScanner.Visible = false;
			this.menuItemOutlookScanner.Click += new System.EventHandler(this.menuItemOutlookScanner_Click);
			// 
			// menuItemCreateMetaData
			// 
			this.menuItemCreateMetaData.Index = 9;
			this.menuItemCreateMetaData.Text = "Create MetaData Folders";
			this.menuItemCreateMetaData.Visible = false;
			this.menuItemCreateMetaData.Click += new System.EventHandler(this.menuItemCreateMetaData_Click);
			// 
			// menuItemMapiScanner
			// 
			this.menuItemMapiScanner.Index = 10;
			this.menuItemMapiScanner.Text = "Outlook Express Scanner (Mapi Scanner)";
			this.menuItemMapiScanner.Visible = false;
			this.menuItemMapiScanner.Click += new System.EventHandler(this.menuItemMapiScanner_Click);
			// 
			// menuItemOptions
			// 
			this.menuItemOptions.Index = 11;
			this.menuItemOptions.Text = "Options";
			this.menuItemOptions.Click += new System.EventHandler(this.menuItemOptions_Click);
			// 
			// menuItemLinks
			// 
			this.menuItemLinks.Index = 5;
			this.menuItemLinks.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						  this.menuItemWebService,
																						  this.menuItemRefer,
																						  this.menuItemGotoWeb});
			this.menuItemLinks.Text = "Links";
			this.menuItemLinks.Visible = false;
			// 
			// menuItemWebService
			// 
			this.menuItemWebService.Index = 0;
			this.menuItemWebService.Text = "Web Service";
			this.menuItemWebService.Visible = false;
			this.menuItemWebService.Click += new System.EventHandler(this.menuItemWebServiceSetup_Click);
			// 
			// menuItemRefer
			// 
			this.menuItemRefer.Index = 1;
			this.menuItemRefer.Shortcut = System.Windows.Forms.Shortcut.CtrlR;
			this.menuItemRefer.Text = "Tell a Friend";
			this.menuItemRefer.Click += new System.EventHandler(this.menuItemRefer_Click);
			// 
			// menuItemGotoWeb
			// 
			this.menuItemGotoWeb.Index = 2;
			this.menuItemGotoWeb.Text = "Go To Web Site";
			this.menuItemGotoWeb.Visible = false;
			this.menuItemGotoWeb.Click += new System.EventHandler(this.menuItemGotoWeb_Click);
			// 
			// menuItemHelp
			// 
			this.menuItemHelp.Index = 6;
			this.menuItemHelp.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																						 this.menuItemClearData,
																						 this.menuItemReIndex,
																						 this.menuItemDropIndexes,
																						 this.menuItemClearRules,
																						 this.menuItemCleanUpIndexes,
																						 this.menuItemServices,
																						 this.menuItem20,
																						 this.menuItemOpenHelp,
																						 this.menuItemHelpOnline,
																						 this.menuItemNews,
																						 this.menuItemGettingStarted,
																						 this.menuItemTechSupport,
																						 this.menuItem19,
																						 this.menuItemAbout,
																						 this.menuItemRegister});
			this.menuItemHelp.Text = "Help";
			// 
			// menuItemClearData
			// 
			this.menuItemClearData.Index = 0;
			this.menuItemClearData.Text = "Clear Data";
			this.menuItemClearData.Visible = false;
			this.menuItemClearData.Click += new System.EventHandler(this.menuItemClearDatabase_Click);
			// 
			// menuItemReIndex
			// 
			this.menuItemReIndex.Index = 1;
			this.menuItemReIndex.Text = "Create Indexes";
			this.menuItemReIndex.Visible = false;
			this.menuItemReIndex.Click += new System.EventHandler(this.menuItemReIndex_Click);
			// 
			// menuItemDropIndexes
			// 
			this.menuItemDropIndexes.Index = 2;
			this.menuItemDropIndexes.Text = "Drop Indexes";
			this.menuItemDropIndexes.Visible = false;
			this.menuItemDropIndexes.Click += new System.EventHandler(this.menuItemDropIndexes_Click);
			// 
			// menuItemClearRules
			// 
			this.menuItemClearRules.Index = 3;
			this.menuItemClearRules.Text = "Clear Rules";
			this.menuItemClearRules.Visible = false;
			this.menuItemClearRules.Click += new System.EventHandler(this.menuItemClearRules_Click);
			// 
			// menuItemCleanUpIndexes
			// 
			this.menuItemCleanUpIndexes.Index = 4;
			this.menuItemCleanUpIndexes.Text = "Cleanup Duplicate Indexes";
			this.menuItemCleanUpIndexes.Visible = false;
			this.menuItemCleanUpIndexes.Click += new System.EventHandler(this.menuItemCleanUpIndexes_Click);
			// 
			// menuItemServices
			// 
			this.menuItemServices.Index = 5;
			this.menuItemServices.Text = "Manage Services";
			this.menuItemServices.Visible = false;
			this.menuItemServices.Click += new System.EventHandler(this.menuItemServices_Click);
			// 
			// menuItem20
			// 
			this.menuItem20.Index = 6;
			this.menuItem20.Text = "-";
			this.menuItem20.Visible = false;
			// 
			// menuItemOpenHelp
			// 
			this.menuItemOpenHelp.Index = 7;
			this.menuItemOpenHelp.Text = "Jalrolio Help";
			this.menuItemOpenHelp.Click += new System.EventHandler(this.menuItemOpenHelp_Click);
			// 
			// menuItemHelpOnline
			// 
			this.menuItemHelpOnline.Index = 8;
			this.menuItemHelpOnline.Text = "Online Documentation";
			this.menuItemHelpOnline.Click += new System.EventHandler(this.menuItemHelpOnline_Click);
			// 
			// menuItemNews
			// 
			this.menuItemNews.Index = 9;
			this.menuItemNews.Text = "Online News ";
			this.menuItemNews.Visible = false;
			this.menuItemNews.Click += new System.EventHandler(this.menuItemNewsOnline_Click);
			// 
			// menuItemGettingStarted
			// 
			this.menuItemGettingStarted.Index = 10;
			this.menuItemGettingStarted.Text = "Getting Started";
			this.menuItemGettingStarted.Click += new System.EventHandler(this.menuItemGettingStarted_Click);
			// 
			// menuItemTechSupport
			// 
			this.menuItemTechSupport.Index = 11;
			this.menuItemTechSupport.Text = "Technical Support";
			this.menuItemTechSupport.Click += new System.EventHandler(this.menuItemTechSupport_Click);
			// 
			// menuItem19
			// 
			this.menuItem19.Index = 12;
			this.menuItem19.Text = "-";
			// 
			// menuItemAbout
			// 
			this.menuItemAbout.Index = 13;
			this.menuItemAbout.Text = "About Jalrolio";
			this.menuItemAbout.Click += new System.EventHandler(this.menuItemAbout_Click);
			// 
			// menuItemRegister
			// 
			this.menuItemRegister.Index = 14;
			this.menuItemRegister.Text = "Register";
			this.menuItemRegister.Click += new System.EventHandler(this.menuItemRegister_Click);
			// 
			// menuItemShowContact
			// 
			this.menuItemShowContact.Index = -1;
			this.menuItemShowContact.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftS;
			this.menuItemShowContact.Text = "Show Contacts";
			this.menuItemShowContact.Click += new System.EventHandler(this.menuItemShowContact_Click);
			// 
			// menuItemListviewTips
			// 
			this.menuItemListviewTips.Index = -1;
			this.menuItemListviewTips.Text = "Item Tips";
			this.menuItemListviewTips.Click += new System.EventHandler(this.menuItemListviewTips_Click);
			// 
			// statusBar1
			// 
			this.statusBar1.Location = new System.Drawing.Point(0, 601);
			this.statusBar1.Name = "statusBar1";
			this.statusBar1.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
																						   this.statusBarPanelTV,
																						   this.statusBarPanelLV});
			this.statusBar1.ShowPanels = true;
			this.statusBar1.Size = new System.Drawing.Size(1066, 23);
			this.statusBar1.TabIndex = 0;
			this.statusBar1.Text = "0";
			// 
			// statusBarPanelTV
			// 
			this.statusBarPanelTV.Width = 1134;
			// 
			// statusBarPanelLV
			// 
			this.statusBarPanelLV.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents;
			this.statusBarPanelLV.Width = 10;
			// 
			// tbTreeView
			// 
			this.tbTreeView.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
			this.tbTreeView.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
																						  this.tbBack,
																						  this.tbForward,
																						  this.tbHome,
																						  this.tbGoTo,
																						  this.tbSeparator1,
																						  this.tbCreateNew,
																						  this.tbShowAll,
																						  this.tbWorkspace,
																						  this.tbWebSearch,
																						  this.tbSeparator2,
																						  this.tbOrganize,
																						  this.tbGoogle,
																						  this.tbSeparator4,
																						  this.tbCompanies,
																						  this.tbContacts,
																						  this.tbSeparator3,
																						  this.tbCut,
																						  this.tbCopy,
																						  this.tbPaste,
																						  this.tbMetaDataSearch,
																						  this.tbWebService,
																						  this.tbCheckNews,
																						  this.tbAddNews,
																						  this.tbBuyNow});
			this.tbTreeView.CausesValidation = false;
			this.tbTreeView.ContextMenu = this.contextMenuToolBar;
			this.tbTreeView.DropDownArrows = true;
			this.tbTreeView.ImageList = this.tbImageList;
			this.tbTreeView.Location = new System.Drawing.Point(0, 0);
			this.tbTreeView.Name = "tbTreeView";
			this.tbTreeView.ShowToolTips = true;
			this.tbTreeView.Size = new System.Drawing.Size(1066, 96);
			this.tbTreeView.TabIndex = 0;
			this.tbTreeView.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right;
			this.tbTreeView.ButtonDropDown += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tbTreeView_ButtonDropDown);
			this.tbTreeView.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.tbTreeView_ButtonClick);
			// 
			// tbBack
			// 
			this.tbBack.ImageIndex = 26;
			this.tbBack.ToolTipText = "Go Back";
			// 
			// tbForward
			// 
			this.tbForward.ImageIndex = 27;
			this.tbForward.ToolTipText = "Go Forward";
			// 
			// tbHome
			// 
			this.tbHome.ImageIndex = 23;
			// 
			// tbGoTo
			// 
			this.tbGoTo.DropDownMenu = this.contextMenuGoTo;
			this.tbGoTo.ImageIndex = 31;
			this.tbGoTo.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
			this.tbGoTo.Text = "Go To Today";
			this.tbGoTo.ToolTipText = "Go to Today directory";
			// 
			// contextMenuGoTo
			// 
			this.contextMenuGoTo.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																							this.menuItemContextGoToToday,
																							this.menuItemContextGoToCompanies,
																							this.menuItemContextGoToContacts,
																							this.menuItemContextGoToGroup,
																							this.menuItemContextGoToNews,
																							this.menuItemContextGoToProject,
																							this.menuItemContextGoToScan,
																							this.menuItemContextGoToTypes,
																							this.menuItemContextGoToWeb,
																							this.menuItemContextGoToFav});
			// 
			// menuItemContextGoToToday
			// 
			this.menuItemContextGoToToday.Index = 0;
			this.menuItemContextGoToToday.Text = "Go To Today";
			this.menuItemContextGoToToday.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToCompanies
			// 
			this.menuItemContextGoToCompanies.Index = 1;
			this.menuItemContextGoToCompanies.Text = "Go To Companies";
			this.menuItemContextGoToCompanies.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToContacts
			// 
			this.menuItemContextGoToContacts.Index = 2;
			this.menuItemContextGoToContacts.Text = "Go To Contacts";
			this.menuItemContextGoToContacts.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToGroup
			// 
			this.menuItemContextGoToGroup.Index = 3;
			this.menuItemContextGoToGroup.Text = "Go To Groupings";
			this.menuItemContextGoToGroup.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToNews
			// 
			this.menuItemContextGoToNews.Index = 4;
			this.menuItemContextGoToNews.Text = "Go To News Sites";
			this.menuItemContextGoToNews.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToProject
			// 
			this.menuItemContextGoToProject.Index = 5;
			this.menuItemContextGoToProject.Text = "Go To Projects";
			this.menuItemContextGoToProject.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToScan
			// 
			this.menuItemContextGoToScan.Index = 6;
			this.menuItemContextGoToScan.Text = "Go To Scanned Content";
			this.menuItemContextGoToScan.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToTypes
			// 
			this.menuItemContextGoToTypes.Index = 7;
			this.menuItemContextGoToTypes.Text = "Go To Types";
			this.menuItemContextGoToTypes.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToWeb
			// 
			this.menuItemContextGoToWeb.Index = 8;
			this.menuItemContextGoToWeb.Text = "Go To Web Sites";
			this.menuItemContextGoToWeb.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// menuItemContextGoToFav
			// 
			this.menuItemContextGoToFav.Index = 9;
			this.menuItemContextGoToFav.Text = "Go To Workspace";
			this.menuItemContextGoToFav.Click += new System.EventHandler(this.menuItemContextGoTo_Click);
			// 
			// tbSeparator1
			// 
			this.tbSeparator1.DropDownMenu = this.contextMenuGoTo;
			this.tbSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
			// 
			// tbCreateNew
			// 
			this.tbCreateNew.ImageIndex = 21;
			this.tbCreateNew.Text = "New Folder";
			this.tbCreateNew.ToolTipText = "Create New Folder";
			// 
			// tbShowAll
			// 
			this.tbShowAll.ImageIndex = 16;
			this.tbShowAll.Text = "Show All";
			this.tbShowAll.ToolTipText = "Show All Items For Folder";
			// 
			// tbWorkspace
			// 
			this.tbWorkspace.ImageIndex = 17;
			this.tbWorkspace.Text = "Add To Workspace";
			this.tbWorkspace.ToolTipText = "Add Items to Workspace";
			// 
			// tbWebSearch
			// 
			this.tbWebSearch.ImageIndex = 22;
			this.tbWebSearch.Text = "Web Search";
			this.tbWebSearch.ToolTipText = "Open Web Browser";
			// 
			// tbSeparator2
			// 
			this.tbSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
			// 
			// tbOrganize
			// 
			this.tbOrganize.ImageIndex = 18;
			this.tbOrganize.Text = " Organize";
			this.tbOrganize.ToolTipText = "Click to Organize a Company, Contact, Project, or Group easily by dragging items" +
				" from the Find Panel to the Organize Panel.";
			// 
			// tbGoogle
			// 
			this.tbGoogle.ImageIndex = 39;
			this.tbGoogle.Text = "Open Google Desktop";
			this.tbGoogle.ToolTipText = "Search for item content with Google\'s Desktop Search";
			// 
			// tbSeparator4
			// 
			this.tbSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
			// 
			// tbCompanies
			// 
			this.tbCompanies.ImageIndex = 19;
			this.tbCompanies.Text = "Companies";
			this.tbCompanies.ToolTipText = "Go To Companies";
			this.tbCompanies.Visible = false;
			// 
			// tbContacts
			// 
			this.tbContacts.ImageIndex = 20;
			this.tbContacts.Text = "Contacts";
			this.tbContacts.ToolTipText = "Go To Contacts";
			this.tbContacts.Visible = false;
			// 
			// tbSeparator3
			// 
			this.tbSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator;
			this.tbSeparator3.Visible = false;
			// 
			// tbCut
			// 
			this.tbCut.ImageIndex = 10;
			this.tbCut.Visible = false;
			// 
			// tbCopy
			// 
			this.tbCopy.ImageIndex = 9;
			this.tbCopy.Visible = false;
			// 
			// tbPaste
			// 
			this.tbPaste.ImageIndex = 11;
			this.tbPaste.Visible = false;
			// 
			// tbMetaDataSearch
			// 
			this.tbMetaDataSearch.ImageIndex = 7;
			this.tbMetaDataSearch.Visible = false;
			// 
			// tbWebService
			// 
			this.tbWebService.ImageIndex = 6;
			this.tbWebService.Visible = false;
			// 
			// tbCheckNews
			// 
			this.tbCheckNews.ImageIndex = 28;
			this.tbCheckNews.Text = "Receive News";
			this.tbCheckNews.ToolTipText = "Check News Sites For Updated Articles";
			// 
			// tbAddNews
			// 
			this.tbAddNews.ImageIndex = 29;
			this.tbAddNews.Text = "Add News";
			this.tbAddNews.ToolTipText = "Find News Site to Subscribe to";
			// 
			// tbBuyNow
			// 
			this.tbBuyNow.ImageIndex = 38;
			this.tbBuyNow.Text = "Buy Now";
			this.tbBuyNow.Visible = false;
			// 
			// contextMenuToolBar
			// 
			this.contextMenuToolBar.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								this.menuItemTBText});
			this.contextMenuToolBar.Popup += new System.EventHandler(this.contextMenuToolBar_Popup);
			// 
			// menuItemTBText
			// 
			this.menuItemTBText.Index = 0;
			this.menuItemTBText.Text = "Hide Text Labels";
			this.menuItemTBText.Click += new System.EventHandler(this.menuItemTBText_Click);
			// 
			// tbImageList
			// 
			this.tbImageList.ImageSize = new System.Drawing.Size(24, 24);
			this.tbImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("tbImageList.ImageStream")));
			this.tbImageList.TransparentColor = System.Drawing.Color.FromArgb(((System.Byte)(204)), ((System.Byte)(204)), ((System.Byte)(204)));
			// 
			// panel1
			// 
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.treeViewMain,
																				 this.labelTreeView,
																				 this.toolBarTreeView});
			this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
			this.panel1.Location = new System.Drawing.Point(0, 96);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(307, 505);
			this.panel1.TabIndex = 6;
			// 
			// treeViewMain
			// 
			this.treeViewMain.AllowDrop = true;
			this.treeViewMain.ContextMenu = this.contextMenuTreeView;
			this.treeViewMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.helpProviderJalrolio.SetHelpString(this.treeViewMain, "");
			this.treeViewMain.HideSelection = false;
			this.treeViewMain.ImageIndex = -1;
			this.treeViewMain.Location = new System.Drawing.Point(0, 22);
			this.treeViewMain.Name = "treeViewMain";
			this.treeViewMain.SelectedImageIndex = -1;
			this.helpProviderJalrolio.SetShowHelp(this.treeViewMain, true);
			this.treeViewMain.Size = new System.Drawing.Size(307, 483);
			this.treeViewMain.TabIndex = 1;
			this.toolTipMain.SetToolTip(this.treeViewMain, "Click on a folder name to see its contents in the list to the right. Click the + " +
				"sign to open the tree and select a subfolder. ");
			// 
			// contextMenuTreeView
			// 
			this.contextMenuTreeView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								 this.menuItemContextTVOpen,
																								 this.menuItem11,
																								 this.menuItemContextTVDelete,
																								 this.menuItemContextTVCopy,
																								 this.menuItemContextTVPaste,
																								 this.menuItem17,
																								 this.menuItemContextTVShowAll,
																								 this.menuItemContextTVSendEmail,
																								 this.menuItemContextTVAttachNew,
																								 this.menuItemContextTVSearchWeb,
																								 this.menuItem13,
																								 this.menuItemContextTVGoTo,
																								 this.menuItemContextTVAddNew});
			// 
			// menuItemContextTVOpen
			// 
			this.menuItemContextTVOpen.Index = 0;
			this.menuItemContextTVOpen.Text = "Open";
			this.menuItemContextTVOpen.Click += new System.EventHandler(this.menuItemOpenItem_Click);
			// 
			// menuItem11
			// 
			this.menuItem11.Index = 1;
			this.menuItem11.Text = "-";
			// 
			// menuItemContextTVDelete
			// 
			this.menuItemContextTVDelete.Index = 2;
			this.menuItemContextTVDelete.Text = "Delete";
			this.menuItemContextTVDelete.Click += new System.EventHandler(this.menuItemContextTVDelete_Click);
			// 
			// menuItemContextTVCopy
			// 
			this.menuItemContextTVCopy.Index = 3;
			this.menuItemContextTVCopy.Text = "Copy";
			this.menuItemContextTVCopy.Click += new System.EventHandler(this.menuItemContextTVCopy_Click);
			// 
			// menuItemContextTVPaste
			// 
			this.menuItemContextTVPaste.Index = 4;
			this.menuItemContextTVPaste.Text = "Paste";
			this.menuItemContextTVPaste.Click += new System.EventHandler(this.menuItemContextTVPaste_Click);
			// 
			// menuItem17
			// 
			this.menuItem17.Index = 5;
			this.menuItem17.Text = "-";
			// 
			// menuItemContextTVShowAll
			// 
			this.menuItemContextTVShowAll.Index = 6;
			this.menuItemContextTVShowAll.Text = "Show All";
			this.menuItemContextTVShowAll.Click += new System.EventHandler(this.menuItemContextTVShowAll_Click);
			// 
			// menuItemContextTVSendEmail
			// 
			this.menuItemContextTVSendEmail.Index = 7;
			this.menuItemContextTVSendEmail.Text = "Send Email";
			this.menuItemContextTVSendEmail.Click += new System.EventHandler(this.menuItemContextTVSendEmail_Click);
			// 
			// menuItemContextTVAttachNew
			// 
			this.menuItemContextTVAttachNew.Index = 8;
			this.menuItemContextTVAttachNew.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																									   this.menuItemContextTVNewAppt,
																									   this.menuItemContextTVNewNote,
																									   this.menuItemContextTVNewTask});
			this.menuItemContextTVAttachNew.Text = "Attach New Outlook Item";
			this.menuItemContextTVAttachNew.Visible = false;
			// 
			// menuItemContextTVNewAppt
			// 
			this.menuItemContextTVNewAppt.Index = 0;
			this.menuItemContextTVNewAppt.Text = "Appointment Item";
			this.menuItemContextTVNewAppt.Click += new System.EventHandler(this.menuItemContextTVNewOutlookItem_Click);
			// 
			// menuItemContextTVNewNote
			// 
			this.menuItemContextTVNewNote.Index = 1;
			this.menuItemContextTVNewNote.Text = "Note Item";
			this.menuItemContextTVNewNote.Click += new System.EventHandler(this.menuItemContextTVNewOutlookItem_Click);
			// 
			// menuItemContextTVNewTask
			// 
			this.menuItemContextTVNewTask.Index = 2;
			this.menuItemContextTVNewTask.Text = "Task Item";
			this.menuItemContextTVNewTask.Click += new System.EventHandler(this.menuItemContextTVNewOutlookItem_Click);
			// 
			// menuItemContextTVSearchWeb
			// 
			this.menuItemContextTVSearchWeb.Index = 9;
			this.menuItemContextTVSearchWeb.Text = "Search the Web";
			this.menuItemContextTVSearchWeb.Click += new System.EventHandler(this.menuItemContextTVSearchWeb_Click);
			// 
			// menuItem13
			// 
			this.menuItem13.Index = 10;
			this.menuItem13.Text = "-";
			// 
			// menuItemContextTVGoTo
			// 
			this.menuItemContextTVGoTo.Index = 11;
			this.menuItemContextTVGoTo.Text = "Go To Contact";
			this.menuItemContextTVGoTo.Click += new System.EventHandler(this.menuItemContextTVGoTo_Click);
			// 
			// menuItemContextTVAddNew
			// 
			this.menuItemContextTVAddNew.Index = 12;
			this.menuItemContextTVAddNew.Text = "Add New";
			this.menuItemContextTVAddNew.Click += new System.EventHandler(this.menuItemContextTVAddNew_Click);
			// 
			// labelTreeView
			// 
			this.labelTreeView.Location = new System.Drawing.Point(6, 5);
			this.labelTreeView.Name = "labelTreeView";
			this.labelTreeView.Size = new System.Drawing.Size(170, 15);
			this.labelTreeView.TabIndex = 3;
			this.labelTreeView.Text = "Jalrolio Navigation Panel";
			this.labelTreeView.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			this.toolTipMain.SetToolTip(this.labelTreeView, "Click on a folder name to see its contents in the list to the right. Click the + " +
				"sign to open the tree and select a subfolder. ");
			// 
			// toolBarTreeView
			// 
			this.toolBarTreeView.ButtonSize = new System.Drawing.Size(16, 16);
			this.toolBarTreeView.DropDownArrows = true;
			this.toolBarTreeView.Location = new System.Drawing.Point(0, 0);
			this.toolBarTreeView.Name = "toolBarTreeView";
			this.toolBarTreeView.ShowToolTips = true;
			this.toolBarTreeView.Size = new System.Drawing.Size(307, 22);
			this.toolBarTreeView.TabIndex = 2;
			// 
			// contextMenuListview
			// 
			this.contextMenuListview.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								 this.menuItemOpenItem,
																								 this.menuItem6,
																								 this.menuItemContextDelete,
																								 this.menuItemContextCopy,
																								 this.menuItemContextPaste,
																								 this.menuItem8,
																								 this.menuItemContextSendEmail,
																								 this.menuItemContextSearchWeb,
																								 this.menuItem16,
																								 this.menuItemContextLVGoTo});
			// 
			// menuItemOpenItem
			// 
			this.menuItemOpenItem.Index = 0;
			this.menuItemOpenItem.Text = "Open ";
			this.menuItemOpenItem.Click += new System.EventHandler(this.menuItemOpenItem_Click);
			// 
			// menuItem6
			// 
			this.menuItem6.Index = 1;
			this.menuItem6.Text = "-";
			// 
			// menuItemContextDelete
			// 
			this.menuItemContextDelete.Index = 2;
			this.menuItemContextDelete.Text = "Delete";
			this.menuItemContextDelete.Click += new System.EventHandler(this.menuItemContextDelete_Click);
			// 
			// menuItemContextCopy
			// 
			this.menuItemContextCopy.Index = 3;
			this.menuItemContextCopy.Text = "Copy";
			this.menuItemContextCopy.Click += new System.EventHandler(this.menuItemContextCopy_Click);
			// 
			// menuItemContextPaste
			// 
			this.menuItemContextPaste.Index = 4;
			this.menuItemContextPaste.Text = "Paste";
			this.menuItemContextPaste.Click += new System.EventHandler(this.menuItemContextPaste_Click);
			// 
			// menuItem8
			// 
			this.menuItem8.Index = 5;
			this.menuItem8.Text = "-";
			// 
			// menuItemContextSendEmail
			// 
			this.menuItemContextSendEmail.Index = 6;
			this.menuItemContextSendEmail.Text = "Send Email";
			this.menuItemContextSendEmail.Click += new System.EventHandler(this.menuItemContextSendEmail_Click);
			// 
			// menuItemContextSearchWeb
			// 
			this.menuItemContextSearchWeb.Index = 7;
			this.menuItemContextSearchWeb.Text = "Search the Web";
			this.menuItemContextSearchWeb.Click += new System.EventHandler(this.menuItemContextSearchWeb_Click);
			// 
			// menuItem16
			// 
			this.menuItem16.Index = 8;
			this.menuItem16.Text = "-";
			// 
			// menuItemContextLVGoTo
			// 
			this.menuItemContextLVGoTo.Index = 9;
			this.menuItemContextLVGoTo.Text = "Go To Contact";
			this.menuItemContextLVGoTo.Click += new System.EventHandler(this.menuItemContextLVGoTo_Click);
			// 
			// splitter1
			// 
			this.splitter1.Location = new System.Drawing.Point(307, 96);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(4, 505);
			this.splitter1.TabIndex = 7;
			this.splitter1.TabStop = false;
			// 
			// panel2
			// 
			this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
																				 this.labelItemType,
																				 this.labelFindbox,
																				 this.pbMain,
																				 this.comboBoxTypes,
																				 this.labelListViewMain,
																				 this.listViewMain,
																				 this.textBoxFilter,
																				 this.buttonClear,
																				 this.toolBarListViews,
																				 this.toolBarListViewMain});
			this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel2.Location = new System.Drawing.Point(0, 0);
			this.panel2.Name = "panel2";
			this.panel2.Size = new System.Drawing.Size(394, 505);
			this.panel2.TabIndex = 8;
			// 
			// labelItemType
			// 
			this.labelItemType.Location = new System.Drawing.Point(10, 29);
			this.labelItemType.Name = "labelItemType";
			this.labelItemType.Size = new System.Drawing.Size(38, 14);
			this.labelItemType.TabIndex = 14;
			this.labelItemType.Text = "Type:";
			this.labelItemType.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.toolTipMain.SetToolTip(this.labelItemType, "Select the type of items you want to see to quickly narrow down the number of item" +
				"s in the Find panel.");
			// 
			// labelFindbox
			// 
			this.helpProviderJalrolio.SetHelpString(this.labelFindbox, "Type text in here to quickly find items in the List Panel");
			this.labelFindbox.Location = new System.Drawing.Point(176, 29);
			this.labelFindbox.Name = "labelFindbox";
			this.helpProviderJalrolio.SetShowHelp(this.labelFindbox, true);
			this.labelFindbox.Size = new System.Drawing.Size(34, 14);
			this.labelFindbox.TabIndex = 17;
			this.labelFindbox.Text = "Find:";
			this.labelFindbox.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.toolTipMain.SetToolTip(this.labelFindbox, "Enter text here to find items in the Find panel. This will find items with the le" +
				"tters you enter anywhere in the name or description of the item.");
			// 
			// pbMain
			// 
			this.pbMain.Image = ((System.Drawing.Image)(resources.GetObject("pbMain.Image")));
			this.pbMain.Location = new System.Drawing.Point(5, 3);
			this.pbMain.Name = "pbMain";
			this.pbMain.Size = new System.Drawing.Size(27, 15);
			this.pbMain.TabIndex = 7;
			this.pbMain.TabStop = false;
			this.pbMain.Visible = false;
			// 
			// comboBoxTypes
			// 
			this.comboBoxTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxTypes.DropDownWidth = 300;
			this.comboBoxTypes.ItemHeight = 16;
			this.comboBoxTypes.Location = new System.Drawing.Point(49, 25);
			this.comboBoxTypes.MaxDropDownItems = 12;
			this.comboBoxTypes.Name = "comboBoxTypes";
			this.comboBoxTypes.Size = new System.Drawing.Size(118, 24);
			this.comboBoxTypes.TabIndex = 12;
			this.toolTipMain.SetToolTip(this.comboBoxTypes, "Select the type of items you want to see to quickly narrow down the number of item" +
				"s in the Find panel.");
			this.comboBoxTypes.SelectedIndexChanged += new System.EventHandler(this.comboBoxTypes_SelectedIndexChanged);
			// 
			// labelListViewMain
			// 
			this.labelListViewMain.Location = new System.Drawing.Point(32, 5);
			this.labelListViewMain.Name = "labelListViewMain";
			this.labelListViewMain.Size = new System.Drawing.Size(402, 15);
			this.labelListViewMain.TabIndex = 8;
			this.labelListViewMain.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			this.labelListViewMain.Visible = false;
			// 
			// listViewMain
			// 
			this.listViewMain.AllowDrop = true;
			this.listViewMain.ContextMenu = this.contextMenuListview;
			this.listViewMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.helpProviderJalrolio.SetHelpNavigator(this.listViewMain, System.Windows.Forms.HelpNavigator.Find);
			this.listViewMain.HideSelection = false;
			this.listViewMain.Location = new System.Drawing.Point(0, 52);
			this.listViewMain.Name = "listViewMain";
			this.helpProviderJalrolio.SetShowHelp(this.listViewMain, true);
			this.listViewMain.Size = new System.Drawing.Size(394, 453);
			this.listViewMain.TabIndex = 5;
			this.listViewMain.View = System.Windows.Forms.View.Details;
			this.listViewMain.KeyDown += new System.Windows.Forms.KeyEventHandler(this.listViewMain_KeyDown);
			this.listViewMain.MouseDown += new System.Windows.Forms.MouseEventHandler(this.listViewMain_MouseDown);
			this.listViewMain.Click += new System.EventHandler(this.listViewMain_Click);
			this.listViewMain.ItemActivate += new System.EventHandler(this.listViewMain_ItemActivate);
			this.listViewMain.DoubleClick += new System.EventHandler(this.listViewMain_DoubleClick);
			this.listViewMain.MouseUp += new System.Windows.Forms.MouseEventHandler(this.listViewMain_MouseUp);
			this.listViewMain.DragOver += new System.Windows.Forms.DragEventHandler(this.listViewMain_DragOver);
			this.listViewMain.MouseHover += new System.EventHandler(this.listViewMain_MouseHover);
			this.listViewMain.DragDrop += new System.Windows.Forms.DragEventHandler(this.listViewMain_DragDrop);
			this.listViewMain.DragEnter += new System.Windows.Forms.DragEventHandler(this.listViewMain_DragEnter);
			this.listViewMain.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listViewMain_ColumnClick);
			this.listViewMain.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.listViewMain_ItemDrag);
			this.listViewMain.DragLeave += new System.EventHandler(this.listViewMain_DragLeave);
			this.listViewMain.SelectedIndexChanged += new System.EventHandler(this.listViewMain_SelectedIndexChanged);
			// 
			// textBoxFilter
			// 
			this.helpProviderJalrolio.SetHelpKeyword(this.textBoxFilter, "Finding");
			this.helpProviderJalrolio.SetHelpNavigator(this.textBoxFilter, System.Windows.Forms.HelpNavigator.Topic);
			this.helpProviderJalrolio.SetHelpString(this.textBoxFilter, "HelpFind.htm");
			this.textBoxFilter.Location = new System.Drawing.Point(212, 25);
			this.textBoxFilter.Name = "textBoxFilter";
			this.helpProviderJalrolio.SetShowHelp(this.textBoxFilter, true);
			this.textBoxFilter.Size = new System.Drawing.Size(164, 22);
			this.textBoxFilter.TabIndex = 15;
			this.textBoxFilter.Text = "<Type search text here>";
			this.toolTipMain.SetToolTip(this.textBoxFilter, "Enter text here to find items in the Find panel. This will find items with the le" +
				"tters you enter anywhere in the name or description of the item.");
			this.textBoxFilter.TextChanged += new System.EventHandler(this.textBoxFilter_TextChanged);
			this.textBoxFilter.Enter += new System.EventHandler(this.textBoxFilter_Enter);
			// 
			// buttonClear
			// 
			this.buttonClear.Location = new System.Drawing.Point(378, 25);
			this.buttonClear.Name = "buttonClear";
			this.buttonClear.Size = new System.Drawing.Size(49, 22);
			this.buttonClear.TabIndex = 18;
			this.buttonClear.Text = "Clear";
			this.buttonClear.Click += new System.EventHandler(this.buttonClear_Click);
			// 
			// toolBarListViews
			// 
			this.toolBarListViews.ButtonSize = new System.Drawing.Size(24, 24);
			this.toolBarListViews.DropDownArrows = true;
			this.toolBarListViews.Location = new System.Drawing.Point(0, 22);
			this.toolBarListViews.Name = "toolBarListViews";
			this.toolBarListViews.ShowToolTips = true;
			this.toolBarListViews.Size = new System.Drawing.Size(394, 30);
			this.toolBarListViews.TabIndex = 0;
			this.toolBarListViews.Resize += new System.EventHandler(this.toolBarListViews_Resize);
			// 
			// toolBarListViewMain
			// 
			this.toolBarListViewMain.ButtonSize = new System.Drawing.Size(16, 16);
			this.toolBarListViewMain.CausesValidation = false;
			this.toolBarListViewMain.ContextMenu = this.contextMenuGoTo;
			this.toolBarListViewMain.DropDownArrows = true;
			this.toolBarListViewMain.Location = new System.Drawing.Point(0, 0);
			this.toolBarListViewMain.Name = "toolBarListViewMain";
			this.toolBarListViewMain.ShowToolTips = true;
			this.toolBarListViewMain.Size = new System.Drawing.Size(394, 22);
			this.toolBarListViewMain.TabIndex = 6;
			this.toolBarListViewMain.Visible = false;
			// 
			// panelGoogle
			// 
			this.panelGoogle.Controls.AddRange(new System.Windows.Forms.Control[] {
																					  this.dataGridGoogle,
																					  this.panelGoogleTop});
			this.panelGoogle.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelGoogle.Location = new System.Drawing.Point(0, 22);
			this.panelGoogle.Name = "panelGoogle";
			this.panelGoogle.Size = new System.Drawing.Size(358, 483);
			this.panelGoogle.TabIndex = 9;
			this.panelGoogle.Visible = false;
			// 
			// dataGridGoogle
			// 
			this.dataGridGoogle.AllowDrop = true;
			this.dataGridGoogle.BackgroundColor = System.Drawing.SystemColors.Window;
			this.dataGridGoogle.CaptionVisible = false;
			this.dataGridGoogle.DataMember = "";
			this.dataGridGoogle.DoAutoSizing = true;
			this.dataGridGoogle.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridGoogle.GridImageList = null;
			this.dataGridGoogle.HeaderForeColor = System.Drawing.SystemColors.ControlText;
			this.dataGridGoogle.Location = new System.Drawing.Point(0, 78);
			this.dataGridGoogle.Name = "dataGridGoogle";
			this.dataGridGoogle.ReadOnly = true;
			this.dataGridGoogle.RowHeadersVisible = false;
			this.dataGridGoogle.Size = new System.Drawing.Size(358, 405);
			this.dataGridGoogle.TabIndex = 1;
			// 
			// panelGoogleTop
			// 
			this.panelGoogleTop.Controls.AddRange(new System.Windows.Forms.Control[] {
																						 this.googleLinkLabel,
																						 this.pictureBoxGoogle,
																						 this.textBoxGoogleFilter,
																						 this.labelGoogleType,
																						 this.comboBoxGoogleTypes,
																						 this.buttonGoogleClear,
																						 this.labelGoogleFind,
																						 this.buttonGoogleSearch,
																						 this.textBoxGoogle,
																						 this.pbAdvGoogle});
			this.panelGoogleTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.panelGoogleTop.Location = new System.Drawing.Point(0, 0);
			this.panelGoogleTop.Name = "panelGoogleTop";
			this.panelGoogleTop.Size = new System.Drawing.Size(358, 78);
			this.panelGoogleTop.TabIndex = 0;
			// 
			// googleLinkLabel
			// 
			this.googleLinkLabel.Location = new System.Drawing.Point(2, 57);
			this.googleLinkLabel.Name = "googleLinkLabel";
			this.googleLinkLabel.Size = new System.Drawing.Size(340, 19);
			this.googleLinkLabel.TabIndex = 10;
			this.googleLinkLabel.TabStop = true;
			this.googleLinkLabel.Text = "Search the web";
			this.googleLinkLabel.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.googleLinkLabel_LinkClicked);
			// 
			// pictureBoxGoogle
			// 
			this.pictureBoxGoogle.Image = ((System.Drawing.Image)(resources.GetObject("pictureBoxGoogle.Image")));
			this.pictureBoxGoogle.Location = new System.Drawing.Point(2, 6);
			this.pictureBoxGoogle.Name = "pictureBoxGoogle";
			this.pictureBoxGoogle.Size = new System.Drawing.Size(17, 16);
			this.pictureBoxGoogle.TabIndex = 9;
			this.pictureBoxGoogle.TabStop = false;
			// 
			// textBoxGoogleFilter
			// 
			this.textBoxGoogleFilter.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxGoogleFilter.Location = new System.Drawing.Point(132, 30);
			this.textBoxGoogleFilter.Name = "textBoxGoogleFilter";
			this.textBoxGoogleFilter.Size = new System.Drawing.Size(164, 22);
			this.textBoxGoogleFilter.TabIndex = 3;
			this.textBoxGoogleFilter.Text = "";
			this.textBoxGoogleFilter.TextChanged += new System.EventHandler(this.textBoxGoogleFilter_TextChanged);
			// 
			// labelGoogleType
			// 
			this.labelGoogleType.Location = new System.Drawing.Point(2, 33);
			this.labelGoogleType.Name = "labelGoogleType";
			this.labelGoogleType.Size = new System.Drawing.Size(36, 17);
			this.labelGoogleType.TabIndex = 8;
			this.labelGoogleType.Text = "Type:";
			this.labelGoogleType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// comboBoxGoogleTypes
			// 
			this.comboBoxGoogleTypes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.comboBoxGoogleTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxGoogleTypes.DropDownWidth = 200;
			this.comboBoxGoogleTypes.ImageList = this.googleImageList;
			this.comboBoxGoogleTypes.Location = new System.Drawing.Point(38, 30);
			this.comboBoxGoogleTypes.Name = "comboBoxGoogleTypes";
			this.comboBoxGoogleTypes.Size = new System.Drawing.Size(47, 23);
			this.comboBoxGoogleTypes.TabIndex = 7;
			this.comboBoxGoogleTypes.SelectedIndexChanged += new System.EventHandler(this.comboBoxGoogleTypes_SelectedIndexChanged);
			// 
			// googleImageList
			// 
			this.googleImageList.ImageSize = new System.Drawing.Size(16, 16);
			this.googleImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("googleImageList.ImageStream")));
			this.googleImageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// buttonGoogleClear
			// 
			this.buttonGoogleClear.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonGoogleClear.Location = new System.Drawing.Point(298, 30);
			this.buttonGoogleClear.Name = "buttonGoogleClear";
			this.buttonGoogleClear.Size = new System.Drawing.Size(55, 22);
			this.buttonGoogleClear.TabIndex = 6;
			this.buttonGoogleClear.Text = "Clear";
			this.buttonGoogleClear.Click += new System.EventHandler(this.buttonGoogleClear_Click);
			// 
			// labelGoogleFind
			// 
			this.labelGoogleFind.Location = new System.Drawing.Point(92, 33);
			this.labelGoogleFind.Name = "labelGoogleFind";
			this.labelGoogleFind.Size = new System.Drawing.Size(40, 17);
			this.labelGoogleFind.TabIndex = 5;
			this.labelGoogleFind.Text = "Find:";
			this.labelGoogleFind.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// buttonGoogleSearch
			// 
			this.buttonGoogleSearch.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonGoogleSearch.Location = new System.Drawing.Point(298, 3);
			this.buttonGoogleSearch.Name = "buttonGoogleSearch";
			this.buttonGoogleSearch.Size = new System.Drawing.Size(55, 24);
			this.buttonGoogleSearch.TabIndex = 1;
			this.buttonGoogleSearch.Text = "Search";
			this.buttonGoogleSearch.Click += new System.EventHandler(this.buttonGoogleSearch_Click);
			// 
			// textBoxGoogle
			// 
			this.textBoxGoogle.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right)));
			this.textBoxGoogle.Location = new System.Drawing.Point(23, 3);
			this.textBoxGoogle.Name = "textBoxGoogle";
			this.textBoxGoogle.Size = new System.Drawing.Size(273, 22);
			this.textBoxGoogle.TabIndex = 0;
			this.textBoxGoogle.Text = "";
			this.textBoxGoogle.KeyDown += new System.Windows.Forms.KeyEventHandler(this.textBoxGoogle_KeyDown);
			// 
			// pbAdvGoogle
			// 
			this.pbAdvGoogle.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.pbAdvGoogle.Image = ((System.Drawing.Image)(resources.GetObject("pbAdvGoogle.Image")));
			this.pbAdvGoogle.Location = new System.Drawing.Point(337, 7);
			this.pbAdvGoogle.Name = "pbAdvGoogle";
			this.pbAdvGoogle.Size = new System.Drawing.Size(22, 20);
			this.pbAdvGoogle.TabIndex = 2;
			this.pbAdvGoogle.TabStop = false;
			this.pbAdvGoogle.Visible = false;
			this.pbAdvGoogle.Click += new System.EventHandler(this.pbAdvGoogle_Click);
			this.pbAdvGoogle.MouseMove += new System.Windows.Forms.MouseEventHandler(this.pbAdvGoogle_MouseMove);
			this.pbAdvGoogle.MouseLeave += new System.EventHandler(this.pbAdvGoogle_MouseLeave);
			// 
			// smallImageList
			// 
			this.smallImageList.ImageSize = new System.Drawing.Size(16, 16);
			this.smallImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("smallImageList.ImageStream")));
			this.smallImageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// largeImageList
			// 
			this.largeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			this.largeImageList.ImageSize = new System.Drawing.Size(32, 32);
			this.largeImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("largeImageList.ImageStream")));
			this.largeImageList.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// rightButtonDragMenu
			// 
			this.rightButtonDragMenu.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
																								this.menuItemCopyHere,
																								this.menuItemMoveHere,
																								this.menuItem10,
																								this.menuItemDragCancel});
			// 
			// menuItemCopyHere
			// 
			this.menuItemCopyHere.Index = 0;
			this.menuItemCopyHere.Text = "Copy Here";
			this.menuItemCopyHere.Click += new System.EventHandler(this.menuItemCopyHere_Click);
			// 
			// menuItemMoveHere
			// 
			this.menuItemMoveHere.Index = 1;
			this.menuItemMoveHere.Text = "Move Here";
			this.menuItemMoveHere.Click += new System.EventHandler(this.menuItemMoveHere_Click);
			// 
			// menuItem10
			// 
			this.menuItem10.Index = 2;
			this.menuItem10.Text = "-";
			// 
			// menuItemDragCancel
			// 
			this.menuItemDragCancel.Index = 3;
			this.menuItemDragCancel.Text = "Cancel";
			// 
			// panelHold
			// 
			this.panelHold.Controls.AddRange(new System.Windows.Forms.Control[] {
																					this.labelHold,
																					this.panelGoogle,
																					this.listViewHold,
																					this.pbHold,
																					this.toolBarHold});
			this.panelHold.Dock = System.Windows.Forms.DockStyle.Right;
			this.panelHold.Location = new System.Drawing.Point(397, 0);
			this.panelHold.Name = "panelHold";
			this.panelHold.Size = new System.Drawing.Size(358, 505);
			this.panelHold.TabIndex = 9;
			this.panelHold.Visible = false;
			// 
			// labelHold
			// 
			this.labelHold.Location = new System.Drawing.Point(32, 5);
			this.labelHold.Name = "labelHold";
			this.labelHold.Size = new System.Drawing.Size(408, 15);
			this.labelHold.TabIndex = 3;
			this.labelHold.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// pbHold
			// 
			this.pbHold.Image = ((System.Drawing.Image)(resources.GetObject("pbHold.Image")));
			this.pbHold.Location = new System.Drawing.Point(5, 3);
			this.pbHold.Name = "pbHold";
			this.pbHold.Size = new System.Drawing.Size(27, 20);
			this.pbHold.TabIndex = 2;
			this.pbHold.TabStop = false;
			// 
			// listViewHold
			// 
			this.listViewHold.AllowDrop = true;
			this.listViewHold.ContextMenu = this.contextMenuListview;
			this.listViewHold.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listViewHold.Location = new System.Drawing.Point(0, 22);
			this.listViewHold.Name = "listViewHold";
			this.listViewHold.Size = new System.Drawing.Size(358, 483);
			this.listViewHold.TabIndex = 0;
			this.listViewHold.View = System.Windows.Forms.View.Details;
			this.listViewHold.KeyDown += new System.Windows.Forms.KeyEventHandler(this.listViewHold_KeyDown);
			this.listViewHold.MouseDown += new System.Windows.Forms.MouseEventHandler(this.listViewHold_MouseDown);
			this.listViewHold.Click += new System.EventHandler(this.listViewHold_Click);
			this.listViewHold.ItemActivate += new System.EventHandler(this.listViewHold_ItemActivate);
			this.listViewHold.DoubleClick += new System.EventHandler(this.listViewHold_DoubleClick);
			this.listViewHold.MouseUp += new System.Windows.Forms.MouseEventHandler(this.listViewHold_MouseUp);
			this.listViewHold.DragOver += new System.Windows.Forms.DragEventHandler(this.listViewHold_DragOver);
			this.listViewHold.MouseHover += new System.EventHandler(this.listViewHold_MouseHover);
			this.listViewHold.DragDrop += new System.Windows.Forms.DragEventHandler(this.listViewHold_DragDrop);
			this.listViewHold.DragEnter += new System.Windows.Forms.DragEventHandler(this.listViewHold_DragEnter);
			this.listViewHold.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listViewHold_ColumnClick);
			this.listViewHold.ItemDrag += new System.Windows.Forms.ItemDragEventHandler(this.listViewHold_ItemDrag);
			this.listViewHold.DragLeave += new System.EventHandler(this.listViewHold_DragLeave);
			this.listViewHold.SelectedIndexChanged += new System.EventHandler(this.listViewHold_SelectedIndexChanged);
			// 
			// toolBarHold
			// 
			this.toolBarHold.ButtonSize = new System.Drawing.Size(16, 16);
			this.toolBarHold.DropDownArrows = true;
			this.toolBarHold.Location = new System.Drawing.Point(0, 0);
			this.toolBarHold.Name = "toolBarHold";
			this.toolBarHold.ShowToolTips = true;
			this.toolBarHold.Size = new System.Drawing.Size(358, 22);
			this.toolBarHold.TabIndex = 1;
			// 
			// textBox1
			// 
			this.textBox1.Location = new System.Drawing.Point(604, 5);
			this.textBox1.Name = "textBox1";
			this.textBox1.Size = new System.Drawing.Size(64, 22);
			this.textBox1.TabIndex = 0;
			this.textBox1.Text = "textBox1";
			// 
			// panelListViews
			// 
			this.panelListViews.Controls.AddRange(new System.Windows.Forms.Control[] {
																						 this.panel2,
																						 this.splitter2,
																						 this.panelHold});
			this.panelListViews.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panelListViews.Location = new System.Drawing.Point(311, 96);
			this.panelListViews.Name = "panelListViews";
			this.panelListViews.Size = new System.Drawing.Size(755, 505);
			this.panelListViews.TabIndex = 17;
			// 
			// splitter2
			// 
			this.splitter2.Dock = System.Windows.Forms.DockStyle.Right;
			this.splitter2.Location = new System.Drawing.Point(394, 0);
			this.splitter2.Name = "splitter2";
			this.splitter2.Size = new System.Drawing.Size(3, 505);
			this.splitter2.TabIndex = 16;
			this.splitter2.TabStop = false;
			// 
			// menuItem12
			// 
			this.menuItem12.Index = -1;
			this.menuItem12.Text = "";
			// 
			// helpProviderJalrolio
			// 
			this.helpProviderJalrolio.HelpNamespace = @"F:\jalrolioDoc\jalrolio.chm";
			// 
			// MetaDataExplorerMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(6, 15);
			this.ClientSize = new System.Drawing.Size(1066, 624);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panelListViews,
																		  this.splitter1,
																		  this.panel1,
																		  this.statusBar1,
																		  this.tbTreeView});
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Menu = this.mainMenu1;
			this.Name = "MetaDataExplorerMain";
			this.helpProviderJalrolio.SetShowHelp(this, true);
			this.Text = "Jalrolio";
			this.Resize += new System.EventHandler(this.MetaDataExplorerMain_Resize);
			this.Closing += new System.ComponentModel.CancelEventHandler(this.MetaDataExplorerMain_Closing);
			this.Load += new System.EventHandler(this.MetaDataExplorerMain_Load);
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanelTV)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.statusBarPanelLV)).EndInit();
			this.panel1.ResumeLayout(false);
			this.panel2.ResumeLayout(false);
			this.panelGoogle.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridGoogle)).EndInit();
			this.panelGoogleTop.ResumeLayout(false);
			this.panelHold.ResumeLayout(false);
			this.panelListViews.ResumeLayout(false);
			this.ResumeLayout(false);

        }
	}
}
