/*
 * Runs the table-level statements and lookups for the metadata store. Most of them go through one
 * command object and one data reader held in fields of the partial class. Load selects are chosen
 * by an exact type name, and each Read method turns the current reader row into one object by
 * column position, so a select and its reader method must list their columns in the same order.
 * The lookups fill a list from the shared reader and then close it before doing any further work.
 * Two helpers derive index codes from strings using an MD5 instance kept in a field and created on
 * first use.
 */
using System;
using System.Data;
using System.Security.Cryptography;
using System.Collections;
using System.Data.SqlClient;
using System.Configuration.Assemblies;
using System.Data.OleDb;
using System.IO;
using System.Text;
using MetaDataExceptionManagement;
using System.Xml.Schema;
using System.Data.Common;

namespace MetaDataServices
{
	/// <summary>
	/// This is the main database processing class thate manages interface with Microsoft SQL Server
	/// It provides all the method for inserting, updating, querying, and deleting objects from the database
	/// </summary>
	public partial class MetaDatabase 
	{
		#region Common Methods

		#region Command Methods

		/// <summary>
		/// Empties the named table. Firebird gets a delete from statement, and every other database
		/// type gets truncate table, with MSDE falling through to default. The name is concatenated
		/// as given, so it must be a bare table name.
		/// </summary>
		private int TruncateObject(String dataObject)
		{
			try
			{
				// Open connection if the user has closed it
				if (!IsDbOpen()) Open();

				String sSQL = dataObject;

				switch(gDbType)
				{
					// FIREBIRD
					case JalrolioDbType.Firebird:
						sSQL = "delete from " + sSQL;
						break;

					// MSDE
					case JalrolioDbType.MSDE:

					default:
						sSQL = "truncate table " + sSQL;
						break;
				}

				// Add sql statement
				gIDbCommand.CommandText = sSQL;
				int numberOfRecords = gIDbCommand.ExecuteNonQuery();

				return numberOfRecords;
			}
			catch(Exception e)
			{
				// Every catch block in this file passes the exception with a message to
				// ExceptionHandler.HandleMethodException and then rethrows the same exception
				// object.
				ExceptionHandler.HandleMethodException("Error processing truncate object", e);
				throw e;
			}
		}

		/// <summary>
		/// Passes -1, which the overload below turns into a CommandTimeout of 0, the SqlClient
		/// value for no time limit.
		/// </summary>
		private int RunNonQuery(String sSQL)
		{
			return RunNonQuery(sSQL, -1);
		}

		/// <summary>
		/// Uses a fresh SqlCommand on the shared connection rather than gIDbCommand, so the shared
		/// command's text is left untouched. Every database type takes this SqlClient path, so the
		/// cast throws unless gIDbConn is a SqlConnection.
		/// </summary>
		private int RunNonQuery(String sSQL, Int32 iTimeOut)
		{
			try
			{
				// Open connection if the user has closed it
				if (!IsDbOpen()) Open();

				int iReturnValue = 0;
				switch(gDbType)
				{
					// MSDE
					case JalrolioDbType.MSDE:
					default:
						SqlCommand sqlForProcessing = new SqlCommand();
						sqlForProcessing.Connection = (SqlConnection)gIDbConn;
						// Example: 30 waits 30 seconds, while -1 and 0 both end up as 0, an
						// unlimited wait.
						if (iTimeOut >= 0)
						{
							sqlForProcessing.CommandTimeout = iTimeOut;
						}
						else
						{
							sqlForProcessing.CommandTimeout = 0;
						}						
						sqlForProcessing.CommandText = sSQL;
						iReturnValue = sqlForProcessing.ExecuteNonQuery();
						break;
				}

				return iReturnValue;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error processing run non query object: " + sSQL, e);
				throw e;
			}
		}

		private int RunNonQueryWithoutTimeout(String sSQL)
		{
			return RunNonQuery(sSQL,0);			
		}

		/// <summary>
		/// Doubles each single quote so the value can sit inside a quoted SQL literal; for example,
		/// it's becomes it''s. A null input comes back as null.
		/// </summary>
		private static string EscapeSqlStringLiteral(String value)
		{
			if (value == null)
			{
				return null;
			}
			return value.Replace("'", "''");
		}


		#endregion Command Methods

		#region Load Objects

