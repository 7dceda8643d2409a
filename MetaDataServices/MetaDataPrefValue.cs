/*
 * Declares two serializable value structs for preferences. One is a named, typed preference with a
 * single value and an array of list entries. The other is a list entry: a key with up to five
 * string values.
 */
using System;
using System.Data.OleDb;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.ServiceProcess;
using System.Management;
using System.Windows.Forms;
using Microsoft.Win32;

// MetaDataServices
using MetaDataServices;

using System.Runtime.Serialization.Formatters.Binary;

using System.Runtime.Remoting;

#region warnings
#pragma warning disable 618

// Override other warnings
#pragma warning disable 108,414
#endregion warnings


namespace MetaDataServices
{
	#region class MetaDataPrefListValue
	[Serializable]
		public struct MetaDataPrefListValue
		{
			/// <summary>
			/// Every field defaults to null, so unused value slots in an entry stay null unless
			/// they are set.
			/// </summary>
			public string PrefKey;
			public string PrefValue1;
			public string PrefValue2;
			public string PrefValue3;
			public string PrefValue4;
			public string PrefValue5;
		}
	#endregion class MetaDataPrefListValue

	#region class MetaDataPrefValue
	[Serializable]
		public struct MetaDataPrefValue
		{
			public string PrefId;
			public string PrefName;
			public string PrefValue;
			public string PrefType;
			/// <summary>
			/// This array is null in a default struct, so readers must check it before indexing or
			/// enumerating it.
			/// </summary>
			public MetaDataPrefListValue[] PrefList;
		}
	#endregion class MetaDataPrefValue
}
