/*
 * Looks up attributes and the further ("sub") attributes that can extend an index, using the
 * VPATTR, VPATTRINDEX and VPATTRINDEXELEMENT tables. Each call builds SQL text and runs it through
 * the shared gIDbCommand and gIDReader fields of MetaDatabase. An index here is a set of
 * attributes. For a given index id, many queries find indexes that contain all of its attributes,
 * list the extra attributes those indexes add, and pick the index whose attribute count is exactly
 * one higher. "ROOT" (and "CALENDAR" for years) stands for the empty starting set. Many builders
 * pass their SQL on to a GetSubAttrs overload that takes the text, while others read rows
 * themselves. Every method reports failures to ExceptionHandler and then rethrows.
 */
using System;
using System.Data;
using System.Collections;
using System.Text;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	public partial class MetaDatabase
	{
		/// <summary>
		/// Gets an attribute with a given attribute name from the database, creating it if it does not exist.
		/// </summary>
		/// <param name="attrName">attribute name</param>
		/// <param name="attrType">attribute type</param>
		/// <returns>existing or new MetaDataAttr object</returns>
		public MetaDataAttr GetAttrByNameOrCreate(string attrName, MetaDataAttr.AttrTypes attrType)
		{
			try
			{
				// Get attr by name
				MetaDataAttr attr = GetAttrByName(attrName);
                // GetAttrByName returns null when no row matches, and that is the only case that
                // creates a record. An existing attribute is returned as stored, even if its type
                // differs from attrType.
                if (attr == null)
                {
                    // Create new attribute and return
                    attr = new MetaDataAttr(Guid.NewGuid().ToString(), attrName, attrType);
                    // Store new attr in db
                    InsertObject(attr);
                }
				return attr;
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting attr by name or create", exc);
				throw exc;
			}
		}

		/// <summary>
		/// Gets an attribute with a given attribute name from the database.
		/// </summary>
		/// <param name="attrName">attribute name</param>
		/// <returns>MetaDataAttr object, or null if not found</returns>
		public MetaDataAttr GetAttrByName(string attrName)
		{
			try
			{
				// A null, empty or all-whitespace name throws inside the try, so the catch below
				// still logs it before rethrowing.
				if(( attrName == null ) || ( attrName.Trim().Length == 0 ))
				{
					throw new ArgumentNullException("attrName", "Error getting attr by name");
				}

				// Get all data for the attr
				if (!IsDbOpen())
				{
					// Opens the connection lazily, because the shared command needs a live
					// connection before ExecuteReader.
					Open();
				}

				String sql = null;

				// Clean input
				attrName = CheckData(attrName);

				switch (gDbType)
				{
					case JalrolioDbType.Firebird:

						// On Firebird both sides are upper-cased, so "Foo" matches a stored "FOO".
						// The MSDE branch compares the name as given.
						sql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR WHERE UPPER(ATNAME) = UPPER('" + attrName + "')";
						break;

					case JalrolioDbType.MSDE:
					default:
						sql = "SELECT ATNAME, ATID, ATTYPE FROM VPATTR WHERE ATNAME = '" + attrName + "'";
						break;

				}
				gIDbCommand.CommandText = sql;

				// The reader is kept in the shared gIDReader field, so it has to be closed and
				// cleared on every path out of this method.
				gIDReader = gIDbCommand.ExecuteReader();

				MetaDataAttr attr = null;
				// Each row overwrites attr, so when several rows share the name the last one read
				// is returned. With no rows attr stays null.
				while (gIDReader.Read())
				{
					// Columns are read by position and match the SELECT order ATNAME, ATID,
					// ATTYPE.
					string attr_name = gIDReader.GetString(0);
					string attr_id = gIDReader.GetString(1);
					string attr_type = gIDReader.GetString(2);


					attr = new MetaDataAttr(attr_id, attr_name, attr_type);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;
				return attr;
				
			}
			catch (Exception exc)
			{
				// Closes a reader left open by a failure partway through reading, so the shared
				// field is not left holding it.
				if (gIDReader != null && !(gIDReader.IsClosed))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting attrs by index id", exc);
				throw exc;
			}

		}

		/// <summary>
		/// Retreives sub attrs that relate to a particular index.
		/// </summary>
		/// <param name="attrStart">Start string of attrs that should be searched for</param>
		/// <param name="attrEnd">End string of attrs that should be searched for</param>
		public ArrayList GetSubAttrs(string indexId, string attrStart, string attrEnd)
		{
			try
			{
				// A null attrStart or attrEnd that skips CheckData still concatenates as an empty
				// string in C#. That gives a lower bound of '' or an upper bound of 'ZZZZZZZ'.
				String sql = null;

				// Clean input
				if (attrStart != null)
				{
					attrStart = CheckData(attrStart);
				}
				if (attrEnd != null)
				{
					attrEnd = CheckData(attrEnd);
				}

				// If index id is root: select root sub attrs
				if (indexId.Equals("ROOT"))
				{
					// In the ROOT query the IN subquery has no index filter, so it admits every
					// index that has elements. Offsets of 1 make MINATTRCOUNT 0 when a
					// one-attribute index holds the attribute, and ATCID then carries that index's
					// id.
					sql = "SELECT A.ATNAME, A.ATID, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID ) " +
						"AND UPPER(A.ATNAME) >= UPPER('" + attrStart + "') " +
						"AND UPPER(A.ATNAME) <= UPPER('" + attrEnd + "ZZZZZZZ') " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME";
				}
				else
				{
					// With attrcount = 2, the query looks for indexes of 3 attributes. MAX(CASE
					// ...) yields the id of such an index, or '' if none. MINATTRCOUNT is the
					// smallest count minus 3, so it is 0 when that index exists.
					int attrcount = GetAttrCount(indexId); // get the index attr count

					// The IN subquery keeps indexes whose element rows match this index's
					// attributes attrcount times, which holds for indexes containing all of them.
					// NOT IN then drops those same attributes, leaving only the ones each index
					// adds. The name range appends 'ZZZZZZZ' so that names starting with attrEnd
					// fall inside it, e.g. attrEnd "B" admits "Bob".
					sql = "SELECT A.ATNAME, A.ATID, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + CheckData(indexId) + "' GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
						"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + CheckData(indexId) + "') " +
						"AND UPPER(A.ATNAME) >= UPPER('" + attrStart + "') " +
						"AND UPPER(A.ATNAME) <= UPPER('" + attrEnd + "ZZZZZZZ') " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME";
				}

				// The built query goes to the GetSubAttrs overload that takes SQL text, and its
				// list is returned.
				return GetSubAttrs(indexId, sql);
				
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting sub attrs 1", exc);
				throw exc;
			}
		}

		public ArrayList GetSubAttrYears(string indexId)
		{
			try
			{

				// The "G" format gives the enum member name, which is the text stored in ATTYPE
				// and compared in the query.
				string typeString = MetaDataAttr.AttrTypes.Year.ToString("G");

				String sql = null;

				// If index id is calendar: select calendar years (any year attr that meets the attr index count for CALENDAR)
				if (indexId.Equals("CALENDAR"))
				{
					// "CALENDAR" is treated like a root: count offsets of 1, no index filter, and
					// only Year-typed attributes.
					sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID IN (SELECT ATID FROM VPATTR WHERE ATTYPE = '" + typeString + "') " +
						"AND E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND A.ATTYPE = '" + typeString + "' " +
						"AND A.ATNAME >= '1980' AND A.ATNAME < '2100' " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME DESC";
						
				// Otherwise: select years (any year attr that meets the attr index count for index - 1)
				// along with a count of items in the index that have that year
				}
				else
				{
					// Same next-level pattern as GetSubAttrs with a range: attrcount + 1 picks the
					// index that adds exactly one attribute. Here only Year attributes with names
					// from "1980" up to but not including "2100" are kept.
					int attrcount = GetAttrCount(indexId); // get the index attr count

					sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND A.ATTYPE = '" + typeString + "' " +
						"AND A.ATNAME >= '1980' AND A.ATNAME < '2100' " +
						"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + CheckData(indexId) + "' GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
						"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + CheckData(indexId) + "') " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME DESC";
				}

				return GetSubAttrs(indexId, sql);
				
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting sub attrs 2", exc);
				throw exc;
			}
		}

		public ArrayList GetSubAttrMonths(string indexId)
		{
			try
			{

				String sql = null;

				// If index id is root: select root sub attrs
				if (indexId.Equals("ROOT"))
				{
					// The CASE in ORDER BY maps English month names to 1 through 12, so results
					// come in calendar order rather than alphabetical order.
					sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID ) " +
						"AND A.ATTYPE = '" + MetaDataAttr.AttrTypes.Month.ToString("G") + "' " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY CASE A.ATNAME " +
						"WHEN 'January' THEN 1 " +
						"WHEN 'February' THEN 2 " +
						"WHEN 'March' THEN 3 " +
						"WHEN 'April' THEN 4 " +
						"WHEN 'May' THEN 5 " +
						"WHEN 'June' THEN 6 " +
						"WHEN 'July' THEN 7 " +
						"WHEN 'August' THEN 8 " +
						"WHEN 'September' THEN 9 " +
						"WHEN 'October' THEN 10 " +
						"WHEN 'November' THEN 11 " +
						"WHEN 'December' THEN 12 END";
				}
				else
				{
					// The index attribute count sets the "+ 1" offsets, exactly as in the other
					// next-level queries.
					int attrcount = GetAttrCount(indexId); // get the index attr count

					switch(gDbType)
					{
						case JalrolioDbType.Firebird:
							// The Firebird and MSDE branches build the same statement text. Only
							// attributes of type Month that this index does not already hold are
							// listed.
							sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
								"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
								"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
								"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
								"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
								"WHERE E.ATID = A.ATID " +
								"AND I.ATCID = E.ATCID " +
								"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + CheckData(indexId) + "' GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
								"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + CheckData(indexId) + "') " +
								"AND A.ATTYPE = '" + MetaDataAttr.AttrTypes.Month.ToString("G") + "' " +
								"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
								"ORDER BY CASE A.ATNAME " +
								"WHEN 'January' THEN 1 " +
								"WHEN 'February' THEN 2 " +
								"WHEN 'March' THEN 3 " +
								"WHEN 'April' THEN 4 " +
								"WHEN 'May' THEN 5 " +
								"WHEN 'June' THEN 6 " +
								"WHEN 'July' THEN 7 " +
								"WHEN 'August' THEN 8 " +
								"WHEN 'September' THEN 9 " +
								"WHEN 'October' THEN 10 " +
								"WHEN 'November' THEN 11 " +
								"WHEN 'December' THEN 12 END";
							break;

						case JalrolioDbType.MSDE:
						default:
							sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
								"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
								"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
								"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
								"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
								"WHERE E.ATID = A.ATID " +
								"AND I.ATCID = E.ATCID " +
								"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + CheckData(indexId) + "' GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
								"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + CheckData(indexId) + "') " +
								"AND A.ATTYPE = '" + MetaDataAttr.AttrTypes.Month.ToString("G") + "' " +
								"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
								"ORDER BY CASE A.ATNAME " +
								"WHEN 'January' THEN 1 " +
								"WHEN 'February' THEN 2 " +
								"WHEN 'March' THEN 3 " +
								"WHEN 'April' THEN 4 " +
								"WHEN 'May' THEN 5 " +
								"WHEN 'June' THEN 6 " +
								"WHEN 'July' THEN 7 " +
								"WHEN 'August' THEN 8 " +
								"WHEN 'September' THEN 9 " +
								"WHEN 'October' THEN 10 " +
								"WHEN 'November' THEN 11 " +
								"WHEN 'December' THEN 12 END";
							break;
					}
				}

				return GetSubAttrs(indexId, sql);
				
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting sub attrs 3", exc);
				throw exc;
			}
		}

		public ArrayList GetSubAttrDays(string indexId)
		{
			try
			{
				// Delegates to the type-based query with Day. Through the overload chain below
				// this becomes minimum NotSet and maximum High for both attr and sub-attr
				// relevance, with queryIndex false.
				return GetSubAttrsByType(indexId, MetaDataAttr.AttrTypes.Day, AttrIndexRelevance.NotSet);
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting sub attrs 4", exc);
				throw exc;
			}
		}

		public ArrayList GetSubAttrsByType(string indexId, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance minimumRelevance)
		{
			// Each shorter overload fills one missing argument and forwards. This one sets the
			// minimum sub-attr relevance to NotSet.
			return GetSubAttrsByType(indexId, attrType, minimumRelevance, AttrIndexRelevance.NotSet);
		}

		public ArrayList GetSubAttrsByType(string indexId, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance minimumAttrRelevance, AttrIndexRelevance minimumSubAttrRelevance)
		{
			// Fills the maximum attr relevance with High.
			return GetSubAttrsByType(indexId, attrType, minimumAttrRelevance, AttrIndexRelevance.High, minimumSubAttrRelevance);
		}

		public ArrayList GetSubAttrsByType(string indexId, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance minimumAttrRelevance, AttrIndexRelevance maximumAttrRelevance, AttrIndexRelevance minimumSubAttrRelevance)
		{
			// Fills the maximum sub-attr relevance with High.
			return GetSubAttrsByType(indexId, attrType, minimumAttrRelevance, maximumAttrRelevance, minimumSubAttrRelevance, AttrIndexRelevance.High);
		}

		public ArrayList GetSubAttrsByType(string indexId, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance minimumAttrRelevance, AttrIndexRelevance maximumAttrRelevance, AttrIndexRelevance minimumSubAttrRelevance, AttrIndexRelevance maximumSubAttrRelevance)
		{
			// Fills queryIndex with false, which is passed on to the GetSubAttrs overload taking
			// SQL.
			return GetSubAttrsByType(indexId, attrType, minimumAttrRelevance, maximumAttrRelevance, minimumSubAttrRelevance, maximumSubAttrRelevance, false);
		}

		public ArrayList GetSubAttrsByType(string indexId, MetaDataAttr.AttrTypes attrType, AttrIndexRelevance minimumAttrRelevance, AttrIndexRelevance maximumAttrRelevance, AttrIndexRelevance minimumSubAttrRelevance, AttrIndexRelevance maximumSubAttrRelevance, bool queryIndex)
		{
			// Declared outside the try so the catch can put the failing SQL text into its error
			// message.
			string sql = "";
			try
			{

				string typeString = attrType.ToString("G");

				// If index id is root: select root sub attrs filtered by attr type
				if (indexId.Equals("ROOT"))
				{
					// On ROOT, only ATREL on the returned attribute's own element rows is bounded,
					// by the sub-attr range. The attr relevance bounds play no part in this
					// branch.
					sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID IN (SELECT ATID FROM VPATTR WHERE ATTYPE = '" + typeString + "') " +
						"AND E.ATID = A.ATID " +
						"AND E.ATREL >= " + ((int)minimumSubAttrRelevance).ToString() + " AND E.ATREL <= " + ((int)maximumSubAttrRelevance).ToString() + " " +
						"AND I.ATCID = E.ATCID " +
						"AND A.ATTYPE = '" + typeString + "' " +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME";
				}
				else
				{
					int attrcount = GetAttrCount(indexId); // get the index attr count

					switch (gDbType)
					{
						case JalrolioDbType.Firebird:
							// Firebird uses the GETSUBATTRSBYTYPE procedure with five arguments:
							// type, index id, attrcount, and the minimum and maximum sub-attr
							// relevance. The attr relevance bounds are not passed to it.
							sql = "SELECT * FROM GETSUBATTRSBYTYPE('" + typeString + "','" + CheckData(indexId) + "'," + attrcount + "," + ((int)minimumSubAttrRelevance).ToString() + "," + ((int)maximumSubAttrRelevance).ToString() + ")";

							break;

						case JalrolioDbType.MSDE:
						default:

							// The attr relevance range limits the SUB rows, that is the shared
							// attributes that qualify an index as a superset. The sub-attr range
							// limits E rows for the returned attribute.
							sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
								"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
								"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
								"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
								"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
								"WHERE E.ATID = A.ATID " +
								"AND E.ATREL >= " + ((int)minimumSubAttrRelevance).ToString() + " AND E.ATREL <= " + ((int)maximumSubAttrRelevance).ToString() + " " +
								"AND I.ATCID = E.ATCID " +
								"AND A.ATTYPE = '" + typeString + "' " +
								"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND SUB.ATREL >= " + ((int)minimumAttrRelevance).ToString() + " AND SUB.ATREL <= " + ((int)maximumAttrRelevance).ToString() + " AND E.ATCID = '" + CheckData(indexId) + "' GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
								"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + CheckData(indexId) + "') " +
								"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
								"ORDER BY A.ATNAME";
							break;
					}
				}

				return GetSubAttrs(indexId, sql, queryIndex);
				
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting sub attrs 5: " + sql, exc);
				throw exc;
			}
		}

		/// <summary>
		/// Retreives sub attrs that relate to a particular index.
		/// </summary>
		public ArrayList GetSubAttrs(string indexId)
		{
			// Defaults to including date-typed attributes.
			return GetSubAttrs(indexId, false);
		}

		/// <summary>
		/// Retreives sub attrs that relate to a particular index.
		/// </summary>
		public ArrayList GetSubAttrs(string indexId, bool suppressDateAttrs)
		{
			try
			{
				String sql = null;

				string noDatesClause = "";

				if (suppressDateAttrs)
				{
					// Year, Month and Day attributes are excluded by their literal type names.
					noDatesClause = "AND A.ATTYPE NOT IN ('Month', 'Day', 'Year') ";
				}

				// If index id is root: select root sub attrs
				if (indexId.Equals("ROOT"))
				{
					// The ROOT form returns every attribute with its one-attribute index id, if
					// any. The E2 alias keeps the subquery from reusing the outer E name.
					sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND I.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E2 WHERE SUB.ATID = E2.ATID ) " + noDatesClause +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME";
				}
				else
				{
					int attrcount = GetAttrCount(indexId); // get the index attr count

					// Follows the same next-level pattern as the other index queries, with the
					// optional date exclusion appended before GROUP BY.
					sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
						"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
						"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
						"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
						"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
						"WHERE E.ATID = A.ATID " +
						"AND I.ATCID = E.ATCID " +
						"AND I.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E2 WHERE SUB.ATID = E2.ATID AND E2.ATCID = '" + CheckData(indexId) + "' GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
						"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID = '" + CheckData(indexId) + "') " + noDatesClause +
						"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
						"ORDER BY A.ATNAME";
				}

				return GetSubAttrs(indexId, sql);
				
			}
			catch (Exception exc)
			{
				ExceptionHandler.HandleMethodException("Error getting sub attrs 6", exc);
				throw exc;
			}

		}

		public string[] GetSubAttrTypes(string indexId)
		{

			string sql = null;

			try
			{
				// If index id is root: select root sub attrs
				if (indexId.Equals("ROOT"))
				{
					// At ROOT every distinct attribute type in VPATTR is listed, whether or not
					// any index uses it.
					sql = "SELECT DISTINCT A.ATTYPE FROM VPATTR A ORDER BY A.ATTYPE";
				}
				else
				{

					switch(gDbType)
					{
						case JalrolioDbType.Firebird:
							// Firebird joins the tables directly where MSDE uses an IN subquery.
							// Both keep types of attributes in indexes that share an attribute
							// with this index, excluding the index itself.
							sql = "SELECT A.ATTYPE FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT SUBE WHERE E.ATID = A.ATID AND E.ATCID = SUB.ATCID AND SUB.ATID = SUBE.ATID AND SUBE.ATCID = '" + CheckData(indexId) + "' AND E.ATCID NOT IN ('" + CheckData(indexId) + "') GROUP BY A.ATTYPE ORDER BY A.ATTYPE";
							break;

						case JalrolioDbType.MSDE:
						default:
							sql = "SELECT A.ATTYPE FROM VPATTRINDEXELEMENT E, VPATTR A WHERE E.ATID = A.ATID AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID = '" + CheckData(indexId) + "') AND E.ATCID NOT IN ('" + CheckData(indexId) + "') GROUP BY A.ATTYPE ORDER BY A.ATTYPE";
							break;
					}
				}

				// The connection check comes after the SQL is built, because building it needs no
				// database access.
				if (!IsDbOpen())
				{
					Open();
				}

				gIDbCommand.CommandText = sql;

				ArrayList subAttrTypes = new ArrayList();

				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string typeString = gIDReader.GetString(0);

					// Test for calendar type attributes, convert/combine to "CALENDAR" type if this is one
					switch(typeString)
					{
						case "None":
							break;
						case "Year":
						case "Day":
						case "Month":
							if (!subAttrTypes.Contains("CALENDAR"))
							{
								subAttrTypes.Add("CALENDAR");
							}
							break;

						default:
							subAttrTypes.Add(typeString);
							break;
					}
				}

				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				
				// An empty result is returned as null, not as an empty array, so callers must
				// check for null.
				if (subAttrTypes.Count > 0)
				{
					return (string[])subAttrTypes.ToArray(typeof(string));
				}
				else
				{
					return null;
				}
				
			}
			catch (Exception exc)
			{
				if (gIDReader != null && !(gIDReader.IsClosed))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub attrs 7" + sql, exc);
				throw exc;
			}
		}

		public ArrayList GetSubAttrsByFolderId(string folderId)
		{
			try
			{
				if (!IsDbOpen())
				{
					Open();
				}

				// The folder's smallest index attribute count plays the role that attrcount plays
				// for a single index.
				int attrcount = GetMinAttrCountByFolderId(folderId); // get the index attr count

				// Superset indexes are those matching attrcount attributes of any index linked to
				// the folder in VPFOLDERATTRINDEX. Attributes already in any of the folder's
				// indexes are excluded.
				string sql = "SELECT A.ATNAME, A.ATID, A.ATTYPE, " +
					"MAX(CASE I.ATCATTRCOUNT WHEN (" + attrcount + " + 1) THEN E.ATCID ELSE '' END) ATCID, " +
					"(MIN(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MINATTRCOUNT, " +
					"(MAX(I.ATCATTRCOUNT) - (" + attrcount + " + 1)) MAVPATTRCOUNT " +
					"FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEX I " +
					"WHERE E.ATID = A.ATID " +
					"AND I.ATCID = E.ATCID " +
					"AND E.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN (SELECT ATCID FROM VPFOLDERATTRINDEX WHERE FLDRID = '" + CheckData(folderId) + "') GROUP BY SUB.ATCID HAVING COUNT(*) = " + attrcount + ") " +
					"AND A.ATID NOT IN (SELECT ATID FROM VPATTRINDEXELEMENT WHERE ATCID IN (SELECT ATCID FROM VPFOLDERATTRINDEX WHERE FLDRID = '" + CheckData(folderId) + "')) " +
					"GROUP BY A.ATNAME, A.ATID, A.ATTYPE " +
					"ORDER BY A.ATNAME";

				gIDbCommand.CommandText = sql;

				ArrayList subAttrs = new ArrayList();

				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string attrname = gIDReader.GetString(0);
					string attrid = gIDReader.GetString(1);
					string attrtype = gIDReader.GetString(2);
					// Column 3 is the MAX(CASE ...) value, which is '' when no index with
					// attrcount + 1 attributes holds this attribute.
					string indexid = gIDReader.GetString(3);
					int minattrcount = gIDReader.GetInt32(4);
					int maxattrcount = gIDReader.GetInt32(5);

					// If the min attr count is anything other than 0, it cannot go in the
					if (minattrcount > 0)
					{
						// For example, with attrcount 2, if the smallest index holding this
						// attribute has 4 attributes, MINATTRCOUNT is 4 - 3 = 1. The id is then
						// cleared so an index gets created below.
						indexid = null;
					}

					// maxattrcount is stored as the largest index size minus (attrcount + 1).
					MetaDataVirtualFolder vFolder = new MetaDataVirtualFolder(attrname, attrid, indexid, attrtype, maxattrcount);

					subAttrs.Add(vFolder);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				// For all sub attrs that have a null (or empty) index, create a new index
				for (int i = 0; i < subAttrs.Count; i++)
				{
					MetaDataVirtualFolder subAttr = (MetaDataVirtualFolder)subAttrs[i];
					if (subAttr.IndexId == null)
					{
						// Add an index, set attr and folder
						subAttr.IndexId = CreateIndexFromAttrAndFolderId(subAttr.AttrId, folderId);
					}
					subAttrs[i] = subAttr;
				}
				
				// Every entry in the returned list has a non-null IndexId. Entries with '' are
				// kept as they are, because only null triggers creation.
				return subAttrs;
			}
			catch (Exception exc)
			{
				if (gIDReader != null && !(gIDReader.IsClosed))
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}
				ExceptionHandler.HandleMethodException("Error getting sub attrs 8", exc);
				throw exc;
			}
		}

	}
}
