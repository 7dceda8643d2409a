using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using MetaDataExceptionManagement;
using System.Management;

namespace MetaDataServices
{
	///<summary>
	///	The MetaDatabase class allows database specific handling based upon a MetaData database
	/// The MetaDatabase class can be used to query a MetaData database and return instances of
	/// MetaDataObject
	///</summary>
	public partial class MetaDatabase
	{
		
		///
		///	Set database column sizes to match
		///   those for XML files written with
		///   ASP.Net 1.0 XML Serializer
		///
		///The standard unknown size
		static int VPVARCHAR = 252;

		///Attribute ID
		public static readonly int VPATTR_ATID = 50;
		///Attribute name
		public static readonly int VPATTR_ATNAME = MetaDatabase.VPVARCHAR;
		///Attribute Type
		public static readonly int VPATTR_ATTYPE = 20;

		///Attribute Collection ID
		public static readonly int  VPATTRINDEX_ATCID = 50;
		///Attribute Collection Code (Checksum)
		public static readonly int  VPATTRINDEX_ATCCODE = 50;
		///Attribute collection aggregate code from it's attribute id's
		public static readonly int VPATTRINDEX_ATCAGGCODE = 4;
		///Attribute collection attribute count
		public static readonly int VPATTRINDEX_ATCATTRCOUNT = 4;

		///Attribute Collection ID
		public static readonly int VPATTRINDEXELEMENT_ATCID = 50;
		///Attribute ID
		public static readonly int VPATTRINDEXELEMENT_ATID = 50;
		///Attribute Relation
		public static readonly int VPATTRINDEXELEMENT_ATREL = 4;

		///Attribute ID
		public static readonly int VPATTRINDEXOBJECT_ATCID = 50;
		///Object ID
		public static readonly int VPATTRINDEXOBJECT_OBJID = 50;

		///Object folder id
		public static readonly int VPFOLDER_FLDRID = 50;
		///Object folder name
		public static readonly int VPFOLDER_FLDRNAME = 512;
		///Attribute collection id
		public static readonly int VPFOLDER_ATCID = 50;
		//Object folder type
		public static readonly int VPFOLDER_FLDRTYPE = 4;

		///Folder id
		public static readonly int VPFOLDERATTRINDEX_FLDRID = 50;
		///Attribute collection id
		public static readonly int VPFOLDERATTRINDEX_ATCID = 50;

		///Folder hierarchy id
		public static readonly int VPFOLDERHIERARCHY_HID = 50;
		///Parent folder id
		public static readonly int VPFOLDERHIERARCHY_PARENTFLDRID = 50;
		///Child folder id
		public static readonly int VPFOLDERHIERARCHY_CHILDFLDRID = 50;

		///Object id
		public static readonly int VPOBJECT_OBJID = 50;
		///Object name
		public static readonly int VPOBJECT_OBJNAME = 500;
		/// Object path		
		public static readonly int VPOBJECT_OBJPATH = 800;
		///Oject size in bytes
		public static readonly int VPOBJECT_OBJSIZE = 9;
		///Object Last modified Date/Time
		public static readonly int VPOBJECT_OBJMODIFIED = 8;
		///Object Type
		public static readonly int VPOBJECT_OBJTYPE = 40;
		///Object application/source id 
		public static readonly int VPOBJECT_OBJAPPID = 800;
		///Second Object application/source id
		public static readonly int VPOBJECT_OBJAPPID2 = 800;
		///Object flags represented in a XML string
		public static readonly int VPOBJECT_OBJFLAG = 2000;
		///Object Aux data represented in a XML string
		public static readonly int VPOBJECT_OBJAUX = 2000;
	
		///Metadata database version
		public static readonly string CURRENTVERSION = "1.00.0001";

		///Database version
		public static readonly int VPVERSION_DBVERSION = 20;

