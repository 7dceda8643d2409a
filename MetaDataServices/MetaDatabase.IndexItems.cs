/*
 * Reads object metadata out of attribute-index tables. Each method builds SQL text, runs it
 * through the shared command gIDbCommand and the shared reader gIDReader, and turns each row into
 * a MetaDataItem in an ArrayList. Every query first opens the database if IsDbOpen reports it
 * closed. It then sets the command text, reads every row, and closes, disposes and nulls the
 * reader before returning, so the next call can reuse the command. Input strings are spliced into
 * quoted SQL literals after EscapeSqlText. On failure the reader is closed if still open, the
 * exception is passed to ExceptionHandler.HandleMethodException and then rethrown.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Collections;

using MetaDataExceptionManagement;

namespace MetaDataServices
{
	public partial class MetaDatabase
	{
		/// <summary>
		/// Doubles each single quote so the value can sit inside a '...' literal, e.g. O'Brien
		/// becomes O''Brien. A null input returns null, which string concatenation turns into an
		/// empty literal ''.
		/// </summary>
		private static string EscapeSqlText(string value)
		{
			if (value == null)
			{
				return null;
			}
			return value.Replace("'", "''");
		}

		public string[] GetIndexIdsWithAttrIdWithAttrId(string attrId, string withAttrId)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}
			
				
				// Returns each ATCID that has an element row for attrId and also one for
				// withAttrId. For example, element X with rows for attributes A and B is returned
				// for (A, B), but element Y with only A is not.
				string lSQLQuery = "SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlText(attrId) + "' AND ATCID IN " +
					"(SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '" + EscapeSqlText(withAttrId) + "')";

				gIDbCommand.CommandText = lSQLQuery;

				ArrayList objectList = new ArrayList();
				
				// The reader goes into the shared field rather than a local so the catch block can
				// find and close it.
				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					// this is index element Id
					string objId = gIDReader.GetString(0);
					objectList.Add(objId);
				}
			
				// The reader is released before returning so gIDbCommand and its connection are
				// free for the next method that runs a query.
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				// Copies into a typed array; no matches gives a zero-length array, not null.
				string[] subFolderArray = new string[objectList.Count];
				objectList.CopyTo(subFolderArray, 0);
			
				return subFolderArray;
			}
			catch (System.Exception ex)
			{
				//Make sure the reader is closed out
				if ((gIDReader != null) && (gIDReader.IsClosed == false))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		public System.Collections.ArrayList GetIndexItemsByFolderId(string folderId)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}
				
				ArrayList indexItemList = new ArrayList();
				
				// Joins objects to their index links and keeps those whose element belongs to the
				// folder. There is no DISTINCT or GROUP BY, so an object linked through two of the
				// folder's elements comes back once per link row.
				string lSQLQuery = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O, VPATTRINDEXOBJECT OI WHERE O.OBJID = OI.OBJID AND OI.ATCID IN (SELECT ATCID FROM VPFOLDERATTRINDEX WHERE FLDRID = '" + EscapeSqlText(folderId) + "') ORDER BY O.OBJNAME";

				gIDbCommand.CommandText = lSQLQuery;

				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string objId          = gIDReader.GetString(0);
					string name           = gIDReader.GetString(1);
					string path           = gIDReader.GetString(2);
					string objType        = gIDReader.GetString(3);
					// GetDateTime throws on a NULL column here; GetAllIndexItems substitutes a
					// default instead.
					System.DateTime mod   = gIDReader.GetDateTime(4);
					// OBJSIZE is read as a decimal and converted; Convert.ToInt64 rounds a
					// fractional value to the nearest whole number and throws OverflowException
					// outside the long range.
					long size             = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId          = gIDReader.GetString(6);
					string appId2         = gIDReader.GetString(7);

					MetaDataItem objItem  = new MetaDataItem(objId, path, name, size, mod, objType, appId, appId2);
					indexItemList.Add(objItem);
				}
			
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return indexItemList;
			}
			catch (System.Exception ex)
			{
				//Make sure the reader is closed out
				if ((gIDReader != null) && (gIDReader.IsClosed == false))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		public System.Collections.ArrayList GetSearchIndexItems(string indexId)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}
				
				// Each attribute of the index adds one IN subquery, so an object must be linked to
				// elements carrying every one of these attributes. With an empty array no WHERE is
				// added and every object in VPOBJECT is returned.
				string[] indexAttrs = GetAttrIdsByIndexId(indexId);
				
				ArrayList indexItemList = new ArrayList();

				string lSQLQuery = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O ";

				for (int ii = 0; ii < indexAttrs.GetLength(0); ii ++)
				{
					string attrId = indexAttrs[ii];
					// The first attribute opens the WHERE clause and later ones are joined with
					// AND. For attributes A and B this gives "WHERE O.OBJID IN (...A...) AND
					// O.OBJID IN (...B...)".
					if (ii == 0)
					{
						lSQLQuery += "WHERE ";
					}
					else
					{
						lSQLQuery += "AND ";
					}
					lSQLQuery += "O.OBJID IN (SELECT OI.OBJID FROM VPATTRINDEXELEMENT E, VPATTRINDEXOBJECT OI WHERE OI.ATCID = E.ATCID AND E.ATID = '" + EscapeSqlText(attrId) + "') ";
				}

				lSQLQuery += "ORDER BY O.OBJNAME";

				gIDbCommand.CommandText = lSQLQuery;

				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string objId   = gIDReader.GetString(0);
					string name    = gIDReader.GetString(1);
					string path    = gIDReader.GetString(2);
					string objType = gIDReader.GetString(3);
					System.DateTime mod = gIDReader.GetDateTime(4);
					long size      = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId   = gIDReader.GetString(6);
					string appId2  = gIDReader.GetString(7);

					MetaDataItem objItem = new MetaDataItem(objId, path, name, size, mod, objType, appId, appId2);
					indexItemList.Add(objItem);
				}
			
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return indexItemList;
			}
			catch (System.Exception ex)
			{
				//Make sure the reader is closed out
				if ((gIDReader != null) && (gIDReader.IsClosed == false))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting search index items", ex);
				throw ex;
			}
		}

		/// <summary>
		/// These overloads wrap a single type in an array and/or pass a null sort order, then
		/// delegate to the four-argument form.
		/// </summary>
		public ArrayList GetAllItemsFromTypes(string fileType, Hashtable extensionTypes)
		{
			string[] fileTypes = {fileType};
			return GetAllItemsFromTypes(fileTypes, extensionTypes, null);
		}

		public ArrayList GetAllItemsFromTypes(string[] fileTypes, Hashtable extensionTypes)
		{
			return GetAllItemsFromTypes(fileTypes, extensionTypes, null);
		}

		public ArrayList GetAllItemsFromTypes(string fileType, Hashtable extensionTypes, MetaDataItem.MetaDataItemSort[] sortOrder)
		{
			string[] fileTypes = {fileType};
			return GetAllItemsFromTypes(fileTypes, extensionTypes, sortOrder);
		}

		public ArrayList GetAllItemsFromTypes(string[] fileTypes, Hashtable extensionTypes, MetaDataItem.MetaDataItemSort[] sortOrder)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}
				
				ArrayList indexItemList = new ArrayList();
				
				bool fileTypesExist = false;
				bool extTypesExist = false;

				// The sort text is appended verbatim after the filter text, each part of which
				// ends in a space.
				string orderText = GetMetaItemSortString(sortOrder);
				
				string fileTypesStr = "";
				// Builds a quoted IN list, where seeing just "(" marks the first item. For
				// {"doc","pdf"} it gives ('doc','pdf'). A null or empty array adds no type filter.
				if ((fileTypes != null) && (fileTypes.GetLength(0) > 0))
				{
					fileTypesExist = true;
					fileTypesStr = "(";
					foreach (string type in fileTypes)
					{
						if (fileTypesStr.Equals("("))
						{
							fileTypesStr += "'" + EscapeSqlText(type) + "'";
						}
						else
						{
							fileTypesStr += ",'" + EscapeSqlText(type) + "'";
						}
					}
					fileTypesStr += ") ";
				}

				string extTypesStr = "";
				// Only the Hashtable keys are used, as OBJAPPID values; the entry values are
				// ignored. The Hashtable's unordered enumeration does not matter inside an IN
				// list.
				if ((extensionTypes != null) && (extensionTypes.Count > 0))
				{
					extTypesExist = true;
					extTypesStr = "(";
					foreach (DictionaryEntry ext in extensionTypes)
					{
						if (extTypesStr.Equals("("))
						{
							extTypesStr += "'" + EscapeSqlText(Convert.ToString(ext.Key)) + "'";
						}
						else
						{
							extTypesStr += ",'" + EscapeSqlText(Convert.ToString(ext.Key)) + "'";
						}
					}
					extTypesStr += ") ";
				}

				string lSQLQuery = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O ";

				// Four cases: both lists filter on type AND app id, only one list filters on that
				// column alone, and neither returns every object.
				if (fileTypesExist)
				{
					lSQLQuery += "WHERE O.OBJTYPE IN " + fileTypesStr;
					if (extTypesExist)
					{
						lSQLQuery += "AND O.OBJAPPID IN " + extTypesStr;
					}
				}
				else if (extTypesExist)
				{
					lSQLQuery += "WHERE O.OBJAPPID IN " + extTypesStr;
				}

				lSQLQuery += orderText;

				gIDbCommand.CommandText = lSQLQuery;

				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string objId          = gIDReader.GetString(0);
					string name           = gIDReader.GetString(1);
					string path           = gIDReader.GetString(2);
					string objType        = gIDReader.GetString(3);
					System.DateTime mod   = gIDReader.GetDateTime(4);
					long size             = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId          = gIDReader.GetString(6);
					string appId2         = gIDReader.GetString(7);

					MetaDataItem objItem  = new MetaDataItem(objId, path, name, size, mod, objType, appId, appId2);
					indexItemList.Add(objItem);

				}
			
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return indexItemList;
			}
			catch (System.Exception ex)
			{
				//Make sure the reader is closed out
				if ((gIDReader != null) && (gIDReader.IsClosed == false))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Passes a null sort array; the overload below wraps a single sort key in a one-element
		/// array.
		/// </summary>
		public System.Collections.ArrayList GetAllIndexItems(string indexId)
		{
			ArrayList indexItemArray = null;
			try
			{
				indexItemArray = GetAllIndexItems(indexId, null);
			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting all index items for index", ex);
				throw ex;
			}
			return indexItemArray;
		}

		public System.Collections.ArrayList GetAllIndexItems(string indexId, MetaDataItem.MetaDataItemSort sortOrder)
		{
			ArrayList indexItemArray = null;
			try
			{
				indexItemArray = GetAllIndexItems(indexId, new MetaDataItem.MetaDataItemSort[] {sortOrder});
			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting all index items for index", ex);
				throw ex;
			}
			return indexItemArray;
		}

		public System.Collections.ArrayList GetAllIndexItems(string indexId, MetaDataItem.MetaDataItemSort[] sortOrder)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}

				// totalAttrCounts is the target value that each query's HAVING count must equal.
				int totalAttrCounts = GetAttrCount(indexId);

				ArrayList indexItemList = new ArrayList();
			
				string orderText = GetMetaItemSortString(sortOrder);

				string lSQLQuery = null;

				// The MSDE form, which is also used for every other gDbType, joins each element
				// SUB to element indexId on a shared attribute. It groups by SUB and keeps SUB
				// when its matched-row count equals totalAttrCounts. For example, if the index has
				// A and B and the count is 2, element X with A, B and C matches 2 rows and is
				// kept, but element Y with only A matches 1 and is dropped. Objects linked to kept
				// elements are then listed once each through the outer GROUP BY.
				switch (gDbType)
				{
					case JalrolioDbType.MSDE:
					default :
						lSQLQuery = 
							"SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
							"FROM VPOBJECT O WHERE O.OBJID IN " +
								"(SELECT OI.OBJID FROM VPATTRINDEXOBJECT OI WHERE OI.ATCID IN " +
									"(SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + EscapeSqlText(indexId) + "' " +
								"GROUP BY SUB.ATCID HAVING COUNT(*) = " + totalAttrCounts + ")) " +
							"GROUP BY O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " + orderText;
						break;
					// The Firebird form groups per object instead of per element. An object
					// qualifies when, across all of its linked elements together, the distinct
					// matched attributes reach totalAttrCounts. So A on one element and B on
					// another also counts, unlike the MSDE form.
					case JalrolioDbType.Firebird :
						lSQLQuery =
							"SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
							"FROM VPOBJECT O, VPATTRINDEXOBJECT OI, VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E " +
							"WHERE O.OBJID = OI.OBJID AND OI.ATCID = SUB.ATCID AND SUB.ATID = E.ATID AND E.ATCID = '" + EscapeSqlText(indexId) + "' " +
							"GROUP BY O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
							"HAVING COUNT(DISTINCT E.ATID) = " + totalAttrCounts + " " + orderText;
						break;
				}

				gIDbCommand.CommandText = lSQLQuery;


				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string objId          = gIDReader.GetString(0);
					string name           = gIDReader.GetString(1);
					string path           = gIDReader.GetString(2);
					string objType        = gIDReader.GetString(3);

					// PATCH:  For some reason the firebird database fails here is a workaround!
					System.DateTime mod = DateTime.ParseExact("1/1/1900", "M/d/yyyy", System.Globalization.CultureInfo.InvariantCulture);
					// A NULL modified date becomes the parsed default instead of making
					// GetDateTime throw.
					if (!gIDReader.IsDBNull(4))
					{
						mod = gIDReader.GetDateTime(4);
					}

					long size             = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId          = gIDReader.GetString(6);
					string appId2         = gIDReader.GetString(7);

					MetaDataItem objItem  = new MetaDataItem(objId, path, name, size, mod, objType, appId, appId2);
					indexItemList.Add(objItem);
				}
			
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return indexItemList;
			}
			catch (System.Exception ex)
			{
				//Make sure the reader is closed out
				if ((gIDReader != null) && (gIDReader.IsClosed == false))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		public System.Collections.ArrayList GetAllIndexItemsByObjectType(string indexId, string objectType, MetaDataItem.MetaDataItemSort[] sortOrder)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}

				// The checks run after Open, so the database is opened even for bad arguments.
				// Blank or whitespace-only values are also rejected with ArgumentNullException,
				// which then passes through the catch block like any other failure.
				if (indexId == null || indexId.Trim().Length == 0)
				{
					throw new ArgumentNullException("indexId");
				}

				if (objectType == null || objectType.Trim().Length == 0) 
				{
					throw new ArgumentNullException("objectType");
				}

				int totalAttrCounts = GetAttrCount(indexId);

				ArrayList indexItemList = new ArrayList();
			
				string orderText = GetMetaItemSortString(sortOrder);
				
				// This uses the MSDE-form element filter whatever gDbType is, plus an exact
				// OBJTYPE match.
				string lSQLQuery = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
					"FROM VPOBJECT O WHERE O.OBJID IN " +
					"(SELECT OI.OBJID FROM VPATTRINDEXOBJECT OI WHERE OI.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + EscapeSqlText(indexId) + "' " +
					"GROUP BY SUB.ATCID HAVING COUNT(*) = " + totalAttrCounts + ")) " +
                    "AND O.OBJTYPE = '" + EscapeSqlText(objectType) + "' " +
					"GROUP BY O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " + orderText;

				gIDbCommand.CommandText = lSQLQuery;

				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string objId          = gIDReader.GetString(0);
					string name           = gIDReader.GetString(1);
					string path           = gIDReader.GetString(2);
					string objType        = gIDReader.GetString(3);
					System.DateTime mod   = gIDReader.GetDateTime(4);
					long size             = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId          = gIDReader.GetString(6);
					string appId2         = gIDReader.GetString(7);

					MetaDataItem objItem  = new MetaDataItem(objId, path, name, size, mod, objType, appId, appId2);
					indexItemList.Add(objItem);
				}
			
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return indexItemList;
			}
			catch (System.Exception ex)
			{
				//Make sure the reader is closed out
				if ((gIDReader != null) && (gIDReader.IsClosed == false))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}

		public int GetAllIndexItemCount(string indexId)
		{
			try
			{
				// ensure that DB is open for processing!
				if (IsDbOpen() == false)
				{
					Open();
				}

				int totalAttrCounts = GetAttrCount(indexId);

				// Uses the same MSDE-form element filter as GetAllIndexItems and counts each
				// object once through DISTINCT, whatever gDbType is.
				string lSQLQuery = "SELECT COUNT(DISTINCT OI.OBJID) FROM VPATTRINDEXOBJECT OI WHERE OI.ATCID IN " +
					"(SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + EscapeSqlText(indexId) + "' " +
					"GROUP BY SUB.ATCID HAVING COUNT(*) =  " + totalAttrCounts + ")";

				gIDbCommand.CommandText = lSQLQuery;

				// ExecuteScalar returns an object, and the cast unboxes it, so the provider must
				// return the count as a 32-bit int. No reader is opened, so the catch block has
				// none to close.
				int count = (int) gIDbCommand.ExecuteScalar();

				return count;
			}
			catch (System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
				throw ex;
			}
		}
	} // end class
} // end namespace