		/// <summary>
		/// Method returns a basic load statement used to load memory arrays
		/// </summary>
		/// <param name="objectName">The object name to load sql for</param>
		/// <returns>Base sql select to load the object in question</returns>
		private string GetLoadSqlFromObjectName(String objectName)
		{
			try
			{
				// Null and empty names are both rejected; this method's own catch reports the
				// exception and rethrows it.
				if (objectName == null || objectName.Length == 0)
				{
					throw new ArgumentNullException("Null objectname passed to get load sql from object name");
				}

				String sqlForLoad = null;

				// Sql command
				switch (objectName)
				{
					// Each case label is a type name, matched exactly and case-sensitively.
					case "MetaDataAttr":
						sqlForLoad = "select atid, atname, attype from VPATTR";
						break;

					case "MetaDataAttrIndex": 
						sqlForLoad = "select atcid, atccode, atcaggcode, atcattrcount from VPATTRINDEX";
						break;

					case "MetaDataFolder": 
						sqlForLoad = "select fldrname, fldrid, fldrtype, atcid from VPFOLDER";
						break;

					case "MetaDataFolderHierarchy": 
						sqlForLoad = "select hid, parentfldrid, childfldrid from VPFOLDERHIERARCHY";
						break;

					case "MetaDataFolderIndex": 
						sqlForLoad = "select fldrid, atcid from VPFOLDERATTRINDEX";
						break;

					case "MetaDataIndexElement":
						sqlForLoad = "select atcid, atid, atrel from VPATTRINDEXELEMENT";
						break;

					case "MetaDataIndexItem": 
						sqlForLoad = "select atcid, objid from VPATTRINDEXOBJECT";
						break;

					case "MetaDataItem": 
						// The column order here matches the index order that ReadMetaDataItem
						// reads, all eight columns.
						sqlForLoad = "select objid, objname, objpath, objtype, objmodified, objsize, objappid, objappid2 from VPOBJECT";
						break;
					// An unrecognised name yields null rather than an exception, so callers must
					// check the result.
					default: 
						sqlForLoad = null;
						break;
				}
				return sqlForLoad;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error loading object name with objects", e);
				throw e;
			}
		}

		#endregion Load Objects

		#region Read Methods