		///Preference ID
		public static readonly int VPPREF_PREFID = 50;
		///Preference name
		public static readonly int VPPREF_PREFNAME = MetaDatabase.VPVARCHAR;
		/// Preference Value
		public static readonly int VPPREF_PREFVALUE = 2000;
		/// Preference Type
		public static readonly int VPPREF_PREFTYPE = MetaDatabase.VPVARCHAR;

		///Preferences List Element
		public static readonly int VPPREFLIST_PREFKEY = 2000;
		/// Prefrences List 1st Value
		public static readonly int VPPREFLIST_PREFVALUE1 = 2000;
		/// Prefrences List 2nd Value
		public static readonly int VPPREFLIST_PREFVALUE2 = 2000;
		/// Prefrences List 3rd Value
		public static readonly int VPPREFLIST_PREFVALUE3 = 2000;
		/// Prefrences List 4th Value
		public static readonly int VPPREFLIST_PREFVALUE4 = 2000;
		/// Prefrences List  5th Value
		public static readonly int VPPREFLIST_PREFVALUE5 = 2000;

		///Rule Name
		public static readonly int VPRULES_NAME = 2000;
		///Rule Attribute 
		public static readonly int VPRULES_ATTR = MetaDatabase.VPVARCHAR;
		///Rule Attribute ID
		public static readonly int VPRULES_ATTRID = 50;
		///Rule Attribute Type
		public static readonly int VPRULES_ATTRTYPE = 20;
		///Rule Type
		public static readonly int VPRULES_TYPE = 1;

		/// <summary>
		/// Private method to get the check sum aggregate from an array of attribute id's
		/// </summary>
		/// <param name="attrIds"></param>
		/// <returns></returns>
		private int GetAttrIndexAggCodeFromAttrs(string[] attrIds)
		{
			// Holds the SQL text built so far so the error message in the catch block can include
			// the statement that failed.
			string qSQL = null;
			int returnValue = 0;
			try
			{
				// An empty id list has no aggregate to compute, so null and zero-length arrays are
				// both rejected up front.
				if(attrIds == null || attrIds.GetLength(0) == 0)
				{
					throw new ArgumentNullException("attrIds");
				}
				// Only Firebird and MSDE are handled; for any other database type the method
				// returns 0 without running a query.
				if(gDbType == JalrolioDbType.Firebird)
				{
					returnValue = GetFirebirdCheckSumAgg(attrIds);
				}
				else if(gDbType == JalrolioDbType.MSDE)
				{
					// We need to be careful here...we can't exceed 100 attributes in a query since 100 is the max 
					// number of members in a SQL unioned query in MSDE
					// if the number of attributes is below 100, execute the quick query
					if (attrIds == null || attrIds.GetLength(0) == 0)
					{
						throw new ArgumentNullException("attrIds");
					}
					// At 100 ids or fewer a single UNION query is built, for example ids A and B
					// give SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (SELECT 'A' ATID UNION SELECT
					// 'B') ATTRLIST.
					if(attrIds.GetLength(0) <= 100)
					{
						qSQL = "SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM (";
						for (int i=0;i<attrIds.GetLength(0);i++)
						{
							// Only the first SELECT names the column ATID; the later UNION members
							// take their column name from it.
							if (i>0)
							{
								// UNION drops duplicate ids, so the same id listed twice counts
								// once in the aggregate.
								qSQL = qSQL + "UNION SELECT " +
									"'" + EscapeSqlLiteral(attrIds[i]) + "' ";
							}
							else
							{
								qSQL = qSQL + "SELECT " +
									"'" + EscapeSqlLiteral(attrIds[i]) + "' ATID ";
							}
						}
						qSQL = qSQL + ") ATTRLIST";
						gIDbCommand.CommandText = qSQL;
						// The scalar is cast straight to int, so a null result from the query
						// would fail here and go to the catch block.
						returnValue = (int)gIDbCommand.ExecuteScalar();
					}
					else
					{
						// otherwise select data into temp table and execute
						for (int i=0;i<attrIds.GetLength(0);i++)
						{
							// Rows after the first are appended with INSERT INTO, since the temp
							// table exists only after the first SELECT INTO runs; unlike the UNION
							// path, duplicate ids are kept here.
							if (i>0)
							{
								qSQL = "INSERT INTO #JALROLIO_TEMP " +
									"SELECT " +
									"'" + EscapeSqlLiteral(attrIds[i]) + "' ";
							}
							else
							{
								// SELECT INTO creates #JALROLIO_TEMP with an ATID column typed
								// from the first literal, so this step must run before any
								// inserts.
								qSQL = "SELECT " +
									"'" + EscapeSqlLiteral(attrIds[i]) + "' ATID INTO #JALROLIO_TEMP";
							}
							// Each id is sent as its own statement, so 150 ids take 150 round
							// trips before the aggregate query runs.
							RunNonQuery(qSQL);
						}
						qSQL = "SELECT CHECKSUM_AGG(CHECKSUM(ATID)) FROM #JALROLIO_TEMP";
						gIDbCommand.CommandText = qSQL;
						returnValue = (int)gIDbCommand.ExecuteScalar();
						// The temp table is dropped only on success; if an earlier step throws, it
						// stays in the session and the next SELECT INTO on the same connection
						// would find it already present.
						qSQL = "DROP TABLE #JALROLIO_TEMP";
						RunNonQuery(qSQL);
					}
				}
				return returnValue;
			}
			catch(System.Exception x)
			{
				ExceptionHandler.HandleMethodException("Error getting agg code from attr ids:" + qSQL, x);
				// Rethrowing the caught variable restarts the stack trace at this line; the
				// original trace is available only from what the handler logged.
				throw x;
			}
		}

