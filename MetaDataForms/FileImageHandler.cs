/*
 * Maps item types from the explorer tree (file extensions, shell drives and directories, ACT!,
 * Outlook and MAPI items, and MD-prefixed folders) to indexes in a pair of shared small and large
 * ImageLists. Known types resolve to fixed StandardIcons positions through large switch
 * statements. Other types fall back to shell icons fetched through Win32Library, which are
 * appended to the image lists and cached in static hashtables keyed by type. Every table and list
 * is static, so all instances read and fill one cache, and a constructor must run first because it
 * creates the tables. GetImageIndex, GetOpenImageIndex and GetLargeImageIndex each accept a
 * MetaDataFolderType or its name, and HasMetaIcon tests a node's current index.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using System.Windows.Forms;
using System.IO;
using MetaDataServices;
using MetaDataExceptionManagement;
using Win32Library;

namespace MetaDataForms
{
	/// <summary>
	/// Holds no per-instance data: every field is static, so creating several handlers shares one
	/// set of caches and image lists.
	/// </summary>
	public class FileImageHandler
	{
		#region Private Data Members
		static Hashtable specialIcons;
		#endregion Private Data Members

		#region Protected Data Members
		/// <summary>
		/// Cache from uppercased type or extension (for example ".DOC" or ".URL") to the index its
		/// icon got in smallImageList; filled by GetImageIndex and the application-folder branch of
		/// GetOpenImageIndex.
		/// </summary>
		protected static Hashtable iconTable;
		
		/// <summary>
		/// Cache of open-state shell icons, keyed by the type string as passed in (not uppercased)
		/// and written only by GetOpenImageIndex's shell fallback.
		/// </summary>
		protected static Hashtable openIconTable;

		/// <summary>
		/// Cache for large-icon lookups; entries added alongside iconTable store the small-list
		/// index, while GetLargeImageIndex's own fallback stores the large-list index under the raw
		/// type.
		/// </summary>
		protected static Hashtable largeIconTable;

		/// <summary>
		/// Returned indexes point into this list; the StandardIcons values are handed back
		/// unchanged, so the images at those positions have to match the enum.
		/// </summary>
		protected static ImageList smallImageList;

		/// <summary>
		/// Receives one image for each icon appended to smallImageList in the closed-icon and
		/// open-icon paths, so both lists grow together there.
		/// </summary>
		protected static ImageList largeImageList;

		#endregion Protected Data Members

		#region Public Properties
		/// <summary>
		/// Exposes the shared static list, so every instance returns the same object that the most
		/// recent constructor assigned.
		/// </summary>
		public ImageList LargeIconImageList
		{
			get
			{
				return largeImageList;
			}
		}

		/// <summary>
		/// Same shared list the index methods append to; a control bound to it sees new shell icons
		/// as soon as a lookup adds them.
		/// </summary>
		public ImageList SmallIconImageList
		{
			get
			{
				return smallImageList;
			}
		}
		#endregion Public Properties

		#region Constructor
		/// <summary>
		/// Passes nulls, so both shared image lists are replaced by new empty ImageLists.
		/// </summary>
		public FileImageHandler() : this (null, null)
		{
		}
		
		/// <summary>
		/// Uses the given small list and replaces the large list with a new empty one.
		/// </summary>
		public FileImageHandler(ImageList smallList) : this (smallList, null)
		{
		}

		/// <summary>
		/// Creates the three caches only once per process, but reassigns both image lists on every
		/// call, so a later construction swaps the lists under earlier instances while the cached
		/// indexes remain.
		/// </summary>
		public FileImageHandler(ImageList smallList, ImageList largeList)
		{
			try
			{
				// Null checks keep caches filled by earlier instances; only a first construction
				// creates them.
				if (iconTable == null)
				{	
					iconTable = new Hashtable();
				}

				if (openIconTable == null)
				{	
					openIconTable = new Hashtable();
				}

				if (largeIconTable == null)
				{	
					largeIconTable = new Hashtable();
				}

				// A null argument gives a new empty list rather than keeping the previous one.
				if (smallList == null)
				{
					smallImageList = new ImageList();
				}
				else
				{
					smallImageList = smallList;
				}

				if (largeList == null)
				{
					largeImageList = new ImageList();
				}
				else
				{
					largeImageList = largeList;
				}

				if (specialIcons == null)
				{
					specialIcons = new Hashtable();
					specialIcons.Add(".EXE", ".EXE");
					specialIcons.Add(".ICO", ".ICO");
				}
			}
			catch (Exception ex)
			{
				// Reports through the shared exception handler and then rethrows, so construction
				// failures still reach the caller.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error processing constructor of MetaDataHandler.", ex);
				throw ex;
			}
		}
		#endregion Constructor

		#region Image Index Methods

		/// <summary>
		/// Positions of the built-in images in the image lists; the values are returned directly as
		/// indexes, and HasMetaIcon compares node indexes against them.
		/// </summary>
		public enum StandardIcons
		{
			FOLDER_ICON = 0,
			FOLDER_OPEN_ICON = 1,
			META_ICON	=	2,
			META_OPEN_ICON	=	3,
			UNKNOWN_FILE_ICON = 4,
			ACT_CONTACT = 5,
			ACT_CALL = 6,
			ACT_MEETING = 7,
			ACT_TODO = 8,
			ACT_ACTIVITY = 9,
			ACT_NOTE = 10,
			/// <summary>
			/// Shares the value 10 with ACT_NOTE, so history items and notes resolve to the same
			/// image.
			/// </summary>
			ACT_HISTORY = 10,
			OUTLOOK_CALENDAR = 11,
			OUTLOOK_CONTACT = 12,
			OUTLOOK_DRAFT = 13,
			OUTLOOK_INBOX = 14,
			OUTLOOK_JOURNAL = 15,
			OUTLOOK_MAIL = 16,
			OUTLOOK_NOTE = 17,
			OUTLOOK_OUTBOX = 18,
			OUTLOOK_SENT = 19,
			OUTLOOK_TASK = 20,
			OUTLOOK_TODAY = 21,
			OUTLOOK_MAILITEM = 22,
			ACT_DATA = 23,
			SEARCH_ICON = 24,
			META_SEARCH =	25,
			ACT_CONTACT_LIST = 26,
			ACT_ACTIVITY_LIST = 27,
			ACT_NOTE_LIST = 28,
			MAPI_APPLICATION = 29,
			MAPI_CONTACT = 30,
			MAPI_OPEN_MESSAGE = 31,
			MAPI_CLOSED_MESSAGE = 32,
			MAPI_INBOX = 33,
			MD_PERSON_DIRECTORY	=	34,
			MD_COMPANY_DIRECTORY	=	35,
			MD_GROUPING_DIRECTORY	=	36,
			MD_PROJECT_DIRECTORY	=	37,
			MD_SPECIAL_CALENDAR_DIRECTORY	=	38,
			MD_COMPANIES_DIRECTORY	=	39,
			MD_CONTACTS_DIRECTORY	=	40,
			MD_CALENDAR_DAY	=	41,
			MD_CALENDAR_WEEK	=	42,
			MD_CALENDAR_MONTH	=	43,
			MD_CALENDAR_YEAR	=	44,
			MD_PROJECTS	=	45,
			MD_CONTACT_DIRECTORY_OPEN	=	46,
			MD_COMPANY_DIRECTORY_OPEN	=	47,
			MD_GROUPING_DIRECTORY_OPEN	=	48,
			MD_PROJECT_DIRECTORY_OPEN	=	49,
			MD_CONTACTS_OPEN	=	50,
			MD_COMPANIES_OPEN	=	51,
			MD_SPECIAL_CALENDAR_OPEN	=	52,
			MD_SPECIAL_FAVORITES = 53,
			MD_SPECIAL_FAVORITES_OPEN = 54,
			MD_EMAIL_DIRECTORY = 55,
			MD_SCANNED_CONTENT = 56,
			MD_NEWS_CONTENT = 57,
			MD_NEWS_DIRECTORY = 58,
			MD_WEBSITE_DIRECTORY = 59,
			MD_TYPES_DIRECTORY = 60,
			GOOGLE_NONE = 61,
			GOOGLE_FILE = 62,
			GOOGLE_WORD = 63,
			GOOGLE_EXCEL = 64,
			GOOGLE_PDF = 65,
			GOOGLE_POWERPOINT = 66,
			GOOGLE_TEXT = 67,
			GOOGLE_WEB = 68,
			GOOGLE_EMAIL = 69,
			GOOGLE_EMAIL_ATTACH = 70,
			GOOGLE_CHAT = 71,
			GOOGLE_DESKTOP = 72,
		}

		/// <summary>
		/// Converts the enum to its member name and defers to the string overload, so enum members
		/// must be spelled like the string cases below to match them.
		/// </summary>
		public int GetImageIndex(MetaDataFolderType folderType, string folderName)
		{
			return GetImageIndex(Enum.GetName(typeof(MetaDataFolderType), folderType), folderName);
		}

		/// <summary>
		/// Resolves the closed (normal) icon index. Order: URL rewrite, cache hit, fixed switch on
		/// the raw type, MD prefix, then shell icon by extension or drive path; any exception
		/// yields UNKNOWN_FILE_ICON.
		/// </summary>
		public int GetImageIndex(string fileType, string fileFullName)
		{
			try
			{
				string key = "";

				if (fileFullName != null)
				{
					if (fileFullName.StartsWith("http://") ||
						fileFullName.StartsWith("https://"))
					{
						fileType = ".url";
						fileFullName = "url";
					}
				}

				// A null or blank type leaves the key empty; nothing stores an empty key, so such
				// input ends at the final UNKNOWN_FILE_ICON return.
				if (fileType != null &&
					fileType.Trim().Length > 0)
				{
					key = fileType.ToUpper();
				}
				// Cache lookup uses the uppercased key, while the switch below compares the
				// original casing, so ".doc" and ".DOC" share one cached entry.
				if (iconTable.Contains(key))
				{
					int iconIndx = (int)iconTable[key];

					// A cached index beyond the current list's size can occur after a constructor
					// replaced the shared list; such an entry is dropped and the icon is looked up
					// again.
					if (smallImageList.Images.Count > iconIndx &&
						smallImageList.Images[iconIndx] != null)
					{
						return iconIndx;
					}
					else
					{
						// Removing the stale entry lets the later iconTable.Add for this key
						// succeed without a duplicate-key error.
						iconTable.Remove(key);
					}
				}
				// Fixed mappings below return StandardIcons positions without touching the caches
				// or the image lists.
				if (key != null && key.Trim().Length > 0)
				{
					// Matching is exact and case-sensitive, and several types map to one icon,
					// such as the eleven calendar spellings that all give OUTLOOK_CALENDAR (11).
					switch (fileType)
					{
						case "OS_Directory":
						case "DIRECTORY":
						case "ROOT":
						case "MDSpecial_Start":
						{
							return (int)StandardIcons.FOLDER_ICON;
						}
						case "ACT! Contact":
						{
							return (int)StandardIcons.ACT_CONTACT;
						}
						case "ACT! Call":
						{
							return (int)StandardIcons.ACT_CALL;
						}
						case "ACT! Meeting":
						{
							return (int)StandardIcons.ACT_MEETING;
						}
						case "ACT! To-Do":
						{
							return (int)StandardIcons.ACT_TODO;
						}
						case "ACT! Activity":
						{
							return (int)StandardIcons.ACT_ACTIVITY;
						}
						case "ACT! Note":
						{
							return (int)StandardIcons.ACT_NOTE;
						}
						case "ACT! History":
						{
							return (int)StandardIcons.ACT_HISTORY;
						}
						case "ACT! Directory":
						case "ACT_Directory":
						{
							return (int)StandardIcons.ACT_DATA;
						}
						case "ACT_Company":
						case "ACT! Company":
						{
							return (int)StandardIcons.ACT_CONTACT_LIST;
						}
						case "ACT! Activities":
						case "ACT_Activities":
						{
							return (int)StandardIcons.ACT_ACTIVITY_LIST;
						}
						case "ACT! Notes":
						case "ACT_Notes":
						{
							return (int)StandardIcons.ACT_NOTE_LIST;
						}
						case "Outlook_Calendar":
						case "Outlook_Year":
						case "Outlook_Month":
						case "Outlook_Day":
						case "MAPI_Calendar":
						case "MAPI_Year":
						case "MAPI_Month":
						case "MAPI_Day":
						case "Outlook Appt":
						case "Outlook Calendar":
						case "Mapi Calendar":
						{
							return (int)StandardIcons.OUTLOOK_CALENDAR;
						}
						case "Outlook Journal":
						case "Outlook Journals":
						case "Outlook_Journals":
						{
							return (int)StandardIcons.OUTLOOK_JOURNAL;
						}
						case "Outlook Inbox":
						case "Outlook_Inbox":
						{
							return (int)StandardIcons.OUTLOOK_INBOX;
						}
						case "Outlook Mail":
						{
							return (int)StandardIcons.OUTLOOK_MAILITEM;
						}
						case "Outlook MailItems":
						case "Outlook_MailItems":
						{
							return (int)StandardIcons.OUTLOOK_MAIL;
						}
						case "Outlook Task":
						case "Outlook Tasks":
						case "Outlook_Tasks":
						{
							return (int)StandardIcons.OUTLOOK_TASK;
						}
						case "Outlook Contact":
						case "Outlook Contacts":
						case "Outlook Mail Sender":
						case "Outlook_Contacts":
						case "Outlook_Mail_Sender":
						{
							return (int)StandardIcons.OUTLOOK_CONTACT;
						}
						case "Outlook Note":
						case "Outlook Notes":
						case "Outlook_Notes":
						{
							return (int)StandardIcons.OUTLOOK_NOTE;
						}
						case "Outlook Today":
						case "Outlook_Today":
						{
							return (int)StandardIcons.OUTLOOK_TODAY;
						}
						case "Outlook Folder":
						case "Outlook_Folder":
						{
							return (int)StandardIcons.FOLDER_ICON;
						}
						case "Mapi Application":
						case "MAPI_Application":
						{
							return (int)StandardIcons.MAPI_APPLICATION;
						}
						case "Mapi Sender":
						case "Mapi Contact":
						case "MAPI_Sender":
						{
							return (int)StandardIcons.MAPI_CONTACT;
						}
						case "Mapi Open Message":
						case "Mapi Message":
						case "Mapi Mail":
						{
							return (int)StandardIcons.MAPI_OPEN_MESSAGE;
						}
						case "Mapi Closed Message":
						{
							return (int)StandardIcons.MAPI_CLOSED_MESSAGE;
						}
						case "Mapi Inbox":
						case "MAPI_Inbox":
						{
							return (int)StandardIcons.MAPI_INBOX;
						}
						case "MDAttr_Person_Directory":
						case "MDAttr_Person_Attributes":
						case "MDAttr_Person":
						{
							return (int)StandardIcons.MD_PERSON_DIRECTORY;
						}
						case "MDAttr_Directory_Directory":
						case "MDAttr_Directory_Attributes":
						case "MDAttr_Directory":
						{
							return (int)StandardIcons.MD_SCANNED_CONTENT;
						}
						case "MDAttr_News_Directory":
						case "MDAttr_News_Attributes":
						case "MDAttr_News":
						{
							return (int)StandardIcons.MD_NEWS_DIRECTORY;
						}
						case "MDAttr_Website_Directory":
						case "MDAttr_Website_Attributes":
						case "MDAttr_Website":
						{
							return (int)StandardIcons.MD_WEBSITE_DIRECTORY;
						}
						case "MDAttr_EmailAddress_Directory":
						case "MDAttr_EmailAddress_Attributes":
						case "MDAttr_EmailAddress":
						{
							return (int)StandardIcons.MD_EMAIL_DIRECTORY;
						}
						case "News Update":
						{
							return (int)StandardIcons.MD_NEWS_CONTENT;
						}
						case "MDAttr_Company_Directory":
						case "MDAttr_Company":
						case "MDAttr_Company_Attributes":
						{
							return (int)StandardIcons.MD_COMPANY_DIRECTORY;
						}
						case "MDAttr_Grouping_Directory":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Attributes":
						{
							return (int)StandardIcons.MD_GROUPING_DIRECTORY;
						}
						case "MDAttr_Project_Directory":
						case "MDAttr_Project":
						case "MDAttr_Project_Attributes":
						{
							return (int)StandardIcons.MD_PROJECTS;
						}
						case "MDFolder_Company_Attributes":
						{
							return (int)StandardIcons.MD_COMPANIES_DIRECTORY;
						}
						case "MDFolder_Person_Attributes":
						{
							return (int)StandardIcons.MD_CONTACTS_DIRECTORY;
						}
						case "MDFolder_Grouping_Attributes":
						{
							return (int)StandardIcons.MD_GROUPING_DIRECTORY;
						}
						case "MDFolder_Project_Attributes":
						{
							return (int)StandardIcons.MD_PROJECTS;
						}
						case "MDFolder_Directory_Attributes":
						{
							return (int)StandardIcons.MD_SCANNED_CONTENT;
						}
						case "MDFolder_News_Attributes":
						{
							return (int)StandardIcons.MD_NEWS_DIRECTORY;
						}
						case "MDFolder_Website_Attributes":
						{
							return (int)StandardIcons.MD_WEBSITE_DIRECTORY;
						}
						case "MDFolder_EmailAddress_Attributes":
						{
							return (int)StandardIcons.MD_EMAIL_DIRECTORY;
						}
						case "MDSpecial_Calendar":
						{
							return (int)StandardIcons.MD_SPECIAL_CALENDAR_DIRECTORY;
						}
						case "MDSpecial_Workspace":
						{
							return (int)StandardIcons.MD_SPECIAL_FAVORITES;
						}
						// Chooses by the folder's display name; e.g. ("MDFolder_SubDirectories",
						// "Companies") returns MD_COMPANIES_DIRECTORY (39).
						case "MDFolder_SubDirectories":
						{
							if (fileFullName == "Companies")
							{
								return (int)StandardIcons.MD_COMPANIES_DIRECTORY;
							}
							if (fileFullName == "Contacts")
							{
								return (int)StandardIcons.MD_CONTACTS_DIRECTORY;
							}
							if (fileFullName == "Groupings")
							{
								return (int)StandardIcons.MD_GROUPING_DIRECTORY;
							}
							if (fileFullName == "Projects")
							{
								return (int)StandardIcons.MD_PROJECTS;
							}
							if (fileFullName == "Scanned Content")
							{
								return (int)StandardIcons.MD_SCANNED_CONTENT;
							}
							if (fileFullName == "Types")
							{
								return (int)StandardIcons.MD_TYPES_DIRECTORY;
							}
							// An unlisted name leaves the switch and, because the type starts with
							// "MD", ends as META_ICON (2).
							break;
						}
						case "MDDate_Today":
						case "MDDate_Yesterday":
						case "MDAttr_Day":
						{
							return (int)StandardIcons.MD_CALENDAR_DAY;
						}
						case "MDDate_ThisWeek":
						case "MDDate_LastWeek":
						{
							return (int)StandardIcons.MD_CALENDAR_WEEK;
						}
						case "MDDate_ThisMonth":
						case "MDAttr_Month":
						case "MDDate_LastMonth":
						{
							return (int)StandardIcons.MD_CALENDAR_MONTH;
						}
						case "MDAttr_Year":
						{
							return (int)StandardIcons.MD_CALENDAR_YEAR;
						}
						// Picks a representative extension for each application group and shows
						// that extension's shell icon, for example "Audio Files" uses ".mp3";
						// unknown group names return META_ICON.
						case "MDFolder_Application_Attributes":
						{
							string extension = null;

							switch (fileFullName)
							{
								case "Audio Files":
								{
									extension = ".mp3";
									break;
								}
								case "Internet Files":
								{
									extension = ".htm";
									break;
								}
								case "Microsoft Office Files":
								{
									extension = ".doc";
									break;
								}
								case "Multimedia Files":
								{
									extension = ".gif";
									break;
								}
								case "Zip Files":
								{
									break;
								}
								default:
								{
									return (int)StandardIcons.META_ICON;
								}
							}

							// Only "Zip Files" leaves extension null, which is replaced here by
							// ".zip".
							if (extension == null)
							{
								extension = ".zip";
							}

							// Key is rebuilt from the extension so the result is shared with real
							// files of that type; a cached ".MP3" index is returned directly
							// without the stale-index check above.
							key = extension.ToUpper();
							if (iconTable.ContainsKey(key))
							{
								return (int)iconTable[key];
							}

							IntPtr hIcEx = IntPtr.Zero;
							// The call with true fetches the icon for the small list; the call
							// below with false fetches the one for the large list.
							hIcEx = Win32Library.Win32Functions.GetIconHandleFromExt(extension, true, false);
							
							// A zero or negative handle means no icon was found, and the caller
							// gets UNKNOWN_FILE_ICON (4) with nothing cached.
							if (hIcEx.ToInt32() > 0)
							{
								Bitmap iconBitmap  = Bitmap.FromHicon(hIcEx);
								// Add returns the new position; e.g. with 73 images already in the
								// small list, the ".mp3" icon lands at 73 and 73 is stored under
								// ".MP3".
								int iIndx1 = smallImageList.Images.Add(iconBitmap, Color.Transparent);
								iconTable.Add(key, iIndx1);
								// Both lists get one image here, and largeIconTable records the
								// small-list index under the same key.
								IntPtr hLgEx = Win32Library.Win32Functions.GetIconHandleFromExt(extension, false, false);
							
								if (hLgEx.ToInt32() > 0)
								{
									Icon.FromHandle(hLgEx);
									Bitmap largeIconBitmap  = Bitmap.FromHicon(hLgEx);
									largeImageList.Images.Add(largeIconBitmap, Color.Transparent);
									largeIconTable.Add(key, iIndx1);
								}
								else
								{
									// Without a large icon the small bitmap is reused so the large
									// list still gains an image for this key.
									largeImageList.Images.Add(iconBitmap);
									largeIconTable.Add(key, iIndx1);
								}
								return iIndx1;
							}
							else
							{
								return (int)StandardIcons.UNKNOWN_FILE_ICON;
							}
						}
					}

					// Unmatched MD types use the generic meta icon, except the search folder;
					// anything else goes to the shell unless its name contains "?", which gives
					// UNKNOWN_FILE_ICON.
					if (fileType != null && fileType.StartsWith("MD"))
					{
						if (fileType.Equals("MDSpecial_Search"))
						{
							return (int)StandardIcons.META_SEARCH;
						}
						else
						{
							return (int)StandardIcons.META_ICON;
						}
					}
					else if (fileFullName.IndexOf("?") < 0)
					{
						IntPtr hIc = IntPtr.Zero;

						// Drives are looked up by path, since their icon depends on the drive;
						// every other type is looked up by treating the type string as an
						// extension.
						if (fileType.Equals("OS_Drive"))
						{	
							hIc = Win32Library.Win32Functions.GetIconHandle(fileFullName, true, false);	
						}
						else
						{
							hIc = Win32Library.Win32Functions.GetIconHandleFromExt(fileType, true, false);	
						}						
						// Same append-and-cache sequence as the application-folder branch, keyed
						// by the uppercased type; e.g. ".PDF" is fetched once and later calls hit
						// the cache.
						if (hIc.ToInt32() > 0)
						{
							Bitmap smallIconBitmap  = Bitmap.FromHicon(hIc);
							int iIndx = smallImageList.Images.Add(smallIconBitmap, Color.Transparent);
							iconTable.Add(key, iIndx);
							IntPtr hIcL = Win32Library.Win32Functions.GetIconHandleFromExt(fileType, false, false);

							if (hIcL.ToInt32() > 0)
							{
								Icon.FromHandle(hIcL);
								Bitmap largeIconBitmap  = Bitmap.FromHicon(hIcL);
								largeImageList.Images.Add(largeIconBitmap, Color.Transparent);
								largeIconTable.Add(key, iIndx);
							}
							else
							{
								largeImageList.Images.Add(smallIconBitmap);
								largeIconTable.Add(key, iIndx);
							}						
							return iIndx;
						}
						else
						{
							// No shell icon for the type gives the unknown-file image and leaves
							// the caches unchanged, so the next call asks the shell again.
							return (int)StandardIcons.UNKNOWN_FILE_ICON;
						}
					}
					else
					{
						return (int)StandardIcons.UNKNOWN_FILE_ICON;
					}
				}

				// Reached only when the type was null or blank.
				return (int)StandardIcons.UNKNOWN_FILE_ICON;
			}
			catch (Exception ex)
			{
				// Publishes the error and returns the unknown-file index, so callers always get a
				// usable index; a null file name reaching the "?" test ends here.
				Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(ex);
				return (int)StandardIcons.UNKNOWN_FILE_ICON;
			}
		}

		/// <summary>
		/// Enum member names are matched as type strings by the overload below.
		/// </summary>
		public int GetLargeImageIndex(MetaDataFolderType folderType, string folderName, int smallImageIndex)
		{
			return GetLargeImageIndex(Enum.GetName(typeof(MetaDataFolderType), folderType), folderName, smallImageIndex);
		}

		/// <summary>
		/// Resolves an index for large-icon views: cache first, a reduced switch of fixed icons,
		/// the MD prefix test, then a shell icon by full path; smallImageIndex is not read.
		/// </summary>
		public int GetLargeImageIndex(string fileType, string fileFullName, int smallImageIndex)
		{
			try
			{
				IntPtr hIc;
				Bitmap smallIconBitmap;
				int iIndx;

				// Key is the raw type, not uppercased, so it matches entries added here but only
				// matches the uppercased keys from GetImageIndex when the casing agrees; a null
				// type makes the lookup throw and ends in the catch.
				string key = fileType;
				if (largeIconTable.ContainsKey(key))
				{
					return (int)largeIconTable[key];
				}
				else
				{
					// Covers fewer types than GetImageIndex; for instance calendar date folders
					// and MDAttr_Person fall through to the MD prefix test and get META_ICON.
					switch(fileType)
					{
						case "OS_Directory":
						case "DIRECTORY":
						case "ROOT":
						{
							return (int)StandardIcons.FOLDER_ICON;
						}
						case "ACT_Contact":
						case "ACT! Contact":
						{
							return (int) StandardIcons.ACT_CONTACT;
						}
						case "ACT! Call":
						{
							return (int)StandardIcons.ACT_CALL;
						}
						case "ACT! Meeting":
						{
							return (int)StandardIcons.ACT_MEETING;
						}
						case "ACT! To-Do":
						{
							return (int)StandardIcons.ACT_TODO;
						}
						case "ACT! Activity":
						{
							return (int)StandardIcons.ACT_ACTIVITY;
						}
						case "ACT! Note":
						case "ACT! History":
						{
							return (int)StandardIcons.ACT_NOTE;
						}
						case "ACT_Directory":
						case "ACT! Directory":
						{
							return (int)StandardIcons.ACT_DATA;
						}
						case "ACT_Company":
						case "ACT! Company":
						{
							return (int)StandardIcons.ACT_CONTACT_LIST;
						}
						case "ACT_Activities":
						case "ACT! Activities":
						{
							return (int)StandardIcons.ACT_ACTIVITY_LIST;
						}
						case "ACT_Notes":
						case "ACT! Notes":
						{
							return (int)StandardIcons.ACT_NOTE_LIST;
						}
						case "Outlook Appt":
						case "Outlook Calendar":
						case "Mapi Calendar":
						{
							return (int)StandardIcons.OUTLOOK_CALENDAR;
						}
						case "Outlook Journal":
						case "Outlook Journals":
						case "Outlook_Journals":
						{
							return (int)StandardIcons.OUTLOOK_JOURNAL;
						}
						case "Outlook Inbox":
						case "Outlook_Inbox":
						{
							return (int)StandardIcons.OUTLOOK_INBOX;
						}
						case "Outlook Mail":
						{
							return (int)StandardIcons.OUTLOOK_MAILITEM;
						}
						case "Outlook MailItems":
						case "Outlook_MailItems":
						{
							return (int)StandardIcons.OUTLOOK_MAIL;
						}
						case "Outlook Task":
						case "Outlook Tasks":
						case "Outlook_Tasks":
						{
							return (int)StandardIcons.OUTLOOK_TASK;
						}
						case "Outlook Contact":
						case "Outlook Contacts":
						case "Outlook_Contacts":
						{
							return (int)StandardIcons.OUTLOOK_CONTACT;
						}
						case "Outlook Mail Sender":
						case "Outlook_Mail_Sender":
						{
							return (int)StandardIcons.OUTLOOK_CONTACT;
						}
						case "Outlook Note":
						case "Outlook Notes":
						case "Outlook_Notes":
						{
							return (int)StandardIcons.OUTLOOK_NOTE;
						}
						case "Outlook Today":
						case "Outlook_Today":
						{
							return (int)StandardIcons.OUTLOOK_TODAY;
						}
						case "Outlook Folder":
						case "Outlook_Folder":
						{
							return (int)StandardIcons.FOLDER_ICON;
						}
						case "Mapi Application":
						case "MAPI_Application":
						{
							return (int)StandardIcons.MAPI_APPLICATION;
						}
						case "Mapi Sender":
						case "MAPI_Sender":
						{
							return (int)StandardIcons.MAPI_CONTACT;
						}
						case "Mapi Contact":
						{
							return (int)StandardIcons.MAPI_CONTACT;
						}
						case "Mapi Open Message":
						case "Mapi Message":
						case "Mapi Mail":
						{
							return (int)StandardIcons.MAPI_OPEN_MESSAGE;
						}
						case "Mapi Closed Message":
						{
							return (int)StandardIcons.MAPI_CLOSED_MESSAGE;
						}
						case "Mapi Inbox":
						case "MAPI_Inbox":
						{
							return (int)StandardIcons.MAPI_INBOX;
						}
						case "MDAttr_News_Directory":
						case "MDAttr_News_Attributes":
						case "MDAttr_News":
						{
							return (int)StandardIcons.MD_NEWS_CONTENT;
						}
						case "MDAttr_Website_Directory":
						case "MDAttr_Website_Attributes":
						case "MDAttr_Website":
						{
							return (int)StandardIcons.MD_WEBSITE_DIRECTORY;
						}
					}
					// Same MD rule as the closed-icon lookup: search folder gets META_SEARCH (25),
					// other MD types META_ICON (2).
					if (fileType != null && fileType.StartsWith("MD"))
					{
						if (fileType.Equals("MDSpecial_Search"))
						{
							return (int)StandardIcons.META_SEARCH;
						}
						else
						{
							return (int)StandardIcons.META_ICON;
						}
					}
					else
					{	
						// Looks up by the item's full path with both flags false; a null path here
						// is passed straight to Win32Library.
						hIc = Win32Library.Win32Functions.GetIconHandle(fileFullName, false, false);
						if (hIc.ToInt32() > 0)
						{
							smallIconBitmap  = Bitmap.FromHicon(hIc);
							// The bitmap is added to the large list first and its position is the
							// returned and cached index; the small list gets the same bitmap so
							// both keep one image per addition.
							iIndx = largeImageList.Images.Add(smallIconBitmap, Color.Transparent);
							smallImageList.Images.Add(smallIconBitmap, Color.Transparent);
							largeIconTable.Add(fileType, iIndx);
							return iIndx;
						}
						else
						{
							// Returns -1 rather than UNKNOWN_FILE_ICON when the shell has no icon,
							// and caches nothing.
							return (-1);
						}
					}
				}
			}
			catch (Exception ex)
			{
				Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(ex);
				// Failures, including a null type, give UNKNOWN_FILE_ICON.
				return (int)StandardIcons.UNKNOWN_FILE_ICON;
			}
		}

		/// <summary>
		/// Forwards the enum member's name to the string overload.
		/// </summary>
		public int GetOpenImageIndex(MetaDataFolderType folderType, string folderName)
		{
			return GetOpenImageIndex(Enum.GetName(typeof(MetaDataFolderType), folderType), folderName);
		}

		/// <summary>
		/// Resolves the index for an expanded or selected node; same order as GetImageIndex, but
		/// folder types map to their open variants and the shell fallback uses openIconTable and a
		/// full-path lookup.
		/// </summary>
		public int GetOpenImageIndex(string fileType, string fileFullName)
		{
			try
			{
				string key = "";

				if (fileFullName != null)
				{
					if (fileFullName.StartsWith("http://") ||
						fileFullName.StartsWith("https://"))
					{
						fileType = ".url";
						fileFullName = "url";
					}
				}

				if (fileType != null &&
					fileType.Trim().Length > 0)
				{
					key = fileType.ToUpper();
				}
				// A closed icon already cached for the uppercased type is returned as is, so
				// extension types resolved by GetImageIndex show the same image when open.
				if (iconTable.Contains(key))
				{
					int iconIndx = (int)iconTable[key];

					if (smallImageList.Images.Count > iconIndx &&
						smallImageList.Images[iconIndx] != null)
					{
						return iconIndx;
					}
					else
					{
						iconTable.Remove(key);
					}
				}

				if (key != null && key.Trim().Length > 0)
				{
					// Directories give FOLDER_OPEN_ICON (1), while ROOT, MDSpecial_Start and
					// Outlook folders have no open case and reach FOLDER_ICON or later rules.
					switch (fileType)
					{
						case "OS_Directory":
						case "DIRECTORY":
						{
							return (int)StandardIcons.FOLDER_OPEN_ICON;
						}
						case "ACT_Contact":
						case "ACT! Contact":
						{
							return (int)StandardIcons.ACT_CONTACT;
						}
						case "ACT! Call":
						{
							return (int)StandardIcons.ACT_CALL;
						}
						case "ACT! Meeting":
						{
							return (int)StandardIcons.ACT_MEETING;
						}
						case "ACT! To-Do":
						{
							return (int)StandardIcons.ACT_TODO;
						}
						case "ACT! Activity":
						{
							return (int)StandardIcons.ACT_ACTIVITY;
						}
						case "ACT! Note":
						case "ACT! History":
						{
							return (int)StandardIcons.ACT_NOTE;
						}
						case "ACT_Directory":
						case "ACT! Directory":
						{
							return (int)StandardIcons.ACT_DATA;
						}
						case "ACT_Company":
						case "ACT! Company":
						{
							return (int)StandardIcons.ACT_CONTACT_LIST;
						}
						case "ACT_Activities":
						case "ACT! Activities":
						{
							return (int)StandardIcons.ACT_ACTIVITY_LIST;
						}
						case "ACT_Notes":
						case "ACT! Notes":
						{
							return (int)StandardIcons.ACT_NOTE_LIST;
						}
						case "Outlook_Calendar":
						case "Outlook_Year":
						case "Outlook_Month":
						case "Outlook_Day":
						case "MAPI_Calendar":
						case "MAPI_Year":
						case "MAPI_Month":
						case "MAPI_Day":
						case "Outlook Appt":
						case "Outlook Calendar":
						case "Mapi Calendar":
						{
							return (int)StandardIcons.OUTLOOK_CALENDAR;
						}
						case "Outlook Journal":
						case "Outlook Journals":
						case "Outlook_Journals":
						{
							return (int)StandardIcons.OUTLOOK_JOURNAL;
						}
						case "Outlook_Inbox":
						case "Outlook Inbox":
						{
							return (int)StandardIcons.OUTLOOK_INBOX;
						}
						case "Outlook Mail":
						{
							return (int)StandardIcons.OUTLOOK_MAILITEM;
						}
						case "Outlook_MailItems":
						case "Outlook MailItems":
						{
							return (int)StandardIcons.OUTLOOK_MAIL;
						}
						case "Outlook Task":
						case "Outlook Tasks":
						case "Outlook_Tasks":
						{
							return (int)StandardIcons.OUTLOOK_TASK;
						}
						case "Outlook Contact":
						{
							return (int)StandardIcons.OUTLOOK_CONTACT;
						}
						case "Outlook_Contacts":
						case "Outlook_Mail_Sender":
						{
							return (int)StandardIcons.OUTLOOK_CONTACT;
						}
						case "Outlook Mail Sender":
						case "Outlook Contacts":
						{
							return (int)StandardIcons.OUTLOOK_CONTACT;
						}
						case "Outlook Note":
						case "Outlook Notes":
						case "Outlook_Notes":
						{
							return (int)StandardIcons.OUTLOOK_NOTE;
						}
						case "Outlook_Today":
						case "Outlook Today":
						{
							return (int)StandardIcons.OUTLOOK_TODAY;
						}
						case "Outlook_Folder":
						case "Outlook Folder":
						{
							return (int)StandardIcons.FOLDER_ICON;
						}
						case "MAPI_Application":
						case "Mapi Application":
						{
							return (int)StandardIcons.MAPI_APPLICATION;
						}
						case "MAPI_Sender":
						case "Mapi Sender":
						case "Mapi Contact":
						{
							return (int)StandardIcons.MAPI_CONTACT;
						}
						case "Mapi Open Message":
						case "Mapi Message":
						case "Mapi Mail":
						{
							return (int)StandardIcons.MAPI_OPEN_MESSAGE;
						}
						case "Mapi Closed Message":
						{
							return (int)StandardIcons.MAPI_CLOSED_MESSAGE;
						}
						case "Mapi Inbox":
						case "MAPI_Inbox":
						{
							return (int)StandardIcons.MAPI_INBOX;
						}
						case "MDAttr_Person_Directory":
						case "MDAttr_Person":
						case "MDAttr_Person_Attributes":
						{
							return (int)StandardIcons.MD_CONTACT_DIRECTORY_OPEN;
						}
						case "MDAttr_Company_Directory":
						case "MDAttr_Company":
						case "MDAttr_Company_Attributes":
						{
							return (int)StandardIcons.MD_COMPANY_DIRECTORY_OPEN;
						}
						case "MDAttr_Grouping_Directory":
						case "MDAttr_Grouping":
						case "MDAttr_Grouping_Attributes":
						{
							return (int)StandardIcons.MD_GROUPING_DIRECTORY_OPEN;
						}
						case "MDAttr_Project_Directory":
						case "MDAttr_Project":
						case "MDAttr_Project_Attributes":
						{
							return (int)StandardIcons.MD_PROJECT_DIRECTORY_OPEN;
						}
						case "MDAttr_Directory_Directory":
						case "MDAttr_Directory":
						case "MDAttr_Directory_Attributes":
						{
							return (int)StandardIcons.MD_SCANNED_CONTENT;
						}
						case "MDAttr_News_Directory":
						case "MDAttr_News_Attributes":
						case "MDAttr_News":
						{
							return (int)StandardIcons.MD_NEWS_DIRECTORY;
						}
						case "MDAttr_Website_Directory":
						case "MDAttr_Website_Attributes":
						case "MDAttr_Website":
						{
							return (int)StandardIcons.MD_WEBSITE_DIRECTORY;
						}
						case "MDAttr_EmailAddress_Directory":
						case "MDAttr_EmailAddress_Attributes":
						case "MDAttr_EmailAddress":
						{
							return (int)StandardIcons.MD_EMAIL_DIRECTORY;
						}
						case "News Update":
						{
							return (int)StandardIcons.MD_NEWS_CONTENT;
						}
						case "MDFolder_Company_Attributes":
						{
							return (int)StandardIcons.MD_COMPANIES_OPEN;
						}
						case "MDFolder_Person_Attributes":
						{
							return (int)StandardIcons.MD_CONTACTS_OPEN;
						}
						case "MDFolder_Grouping_Attributes":
						{
							return (int)StandardIcons.MD_GROUPING_DIRECTORY_OPEN;
						}
						case "MDFolder_Project_Attributes":
						{
							return (int)StandardIcons.MD_PROJECT_DIRECTORY_OPEN;
						}
						case "MDSpecial_Workspace":
						{
							return (int)StandardIcons.MD_SPECIAL_FAVORITES_OPEN;
						}
						case "MDFolder_Directory_Attributes":
						{
							return (int)StandardIcons.MD_SCANNED_CONTENT;
						}
						case "MDFolder_News_Attributes":
						{
							return (int)StandardIcons.MD_NEWS_DIRECTORY;
						}
						case "MDFolder_Website_Attributes":
						{
							return (int)StandardIcons.MD_WEBSITE_DIRECTORY;
						}
						case "MDFolder_EmailAddress_Attributes":
						{
							return (int)StandardIcons.MD_EMAIL_DIRECTORY;
						}
						case "MDFolder_SubDirectories":
						{
							if (fileFullName == "Companies")
							{
								return (int)StandardIcons.MD_COMPANIES_OPEN;
							}
							if (fileFullName == "Contacts")
							{
								return (int)StandardIcons.MD_CONTACTS_OPEN;
							}
							if (fileFullName == "Groupings")
							{
								return (int)StandardIcons.MD_GROUPING_DIRECTORY_OPEN;
							}
							if (fileFullName == "Projects")
							{
								return (int)StandardIcons.MD_PROJECT_DIRECTORY_OPEN;
							}
							if (fileFullName == "Scanned Content")
							{
								return (int)StandardIcons.MD_SCANNED_CONTENT;
							}
							if (fileFullName == "News Sites")
							{
								return (int)StandardIcons.MD_NEWS_DIRECTORY;
							}
							if (fileFullName == "Types")
							{
								return (int)StandardIcons.MD_TYPES_DIRECTORY;
							}
							break;
						}
						// Every date and calendar folder shares the open calendar image,
						// MD_SPECIAL_CALENDAR_OPEN (52), unlike the separate day, week, month and
						// year images when closed.
						case "MDDate_Today":
						case "MDDate_Yesterday":
						case "MDAttr_Day":
						case "MDDate_ThisWeek":
						case "MDDate_LastWeek":
						case "MDDate_ThisMonth":
						case "MDAttr_Month":
						case "MDDate_LastMonth":
						case "MDAttr_Year":
						case "MDSpecial_Calendar":
						{
							return (int)StandardIcons.MD_SPECIAL_CALENDAR_OPEN;
						}
						// Repeats the closed-icon logic and writes to iconTable, so the chosen
						// extension icon is identical whether the folder is open or closed.
						case "MDFolder_Application_Attributes":
						{
							string extension = null;

							switch (fileFullName)
							{
								case "Audio Files":
								{
									extension = ".mp3";
									break;
								}
								case "Internet Files":
								{
									extension = ".htm";
									break;
								}
								case "Microsoft Office Files":
								{
									extension = ".doc";
									break;
								}
								case "Multimedia Files":
								{
									extension = ".gif";
									break;
								}
								case "Zip Files":
								{
									break;
								}
								default:
								{
									return (int)StandardIcons.META_ICON;
								}
							}

							if (extension == null)
							{
								extension = ".zip";
							}

							key = extension.ToUpper();
							if (iconTable.ContainsKey(key))
							{
								return (int)iconTable[key];
							}

							IntPtr hIcEx = IntPtr.Zero;
							hIcEx = Win32Library.Win32Functions.GetIconHandleFromExt(extension, true, false);
						
							if (hIcEx.ToInt32() > 0)
							{
								Bitmap iconBitmap  = Bitmap.FromHicon(hIcEx);
								int iIndx1 = smallImageList.Images.Add(iconBitmap, Color.Transparent);
								iconTable.Add(key, iIndx1);
								IntPtr hLgEx = Win32Library.Win32Functions.GetIconHandleFromExt(extension, false, false);
							
								if (hLgEx.ToInt32() > 0)
								{
									Icon.FromHandle(hLgEx);
									Bitmap largeIconBitmap  = Bitmap.FromHicon(hLgEx);
									largeImageList.Images.Add(largeIconBitmap, Color.Transparent);
									largeIconTable.Add(key, iIndx1);
								}
								else
								{
									largeImageList.Images.Add(iconBitmap);
									largeIconTable.Add(key, iIndx1);
								}
								return iIndx1;
							}
							else
							{
								return (int)StandardIcons.UNKNOWN_FILE_ICON;
							}
						}
					}

					// fileType is non-null here because the key was non-blank; unmatched MD types
					// get META_OPEN_ICON (3) instead of META_ICON.
					if (fileType.StartsWith("MD"))
					{
						if (fileType.Equals("MDSpecial_Search"))
						{
							return (int)StandardIcons.META_SEARCH;
						}
						else
						{
							return (int)StandardIcons.META_OPEN_ICON;
						}
					}
					else
					{
						// Reuses an open icon only while its index is still inside the current
						// small list, which covers a list replaced by a later constructor.
						if (openIconTable.ContainsKey(fileType) &&
							smallImageList.Images.Count > (int)openIconTable[fileType])
						{
							return (int)openIconTable[fileType];
						}
						// Fetched by the item's full path; the last flag is true here, unlike
						// every closed-icon lookup.
						IntPtr hIc = Win32Library.Win32Functions.GetIconHandle(fileFullName, true, true);
						if (hIc.ToInt32() > 0)
						{
							Bitmap smallIconBitmap  = Bitmap.FromHicon(hIc);
							int iIndx = smallImageList.Images.Add(smallIconBitmap, Color.Transparent);
							largeImageList.Images.Add(smallIconBitmap);
							// Indexer assignment overwrites a stale entry instead of throwing on
							// the duplicate key that Add would raise.
							openIconTable[fileType] = iIndx;
							return iIndx;
						}
						else
						{
							// No shell icon gives -1, not UNKNOWN_FILE_ICON, and nothing is
							// cached.
							return -1;
						}
					}
				}

				return (int)StandardIcons.UNKNOWN_FILE_ICON;
			}
			catch (Exception ex)
			{
				Microsoft.ApplicationBlocks.ExceptionManagement.ExceptionManager.Publish(ex);
				return (int)StandardIcons.UNKNOWN_FILE_ICON;
			}
		}

		#endregion Image Index Methods

		#region Methods
		/// <summary>
		/// Decides from the node's current image index alone whether it shows one of the meta or MD
		/// images, so the result depends on the index assigned by the methods above.
		/// </summary>
		public bool HasMetaIcon(ExplorerNode node)
		{
			try
			{
				// Checks against the listed META and MD positions; an index outside them,
				// including appended shell icons, returns false.
				switch (node.ImageIndex)
				{
					case ((int)StandardIcons.META_ICON):
					case ((int)StandardIcons.META_OPEN_ICON):
					case ((int)StandardIcons.META_SEARCH):
					case ((int)StandardIcons.MD_PERSON_DIRECTORY):
					case ((int)StandardIcons.MD_COMPANY_DIRECTORY):
					case ((int)StandardIcons.MD_GROUPING_DIRECTORY):
					case ((int)StandardIcons.MD_PROJECT_DIRECTORY):
					case ((int)StandardIcons.MD_SPECIAL_CALENDAR_DIRECTORY):
					case ((int)StandardIcons.MD_COMPANIES_DIRECTORY):
					case ((int)StandardIcons.MD_CONTACTS_DIRECTORY):
					case ((int)StandardIcons.MD_CALENDAR_DAY):
					case ((int)StandardIcons.MD_CALENDAR_WEEK):
					case ((int)StandardIcons.MD_CALENDAR_MONTH):
					case ((int)StandardIcons.MD_CALENDAR_YEAR):
					case ((int)StandardIcons.MD_PROJECTS):
					case ((int)StandardIcons.MD_CONTACT_DIRECTORY_OPEN):
					case ((int)StandardIcons.MD_COMPANY_DIRECTORY_OPEN):
					case ((int)StandardIcons.MD_GROUPING_DIRECTORY_OPEN):
					case ((int)StandardIcons.MD_PROJECT_DIRECTORY_OPEN):
					case ((int)StandardIcons.MD_CONTACTS_OPEN):
					case ((int)StandardIcons.MD_COMPANIES_OPEN):
					case ((int)StandardIcons.MD_SPECIAL_CALENDAR_OPEN):
					case ((int)StandardIcons.MD_EMAIL_DIRECTORY):
					case ((int)StandardIcons.MD_SCANNED_CONTENT):	
					case ((int)StandardIcons.MD_NEWS_CONTENT):	
					case ((int)StandardIcons.MD_NEWS_DIRECTORY):	
					case ((int)StandardIcons.MD_WEBSITE_DIRECTORY):	
					{
						return true;
					}

					default :
					{
						return false;
					}
				}
			}
			catch (Exception ex)
			{
				// Reports through the shared handler and rethrows, unlike the index methods, which
				// return a fallback index.
				ExceptionHandler.HandleMethodException(
					"Error processing is virtual folder", ex);
				throw ex;
			}
		}
		#endregion Methods
	}
}
