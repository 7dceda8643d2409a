/*
 * Finds stored objects in the metadata database and returns them as MetaDataItem values, ids,
 * existence flags or lists of application ids that are not yet stored. The date-based lookup turns
 * a day, week or month into year, month and day attributes and finds their combined attribute
 * index. On Firebird it then queries objects by OBJMODIFIED date range; on other database types it
 * queries objects linked to indexes that share those attributes. Queries run through the shared
 * gIDbCommand and the shared gIDReader field, so one reader must be closed and cleared before the
 * next query starts. Caller-supplied strings are quoted through EscapeSqlValue.
 */
using System;
using System.Windows;
using System.Collections;

using System.Data;
using System.Data.OleDb;
using System.Text;

using MetaDataExceptionManagement;


namespace MetaDataServices 
{
	public partial class MetaDatabase 
	{
        /// <summary>
        /// Adds the objects for the requested period to the caller's list and returns that same
        /// list. If a needed attribute or index is missing, or the enum value has no case here,
        /// strSpecialSQL stays null. In that case no query runs and the list comes back unchanged.
        /// </summary>
        public ArrayList GetAllIndexItemsForSpecialIndex(MetaDataSpecialIndexes specialIndexType, ref ArrayList items)
        {
            try
            {
                // The connection is opened on demand, so callers need not open it first.
                if (IsDbOpen() == false)
                {
                    Open();
                }

                // The clock is read once, and the weekday is taken from today before any case
                // shifts the date.
                DateTime now = DateTime.Now;
                DayOfWeek dayOfWeek = now.DayOfWeek;

                string year = null;
                string month = null;
                string day = null;
                string strSpecialSQL = null;

                int indexCount = 0;
                MetaDataAttr[] attrs = null;
                MetaDataAttr dayAttribute = null;
                MetaDataAttr monthAttribute = null;
                MetaDataAttr yearAttribute = null;
                MetaDataAttrIndex index = null;

                switch (specialIndexType)
                {
                    case MetaDataSpecialIndexes.Today:

                        indexCount = 3;

                        // The attribute names are the formatted date parts. For the 5th of a month
                        // this gives a four-digit year, the month name in the current culture, and
                        // "05", so stored attribute names must use the same format.
                        year = now.ToString("yyyy");
                        month = now.ToString("MMMM");
                        day = now.ToString("dd");

                        attrs = new MetaDataAttr[indexCount];

                        dayAttribute = GetAttrByName(day);
                        monthAttribute = GetAttrByName(month);
                        yearAttribute = GetAttrByName(year);

                        // All three attributes must already exist. Otherwise nothing is built and
                        // no query runs for this period.
                        if (dayAttribute != null && monthAttribute != null && yearAttribute != null)
                        {
                            attrs = new MetaDataAttr[indexCount];

                            // The same year, month, day order is used in every case that builds a
                            // three-part key.
                            attrs[0] = yearAttribute;
                            attrs[1] = monthAttribute;
                            attrs[2] = dayAttribute;

                            // A null index means no object can be filed under this exact date, so
                            // the SQL stays null.
                            index = GetIndexFromAttrs(attrs);

                            if (index != null)
                            {
                                switch (gDbType)
                                {
                                    case JalrolioDbType.Firebird:
                                        // Firebird ignores the index id and filters on the
                                        // modification date instead. The index lookup above still
                                        // decides whether any query runs. The upper bound is
                                        // tomorrow's date at midnight, and BETWEEN includes it.
                                        strSpecialSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJMODIFIED BETWEEN '" + now.ToString("yyyy-MM-dd") + "' AND '" + now.AddDays(1.0).ToString("yyyy-MM-dd") + "' ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                                        break;
                                    case JalrolioDbType.MSDE:
                                    default:
                                        // This only builds a subquery of index ids; the object
                                        // select that uses it is built after the switch. It
                                        // self-joins index elements on shared attribute ids, keeps
                                        // E rows that belong to this day's index, and groups by
                                        // the other index. HAVING COUNT(*) = 3 keeps indexes that
                                        // match all three date attributes.
                                        strSpecialSQL = "SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                        break;
                                }
                            }
                        }
                        break;
                    case MetaDataSpecialIndexes.Yesterday:

                        indexCount = 3;

                        // This is the same flow as Today, but shifted one day back. The Firebird
                        // range then runs from yesterday up to today at midnight.
                        now = now.AddDays(-1.0);
                        year = now.ToString("yyyy");
                        month = now.ToString("MMMM");
                        day = now.ToString("dd");

                        attrs = new MetaDataAttr[indexCount];

                        dayAttribute = GetAttrByName(day);
                        monthAttribute = GetAttrByName(month);
                        yearAttribute = GetAttrByName(year);

                        if (dayAttribute != null && monthAttribute != null && yearAttribute != null)
                        {
                            attrs = new MetaDataAttr[indexCount];

                            attrs[0] = yearAttribute;
                            attrs[1] = monthAttribute;
                            attrs[2] = dayAttribute;

                            index = GetIndexFromAttrs(attrs);

                            if (index != null)
                            {
                                switch (gDbType)
                                {
                                    case JalrolioDbType.Firebird:
                                        strSpecialSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJMODIFIED BETWEEN '" + now.ToString("yyyy-MM-dd") + "' AND '" + now.AddDays(1.0).ToString("yyyy-MM-dd") + "' ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                                        break;
                                    case JalrolioDbType.MSDE:
                                    default:
                                        strSpecialSQL = "SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                        break;
                                }
                            }
                        }
                        break;
                    case MetaDataSpecialIndexes.ThisWeek:

                        indexCount = 3;

                        // DayOfWeek counts Sunday as 0, so subtracting it moves back to this
                        // week's Sunday. On a Wednesday (3) the date moves back three days. The
                        // loop then visits Sunday through Saturday.
                        now = now.AddDays(-(int)dayOfWeek);

                        // Each day is looked up on its own. Days without attributes or an index
                        // are skipped, and the others each add a subquery.
                        for (int i = 0; i < 7; i++)
                        {
                            if (i > 0)
                            {
                                now = now.AddDays(1.0);
                            }
                            year = now.ToString("yyyy");
                            month = now.ToString("MMMM");
                            day = now.ToString("dd");

                            attrs = new MetaDataAttr[indexCount];

                            dayAttribute = GetAttrByName(day);
                            monthAttribute = GetAttrByName(month);
                            yearAttribute = GetAttrByName(year);

                            if (dayAttribute != null && monthAttribute != null && yearAttribute != null)
                            {
                                attrs = new MetaDataAttr[indexCount];

                                attrs[0] = yearAttribute;
                                attrs[1] = monthAttribute;
                                attrs[2] = dayAttribute;

                                index = GetIndexFromAttrs(attrs);

                                if (index != null)
                                {
                                    switch (gDbType)
                                    {
                                        case JalrolioDbType.Firebird:
                                            // On Firebird only the first day with an index builds
                                            // the statement, covering that day plus seven days. If
                                            // Sunday qualifies, the range runs from Sunday to the
                                            // next Sunday.
                                            if (strSpecialSQL == null)
                                            {
                                                strSpecialSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJMODIFIED BETWEEN '" + now.ToString("yyyy-MM-dd") + "' AND '" + now.AddDays(7.0).ToString("yyyy-MM-dd") + "' ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                                            }
                                            // This continue skips the UNION building below, which
                                            // is used only by non-Firebird types.
                                            continue;
                                        // MSDE, and any type without a case here, leaves the
                                        // switch and goes on to the UNION building.
                                        case JalrolioDbType.MSDE:
                                            break;
                                    }

                                    if (strSpecialSQL == null)
                                    {
                                        strSpecialSQL = "SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                    }
                                    else
                                    {
                                        // The previous fragment ends with a space, so the join
                                        // reads "... = 3 UNION SELECT". UNION drops duplicate
                                        // index ids that several days return.
                                        strSpecialSQL = strSpecialSQL + "UNION SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                    }
                                }
                            }
                        }
                        break;
                    case MetaDataSpecialIndexes.LastWeek:

                        indexCount = 3;

                        // Going back seven days and then back to that week's Sunday lands on the
                        // Sunday before this week's. The weekday is read again from the shifted
                        // date before subtracting.
                        now = now.AddDays(-7.0);
                        dayOfWeek = now.DayOfWeek;
                        now = now.AddDays(-(int)dayOfWeek);

                        for (int j = 0; j < 7; j++)
                        {
                            if (j > 0)
                            {
                                now = now.AddDays(1.0);
                            }
                            year = now.ToString("yyyy");
                            month = now.ToString("MMMM");
                            day = now.ToString("dd");

                            attrs = new MetaDataAttr[indexCount];

                            dayAttribute = GetAttrByName(day);
                            monthAttribute = GetAttrByName(month);
                            yearAttribute = GetAttrByName(year);

                            if (dayAttribute != null && monthAttribute != null && yearAttribute != null)
                            {
                                attrs = new MetaDataAttr[indexCount];

                                attrs[0] = yearAttribute;
                                attrs[1] = monthAttribute;
                                attrs[2] = dayAttribute;

                                index = GetIndexFromAttrs(attrs);

                                if (index != null)
                                {
                                    switch (gDbType)
                                    {
                                        case JalrolioDbType.Firebird:
                                            // Only the first day that has an index sets the
                                            // range; later days add nothing.
                                            if (strSpecialSQL == null)
                                            {
                                                strSpecialSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJMODIFIED BETWEEN '" + now.ToString("yyyy-MM-dd") + "' AND '" + now.AddDays(7.0).ToString("yyyy-MM-dd") + "' ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                                            }
                                            continue;
                                        case JalrolioDbType.MSDE:
                                            break;
                                    }

                                    if (strSpecialSQL == null)
                                    {
                                        strSpecialSQL = "SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                    }
                                    else
                                    {
                                        strSpecialSQL = strSpecialSQL + "UNION SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                    }
                                }
                            }
                        }
                        break;
                    case MetaDataSpecialIndexes.ThisMonth:

                        // Month lookups use a two-part key of year and month, so HAVING COUNT(*)
                        // must equal 2.
                        indexCount = 2;

                        year = now.ToString("yyyy");
                        month = now.ToString("MMMM");

                        attrs = new MetaDataAttr[indexCount];

                        monthAttribute = GetAttrByName(month);
                        yearAttribute = GetAttrByName(year);

                        if (monthAttribute != null && yearAttribute != null)
                        {
                            attrs = new MetaDataAttr[indexCount];

                            attrs[0] = yearAttribute;
                            attrs[1] = monthAttribute;

                            index = GetIndexFromAttrs(attrs);

                            if (index != null)
                            {
                                switch (gDbType)
                                {
                                    case JalrolioDbType.Firebird:
                                        // The date is rebuilt as the first of the month at
                                        // midnight by parsing "yyyy-MM-01". The range then ends at
                                        // the first of the next month.
                                        now = DateTime.ParseExact(now.ToString("yyyy") + "-" + now.ToString("MM") + "-01", "yyyy-MM-dd", null);
                                        strSpecialSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJMODIFIED BETWEEN '" + now.ToString("yyyy-MM-dd") + "' AND '" + now.AddMonths(1).ToString("yyyy-MM-dd") + "' ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                                        break;
                                    case JalrolioDbType.MSDE:
                                    default:
                                        strSpecialSQL = "SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                        break;
                                }
                            }
                        }
                        break;
                    case MetaDataSpecialIndexes.LastMonth:

                        indexCount = 2;

                        // AddMonths clamps the day to the length of the target month. Only the
                        // year and month are used here, so the clamped day has no effect.
                        now = now.AddMonths(-1);

                        year = now.ToString("yyyy");
                        month = now.ToString("MMMM");

                        attrs = new MetaDataAttr[indexCount];

                        monthAttribute = GetAttrByName(month);
                        yearAttribute = GetAttrByName(year);

                        if (monthAttribute != null && yearAttribute != null)
                        {
                            attrs = new MetaDataAttr[indexCount];

                            attrs[0] = yearAttribute;
                            attrs[1] = monthAttribute;

                            index = GetIndexFromAttrs(attrs);

                            if (index != null)
                            {
                                switch (gDbType)
                                {
                                    case JalrolioDbType.Firebird:
                                        now = DateTime.ParseExact(now.ToString("yyyy") + "-" + now.ToString("MM") + "-01", "yyyy-MM-dd", null);
                                        strSpecialSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJMODIFIED BETWEEN '" + now.ToString("yyyy-MM-dd") + "' AND '" + now.AddMonths(1).ToString("yyyy-MM-dd") + "' ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                                        break;
                                    case JalrolioDbType.MSDE:
                                    default:
                                        strSpecialSQL = "SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN ('" + index.AttrIndexId + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + indexCount + " ";
                                        break;
                                }
                            }
                        }
                        break;
                }

                // Now get the OBJECTS
                string strSQL = "";
                // A null string means no period produced a query, so the caller's list is returned
                // unchanged.
                if (strSpecialSQL != null)
                {
                    switch (gDbType)
                    {
                        case JalrolioDbType.Firebird:
                            // On Firebird the special SQL is already the complete object select.
                            strSQL = strSpecialSQL;
                            break;
                        case JalrolioDbType.MSDE:
                        default:
                            // The collected index-id subquery is wrapped here. GROUP BY over every
                            // selected column merges an object that is linked to several matching
                            // indexes into one row. Results are sorted newest first, then by name.
                            strSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O, VPATTRINDEXOBJECT OI WHERE O.OBJID = OI.OBJID AND OI.ATCID IN (" + strSpecialSQL + ") GROUP BY O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 ORDER BY O.OBJMODIFIED DESC, O.OBJNAME";
                            break;
                    }
                    // This call replaces the shared command's text, and the reader it returns is
                    // kept in the shared field.
                    gIDbCommand.CommandText = strSQL;
                    gIDReader = gIDbCommand.ExecuteReader();

                    while (gIDReader.Read())
                    {
                        // The column ordinals follow the SELECT list order, which is the same in
                        // every statement above.
                        string objId = gIDReader.GetString(0);
                        string objName = gIDReader.GetString(1);
                        string path = gIDReader.GetString(2);
                        string type = gIDReader.GetString(3);
                        DateTime modDate = gIDReader.GetDateTime(4);
                        // OBJSIZE is read as a decimal and then converted to long.
                        long objSize = Convert.ToInt64(gIDReader.GetDecimal(5));
                        string appId = gIDReader.GetString(6);
                        string appId2 = gIDReader.GetString(7);

                        // The constructor takes the path before the name, which is not the column
                        // order.
                        MetaDataItem item = new MetaDataItem(objId, path, objName, objSize, modDate, type, appId, appId2);

                        items.Add(item);
                    }
                    // The shared reader is closed, disposed and cleared before returning, so the
                    // next query can use it.
                    gIDReader.Close();
                    gIDReader.Dispose();
                    gIDReader = null;
                }

                return items;
            }
            catch (Exception ex)
            {
                // Only a reader that is still open is closed here. The exception is then reported
                // and thrown again to the caller.
                if (gIDReader != null && gIDReader.IsClosed == false)
                {
                    gIDReader.Close();
                    gIDReader.Dispose();
                    gIDReader = null;
                }

                ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
                throw (ex);
            }
        }

		/// <summary>
		/// Returns a new list of objects whose attribute indexes match the folder's attribute
		/// indexes on attrCount attributes. The results are sorted by object name.
		/// </summary>
		public ArrayList GetAllIndexItemsByFolderId(string folderId)
		{
			try
			{
				if (IsDbOpen() == false)
				{
					Open();
				}

				// Get min attr Count on folder
				int attrCount = GetMinAttrCountByFolderId(folderId);

				ArrayList items = new ArrayList();
				string strSQL = null;
				// The inner subquery picks the folder's indexes. The middle subquery keeps indexes
				// whose shared-attribute matches with them number exactly attrCount. The outer
				// query loads the objects linked to those indexes.
				strSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O, VPATTRINDEXOBJECT OI WHERE O.OBJID = OI.OBJID AND OI.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID AND E.ATCID IN (SELECT ATCID FROM VPFOLDERATTRINDEX WHERE FLDRID = '" + EscapeSqlValue(folderId) + "') GROUP BY SUB.ATCID HAVING COUNT(*) =  " + attrCount + ") ORDER BY O.OBJNAME";
				gIDbCommand.CommandText = strSQL;
				gIDReader = gIDbCommand.ExecuteReader();

				while (gIDReader.Read()) 
				{
					string objId = gIDReader.GetString(0);
					string objName = gIDReader.GetString(1);
					string path = gIDReader.GetString(2);
					string type = gIDReader.GetString(3);
					DateTime modDate = gIDReader.GetDateTime(4);
					long objSize = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId = gIDReader.GetString(6);
                    string appId2 = gIDReader.GetString(7);

                    MetaDataItem item = new MetaDataItem(objId, path, objName, objSize, modDate, type, appId, appId2);

					items.Add(item);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return items;
            }
            catch (Exception ex)
            {
                if (gIDReader != null && gIDReader.IsClosed == false)
                {
                    gIDReader.Close();
                    gIDReader.Dispose();
                    gIDReader = null;
                }

                ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
                throw (ex);
            }
        }

		/// <summary>
		/// Returns a new list of objects filed under any attribute index that belongs to a direct
		/// child of the given folder in VPFOLDERHIERARCHY.
		/// </summary>
		public ArrayList GetAllIndexItemsForAllSubFolders(string parentFolderId)
		{
			try
			{
				if (IsDbOpen() == false)
				{
					Open();
				}

				ArrayList items = new ArrayList();
				string strSQL = null;
				// The correlated HAVING compares each index's element-match count with that
				// index's own ATCATTRCOUNT. The child-folder subquery limits A to indexes of
				// folders under the parent. GROUP BY merges duplicate objects before they are
				// sorted by name.
				strSQL = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O, VPATTRINDEXOBJECT OI, VPATTRINDEX A WHERE O.OBJID = OI.OBJID AND OI.ATCID = A.ATCID AND A.ATCID IN (SELECT SUB.ATCID FROM VPATTRINDEXELEMENT SUB, VPATTRINDEXELEMENT E WHERE SUB.ATID = E.ATID GROUP BY SUB.ATCID HAVING COUNT(*) =  A.ATCATTRCOUNT) AND A.ATCID IN (SELECT C.ATCID FROM VPFOLDER C, VPFOLDERHIERARCHY H WHERE C.FLDRID = H.CHILDFLDRID AND H.PARENTFLDRID = '" + EscapeSqlValue(parentFolderId) + "') GROUP BY O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 ORDER BY O.OBJNAME";

                gIDbCommand.CommandText = strSQL;
				gIDReader = gIDbCommand.ExecuteReader();
				
				while (gIDReader.Read()) 
				{
					string objId = gIDReader.GetString(0);
					string objName = gIDReader.GetString(1);
					string path = gIDReader.GetString(2);
					string type = gIDReader.GetString(3);
					DateTime modDate = gIDReader.GetDateTime(4);
					long objSize = Convert.ToInt64(gIDReader.GetDecimal(5));
					string appId = gIDReader.GetString(6);
                    string appId2 = gIDReader.GetString(7);

                    MetaDataItem item = new MetaDataItem(objId, path, objName, objSize, modDate, type, appId, appId2);

					items.Add(item);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				return items;
            }
            catch (Exception ex)
            {
                if (gIDReader != null && gIDReader.IsClosed == false)
                {
                    gIDReader.Close();
                    gIDReader.Dispose();
                    gIDReader = null;
                }

                ExceptionHandler.HandleMethodException("Error getting sub folders", ex);
                throw (ex);
            }
        }

		/// <summary>
		/// Returns the OBJID of the object stored at the path, or null when no row matches.
		/// </summary>
		public string GetObjectIdFromPath(string objPath)
		{
			try
			{
				// A null, empty or whitespace-only path is rejected before the database is
				// touched.
				if (objPath == null || objPath.Trim().Length == 0)
				{
					throw new ArgumentNullException("objPath", "Error getting id by path");
				}

				if (IsDbOpen() == false)
				{
					Open();
				}

				string commandText = null;
				switch (gDbType)
				{
					case JalrolioDbType.Firebird:
						// Firebird compares both sides in upper case, so the match ignores case.
						// Other types compare the path exactly as written.
						commandText = "SELECT OBJID FROM VPOBJECT WHERE UPPER(OBJPATH) = UPPER('" + EscapeSqlValue(objPath) + "')";
				        break;
					case JalrolioDbType.MSDE:
					default:
						commandText = "SELECT OBJID FROM VPOBJECT WHERE OBJPATH = '" + EscapeSqlValue(objPath) + "'";
						break;
				}

				gIDbCommand.CommandText = commandText;
				gIDReader = gIDbCommand.ExecuteReader();
				string id = null;
				// If several rows match, only the first one read is used.
				if (gIDReader.Read())
				{
					id = gIDReader.GetString(0);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;
				return id;
			}
			catch (Exception ex)
			{
				if (gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting object id from path", ex);
				throw (ex);
			}
		}

		/// <summary>
		/// Returns the object with this id, or null when no row matches.
		/// </summary>
		public MetaDataItem GetObjectFromId(string objId)
		{
			try
			{
				if (objId == null || objId.Trim().Length == 0)
				{
					throw new ArgumentNullException("objId", "Error getting item by id");
				}

				if (IsDbOpen() == false)
				{
					Open();
				}

				string commandText = null;
				
				commandText = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJID = '" + EscapeSqlValue(objId) + "'";

				gIDbCommand.CommandText = commandText;
				gIDReader = gIDbCommand.ExecuteReader();
				MetaDataItem item = null;
				if (gIDReader.Read())
				{
					// ReadMetaDataItem is called while the shared reader sits on the row just
					// read, so it must run before the reader is closed.
					item = ReadMetaDataItem();
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;
				return item;
			}
			catch (Exception ex)
			{
				if (gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting object id from path", ex);
				throw (ex);
			}
		}

		public MetaDataItem GetObjectFromPath(string objPath)
		{
			try
			{
				if (objPath == null || objPath.Trim().Length == 0)
				{
					throw new System.ArgumentNullException("objPath", "Error getting id by path");
				}

				if (IsDbOpen() == false)
				{
					Open();
				}

				string commandText = null;

                // The path is escaped once here, and both SQL branches below use the escaped
                // value.
                objPath = EscapeSqlValue(objPath);

				switch (gDbType)
				{
					case JalrolioDbType.Firebird:
						commandText = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE UPPER(O.OBJPATH) = UPPER('" + objPath + "')";
					    break;
					case JalrolioDbType.MSDE:
					default:
						commandText = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 FROM VPOBJECT O WHERE O.OBJPATH = '" + objPath + "'";
						break;
				}

				gIDbCommand.CommandText = commandText;
				gIDReader = gIDbCommand.ExecuteReader();
				MetaDataItem item = null;
				if (gIDReader.Read())
				{
					item = ReadMetaDataItem();
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;
				return item;
			}
			catch (Exception ex)
			{
				if (gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting object id from path", ex);
				throw (ex);
			}
		}

		/// <summary>
		/// Passing null as the second id makes the check compare OBJAPPID only.
		/// </summary>
		public bool ObjectExistsFromApplicationId(string applicationId)
		{
			return ObjectExistsFromApplicationIds(applicationId, null);
		}

		public bool ObjectExistsFromApplicationIds(string firstAppId, string secondAppId)
		{
			try
			{
				if (firstAppId == null || firstAppId.Trim().Length == 0)
				{
					throw new ArgumentNullException("objPath", "Error getting OBJECT by app ids");
				}

				if (IsDbOpen() == false)
				{
					Open();
				}

				string commandText = null;

				// A blank or null second id drops the OBJAPPID2 condition, so any object with the
				// first id counts.
				if (secondAppId != null && secondAppId.Trim().Length > 0)
					commandText = "SELECT COUNT(*) FROM VPOBJECT O WHERE O.OBJAPPID = '" + EscapeSqlValue(firstAppId) + "' AND O.OBJAPPID2 = '" + EscapeSqlValue(secondAppId) + "'";
				else
					commandText = "SELECT COUNT(*) FROM VPOBJECT O WHERE O.OBJAPPID = '" + EscapeSqlValue(firstAppId) + "'";

				gIDbCommand.CommandText = commandText;
				// The cast unboxes the scalar, so it succeeds only when the provider returns the
				// count as Int32. Any count above zero means the object exists.
				int count = ((int) gIDbCommand.ExecuteScalar());
				if (count > 0)
					return true;
				else
					return false;
			}
			catch(Exception ex)
			{
				ExceptionHandler.HandleMethodException("Error getting object existence from application ids", ex);
				throw(ex);
			}
		}

		/// <summary>
		/// Returns the ids from the list that no stored object with this OBJAPPID2 holds as its
		/// OBJAPPID. For example, with ids a, b, c where only a is stored, it returns b and c. An
		/// empty list or a blank second id throws ArgumentNullException.
		/// </summary>
		public string[] GetMissingFirstApplicationIds(ArrayList listOfFirstIds, string secondAppId)
		{
			try
			{
				if (listOfFirstIds == null || listOfFirstIds.Count == 0)
				{
					throw new ArgumentNullException("listOfFirstIds");
				}

				if (secondAppId == null || secondAppId.Trim().Length == 0)
				{
					throw new ArgumentNullException("secondAppId");
				}

				// First create a temp table

				string tmpTable = "(";
				bool first = true;

				// Each list entry is cast to string by foreach. Each one becomes a one-row SELECT,
				// followed by gdbFromTableSQL.
				foreach (string firstAppId in listOfFirstIds)
				{
					if (first)
					{
						first = false;
						// Only the first SELECT names the column FIRSTID; the UNION members that
						// follow take that name. UNION also removes ids given more than once.
						tmpTable = tmpTable + "SELECT '" + EscapeSqlValue(firstAppId) + "' FIRSTID " + gdbFromTableSQL;
					}
					else
					{
						tmpTable = tmpTable + "UNION SELECT '" + EscapeSqlValue(firstAppId) + "'" + gdbFromTableSQL;
					}
				}
				tmpTable = tmpTable + ")";

				string commandText = null;

				// The built derived table is aliased F, and its ids are checked against the stored
				// OBJAPPID values for the second id.
				commandText = "SELECT F.FIRSTID FROM " + tmpTable + " F WHERE F.FIRSTID NOT IN (SELECT O.OBJAPPID FROM VPOBJECT O WHERE O.OBJAPPID2 = '" + EscapeSqlValue(secondAppId) + "')";

				ArrayList missingIds = new ArrayList();
				gIDbCommand.CommandText = commandText;
				gIDReader = gIDbCommand.ExecuteReader();
				while (gIDReader.Read())
				{
					string firstAppId = gIDReader.GetString(0);
					missingIds.Add(firstAppId);
				}
				gIDReader.Close();
				gIDReader.Dispose();
				gIDReader = null;

				// ToArray with typeof(string) yields a typed string[]. When nothing is missing, it
				// yields an empty array rather than null.
				string[] rArray = (string[]) missingIds.ToArray(typeof(string));
				return rArray;
			}
			catch(Exception ex)
			{
				if (gIDReader != null && gIDReader.IsClosed == false)
				{
					gIDReader.Close();
					gIDReader.Dispose();
					gIDReader = null;
				}

				ExceptionHandler.HandleMethodException("Error getting missing first application ids", ex);
				throw(ex);
			}
		}

		/// <summary>
		/// Passing null as the second id makes the lookup use the first application id only.
		/// </summary>
		public MetaDataItem GetObjectFromApplicationId(string applicationId)
		{
			return GetObjectFromApplicationIds(applicationId, null);
		}

		/// <summary>
		/// Doubles each single quote so the value stays inside a quoted SQL literal; "it's" becomes
		/// "it''s". Null is returned as null.
		/// </summary>
		private static string EscapeSqlValue(string value)
		{
			if (value == null)
			{
				return null;
			}
			return value.Replace("'", "''");
		}
	}
}