		/// <summary>
		/// Private method to generate sql string used to sort meta data items by specified order
		/// </summary>
		/// <param name="sortOrder">Metadata item sorting definition</param>
		/// <returns>Sql string used to specify sort order</returns>
		private string GetMetaItemSortString(MetaDataItem.MetaDataItemSort[] sortOrder)
		{
			string sortString;
			int sortColumn;
			string sortDirection;

			try
			{
				// set default sort
				sortString = "ORDER BY O.OBJNAME, O.OBJMODIFIED";

				// loop through requested sort definitions
				if (sortOrder != null)
				{
					for(int i=0; i<sortOrder.GetLength(0); i++)
					{
						if (i == 0)
						{
							// The default clause is discarded as soon as one sort entry exists, so
							// the caller's entries replace it rather than add to it.
							sortString = "ORDER BY";
						}
						else
						{
							sortString += ",";
						}

						// Select Sort Column
						sortColumn = 0;

						// An entry with an empty PropertyName adds no column number, which leaves
						// a bare or doubled comma in the clause.
						if (sortOrder[i].PropertyName != null && sortOrder[i].PropertyName.Trim().Length > 0)
						{
							// The numbers are ordinal positions in the select list, so the query
							// this clause is appended to must keep its columns in this order.
							switch (sortOrder[i].PropertyName)
							{
								case "ItemId":
									sortColumn = 1;
									break;
								case "ItemName":
									sortColumn = 2;
									break;
								case "ItemDescription":
									sortColumn = 3;
									break;
								case "ItemType":
									sortColumn = 4;
									break;
								case "ItemDate":
									sortColumn = 5;
									break;
								case "ItemNumeric":
									sortColumn = 6;
									break;
								case "ItemFirstApplicationId":
									sortColumn = 7;
									break;							
								case "ItemSecondApplicationId":
									sortColumn = 8;
									break;							
								// An unrecognised property name sorts by column 1 instead of
								// raising an error.
								default:
									sortColumn = 1;
									break;							
							}

							sortString = sortString + " " + sortColumn.ToString();
						}
	
						// Select Sort Direction
						sortDirection = "ASC";

						// Direction is appended only when ColumnSort is given; otherwise the
						// database's default ascending order applies.
						if (sortOrder[i].ColumnSort != null && sortOrder[i].ColumnSort.Trim().Length > 0)
						{
							switch (sortOrder[i].ColumnSort)
							{
								case "Ascending":
								case "ASC":
									sortDirection = "ASC";
									break;
								case "Descending":
								case "DESC":
									sortDirection = "DESC";
									break;
								default:
									sortDirection = "ASC";
									break;
							}

							sortString = sortString + " " + sortDirection;
						}
					}
				}

				return sortString;
			}
			catch(System.Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting item sort string", ex);
				throw ex;
			}
		}

