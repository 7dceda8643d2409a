/*
 * Stores named preferences in one of two back ends, chosen by the static flag useDatabase. One
 * back end is a MetaDatabase reached under a lock on the MetaDataPref type. The other is an XML
 * file loaded once into a static typed DataSet, where scalar values live in MdPreference rows and
 * lists live in PrefList rows. The typed getters and setters share each back end's lookup, and the
 * int, DateTime, bool and form setters all pass through the string or Hashtable SetPref.
 * GetMetaDataPref is the entry point: it builds a database-backed instance, or else tries a remote
 * instance over TCP before falling back to a local one. In file mode, setters raise a per-instance
 * changes flag that SavePref and WritePref clear once they have written the file.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Data;
using System.Reflection;
using System.IO;
using System.ServiceProcess;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Channels;
using System.Windows.Forms;
using Microsoft.Win32;

using MetaDataExceptionManagement;



namespace MetaDataServices
{
	#region MetaData preferences class
	/// <summary>
	/// Derives from MarshalByRefObject so that GetMetaDataPref can hand out a .NET Remoting proxy
	/// to an instance hosted elsewhere, not only a local object.
	/// </summary>
	public class MetaDataPref : System.MarshalByRefObject
	{
		#region Private methods
		/// <summary>
		/// Passes an empty string as the database type to the three-argument constructor.
		/// </summary>
		private MetaDataPref(string serverName, string databaseName) : this(serverName, databaseName, "")
		{
		}
			
		/// <summary>
		/// Treats a whitespace-only name the same as null and throws ArgumentNullException for it.
		/// The static db is created only on the first successful call, so later instances reuse
		/// that first MetaDatabase whatever server and database names they are given.
		/// </summary>
		private MetaDataPref(string serverName, string databaseName, string dbtype)
		{
			try
			{
				if (serverName == null || serverName.Trim().Length == 0)
					throw new ArgumentNullException("serverName");
				if (databaseName == null || databaseName.Trim().Length == 0)
					throw new ArgumentNullException("databaseName");
				if (db == null)
					db = new MetaDatabase(serverName, databaseName, dbtype);
				if (refreshIndexes == null)
					refreshIndexes = new Hashtable();

			}
			catch (Exception error)
			{
				// Logs through the shared exception handler, then rethrows so the caller still
				// sees the failure.
				ExceptionHandler.HandleMethodException("Error creating new private meta data pref", error);
				throw error;
			}
		}

		/// <summary>
		/// Doubles each single quote so the name can sit inside a quoted DataTable.Select filter
		/// literal; for example, it's becomes it''s. A null input returns null, which then adds
		/// nothing to the concatenated filter.
		/// </summary>
		private static string EscapeFilterValue(string value)
		{
			if (value == null)
				return null;
			return value.Replace("'", "''");
		}
		#endregion
		#region Constructors

		/// <summary>
		/// Holds the XML file path, which the public constructor sets once per process to
		/// MetaDataPreferences.xml in the directory of the executing assembly.
		/// </summary>
		private static string mdpFileName = null;

		//Local members
		private static MetaDataPreference.MdPreferenceDataTable DtPref = null;
		/// <summary>
		/// Holds the list rows that back the array and Hashtable preferences in file mode, shared
		/// by every instance in the process.
		/// </summary>
		private static MetaDataPreference.PrefListDataTable DtPrefList = null;
		/// <summary>
		/// Holds the whole loaded DataSet, which WritePref writes back in full.
		/// </summary>
		private static MetaDataPreference mdsPreferences;
		/// <summary>
		/// Serves in file mode as a set of pending refresh-index ids: each key maps to null and
		/// only its presence matters.
		/// </summary>
		private static Hashtable refreshIndexes = null;
		/// <summary>
		/// Chooses the back end for every method. It starts as true, so the database path is the
		/// default.
		/// </summary>
		private static bool useDatabase = true;
		/// <summary>
		/// Set only by the private constructor. Database-mode methods need it, so an instance made
		/// with the public constructor relies on a private-constructor instance having been created
		/// earlier in the same process.
		/// </summary>
		private static MetaDatabase db = null;
		/// <summary>
		/// An instance field, unlike the shared tables, so HasUnwrittenChanges reports only the
		/// edits made through this instance.
		/// </summary>
		bool changes = false;


		/// <summary>
		/// Loads the XML file only when DtPref is still null, so the file is read once per process
		/// and later instances share the same tables. This constructor does not create db.
		/// </summary>
		public MetaDataPref()
		{
			//Meta data preferences
			if (mdpFileName == null)
				mdpFileName = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\MetaDataPreferences.xml";

			//Local members
			if (DtPref == null)
			{
				// If the file does not exist, nothing is read and the tables start empty.
				FileInfo finfo = new FileInfo(mdpFileName);
				mdsPreferences = new MetaDataPreference();
				if (finfo.Exists)
					mdsPreferences.ReadXml(mdpFileName);
				// Uses the table from the DataSet when it is present, and otherwise falls back to
				// a table created on its own.
				if (mdsPreferences.Tables.Contains("MdPreference"))
					DtPref = (MetaDataPreference.MdPreferenceDataTable)mdsPreferences.Tables["MdPreference"];
				else
					DtPref = new MetaDataPreference.MdPreferenceDataTable();
				if (mdsPreferences.Tables.Contains("PrefList"))
					DtPrefList = (MetaDataPreference.PrefListDataTable)mdsPreferences.Tables["PrefList"];
				else
					DtPrefList = new MetaDataPreference.PrefListDataTable();
			}

			// Creates the refresh-index set with room for 100 ids if the private constructor has
			// not already created it.
			if (refreshIndexes == null)
				refreshIndexes = new Hashtable(100);


		}
		/// <summary>
		/// Returning null gives a remoted instance an unlimited lease, so the remoting lifetime
		/// manager does not drop the server object after a period of inactivity.
		/// </summary>
		public override object InitializeLifetimeService ()
		{
			return null;
		}

		#endregion
		#region Public methods
		/// <summary>
		/// Acts only in file mode, where it writes the DataSet that owns DtPref to the preferences
		/// file. In database mode the call does nothing and leaves changes as it was.
		/// </summary>
		public void SavePref()
		{
			try
			{
				if (!useDatabase)
				{
					lock (this)
					{
						DtPref.DataSet.WriteXml(mdpFileName);
						changes = false;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error filtering preference data.", error);
				throw error;
			}
		}
		/// <summary>
		/// In database mode, clears everything through db. In file mode, it deletes the XML file
		/// and empties both tables, but only when the file exists; if it does not, the rows held in
		/// memory are kept.
		/// </summary>
		public void ClearAllPrefences()
		{
			try
			{
				if (useDatabase)
					db.ClearAllPreferences();
				else
				{
					FileInfo finfo = new FileInfo(mdpFileName);
					lock (this)
					{
						if (finfo.Exists)
						{
							finfo.Delete();
							DtPref.Clear();
							DtPrefList.Clear();
						}
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error clearing out all preferences", error);
				throw error;
			}
		}
		/// <summary>
		/// Writes the full DataSet to the file in file mode. Unlike the other methods, it logs a
		/// failure but does not rethrow it, so a failed write is silent to the caller and changes
		/// stays true.
		/// </summary>
		public void WritePref()
		{
			try
			{
				if (!useDatabase)
				{
					lock (this)
					{
						mdsPreferences.WriteXml(mdpFileName);
						changes = false;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error writing preferences to file", error);
			}
		}
		/// <summary>
		/// Removes an id from the pending refresh set and returns true only if the id was present.
		/// A blank id returns false without touching either store. In database mode, the result is
		/// whatever RemoveRefreshIndex reports, or false when db is null.
		/// </summary>
		public bool RefreshIndex(string indexId)
		{
			try
			{
				if (indexId == null || indexId.Trim().Length == 0)
					return false;
				if (useDatabase)
				{
					lock (typeof(MetaDataPref))
					{
						if (db != null)
							return db.RemoveRefreshIndex(indexId);
						else
							return false;
					}
				}
				else
				{
					lock (refreshIndexes)
					{
						if (refreshIndexes.Contains(indexId))
						{
							refreshIndexes.Remove(indexId);
							return true;
						}
						else
							return false;
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding refresh index", e);
				throw e;
			}
		}
		/// <summary>
		/// A blank id throws ArgumentNullException, which is logged and rethrown. In file mode an
		/// id that is already present is ignored, so adding the same id twice leaves one entry.
		/// </summary>
		public void AddRefreshIndex(string indexId)
		{
			try
			{
				if (indexId == null || indexId.Trim().Length == 0)
					throw new ArgumentNullException("Error adding refresh index");
				if (useDatabase)
				{
					lock (typeof(MetaDataPref))
					{
						db.AddRefreshIndex(indexId);
					}
				}
				else
				{
					lock (refreshIndexes)
					{
						if (!refreshIndexes.Contains(indexId))
							refreshIndexes.Add(indexId,null);
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error adding refresh index", e);
				throw e;
			}
		}
		/// <summary>
		/// Empties the pending refresh set in whichever back end is active.
		/// </summary>
		public void ClearRefreshIndexes()
		{
			try
			{
				if (useDatabase)
				{
					lock (typeof(MetaDataPref))
					{
						db.ClearAllRefreshIndexes();
					}
				}
				else
				{
					lock (refreshIndexes)
					{
						refreshIndexes.Clear();
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error clearing refresh indexes", e);
				throw e;
			}
		}
		/// <summary>
		/// Returns the default when the preference is missing. In database mode, an empty or
		/// whitespace-only stored value also yields the default. In file mode, the first matching
		/// row wins, and a stored DBNull comes back as an empty string rather than the default.
		/// </summary>
		public string GetPref(string prefName, string defaultValue)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue prefValue;
					lock (typeof(MetaDataPref))
					{
						prefValue = db.GetPreference(prefName);
					}
					if (prefValue.PrefValue != null && prefValue.PrefValue.Trim().Length > 0)
						return prefValue.PrefValue;
					else
						return defaultValue;
				}
				else
				{
					string value = null;
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtPrefRows = DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					if (DtPrefRows.Length.Equals(0))
					{
						// Only an exact, case-sensitive TRUE in the DEBUG preference writes the
						// default back, so any missing name later appears in the store. The DEBUG
						// lookup uses the one-argument overload, which never writes, so this
						// cannot recurse.
						string debug = GetPref("DEBUG");
						if (debug != null && debug.Equals("TRUE"))
							SetPref(prefName, defaultValue);
						return defaultValue;
					}
					else
					{
						DataRow DtRow = DtPrefRows[0];
						value = Convert.ToString(DtRow["Value"]);
						return value;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting string preference with default.", error);
				throw error;
			}
		}
		/// <summary>
		/// Works like the two-argument overload but returns null for a missing or blank value and
		/// never writes anything back.
		/// </summary>
		public string GetPref(string prefName)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue prefValue;
					lock (typeof(MetaDataPref))
					{
						prefValue = db.GetPreference(prefName);
					}
					if (prefValue.PrefValue != null && prefValue.PrefValue.Trim().Length > 0)
						return prefValue.PrefValue;
					else
						return null;
				}
				else
				{
					string value = null;
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtPrefRows = DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					if (DtPrefRows.Length.Equals(0))
						return null;
					else
					{
						DataRow DtRow = DtPrefRows[0];
						value = Convert.ToString(DtRow["Value"]);
						return value;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting string preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// Returns 0 when the value is missing or blank. A non-numeric value makes Convert.ToInt32
		/// throw FormatException, which is logged and rethrown.
		/// </summary>
		public int GetPrefInt(string prefName)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue prefValue;
					lock (typeof(MetaDataPref))
					{
						prefValue = db.GetPreference(prefName);
					}
					if (prefValue.PrefValue != null && prefValue.PrefValue.Trim().Length > 0)
					{
						int value = Convert.ToInt32(prefValue.PrefValue);
						return value;
					}
					else
						return 0;
				}
				else
				{
					int value = 0;
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtPrefRows = DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					// Only exactly one matching row is read, so a name stored in two rows also
					// returns 0.
					if (DtPrefRows.Length.Equals(1))
					{
						DataRow DtRow = DtPrefRows[0];

						value = Convert.ToInt32(DtRow["Value"]);
						return value;
					}
					else
						return 0;
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting integer preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// Returns DateTime.Now for a missing value, so repeated calls give different results. The
		/// stored text is parsed with the current culture, the same culture SetPref(DateTime) used
		/// to write it; a different culture may fail to parse it or read it differently.
		/// </summary>
		public DateTime GetPrefDate(string prefName)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue prefValue;
					lock (typeof(MetaDataPref))
					{
						prefValue = db.GetPreference(prefName);
					}
					if (prefValue.PrefValue != null && prefValue.PrefValue.Trim().Length > 0)
					{
						DateTime value = Convert.ToDateTime(prefValue.PrefValue);
						return value;
					}
					else
						return DateTime.Now;
				}
				else
				{
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtPrefRows = DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					if (DtPrefRows.Length.Equals(1))
					{
						DataRow DtRow = DtPrefRows[0];
						DateTime value = Convert.ToDateTime(DtRow["Value"]);
						return value;
					}
					else
						return DateTime.Now;
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting datetime preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// Returns null when nothing is stored. In database mode, list entries with a blank
		/// PrefValue1 are skipped, so a list made only of blanks comes back as an empty array
		/// rather than null.
		/// </summary>
		public string[] GetPrefArray(string prefName)
		{
			try
			{
				int i, dttableRowsCount = 0;
				string[] value = null;
				ArrayList arrayPrefValue = new ArrayList();
				if (useDatabase)
				{
					MetaDataPrefValue prefValue;
					lock (typeof(MetaDataPref))
					{
						prefValue = db.GetPreference(prefName);
					}
					if (prefValue.PrefList != null && prefValue.PrefList.GetLength(0) > 0)
					{
						foreach(MetaDataPrefListValue value1 in prefValue.PrefList)
						{
							if (value1.PrefValue1 != null && value1.PrefValue1.Trim().Length > 0)
							{
								arrayPrefValue.Add(value1.PrefValue1);
							}
						}
						return (string[])arrayPrefValue.ToArray(typeof(string));
					}
					else
						return null;
				}
				else
				{
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtRowsPrefList = DtPrefList.Select("Preference ='" + EscapeFilterValue(prefName) + "'");

					// In file mode, blanks are kept: each matching PrefList row gives one element,
					// and a DBNull value becomes an empty string.
					dttableRowsCount = DtRowsPrefList.GetLength(0);
					if (dttableRowsCount == 0)
						return null;

					value = new string[dttableRowsCount];

					for (i = 0; i < dttableRowsCount; i++)
					{
						DataRow drow = DtRowsPrefList[i];

						value[i] = Convert.ToString(drow["PrefListValue1"]);
					}
					return value;
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting string preference array.", error);
				throw error;
			}
		}
		/// <summary>
		/// Works only in database mode. In file mode the call does nothing and raises no error.
		/// </summary>
		public void UpdatePrefListValue(string prefName, MetaDataPrefListValue prefListValue)
		{
			try
			{
				if (useDatabase)
				{
					lock (typeof(MetaDataPref))
					{
						db.UpdatePreferenceListValue(prefName, ref prefListValue);
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error updating pref list value", e);
				throw e;
			}
		}
		/// <summary>
		/// Works only in database mode. In file mode the call does nothing and raises no error.
		/// </summary>
		public void SetPrefListValue(string prefName, MetaDataPrefListValue prefListValue)
		{
			try
			{
				if (useDatabase)
				{
					lock (typeof(MetaDataPref))
					{
						db.SetPreferenceListValue(prefName, ref prefListValue);
					}
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error setting pref list value", e);
				throw e;
			}
		}
		/// <summary>
		/// Returns an empty MetaDataPrefListValue, never null, when the preference or key is not
		/// found. In file mode, keys are compared with a case-sensitive string Equals, and the
		/// first row whose key matches is used.
		/// </summary>
		public MetaDataPrefListValue GetPrefListValue(string prefName, string prefKey)
		{
			try
			{
				if (useDatabase)
				{
					lock (typeof(MetaDataPref))
					{
						return db.GetPreferenceListValue(prefName, prefKey);
					}
				}
				else
				{

					MetaDataPrefListValue value = new MetaDataPrefListValue();
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtRowsPrefList = DtPrefList.Select("Preference ='" + EscapeFilterValue(prefName) + "'");

					int dttableRowsCount = DtRowsPrefList.GetLength(0);
					if (dttableRowsCount == 0)
						return value;

					for (int i = 0; i < dttableRowsCount; i++)
					{
						DataRow drow = DtRowsPrefList[i];

						string tempPrefKey = Convert.ToString(drow["PrefListKey"]);
						if (tempPrefKey.Equals(prefKey))
						{
							string prefListValue1 = Convert.ToString(drow["PrefListValue1"]);

							if (prefListValue1 != null)
							{
								// Copies only the columns that are not DBNull, so a missing column
								// leaves the matching field at its default.
								if (!drow.IsNull("PrefListValue1"))
									value.PrefValue1 = Convert.ToString(drow["PrefListValue1"]);
								if (!drow.IsNull("PrefListValue2"))
									value.PrefValue2 = Convert.ToString(drow["PrefListValue2"]);
								if (!drow.IsNull("PrefListValue3"))
									value.PrefValue3 = Convert.ToString(drow["PrefListValue3"]);
								if (!drow.IsNull("PrefListValue4"))
									value.PrefValue4 = Convert.ToString(drow["PrefListValue4"]);
								if (!drow.IsNull("PrefListValue5"))
									value.PrefValue5 = Convert.ToString(drow["PrefListValue5"]);
							}
							return value;
						}
					}
					return value;
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting pref list value from preferences", error);
				throw error;
			}
		}
		/// <summary>
		/// Returns an empty Hashtable, not null, when nothing is stored. Each entry maps to a plain
		/// string or to the whole MetaDataPrefListValue. A duplicate key makes Hashtable.Add throw
		/// ArgumentException, which is logged and rethrown.
		/// </summary>
		public Hashtable GetPrefHashtable(string prefName)
		{
			try
			{
				int i, dttableRowsCount = 0;
				Hashtable hashValue = new Hashtable();
				if (useDatabase)
				{
					MetaDataPrefValue prefValue;
					lock (typeof(MetaDataPref))
					{
						prefValue = db.GetPreference(prefName);
					}
					if (prefValue.PrefList != null && prefValue.PrefList.GetLength(0) > 0)
					{
						foreach (MetaDataPrefListValue value1 in prefValue.PrefList)
						{
							// Skips entries with a blank key. The value is a plain string only
							// when values 2 to 5 are all null; for example, an entry holding only
							// PrefValue1 "10" maps to the string "10".
							if (value1.PrefKey != null && value1.PrefKey.Trim().Length > 0)
							{
								if (value1.PrefValue2 == null && value1.PrefValue3 == null && value1.PrefValue4 == null && value1.PrefValue5 == null)
								{
									hashValue.Add(value1.PrefKey, value1.PrefValue1);
								}
								else
								{
									hashValue.Add(value1.PrefKey, value1);
								}
							}
						}
					}
				}
				else
				{
					// Get the value of a setting from the DtPref (preferences) datatable.
					DataRow[] DtRowsPrefList = DtPrefList.Select("Preference ='" + EscapeFilterValue(prefName) + "'");

					dttableRowsCount = DtRowsPrefList.GetLength(0);
					if (dttableRowsCount == 0)
						return hashValue;

					for (i = 0; i < dttableRowsCount; i++)
					{
						DataRow drow = DtRowsPrefList[i];
						string PrefListKey = Convert.ToString(drow["PrefListKey"]);
						string PrefListValue1 = Convert.ToString(drow["PrefListValue1"]);
						string PrefListValue2 = null;
						// In file mode, the shape of the value depends only on PrefListValue2. A
						// row with PrefListValue3 set but PrefListValue2 null becomes a plain
						// string, and its values 3 to 5 are not returned.
						if (!drow.IsNull("PrefListValue2"))
						{
							PrefListValue2 = Convert.ToString(drow["PrefListValue2"]);
						}
						if (PrefListValue2 == null)
						{
							hashValue.Add(PrefListKey, PrefListValue1);
						}
						else
						{
							MetaDataPrefListValue objValue = new MetaDataPrefListValue();
							if (!drow.IsNull("PrefListValue1"))
							{
								objValue.PrefValue1 = Convert.ToString(drow["PrefListValue1"]);
							}
							if (!drow.IsNull("PrefListValue2"))
							{
								objValue.PrefValue2 = Convert.ToString(drow["PrefListValue2"]);
							}
							if (!drow.IsNull("PrefListValue3"))
							{
								objValue.PrefValue3 = Convert.ToString(drow["PrefListValue3"]);
							}
							if (!drow.IsNull("PrefListValue4"))
							{
								objValue.PrefValue4 = Convert.ToString(drow["PrefListValue4"]);
							}
							if (!drow.IsNull("PrefListValue5"))
							{
								objValue.PrefValue5 = Convert.ToString(drow["PrefListValue5"]);
							}
							hashValue.Add(PrefListKey, objValue);
						}
					}
				}
				return hashValue;
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting string preference array.", error);
				throw error;
			}
		}
		/// <summary>
		/// Turns the default into "Yes" or "No" so that GetPref can hand it back, or write it back
		/// when DEBUG is on. Matching ignores case: "true" gives true, "NO" gives false, and text
		/// such as "1" gives the default.
		/// </summary>
		public bool GetPrefBool(string prefName, bool defaultValue)
		{
			try
			{
				string defaultValueString = "No";
				if (defaultValue)
				{
					defaultValueString = "Yes";
				}

				string prefValue = GetPref(prefName, defaultValueString);

				if (prefValue == null)
				{
					return defaultValue;
				}
				else
				{
					if (prefValue.ToUpper().Equals("NO") || prefValue.ToUpper().Equals("FALSE"))
					{
						return false;
					}
					else if (prefValue.ToUpper().Equals("YES") || prefValue.ToUpper().Equals("TRUE"))
					{
						return true;
					}
					else
						return defaultValue;
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting boolean from preference name", error);
				throw error;
			}
		}
		/// <summary>
		/// Unlike most methods here, it logs a failure and returns null instead of rethrowing.
		/// </summary>
		public Hashtable GetPrefForm(string formName)
		{
			try
			{
				return GetPrefHashtable(formName);
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting window size preference.", error);
				return null;
			}
		}
		/// <summary>
		/// In database mode, prefValue.GetType() needs a non-null value, and the stored type is
		/// recorded as System.String.
		/// </summary>
		public void SetPref(string prefName, string prefValue)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue preferenceValue = new MetaDataPrefValue();
					preferenceValue.PrefName = prefName;
					preferenceValue.PrefValue = prefValue;
					preferenceValue.PrefType = prefValue.GetType().ToString();
					preferenceValue.PrefList = null;
					preferenceValue.PrefId = null;
					lock (typeof(MetaDataPref))
					{
						db.SetPreference(ref preferenceValue);
					}
				}
				else
				{
					// In file mode, exactly one match is updated in place. No match, or two or
					// more duplicates, adds a new row. AcceptChanges marks the row unchanged; the
					// file is written only by SavePref or WritePref.
					DataRow[] DtPrefRows = DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					lock (this)
					{
						if (DtPrefRows.Length.Equals(1))
						{
							DataRow DtRow = DtPrefRows[0];
							DtRow["Value"] = prefValue;
							DtRow.AcceptChanges();
						}
						else
						{
							DataRow newRow = DtPref.NewRow();
							newRow["Preference"] = prefName;
							newRow["Value"] = prefValue;
							DtPref.Rows.Add(newRow);
							DtPref.AcceptChanges();
						}
						changes = true;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error setting string preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// In database mode, each element becomes a list entry that has only PrefValue1 set.
		/// prefValue.GetType() runs before the null check, so a null array throws before reaching
		/// it.
		/// </summary>
		public void SetPref(string prefName, string[] prefValue)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue preferenceValue = new MetaDataPrefValue();
					preferenceValue.PrefId = null;
					preferenceValue.PrefName = prefName;
					preferenceValue.PrefValue = null;
					preferenceValue.PrefType = prefValue.GetType().ToString();
					if (prefValue != null && prefValue.GetLength(0) > 0)
					{
						preferenceValue.PrefList = new MetaDataPrefListValue[prefValue.GetLength(0)];
						for (int i = 0; i < prefValue.GetLength(0); i++)
						{
							MetaDataPrefListValue prefListValue = new MetaDataPrefListValue();
							prefListValue.PrefValue1 = prefValue[i];
							preferenceValue.PrefList[i] = prefListValue;
						}
					}
					else
					{
						preferenceValue.PrefList = null;
					}
					lock (typeof(MetaDataPref))
					{
						db.SetPreference(ref preferenceValue);
					}
				}
				else
				{
					int length = prefValue.Length;
					MetaDataPreference.MdPreferenceRow mdPreferenceRow = null;

					// First delete preference before making change
					MetaDataPreference.MdPreferenceRow[] DtPrefRows = (MetaDataPreference.MdPreferenceRow[])DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					// Rewrites the list: it deletes every child PrefList row of the matching
					// preferences, keeps the first MdPreference row, deletes any duplicate
					// preference rows, then adds one new PrefList row per element, linked through
					// MdPreferenceRow.
					lock (this)
					{
						if (DtPrefRows != null && DtPrefRows.Length > 0)
						{
							for (int i = 0; i < DtPrefRows.GetLength(0); i++)
							{
								MetaDataPreference.MdPreferenceRow row = DtPrefRows[i];

								MetaDataPreference.PrefListRow[] prefRows = row.GetPrefListRows();
								foreach (MetaDataPreference.PrefListRow prefRow in prefRows)
								{
									prefRow.Delete();
								}
								if (i == 0)
								{
									mdPreferenceRow = row;
								}
								else
								{
									row.Delete();
								}
							}
						}
						else
						{
							// Creates the parent row only when the name is new. An existing row
							// keeps the PrefType it already had.
							mdPreferenceRow = DtPref.NewMdPreferenceRow();
							mdPreferenceRow.Preference = prefName;
							mdPreferenceRow.PrefType = prefValue.GetType().ToString();
							DtPref.Rows.Add(mdPreferenceRow);
						}

						foreach (string val in prefValue)
						{
							MetaDataPreference.PrefListRow dataRow = DtPrefList.NewPrefListRow();
							dataRow.PrefListValue1 = val;
							dataRow.MdPreferenceRow = mdPreferenceRow;
							DtPrefList.AddPrefListRow(dataRow);
						}
						changes = true;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error setting string preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// In database mode, each entry key is cast to string, so a non-string key throws
		/// InvalidCastException. The check uses the exact type, so only a MetaDataPrefListValue
		/// keeps all five values; any other value is stored through ToString in PrefValue1.
		/// </summary>
		public void SetPref(string prefName, Hashtable prefValue)
		{
			try
			{
				if (useDatabase)
				{
					MetaDataPrefValue preferenceValue = new MetaDataPrefValue();
					preferenceValue.PrefId = null;
					preferenceValue.PrefName = prefName;
					preferenceValue.PrefValue = null;
					preferenceValue.PrefType = typeof(Hashtable).ToString();
					if (prefValue != null && prefValue.Count > 0)
					{
						preferenceValue.PrefList = new MetaDataPrefListValue[prefValue.Count];
						int i = 0;
						foreach (DictionaryEntry entry in prefValue)
						{
							MetaDataPrefListValue prefListValue = new MetaDataPrefListValue();
							prefListValue.PrefKey = (string)entry.Key;

							// An entry whose value is null leaves its array slot null, because i
							// still advances past it.
							if (entry.Value != null)
							{
								if (entry.Value.GetType().Equals(typeof(MetaDataPrefListValue)))
								{
									MetaDataPrefListValue tempPrefValue = (MetaDataPrefListValue)entry.Value;
									prefListValue.PrefValue1 = tempPrefValue.PrefValue1;
									prefListValue.PrefValue2 = tempPrefValue.PrefValue2;
									prefListValue.PrefValue3 = tempPrefValue.PrefValue3;
									prefListValue.PrefValue4 = tempPrefValue.PrefValue4;
									prefListValue.PrefValue5 = tempPrefValue.PrefValue5;
									preferenceValue.PrefList[i] = prefListValue;
								}
								else
								{
									prefListValue.PrefValue1 = entry.Value.ToString();
									preferenceValue.PrefList[i] = prefListValue;
								}
							}
							i++;
						}
					}
					else
					{
						preferenceValue.PrefList = null;
					}
					lock (typeof(MetaDataPref))
					{
						db.SetPreference(ref preferenceValue);
					}
				}
				else
				{
					MetaDataPreference.MdPreferenceRow mdPreferenceRow = null;

					// First delete preference before making change
					DataRow[] DtPrefRows = DtPref.Select("Preference ='" + EscapeFilterValue(prefName) + "'");
					// Creates the parent row for a new name. For an existing name, it deletes the
					// old child list rows through the MdPreference_PrefList relation, keeps the
					// first parent row and deletes the duplicates, the same way the array overload
					// does.
					lock (this)
					{
						if (DtPrefRows == null || DtPrefRows.GetLength(0) == 0)
						{
							mdPreferenceRow = DtPref.NewMdPreferenceRow();
							mdPreferenceRow.Preference = prefName;
							if (prefValue != null)
								mdPreferenceRow.PrefType = prefValue.GetType().ToString();
							DtPref.Rows.Add(mdPreferenceRow);
						}
						else
						{
							foreach (DataRow row in DtPrefRows)
							{
								DataRow[] rows = row.GetChildRows(row.Table.ChildRelations["MdPreference_PrefList"]);
								if (rows != null && rows.GetLength(0) > 0)
								{
									MetaDataPreference.PrefListRow[] prefRows = (MetaDataPreference.PrefListRow[])rows;
									foreach (MetaDataPreference.PrefListRow prefRow in prefRows)
									{
										prefRow.Delete();
									}
								}
							}
							for (int i = 0; i < DtPrefRows.GetLength(0); i++)
							{
								if (i == 0)
								{
									mdPreferenceRow = (MetaDataPreference.MdPreferenceRow)DtPrefRows[i];
								}
								else
								{
									DtPrefRows[i].Delete();
								}
							}
						}

						// Keys pass through Convert.ToString here rather than a cast. Hashtable
						// enumeration order is unspecified, so the order of the new PrefList rows
						// is too.
						if (prefValue != null)
						{
							IDictionaryEnumerator enumerator = prefValue.GetEnumerator();
							while (enumerator.MoveNext())
							{
								MetaDataPreference.PrefListRow dataRow = DtPrefList.NewPrefListRow();
								dataRow.PrefListKey = Convert.ToString(enumerator.Key);
								if (enumerator.Value != null)
								{
									if (enumerator.Value.GetType().Equals(typeof(MetaDataPrefListValue)))
									{
										MetaDataPrefListValue entryValue = (MetaDataPrefListValue)enumerator.Value;
										dataRow.PrefListValue1 = entryValue.PrefValue1;
										dataRow.PrefListValue2 = entryValue.PrefValue2;
										dataRow.PrefListValue3 = entryValue.PrefValue3;
										dataRow.PrefListValue4 = entryValue.PrefValue4;
										dataRow.PrefListValue5 = entryValue.PrefValue5;
									}
									else
									{
										dataRow.PrefListValue1 = Convert.ToString(enumerator.Value);
									}
								}
								dataRow.MdPreferenceRow = mdPreferenceRow;
								DtPrefList.AddPrefListRow(dataRow);
							}
						}

						// Records the Hashtable type name, or "Null Value" when prefValue is null.
						if (mdPreferenceRow != null && prefValue != null)
							mdPreferenceRow.PrefType = prefValue.GetType().ToString();
						else
							mdPreferenceRow.PrefType = "Null Value";
						changes = true;
					}
				}
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error setting string preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// Stores the number as its decimal text, which GetPrefInt parses back.
		/// </summary>
		public void SetPref(string prefName, int prefValue)
		{
			try
			{
				SetPref(prefName, Convert.ToString(prefValue));
				changes = true;
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error setting integer preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// Stores the date as text in the current culture, which GetPrefDate parses back.
		/// </summary>
		public void SetPref(string prefName, DateTime prefValue)
		{
			try
			{
				SetPref(prefName, Convert.ToString(prefValue));
				changes = true;
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error setting datetime preference.", error);
				throw error;
			}
		}
		/// <summary>
		/// Saves a window's placement as a Hashtable under formName, and GetPrefForm reads the same
		/// six keys back. The state is stored by its enum name; for example,
		/// FormWindowState.Maximized is saved as "Maximized". The integers are stored as text.
		/// </summary>
		public void SetPref(string formName, string formText, int X, int Y, int Height, int Width, FormWindowState windowState)
		{
			try
			{
				System.Collections.Hashtable hashValue = new System.Collections.Hashtable();
				hashValue.Add("X", X);
				hashValue.Add("Y", Y);
				hashValue.Add("Height", Height);
				hashValue.Add("Width", Width);
				hashValue.Add("WindowState", Enum.GetName(typeof(FormWindowState), windowState));
				hashValue.Add("Text", formText);
				SetPref(formName, hashValue);
				changes = true;
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting setting window size preferences.", error);
				throw error;
			}
		}
		/// <summary>
		/// Writes "Yes" or "No", the forms GetPrefBool matches without regard to case.
		/// </summary>
		public void SetPref(string prefName, bool prefValue)
		{
			try
			{
				if (prefValue)
				{
					SetPref(prefName, "Yes");
				}
				else
				{
					SetPref(prefName, "No");
				}
				changes = true;
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error setting boolean value.", error);
				throw error;
			}
		}

		/// <summary>
		/// Called by GetMetaDataPref as a probe. On a remote proxy it forces a round trip, so an
		/// unreachable server shows up there as an exception; on a local object it simply returns
		/// true.
		/// </summary>
		public bool IsObjectValid()
		{
			try
			{
				return true;
			}
			catch
			{
				return false;
			}
		}
		/// <summary>
		/// Reports only the changes flag of this instance, which SavePref and WritePref clear.
		/// </summary>
		public bool HasUnwrittenChanges()
		{
			try
			{
				return changes;
			}
			catch
			{
				return false;
			}
		}



		#endregion

		#region Public static methods
		/// <summary>
		/// In database mode, it builds an instance from the Server, Database and DBType app
		/// settings. A missing server or database setting makes the private constructor throw, and
		/// that error is logged and rethrown here.
		/// </summary>
		public static MetaDataPref GetMetaDataPref()
		{
			try
			{
				MetaDataPref objRuleServer = null;
				if (useDatabase)
				{
					String metaDataServer = System.Configuration.ConfigurationSettings.AppSettings["Server"];
					String metaDataDatabase = System.Configuration.ConfigurationSettings.AppSettings["Database"];
					String metaDataDBType = System.Configuration.ConfigurationSettings.AppSettings["DBType"];
					objRuleServer = new MetaDataPref(metaDataServer, metaDataDatabase, metaDataDBType);
				}
				else
				{
					bool tcpExists = false;
					// Looks for an already registered channel named "tcp", ignoring case, so the
					// client channel is registered at most once. Any failure during this check is
					// ignored.
					int registeredChannels = ChannelServices.RegisteredChannels.GetLength(0);
					try
					{
						for (int i=0; i<registeredChannels; i++)
						{
							if (ChannelServices.RegisteredChannels[i].ChannelName.ToUpper().Equals("TCP"))
							{
								tcpExists = true;
								break;
							}
						}
					}
					catch{}
					if (!tcpExists)
						ChannelServices.RegisterChannel(new TcpClientChannel());

					// Get the server port number from configuration file
					int metaDataServerPort = -1;
					string portString;
					
					// A missing or non-numeric "Rule Server Channel" setting is ignored, which
					// leaves the port at -1. Any negative port, whether left at -1 or read as a
					// negative number, falls back to 9932.
					try
					{
						portString = System.Configuration.ConfigurationSettings.AppSettings["Rule Server Channel"];
						metaDataServerPort = int.Parse(portString);
					}
					catch {}

					// Use default MetaData Server port
					if (metaDataServerPort < 0)
						metaDataServerPort = 9932;

					// Get an instance of the remote server, if the rules server is not valid create a new instance of the object
					try
					{
						// Activator.GetObject only builds a proxy and does not contact the server,
						// so IsObjectValid is what shows whether a server is listening.
						objRuleServer = (MetaDataPref)Activator.GetObject(typeof(MetaDataPref),
							"tcp://localhost:" + metaDataServerPort + "/MetaDataPref");
						objRuleServer.IsObjectValid();
					}
					catch
					{
						objRuleServer = null;
					}

					// Check to see if the object is valid before returning the object
					if (objRuleServer == null)
					{
						// The fallback is a local, in-process instance with its own file-backed
						// state, not a connection to the remote server.
						objRuleServer = new MetaDataPref();
					}
				}
				return objRuleServer;
			}
			catch (Exception error)
			{
				ExceptionHandler.HandleMethodException("Error getting new instance of meta data rule server class", error);
				throw error;
			}
		}
		#endregion
	}
	#endregion
}
