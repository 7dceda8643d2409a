using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.ServiceProcess;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// The program's utility class: the database and listener services, the log file, base-32
	/// codes, person names, file extension groups and list view sorting.
	/// </summary>
	public class MetaUtilityLibrary
	{
		private const string OutlookListenerService = "Jalrolio Outlook Listener";
		private const string FileListenerService = "Jalrolio File Listener";
		private const string Base32Alphabet = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567";

		#region Services

		/// <summary>
		/// Starts the SQL Server (MSDE) service of the given server if it is stopped, and waits up
		/// to a minute for it to run. "JALROLIO" is the program's own named instance on this
		/// machine, so its service is MSSQL$JALROLIO, like "host\instance"; a plain server name
		/// is the default instance, MSSQLSERVER.
		/// </summary>
		public static void startDatabase(string server)
		{
			string serviceName = "MSSQLSERVER";
			if (server != null && server.IndexOf('\\') >= 0)
			{
				serviceName = "MSSQL$" + server.Substring(server.IndexOf('\\') + 1);
			}
			else if (server != null && server.Equals("JALROLIO"))
			{
				serviceName = "MSSQL$JALROLIO";
			}
			try
			{
				ServiceController service = new ServiceController(serviceName);
				if (service.Status == ServiceControllerStatus.Stopped)
				{
					service.Start();
					service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromMinutes(1));
				}
			}
			catch (Exception e)
			{
				if (!IsServiceMissing(e))
				{
					ExceptionHandler.HandleMethodException("Error starting database service " + serviceName, e);
					throw e;
				}
			}
		}

		/// <summary>
		/// Starts the Outlook and file listener services that are set to start automatically and
		/// are stopped.
		/// </summary>
		public static void startListeners()
		{
			ControlService(OutlookListenerService, true);
			ControlService(FileListenerService, true);
		}

		public static void stopListeners()
		{
			ControlService(OutlookListenerService, false);
			ControlService(FileListenerService, false);
		}

		public static void stopOutlookListener()
		{
			ControlService(OutlookListenerService, false);
		}

		/// <summary>
		/// Sets the file listener service to start automatically, so startListeners starts it.
		/// </summary>
		public static void setFileListenerAuto()
		{
			try
			{
				MetaDataServiceController service = new MetaDataServiceController();
				service.ServiceName = FileListenerService;
				service.StartMode = ServiceStartMode.Automatic;
			}
			catch (Exception e)
			{
				if (!IsServiceMissing(e))
				{
					ExceptionHandler.HandleMethodException("Error setting start mode of " + FileListenerService, e);
					throw e;
				}
			}
		}

		/// <summary>
		/// Starts a stopped service that is set to start automatically, or stops a running one.
		/// </summary>
		private static void ControlService(string serviceName, bool start)
		{
			try
			{
				MetaDataServiceController service = new MetaDataServiceController();
				service.ServiceName = serviceName;
				if (start)
				{
					if (service.StartMode == ServiceStartMode.Automatic && service.Status == ServiceControllerStatus.Stopped)
					{
						service.Start();
					}
				}
				else if (service.Status == ServiceControllerStatus.Running && service.CanStop)
				{
					service.Stop();
				}
			}
			catch (Exception e)
			{
				if (!IsServiceMissing(e))
				{
					ExceptionHandler.HandleMethodException("Error controlling service " + serviceName, e);
					throw e;
				}
			}
		}

		/// <summary>
		/// True when the service is not there: the service manager does not know it
		/// (ERROR_SERVICE_DOES_NOT_EXIST, 1060), or there is no service manager at all, as under
		/// Mono, whose ServiceController is not implemented.
		/// </summary>
		private static bool IsServiceMissing(Exception e)
		{
			if (e is NotImplementedException)
			{
				return true;
			}
			Win32Exception inner = e.InnerException as Win32Exception;
			return e is InvalidOperationException && inner != null && inner.NativeErrorCode == 1060;
		}

		#endregion Services

		/// <summary>
		/// The log file of MetaDataExceptionManagement, attached to Technical Support mails.
		/// </summary>
		public static string GetLogFile()
		{
			return ExceptionHandler.LogFile;
		}

		/// <summary>
		/// Encodes bytes in base 32 (RFC 4648 alphabet A-Z, 2-7, without padding): five bits per
		/// character, so a 16-byte MD5 digest gives 26 characters.
		/// </summary>
		public static string ToBase32String(byte[] bytes)
		{
			StringBuilder result = new StringBuilder((bytes.Length * 8 + 4) / 5);
			int buffer = 0;
			int bitsLeft = 0;
			foreach (byte b in bytes)
			{
				buffer = (buffer << 8) | b;
				bitsLeft += 8;
				while (bitsLeft >= 5)
				{
					bitsLeft -= 5;
					result.Append(Base32Alphabet[(buffer >> bitsLeft) & 31]);
				}
			}
			if (bitsLeft > 0)
			{
				result.Append(Base32Alphabet[(buffer << (5 - bitsLeft)) & 31]);
			}
			return result.ToString();
		}

		#region Names

		public struct NormalName
		{
			public string FirstName;
			public string LastName;
			public string FullName;
		}

		/// <summary>
		/// Splits a person's name written "Last, First" or "First [Middle] Last" into first and
		/// last name; a single word is a first name. FullName is "Last, First" when lastNameFirst
		/// is set, else "First Last".
		/// </summary>
		public static NormalName NormalizeName(string name, bool lastNameFirst)
		{
			NormalName normalName = new NormalName();
			string trimmed = (name == null) ? "" : name.Trim();
			int comma = trimmed.IndexOf(',');
			int space = trimmed.LastIndexOf(' ');
			if (comma >= 0)
			{
				normalName.LastName = trimmed.Substring(0, comma).Trim();
				normalName.FirstName = trimmed.Substring(comma + 1).Trim();
			}
			else if (space >= 0)
			{
				normalName.FirstName = trimmed.Substring(0, space).Trim();
				normalName.LastName = trimmed.Substring(space + 1);
			}
			else
			{
				normalName.FirstName = trimmed;
				normalName.LastName = "";
			}
			if (lastNameFirst && normalName.LastName.Length > 0 && normalName.FirstName.Length > 0)
			{
				normalName.FullName = normalName.LastName + ", " + normalName.FirstName;
			}
			else
			{
				normalName.FullName = (normalName.FirstName + " " + normalName.LastName).Trim();
			}
			return normalName;
		}

		#endregion Names

		#region File extensions

		/// <summary>
		/// The file extension groups of the Add Content wizard. Each Get method adds its
		/// extensions, upper case with the dot (".DOC"), as keys of the given table, with the
		/// group name as value, and returns the table; the ACT! and Outlook item types are added
		/// the same way, upper case.
		/// </summary>
		public class CommonFileExtensions
		{
			private static readonly string[] Audio = {".MP3", ".WAV", ".WMA", ".MID", ".MIDI", ".AIF", ".AIFF", ".AU", ".M4A", ".OGG", ".RA", ".RAM"};
			private static readonly string[] MicrosoftOffice = {".DOC", ".DOT", ".DOCX", ".XLS", ".XLT", ".XLSX", ".PPT", ".POT", ".PPS", ".PPTX", ".MDB", ".MPP", ".VSD", ".PUB", ".ONE", ".MSG"};
			private static readonly string[] SystemFiles = {".EXE", ".DLL", ".SYS", ".INI", ".INF", ".BAT", ".CMD", ".COM", ".REG", ".LNK", ".CPL", ".OCX", ".DRV", ".MSI"};
			private static readonly string[] Documents = {".TXT", ".RTF", ".PDF", ".DOC", ".WPD", ".WRI", ".PS", ".CSV", ".LOG", ".ODT"};
			private static readonly string[] Programming = {".C", ".CPP", ".H", ".HPP", ".CS", ".VB", ".JAVA", ".JS", ".PL", ".PY", ".SQL", ".XML", ".XSL", ".XSD", ".ASP", ".ASPX", ".PHP", ".SLN", ".CSPROJ", ".VBPROJ", ".RESX", ".BAS", ".FRM", ".CLS"};
			private static readonly string[] Multimedia = {".AVI", ".MPG", ".MPEG", ".MOV", ".WMV", ".ASF", ".MP4", ".QT", ".RM", ".SWF", ".FLV"};
			private static readonly string[] CommonPictures = {".JPG", ".JPEG", ".GIF", ".BMP", ".PNG", ".TIF", ".TIFF", ".ICO", ".WMF", ".EMF", ".PSD", ".PCX"};
			private static readonly string[] Internet = {".HTM", ".HTML", ".MHT", ".URL", ".CSS", ".EML", ".NWS"};
			private static readonly string[] Zip = {".ZIP", ".RAR", ".CAB", ".GZ", ".TGZ", ".TAR", ".7Z", ".ARJ", ".LZH", ".JAR"};
			private static readonly string[] ContentScanning = {".TXT", ".RTF", ".DOC", ".XLS", ".PPT", ".HTM", ".HTML", ".XML", ".CSV", ".LOG"};
			private static readonly string[] ActItemTypes = {"ACT! Call", "ACT! Contact", "ACT! Meeting", "ACT! Note", "ACT! To-Do", "ACT! Activity"};
			private static readonly string[] OutlookItemTypes = {"Outlook Mail", "Outlook Appt", "Outlook Contact", "Outlook Task", "Outlook Note", "Outlook Journal", "Outlook Attachment"};

			public Hashtable GetAllKnownExtensions()
			{
				return GetAllKnownExtensions(new Hashtable());
			}

			public Hashtable GetAllKnownExtensions(Hashtable extensions)
			{
				GetAudioExtensions(extensions);
				GetMicrosoftOfficeExtensions(extensions);
				GetSystemExtensions(extensions);
				GetDocumentExtensions(extensions);
				GetProgrammingExtensions(extensions);
				GetMultimediaExtensions(extensions);
				GetCommonPictureExtensions(extensions);
				GetInternetExtensions(extensions);
				return GetZipExtensions(extensions);
			}

			/// <summary>
			/// The text-bearing types whose contents a scan searches for tokens.
			/// </summary>
			public Hashtable GetContentScanningExtenstions()
			{
				return Add(new Hashtable(), ContentScanning, "Content Scanning");
			}

			public Hashtable GetAudioExtensions(Hashtable extensions)
			{
				return Add(extensions, Audio, "Audio");
			}

			public Hashtable GetMicrosoftOfficeExtensions(Hashtable extensions)
			{
				return Add(extensions, MicrosoftOffice, "Office");
			}

			public Hashtable GetSystemExtensions(Hashtable extensions)
			{
				return Add(extensions, SystemFiles, "System");
			}

			public Hashtable GetDocumentExtensions(Hashtable extensions)
			{
				return Add(extensions, Documents, "Documents");
			}

			public Hashtable GetProgrammingExtensions(Hashtable extensions)
			{
				return Add(extensions, Programming, "Programming");
			}

			public Hashtable GetMultimediaExtensions(Hashtable extensions)
			{
				return Add(extensions, Multimedia, "Multimedia");
			}

			public Hashtable GetCommonPictureExtensions(Hashtable extensions)
			{
				return Add(extensions, CommonPictures, "Pictures");
			}

			public Hashtable GetInternetExtensions(Hashtable extensions)
			{
				return Add(extensions, Internet, "Internet");
			}

			public Hashtable GetZipExtensions(Hashtable extensions)
			{
				return Add(extensions, Zip, "Zip");
			}

			public Hashtable GetActItemTypes(Hashtable itemTypes)
			{
				return Add(itemTypes, ActItemTypes, "Act");
			}

			public Hashtable GetOutlookItemTypes(Hashtable itemTypes)
			{
				return Add(itemTypes, OutlookItemTypes, "Outlook");
			}

			/// <summary>
			/// The extensions of the named groups, as the wizard stores them ("Audio", "Office",
			/// "Pictures" …) or as the folder creator spells them ("picture", "document",
			/// "contentscanning" …), in any case; unknown names add nothing.
			/// </summary>
			public Hashtable GetExtensionsFromGroupNames(string[] groupNames)
			{
				Hashtable extensions = new Hashtable();
				foreach (string groupName in groupNames)
				{
					switch (groupName.ToLower())
					{
						case "all":
							GetAllKnownExtensions(extensions);
							break;
						case "audio":
							GetAudioExtensions(extensions);
							break;
						case "office":
							GetMicrosoftOfficeExtensions(extensions);
							break;
						case "system":
							GetSystemExtensions(extensions);
							break;
						case "document":
						case "documents":
							GetDocumentExtensions(extensions);
							break;
						case "programming":
							GetProgrammingExtensions(extensions);
							break;
						case "multimedia":
							GetMultimediaExtensions(extensions);
							break;
						case "picture":
						case "pictures":
							GetCommonPictureExtensions(extensions);
							break;
						case "internet":
							GetInternetExtensions(extensions);
							break;
						case "zip":
							GetZipExtensions(extensions);
							break;
						case "contentscanning":
							Add(extensions, ContentScanning, "Content Scanning");
							break;
					}
				}
				return extensions;
			}

			private static Hashtable Add(Hashtable table, string[] keys, string groupName)
			{
				foreach (string key in keys)
				{
					table[key.ToUpper()] = groupName;
				}
				return table;
			}
		}

		#endregion File extensions

		#region List view sorting

		/// <summary>
		/// One sort key of a list view: the column and its direction.
		/// </summary>
		public class MetaListViewColumnSort
		{
			private int columnIndex;
			private SortOrder columnSort;

			public MetaListViewColumnSort(int columnIndex, SortOrder columnSort)
			{
				this.columnIndex = columnIndex;
				this.columnSort = columnSort;
			}

			public int ColumnIndex
			{
				get { return columnIndex; }
			}

			public SortOrder ColumnSort
			{
				get { return columnSort; }
			}
		}

		/// <summary>
		/// Compares list view items by the sort keys in order, the first key first. A column is
		/// compared as its type in the column types table says: "NUMERIC" by the number its text
		/// starts with ("12 KB" is 12), "DATETIME" as a date, anything else as text without regard
		/// to case. A column a row lacks reads as empty text.
		/// </summary>
		public class MetaListViewSorter : IComparer
		{
			private static readonly Regex LeadingNumber = new Regex(@"^\s*-?[0-9][0-9,]*(\.[0-9]+)?");
			private ArrayList columnSort;
			private Hashtable columnTypes;

			public MetaListViewSorter(ArrayList columnSort, Hashtable columnTypes)
			{
				this.columnSort = columnSort;
				this.columnTypes = columnTypes;
			}

			public int Compare(object x, object y)
			{
				ListViewItem first = (ListViewItem)x;
				ListViewItem second = (ListViewItem)y;
				foreach (MetaListViewColumnSort sort in columnSort)
				{
					if (sort.ColumnSort == SortOrder.None)
					{
						continue;
					}
					string columnType = (columnTypes == null) ? null : columnTypes[sort.ColumnIndex] as string;
					int result = CompareText(ColumnText(first, sort.ColumnIndex), ColumnText(second, sort.ColumnIndex), columnType);
					if (result != 0)
					{
						return (sort.ColumnSort == SortOrder.Descending) ? -result : result;
					}
				}
				return 0;
			}

			private static string ColumnText(ListViewItem item, int column)
			{
				return (column < item.SubItems.Count) ? item.SubItems[column].Text : "";
			}

			private static int CompareText(string first, string second, string columnType)
			{
				if (columnType == "NUMERIC")
				{
					return ToNumber(first).CompareTo(ToNumber(second));
				}
				if (columnType == "DATETIME")
				{
					return ToDate(first).CompareTo(ToDate(second));
				}
				return string.Compare(first, second, true);
			}

			private static double ToNumber(string text)
			{
				Match match = LeadingNumber.Match(text);
				return match.Success ? double.Parse(match.Value.Replace(",", ""), CultureInfo.InvariantCulture) : 0;
			}

			private static DateTime ToDate(string text)
			{
				DateTime date;
				return DateTime.TryParse(text, out date) ? date : DateTime.MinValue;
			}
		}

		#endregion List view sorting
	}
}