		/// <summary>
		/// Structure used for duplicated attributes
		/// </summary>
		private struct dupsObjects
		{
			///<summary>
			///	oldAttribute ID
			///</summary>
			public MetaDataAttr oldAttr;
			///<summary>
			///	newAttribut ID
			///</summary>
			public MetaDataAttr newAttr;
		}
	}

	///<summary>
	///	Event Argument Class used to indicate the status of metadata objects inserted into the metadata database.
	///</summary>
	public class DatabaseInsertStatusEventArgs : System.EventArgs
	{
		///<summary>
		///	Create a new database insert event argument class
		///</summary>
		///<param name="insertedRecords">Number of records inserted</param>
		///<param name="insertedType">Type of record inserted</param>
		public DatabaseInsertStatusEventArgs(int insertedRecords, Type insertedType)
		{
			try
			{
				insertCount = insertedRecords;
				itemType = insertedType;
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error creating database insert status event arguments", e);
				throw e;
			}
		}

		///<summary>
		///	Get the number of records inserted
		///</summary>
		public int InsertedRecordCount 
		{
			get
			{
				return insertCount;
			}
		}

		///<summary>
		///	Get the class type of objects inserted into the database
		///</summary>
		public Type InsertedObjectType
		{
			get
			{
				return itemType;
			}
		}

		/// <summary>
		/// Holds the count passed to the constructor; the class never changes it after
		/// construction.
		/// </summary>
		private int insertCount = 0;
		private Type itemType = null;
	}

	/// <summary>
	///	An Array list of meta data objects used to buffer a large number
	///	of meta data objects before sending to a database
	/// 
	///	Each Object updated
	/// </summary>
	public class MetaDataBuffer
	{
		///<summary>
		///	Class constructor.  Pass in database object used for updating data
		///</summary>
		///<param name="database">Database object used to flush buffer</param>
		public MetaDataBuffer(MetaDatabase database) : this(database, 0)
		{
		}
			
		///<summary>
		///	Class constructor.  Pass in database object used for updating data, and initial buffer size.  If
		///	buffer size is set to 0, there is no limit to the number of records in the buffer
		///</summary>
		///<param name="database">Database object used to flush buffer</param>
		///<param name="bufferSize"> Number of records to buffer before flushing.  Set to 0 to store an unlimited number of objects</param>
		public MetaDataBuffer(MetaDatabase database, int bufferSize)
		{
			try
			{
				db = database;
				BufferSize=bufferSize;
				// The size is only the initial capacity; with 0 the list starts empty and grows as
				// needed.
				objArray = new ArrayList(bufferSize);
			}
			catch(System.Exception e)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error create new meta data buffer", e);
				throw e;
			}
		}

		///<summary>
		///	Set the buffer size.  The number of rows to store before flushing.
		///	Set to 0 for unlimited number of rows.
		///</summary>
		public int BufferSize
		{
			get
			{
				return bufferLimit;
			}
			set
			{
				// Negative sizes are rejected, and 0 means no limit, as Add shows.
				if (value < 0)
					throw new ApplicationException("Invalid value passed to Buffer Size");
				bufferLimit = value;
			}
		}

		///<summary>
		///	Set indicator used to determine if objects should be queried for existence in cached
		///	buffer.  Setting this value to true will check for existing data in the database
		///	and when inserting the data, duplicate objects will be overwritten rather than
		///	inserted.  This option is slower since the database is queried for each object
		///	as it is added to the buffer
		///</summary>
		public bool CheckForExistence
		{
			get
			{
				return queryData;
			}
			set
			{
				queryData = value;
			}
		}

