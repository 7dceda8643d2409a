/*
 * Declares the contract for metadata items that can merge in an update, compare themselves and
 * give a string key, and holds static hashtables shared within the assembly.
 */
using System.Collections;
using System.Data.OleDb;
using System.Xml.XPath;
using System.ServiceProcess;
using System.Windows.Forms;

using MetaDataServices;

namespace MetaDataServices
{
	#region interface MetaDataObject
	public interface MetaDataObject
	{
		int UpdateObject (MetaDataObject newObject);
		/// <summary>
		/// Takes a plain object, so each implementer decides how to handle arguments of other
		/// types.
		/// </summary>
		int CompareTo (object value);
		string GetKey ();
	}
	#endregion interface MetaDataObject

	#region class MetaDataHashes

	internal class MetaDataHashes
	{	
		#region system constructs

		// constructs
		internal static Hashtable metaDataServicesHash;
		/// <summary>
		/// Static fields like these start as null and are shared by every caller, so one of them
		/// must create each table before use.
		/// </summary>
		internal static Hashtable metaDataFoldersHash;
		internal static Hashtable proceduresHash;
		#endregion system constructs
	}
	#endregion class MetaDataHashes
}
