namespace MetaDataServices
{
	#region enum AttrIndexRelevance
	/// <summary>
	/// Relevance rises with the number, so comparisons between levels depend on the values staying
	/// in order.
	/// </summary>
	public enum AttrIndexRelevance
	{
		NotSet = 0,
		Low = 1,
		BelowNormal = 2,
		Normal = 3,
		AboveNormal = 4,
		High = 5
	}
	#endregion enum AttrIndexRelevance

	#region enum MetaDataFolderType
	/// <summary>
	/// Codes are grouped in numeric bands by source: OS below 100, Outlook 100s, ACT 200s, MAPI
	/// 300s, internal kinds from 10000. Values may be stored, so existing numbers should not
	/// change.
	/// </summary>
	public enum MetaDataFolderType
	{
		None = -1,
		OS_Directory = 0,
		OS_Drive = 1,
		Outlook_Calendar = 100,
		Outlook_Contacts = 101,
		Outlook_Inbox = 102,
		Outlook_Mail_Sender = 103,
		Outlook_MailItems = 104,
		Outlook_Today = 105,
		Outlook_Year = 106,
		Outlook_Month = 107,
		Outlook_Day = 108,
		Outlook_Folder = 109,
		Outlook_Tasks = 110,
		Outlook_Notes = 111,
		Outlook_Journals = 112,
		ACT_Directory = 200,
		ACT_Company = 201,
		ACT_Contact = 202,
		ACT_Notes = 203,
		ACT_Activities = 204,
		ACT_Year = 205,
		ACT_Month = 206,
		ACT_Day = 207,
		MAPI_Application = 300,
		MAPI_Inbox = 301,
		MAPI_Calendar = 302,
		MAPI_Sender = 303,
		MAPI_Year = 304,
		MAPI_Month = 305,
		MAPI_Day = 306,
		MDSpecial_Start = 10000,
		MDSpecial_Calendar = 10001,
		MDSpecial_Workspace = 10002,
		MDSpecial_Keywords = 10003,
		MDSpecial_Folder = 10004,
		MDSpecial_Search = 10005,
		MDAttr_None = 10099,
		MDAttr_Application = 10100,
		MDAttr_Application_Directory = 10101,
		MDAttr_Application_Attributes = 10102,
		MDAttr_Company = 10103,
		MDAttr_Company_Directory = 10104,
		MDAttr_Company_Attributes = 10105,
		MDAttr_Person = 10106,
		MDAttr_Person_Directory = 10107,
		MDAttr_Person_Attributes = 10108,
		MDAttr_Project = 10109,
		MDAttr_Project_Directory = 10110,
		/// <summary>
		/// This value sits outside the 10100 band, unlike its neighbours.
		/// </summary>
		MDAttr_Project_Attributes = 1011,
		MDAttr_Grouping = 10112,
		MDAttr_Grouping_Directory = 10113,
		MDAttr_Grouping_Attributes = 10114,
		MDAttr_EmailAddress = 10115,
		MDAttr_EmailAddress_Directory = 10116,
		MDAttr_EmailAddress_Attributes = 10117,
		MDAttr_Directory = 10118,
		MDAttr_Directory_Directory = 10119,
		MDAttr_Directory_Attributes = 10120,
		MDAttr_Year = 10121,
		MDAttr_Year_Directory = 10122,
		MDAttr_Year_Attributes = 10123,
		MDAttr_Day = 10124,
		MDAttr_Day_Directory = 10125,
		MDAttr_Day_Attributes = 10126,
		MDAttr_Month = 10127,
		MDAttr_Month_Directory = 10128,
		MDAttr_Month_Attributes = 10129,
		MDAttr_Website = 10130,
		MDAttr_Website_Directory = 10131,
		MDAttr_Website_Attributes = 10132,
		MDAttr_News = 10133,
		MDAttr_News_Directory = 10134,
		MDAttr_News_Attributes = 10135,
		/// <summary>
		/// Letters are consecutive, so a letter's code is MDAlpha_A plus its offset: 'C' is 10226 +
		/// 2 = 10228.
		/// </summary>
		MDAlpha_A = 10226,
		MDAlpha_B = 10227,
		MDAlpha_C = 10228,
		MDAlpha_D = 10229,
		MDAlpha_E = 10230,
		MDAlpha_F = 10231,
		MDAlpha_G = 10232,
		MDAlpha_H = 10233,
		MDAlpha_I = 10234,
		MDAlpha_J = 10235,
		MDAlpha_K = 10236,
		MDAlpha_L = 10237,
		MDAlpha_M = 10238,
		MDAlpha_N = 10239,
		MDAlpha_O = 10240,
		MDAlpha_P = 10241,
		MDAlpha_Q = 10242,
		MDAlpha_R = 10243,
		MDAlpha_S = 10244,
		MDAlpha_T = 10245,
		MDAlpha_U = 10246,
		MDAlpha_V = 10247,
		MDAlpha_W = 10248,
		MDAlpha_X = 10249,
		MDAlpha_Y = 10250,
		MDAlpha_Z = 10251,
		/// <summary>
		/// These date folders are numbered alphabetically, not in the order of
		/// MetaDataSpecialIndexes.
		/// </summary>
		MDDate_LastMonth = 10352,
		MDDate_LastWeek = 10353,
		MDDate_ThisMonth = 10354,
		MDDate_ThisWeek = 10355,
		MDDate_Today = 10356,
		MDDate_Yesterday = 10357,
		MDFolder_SubDirectories = 10400,
		MDFolder_Attributes = 10401,
		MDFolder_Application_Attributes = 10402,
		MDFolder_Directory_Attributes = 10403,
		MDFolder_EmailAddress_Attributes = 10404,
		MDFolder_Company_Attributes = 10405,
		MDFolder_Person_Attributes = 10406,
		MDFolder_Website_Attributes = 10407,
		MDFolder_Year_Attributes = 10408,
		MDFolder_Month_Attributes = 10409,
		MDFolder_Day_Attributes = 10410,
		MDFolder_Grouping_Attributes = 10411,
		MDFolder_Project_Attributes = 10412,
		MDFolder_News_Attributes = 10413
	}
	#endregion enum MetaDataFolderType

	#region enum MetaDataRuleTypes
	public enum MetaDataRuleTypes
	{
		None = 0,
		Merge = 1,
		Synonym = 2,
		Delete = 3
	}
	#endregion enum MetaDataRuleTypes

	#region enum MetaDataSpecialIndexes
	public enum MetaDataSpecialIndexes
	{
		/// <summary>
		/// Zero-based and consecutive, so the values can serve as array indexes; order runs from
		/// Today to LastMonth.
		/// </summary>
		Today = 0,
		Yesterday = 1,
		ThisWeek = 2,
		LastWeek = 3,
		ThisMonth = 4,
		LastMonth = 5
	}
	#endregion enum MetaDataSpecialIndexes

	#region enum MetaFileChangeObject
	public enum MetaFileChangeObject
	{
		File = 0,
		Directory = 1
	}
	#endregion enum MetaFileChangeObject

	#region enum JalrolioDbType
	/// <summary>
	/// Numbering starts at zero, so an unset field reads as Access.
	/// </summary>
	public enum JalrolioDbType
	{
		Access = 0,
		Firebird = 1,
		MSDE = 2,
		MySql = 3,
		Oracle = 4
	}
	#endregion enum JalrolioDbType
}
