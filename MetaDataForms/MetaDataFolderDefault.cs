namespace MetaDataForms
{
	/// <summary>
	/// Folder rows of the list by their icon index: each value is a folder icon of
	/// FileImageHandler.StandardIcons (FOLDER_ICON, META_ICON and the MD_ directory icons), so a
	/// row that shows one of them opens as a folder.
	/// </summary>
	public enum MetaDataFolderDefault
	{
		APP = 0,
		ATTR = 2,
		DATA_SOURCES = 34,
		DATABASES = 35,
		DATABASE_TABLE = 36,
		FILE = 37,
		MD_SERVICES = 38,
		MD_SOURCES = 39,
		METADATA = 40,
		METADATA_RULE = 41,
		OUTLOOK_FOLDERS = 42,
		OUTLOOK_MAIL_FOLDER = 43,
		RULE_SERVER = 44,
		SUB_DATA_SOURCES = 45,
		SUB_RULE_SERVER = 55,
		URL = 56,
		URL_LINK = 58,
		URL_RULE = 59,
		WEBSERVICE = 60,
	}
}