		/// <summary>
		/// Builds an item from the row gIDReader is positioned on, so the caller must already have
		/// called Read on the MetaDataItem load select. Each column is checked for DBNull first, so
		/// missing values become null strings, a size of 0 and the current local time.
		/// </summary>
		private MetaDataItem ReadMetaDataItem()
		{
			try
			{
				String objId = null;
  				String objName = null;
				String folderPath = null;
				String objectType = null;
				String applicationId = null;
				String applicationId2 = null;
				DateTime objDateTime = DateTime.Now;
				Int64 objSize = 0;

				if (!gIDReader.IsDBNull(0))
				{
					objId = gIDReader.GetString(0);
				}
				
				if (!gIDReader.IsDBNull(1))
				{
					objName = gIDReader.GetString(1);
				}

				if (!gIDReader.IsDBNull(2))
				{
					folderPath = gIDReader.GetString(2);
				}

				if (!gIDReader.IsDBNull(3))
				{
					objectType = gIDReader.GetString(3);
				}

				if (!gIDReader.IsDBNull(4))
				{
					objDateTime = gIDReader.GetDateTime(4);
				}

				if (!gIDReader.IsDBNull(5))
				{
					// Convert.ToInt64 rounds a fractional decimal to the nearest integer, with
					// ties going to even; for example, 2.5 becomes 2.
					objSize = Convert.ToInt64(gIDReader.GetDecimal(5));
				}

				if (!gIDReader.IsDBNull(6))
				{
					applicationId = gIDReader.GetString(6);
				}

				if (!gIDReader.IsDBNull(7))
				{
					applicationId2 = gIDReader.GetString(7);
				}

				MetaDataItem item = new MetaDataItem(objId,folderPath, objName, objSize, objDateTime, objectType, applicationId, applicationId2);
				return item;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					// Nulling the field makes the null checks in later cleanup code skip a reader
					// that is already gone; every Read method does the same.
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data index item from datareader", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Reads the columns without DBNull checks, so a null in any of them throws and runs the
		/// cleanup below.
		/// </summary>
		private MetaDataAttr ReadMetaDataAttr()
		{
			try
			{
				String attrId = gIDReader.GetString(0);
				String attrName = gIDReader.GetString(1);
				String attrType = gIDReader.GetString(2);
					
				MetaDataAttr attr = new MetaDataAttr(attrId,attrName,attrType);
				return attr;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data attr from datareader", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Reads the four columns of the load select for this type: id, code, aggregate code
		/// and attribute count.
		/// </summary>
		private MetaDataAttrIndex ReadMetaDataAttrIndex()
		{
			try
			{
				String attrIndexId = gIDReader.GetString(0);
				String attrIndexCode = gIDReader.GetString(1);
				// GetInt32 does not convert other numeric types, so these columns must come back
				// as 32-bit integers.
				Int32 attrIndexAggCode = gIDReader.GetInt32(2);
				Int32 numberOfAttrs = gIDReader.GetInt32(3);
					
				MetaDataAttrIndex attr = new MetaDataAttrIndex(attrIndexId,attrIndexCode,attrIndexAggCode,numberOfAttrs);
				return attr;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data attr index from datareader", ex);
				throw ex;
			}
		}


		private MetaDataFolder ReadMetaDataFolder()
		{
			try
			{
				// Column 0 is the folder name and column 3 the index id, as the folder selects
				// return them, whatever the variable names say.
				String attrIndexID = gIDReader.GetString(0);
				String folderId = gIDReader.GetString(1);
				// The cast has no range check, so an unknown number becomes an unnamed
				// MetaDataFolderType value rather than an error.
				MetaDataFolderType folderType = (MetaDataFolderType)gIDReader.GetInt32(2);
				String folderName = gIDReader.GetString(3);
				
				MetaDataFolder folder = new MetaDataFolder(folderId, attrIndexID, folderType,folderName);
				return folder;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error reading next meta data folder from datareader", ex);
				throw ex;
			}
		}


		private MetaDataFolderHierarchy ReadMetaDataFolderHierarchy()
		{
			try
			{
				String folderHierarchyId = gIDReader.GetString(0);
				String parentFolderID = gIDReader.GetString(1);
				String childFolderId = gIDReader.GetString(2);
					
				MetaDataFolderHierarchy folder = new MetaDataFolderHierarchy(folderHierarchyId, parentFolderID, childFolderId);
				return folder;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data folder hierarchy from datareader", ex);
				throw ex;
			}
		}


		private MetaDataFolderIndex ReadMetaDataFolderIndex()
		{
			try
			{
				String attrIndexID = gIDReader.GetString(0);
				String folderId = gIDReader.GetString(1);

				MetaDataFolderIndex folder = new MetaDataFolderIndex(folderId, attrIndexID);
				return folder;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data folder index from datareader", ex);
				throw ex;
			}
		}



		private MetaDataIndexElement ReadMetaDataIndexElement()
		{
			try
			{
				String indexId = gIDReader.GetString(0);
				String attributeId = gIDReader.GetString(1);
				Int32 attributeRelevance = gIDReader.GetInt32(2);
					
				// Enum.Parse accepts a numeric string, so 2 becomes "2" and then the
				// AttrIndexRelevance with underlying value 2, even if no member has that value.
				MetaDataIndexElement element = new MetaDataIndexElement(indexId, attributeId, (AttrIndexRelevance)Enum.Parse(typeof(AttrIndexRelevance), attributeRelevance.ToString(), true));
				return element;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data index element from datareader", ex);
				throw ex;
			}
		}


		private MetaDataIndexItem ReadMetaDataIndexItem()
		{
			try
			{
				String indexId = gIDReader.GetString(0);
				String objId = gIDReader.GetString(1);
					
				MetaDataIndexItem indexItem = new MetaDataIndexItem(indexId, objId);
				return indexItem;
			}
			catch (System.Exception ex)
			{
				// Close reader
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error reading next meta data index element from datareader", ex);
				throw ex;
			}
		}

		#endregion Read Methods

		#region Attribute Processing

		/// <summary>
		/// Returns one index's attribute ids sorted by ATID, or an empty array when there are no
		/// rows. gIDReader is reassigned here, so no earlier reader held in that field may still be
		/// open.
		/// </summary>
		private string[] GetAttrIdsByIndexId(String indexId)
		{
			try
			{
				// Open connection if the user has closed it
				if (!IsDbOpen()) Open();

				// Execute statement
				gIDbCommand.CommandText = "SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlStringLiteral(indexId) + "' ORDER BY ATID";
				
				ArrayList arrayList = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();

				// Process reader
				String attrId;
				while (gIDReader.Read())
				{					
					attrId = gIDReader.GetString(0);
					arrayList.Add(attrId);
				}

				// Close reader
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				string[] stringValues = new string[arrayList.Count];
				arrayList.CopyTo(stringValues, 0);
				return stringValues;
			}
			catch (System.Exception ex)
			{
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting attrid by indexid", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Works like GetAttrIdsByIndexId but excludes one id and has no ORDER BY. For example, if
		/// an index holds A, B and C and B is excluded, the result is A and C in whatever order the
		/// database returns them.
		/// </summary>
		private string[] GetAttrIdsByIndexIdWithoutAttr(String indexId, String attrId)
		{
			try
			{
				// Open connection if the user has closed it
				if (!IsDbOpen()) Open();

				// Execute statement
				gIDbCommand.CommandText = "SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlStringLiteral(indexId) +
					"' AND ATID NOT IN ('" + EscapeSqlStringLiteral(attrId) + "')";
				
				ArrayList arrayList = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();

				// Process reader
				String attrIdResult;
				while (gIDReader.Read())
				{					
					attrIdResult = gIDReader.GetString(0);
					arrayList.Add(attrIdResult);
				}

				// Close reader
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				string[] stringValues = new string[arrayList.Count];
				arrayList.CopyTo(stringValues, 0);
				return stringValues;
			}
			catch (System.Exception ex)
			{
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting attrid by indexid", ex);
				throw ex;
			}
		}

		private ArrayList GetSubAttrs(String indexId, String sSQL)
		{
			return GetSubAttrs(indexId, sSQL, false);
		}

		/// <summary>
		/// sSQL must return six columns in this order: folder id, attribute name, attribute code,
		/// folder name, a name flag and a smart-folder flag, all read without DBNull checks. Each
		/// row becomes a MetaDataVirtualFolder, and any folder whose IndexId is null or blank then
		/// gets one.
		/// </summary>
		private ArrayList GetSubAttrs(String indexId, String sSQL, bool queryIndex)
		{
			try
			{
				// Open connection if the user has closed it
				if (!IsDbOpen()) Open();

				// Execute statement
				gIDbCommand.CommandText = sSQL;
				ArrayList arrayList = new ArrayList();
				gIDReader = gIDbCommand.ExecuteReader();
				
				while (gIDReader.Read())
				{
					string folderId = gIDReader.GetString(0);
					string attrName = gIDReader.GetString(1);
					string attrCode = gIDReader.GetString(2);
					string folderName = gIDReader.GetString(3);
					int nameFlag = gIDReader.GetInt32(4);
					int isSmartFolder = gIDReader.GetInt32(5);

					// A positive name flag passes null instead of the folder name; zero or a
					// negative flag keeps the name.
					if (nameFlag > 0)
					{
						folderName = null;
					}
					MetaDataVirtualFolder metaDataVirtualFolder = new MetaDataVirtualFolder(folderId, attrName, folderName, attrCode, isSmartFolder);
					arrayList.Add(metaDataVirtualFolder);
				}	
			
				// Close reader
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				// Make join between ids
				for (int j = 0; j < arrayList.Count; j++)
				{
					// The reader was closed before this loop, so it is not open while the index
					// methods below run.
					MetaDataVirtualFolder metaDataVirtualFolder = (MetaDataVirtualFolder)arrayList[j];
					if (metaDataVirtualFolder.IndexId == null || metaDataVirtualFolder.IndexId.Trim().Length == 0)
					{
						// At the case-sensitive "ROOT" id, the index is built from the single
						// attribute. Anywhere else, it combines the attribute with the parent
						// index named by indexId, so indexId must not be null whenever a row lacks
						// an index. When queryIndex is true, the Get methods run with true;
						// otherwise, the Create methods run.
						if (indexId.Equals("ROOT"))
						{
							MetaDataAttrIndex metaDataAttrIndex;
							if (queryIndex)
							{
								metaDataAttrIndex = this.GetIndexFromAttrs(new string[] {metaDataVirtualFolder.AttrId}, true);
								metaDataVirtualFolder.IndexId = metaDataAttrIndex.AttrIndexId;
							}
							else
							{
								metaDataAttrIndex = this.CreateIndexFromAttrs(new string[] {metaDataVirtualFolder.AttrId});
								metaDataVirtualFolder.IndexId = metaDataAttrIndex.AttrIndexId;
							}
						}
						else
						{
							MetaDataAttrIndex metaDataAttrIndex;
							if (queryIndex)
							{
								metaDataAttrIndex = this.GetIndexFromAttrAndIndex(metaDataVirtualFolder.AttrId, indexId, true);
								metaDataVirtualFolder.IndexId = metaDataAttrIndex.AttrIndexId;
							}
							else
							{
								// This call returns the id directly, while the other three return
								// an index object whose AttrIndexId is taken.
								metaDataVirtualFolder.IndexId = this.CreateIndexFromAttrAndIndex(metaDataVirtualFolder.AttrId, indexId);
							}
						}
					}
					arrayList[j] = metaDataVirtualFolder;
				}

				return arrayList;			
			}
			catch (System.Exception ex)
			{
				if (gIDReader != null && !gIDReader.IsClosed)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				
				ExceptionHandler.HandleMethodException("Error getting sub attrs 9:" + sSQL, ex);
				throw ex;
			}
		}

		#endregion Attribute Processing

		#region Index Codes

		private string GetSortedString(string[] stringList)
		{
			try
			{
				return MetaDataAttrIndex.GetAttrIndexCodeString(stringList);
			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting sorted string", ex);
				throw ex;
			}
		}


		/// <summary>
		/// Sums, across all ids, the character codes of each id's MD5 hash written as 32 uppercase
		/// hex digits. Because the sum does not depend on order, the same set of ids gives the same
		/// value. A null array gives -1 and an empty one gives 0.
		/// </summary>
		private Int32 GetFirebirdCheckSumAgg(string[] atids)
		{
			try
			{
				if (atids == null)
				{
					return -1;
				}
				if (hasher == null)
				{
					hasher = System.Security.Cryptography.MD5.Create();
				}
				Int32 charTotal = 0;
				foreach (string atid in atids)
				{
					byte[] hash = hasher.ComputeHash(System.Text.Encoding.ASCII.GetBytes(atid));
					StringBuilder sBuilder = new StringBuilder(32);
					// Single-digit bytes are padded; for example, 10 formats as "A" and is stored
					// as "0A".
					foreach (byte b in hash)
					{
						string s = b.ToString("X");
						if (s.Length == 1)
						{
							sBuilder.Append("0");
						}
						sBuilder.Append(s);
					}
					// Get char count
					string hashString = sBuilder.ToString();
					char[] stringChars = hashString.ToCharArray();
					// Digits add 48 to 57 and A to F add 65 to 70, so each id contributes between
					// 1536 and 2240.
					foreach (char c in stringChars)
					{
						charTotal = charTotal + (int)c;
					}	
				}
				return charTotal;
			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting firebird check sum agg", ex);
				throw ex;
			}
		}


		/// <summary>
		/// Hashes the ASCII bytes with the shared MD5 instance and returns the 16-byte digest
		/// encoded by MetaUtilityLibrary.ToBase32String. ASCII encoding turns non-ASCII characters
		/// into '?' before hashing.
		/// </summary>
		private string GetMD5Hash(String sortedString)
		{
			try
			{
				if (sortedString == null || sortedString.Trim().Length == 0)
				{
					throw new ArgumentNullException("sortedString");
				}
				if (hasher == null)
				{
					hasher = System.Security.Cryptography.MD5.Create();
				}

				byte[] hash = hasher.ComputeHash(System.Text.Encoding.ASCII.GetBytes(sortedString));
                return MetaUtilityLibrary.ToBase32String(hash);

			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting md5 hash value for string", ex);
				throw ex;
			}
		}


		/// <summary>
		/// gdbChecksum supplies the select expression and is spliced in directly before FROM.
		/// Unlike the lookups above, this method does not open the connection, so it must already
		/// be open.
		/// </summary>
		private Int32 GetAttrIndexAggCodeFromIndex(String indexId)
		{
			try
			{
				string sSQL = "SELECT  " + this.gdbChecksum + "FROM VPATTRINDEXELEMENT WHERE ATCID = '" + EscapeSqlStringLiteral(indexId) + "'";

				gIDbCommand.CommandText = sSQL;
				// The unboxing cast needs a boxed Int32. A null result throws
				// NullReferenceException, and DBNull or another numeric type throws
				// InvalidCastException.
				int attrIndexAggCode = (int)gIDbCommand.ExecuteScalar();
				return attrIndexAggCode;
			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting attr index agg code from index", ex);
				throw ex;
			}
		}
		#endregion Index Codes

		#endregion Common Methods
	}
}