		///<summary>
		///	Set a meta data object in the buffer.  Use this method after
		///	getting the object to actually update the buffer
		///</summary>
		///<param name="objIndex">Index to set in buffer</param>
		///<param name="obj">Object to place in data buffer</param>
		public void Set(int objIndex, MetaDataObject obj)
		{
			try
			{
				// Set only replaces an existing slot and never extends the list, so the index must
				// already be filled.
				if (objIndex < 0 || objIndex >= objArray.Count)
				{
					throw new ArgumentNullException("Invalid index passed to data buffer set");
				}
				objArray[objIndex]=obj;
			}
			catch(System.Exception ex)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error setting data in buffer", ex);
				throw ex;
			}
		}

		///<summary>
		///	Get an item from the buffer.  This function will not remove the
		///	item from the buffer
		///</summary>
		///<param name="objIndex">Object index in the buffer to retrieve</param>
		///<returns>Object in the buffer</returns>
		public MetaDataObject Get(int objIndex)
		{
			try
			{
				// No range check is done here; a bad index throws from ArrayList and is logged
				// before being rethrown.
				return (MetaDataObject)objArray[objIndex];
			}
			catch(System.Exception ex)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error getting data from buffer", ex);
				throw ex;
			}
		}

		///<summary>
		///	Remove an item from the buffer
		///</summary>
		///<param name="objIndex">Index in the buffer to remove</param>
		public void Remove(int objIndex)
		{
			try
			{
				// An index out of range is ignored without an error, unlike Set.
				if (objIndex >= 0 && objIndex < objArray.Count)
				{
					objArray.RemoveAt(objIndex);
				}
			}
			catch(System.Exception ex)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error removing object from data buffer", ex);
				throw ex;
			}
		}

		///<summary>
		///	Add an item to the end of the buffer
		///</summary>
		///<param name="obj"> Meta Data object to add</param>
		///<returns>Index in buffer of added item</returns>
		public int Add(MetaDataObject obj)
		{
			try
			{
				if (obj == null)
					throw new NullReferenceException("Null object passed to buffer add function");
				// When the buffer is full, the current contents are flushed first, so the new
				// object starts the next batch and its returned index restarts near 0.
				if (bufferLimit==0 || objArray.Count < bufferLimit)
				{
					return objArray.Add(obj);
				}
				else
				{
					Flush();
					return objArray.Add(obj);
				}
			}
			catch(System.Exception ex)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error adding objec to buffer", ex);
				throw ex;
			}
		}

		///<summary>
		///	Clear all items in the buffer
		///</summary>
		public void Clear()
		{
			try
			{
				objArray.Clear();
			}
			catch(System.Exception ex)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error clearing buffer", ex);
				throw ex;
			}
		}

		///<summary>
		///	Write out all values in the buffer to the database
		///</summary>
		///<returns>Number of items updated</returns>
		public int Flush()
		{
			try
			{
				if (objArray.Count > 0)
				{
					// Clearing follows the insert, so if InsertObjects throws, the objects stay
					// buffered and the next Flush sends them again.
					int retValue = db.InsertObjects(objArray, queryData);
					objArray.Clear();
					return retValue;
				}
				else
				{
					// Flushing an empty buffer never calls the database.
					return 0;
				}
			}
			catch(System.Exception ex)
			{
				//Log error message
				ExceptionHandler.HandleMethodException("Error flushing data object buffer", ex);
				throw ex;
			}
		}

		///<summary>
		///	Array list that stores database items before writting to the
		///	database
		///</summary>
		protected ArrayList objArray;
		///<summary>
		///	Meta Database object used to insert data into database
		///</summary>
		protected MetaDatabase db;

		///<summary>
		///	Buffer limit
		///</summary>
		protected int bufferLimit = 0;
		///<summary>
		///	Indicator to query data for existence in DB before adding or updating
		///</summary>
		protected bool queryData = false;
	}
}
