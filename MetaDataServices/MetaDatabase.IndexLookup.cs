/*
 * Looks up stored objects by their two application ids, and looks up attribute indexes (rows of
 * VPATTRINDEX) by attribute set, linked object, folder, code, id, date attributes or special-index
 * type. Each query method follows the same path. It opens the connection through IsDbOpen and Open
 * when needed, builds the SQL text by concatenation, runs it through the shared gIDbCommand, reads
 * rows through the shared gIDReader field, then closes, disposes and nulls that field. Because the
 * reader lives in a field, each method releases it before returning or handing off to another
 * lookup; each catch block releases it if still open, reports through HandleMethodException and
 * rethrows. Overloads that take single values or MetaDataAttr objects wrap them into string arrays
 * and delegate to the string-array forms, which hold the SQL.
 */
using System;
using System.Collections;
using System.Data;

namespace MetaDataServices
{
    public partial class MetaDatabase
    {
        /// <summary>
        /// Returns the first matching object, or null when no row matches. firstAppId must be
        /// non-blank. secondAppId narrows the match only when it is non-blank, so null, "" and "  "
        /// all fall back to matching on the first id alone.
        /// </summary>
        public MetaDataItem GetObjectFromApplicationIds(string firstAppId, string secondAppId)
        {
            try
            {
                // A blank first id is rejected before the connection is touched. The throw lands
                // in the catch below, which reports it and rethrows it.
                if (firstAppId == null || firstAppId.Trim().Length == 0)
                {
                    throw new ArgumentNullException("objPath", "Error getting OBJECT by app ids");
                }
                // Both ids pass through CheckData before they are placed in the SQL text. The
                // blank test above runs on the unprocessed value.
                firstAppId = this.CheckData(firstAppId);
                if (secondAppId != null)
                {
                    secondAppId = this.CheckData(secondAppId);
                }

                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string sqlAttrIndex = null;
                // The second condition is added only for a non-blank second id. The null check
                // comes first, so Trim is never called on null.
                if (secondAppId != null && secondAppId.Trim().Length > 0)
                {
                    sqlAttrIndex = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
                                    "FROM VPOBJECT O WHERE O.OBJAPPID = '" + firstAppId + "' " +
                                    "AND O.OBJAPPID2 = '" + secondAppId + "'";
                }
                else
                {
                    sqlAttrIndex = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
                                    "FROM VPOBJECT O WHERE O.OBJAPPID = '" + firstAppId + "'";
                }
                this.gIDbCommand.CommandText = sqlAttrIndex;
                // Only the first row is read, even if several objects share the ids.
                // ReadMetaDataItem works on the current row of gIDReader, so it must run after
                // Read returns true and before the reader is closed.
                this.gIDReader = this.gIDbCommand.ExecuteReader();

                MetaDataItem item = null;
                if (this.gIDReader.Read())
                {
                    item = this.ReadMetaDataItem();
                }
                // Nulling the field after release lets the catch block and later methods tell a
                // live reader from a finished one.
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;

                return item;
            }
            catch (Exception ex)
            {
                // Failures can happen before ExecuteReader, while the field is still null, or
                // after release, when it is null again. Only a reader left open mid-read is closed
                // here.
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting object id from path", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Uses the same matching rule as GetObjectFromApplicationIds but returns every matching
        /// row. Here the ids go through EscapeSqlValue rather than CheckData, and secondAppId is
        /// used only when it is non-blank.
        /// </summary>
        public MetaDataItem[] GetObjectsFromApplicationIds(string firstAppId, string secondAppId)
        {
            try
            {
                if (firstAppId == null || firstAppId.Trim().Length == 0)
                {
                    throw new ArgumentNullException("objPath", "Error getting OBJECT by app ids");
                }

                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string sqlAttrIndex = null;
                if (secondAppId != null && secondAppId.Trim().Length > 0)
                {
                    sqlAttrIndex = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
                                    "FROM VPOBJECT O WHERE O.OBJAPPID = '" + EscapeSqlValue(firstAppId) + "' " +
                                    "AND O.OBJAPPID2 = '" + EscapeSqlValue(secondAppId) + "'";
                }
                else
                {
                    sqlAttrIndex = "SELECT O.OBJID, O.OBJNAME, O.OBJPATH, O.OBJTYPE, O.OBJMODIFIED, O.OBJSIZE, O.OBJAPPID, O.OBJAPPID2 " +
                        "FROM VPOBJECT O WHERE O.OBJAPPID = '" + EscapeSqlValue(firstAppId) + "'";
                }
                this.gIDbCommand.CommandText = sqlAttrIndex;
                this.gIDReader = this.gIDbCommand.ExecuteReader();

                MetaDataItem item = null;
                // The capacity of 10 is only a starting size; the list grows with the row count.
                ArrayList oList = new ArrayList(10);
                while (this.gIDReader.Read())
                {
                    item = this.ReadMetaDataItem();
                    oList.Add(item);
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;

                // No match returns null rather than an empty array, unlike the index lookups
                // below, which return empty arrays. Callers must test for null.
                if (oList == null || oList.Count == 0)
                {
                    return null;
                }
                else
                {
                    // ToArray with the element type builds a real MetaDataItem[], which the cast
                    // then accepts.
                    return (MetaDataItem[])oList.ToArray(typeof(MetaDataItem));
                }
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting object id from path", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Wraps the single attribute and uses the array path, so its exact-count rule applies with
        /// a count of one.
        /// </summary>
        public MetaDataAttrIndex[] GetIndexesContainingAttrs(MetaDataAttr attr)
        {
            MetaDataAttr[] attrs = new MetaDataAttr[] {attr};
            return this.GetIndexesContainingAttrs(attrs);
        }

        /// <summary>
        /// Reduces the attributes to their AttrId strings. A null element throws inside the try and
        /// is reported like a query failure.
        /// </summary>
        public MetaDataAttrIndex[] GetIndexesContainingAttrs(MetaDataAttr[] attrs)
        {
            try
            {
                string[] ids = new String[attrs.GetLength(0)];
                for (int i = 0; i < attrs.GetLength(0); i++)
                {
                    ids[i] = attrs[i].AttrId;
                }
                return this.GetIndexesContainingAttrs(ids);
            }
            catch (Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting indexes containting attributes", ex);
                throw(ex);
            }
        }

        public MetaDataAttrIndex[] GetIndexesContainingAttrs(string attrId)
        {
            string[] attrs = new String[] {attrId};
            return this.GetIndexesContainingAttrs(attrs);
        }

        /// <summary>
        /// Returns every index whose element rows include all the given attribute ids; the index
        /// may hold further attributes too. The result is an empty array, never null, when nothing
        /// matches.
        /// </summary>
        public MetaDataAttrIndex[] GetIndexesContainingAttrs(string[] attrIds)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string attrList = null;
                // Builds a quoted, comma-separated list. For example, ids A and B give 'A','B'
                // after EscapeSqlValue; the first element starts the list without a comma.
                for(int i=0; i < attrIds.GetLength(0);i++)
                {
                    if(i==0)
                    {
                        attrList = "'" + EscapeSqlValue(attrIds[i]) + "'";
                    }
                    else 
                    {
                        attrList = attrList + ",'" + EscapeSqlValue(attrIds[i]) + "'";
                    }
                }

                string sql = null;
                // The subquery keeps indexes that have as many matching element rows as ids were
                // passed. Example: ids A,B and index X with elements A,B,C. Two rows match, the
                // count of 2 equals the array length of 2, and X is returned. If the same id is
                // passed twice, IN still matches one row per element, the count falls below the
                // array length, and nothing is returned.
                sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM "+
                    "VPATTRINDEX I "+
                    "WHERE I.ATCID IN "+
                    "(SELECT E.ATCID FROM VPATTRINDEXELEMENT E "+
                    "WHERE ATID IN ("+attrList+") "+
                    "GROUP BY E.ATCID HAVING COUNT(*) = "+attrIds.GetLength(0)+") ";
				
                this.gIDbCommand.CommandText = sql;

                ArrayList idList = new ArrayList(100);
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                while (this.gIDReader.Read())
                {
                    // Column positions 0 to 3 must follow the SELECT order ATCID, ATCCODE,
                    // ATCAGGCODE, ATCATTRCOUNT. The last two are read as Int32.
                    MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                    idList.Add(attrIndex);
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;

                // CopyTo into an array sized by Count gives the typed result; zero rows give a
                // zero-length array.
                MetaDataAttrIndex[] attrIndexArray = new MetaDataAttrIndex[idList.Count];
                idList.CopyTo(attrIndexArray,0);

                return attrIndexArray;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting indexes containing attributes", ex);
                throw(ex);
            }
        }

        public MetaDataAttrIndex[] GetIndexesForAttrsAndObject(MetaDataAttr attr, MetaDataItem item)
        {
            MetaDataAttr[] attrs = new MetaDataAttr[] {attr};
            return this.GetIndexesForAttrsAndObject(attrs, item);
        }

        /// <summary>
        /// Same id mapping as GetIndexesContainingAttrs(MetaDataAttr[]). item is passed through
        /// untouched and is only read when the SQL is built.
        /// </summary>
        public MetaDataAttrIndex[] GetIndexesForAttrsAndObject(MetaDataAttr[] attrs, MetaDataItem item)
        {
            try
            {
                string[] ids = new String[attrs.GetLength(0)];
                for (int i = 0; i < attrs.GetLength(0); i++)
                {
                    ids[i] = attrs[i].AttrId;
                }
                return this.GetIndexesForAttrsAndObject(ids, item);
            }
            catch (Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting indexes containting attributes", ex);
                throw(ex);
            }
        }

        public MetaDataAttrIndex[] GetIndexesForAttrsAndObject(string attrId, MetaDataItem item)
        {
            string[] attrs = new String[] {attrId};
            return this.GetIndexesForAttrsAndObject(attrs, item);
        }

        /// <summary>
        /// Applies the same all-attributes rule as GetIndexesContainingAttrs, and also requires the
        /// index to be linked to item in VPATTRINDEXOBJECT. item must be non-null because its
        /// ItemId is read while the SQL is built. Returns an empty array when nothing matches.
        /// </summary>
        public MetaDataAttrIndex[] GetIndexesForAttrsAndObject(string[] attrIds, MetaDataItem item)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string attrList = null;
                for(int i=0; i < attrIds.GetLength(0);i++)
                {
                    if(i==0)
                    {
                        attrList = "'" + EscapeSqlValue(attrIds[i]) + "'";
                    }
                    else 
                    {
                        attrList = attrList + ",'" + EscapeSqlValue(attrIds[i]) + "'";
                    }
                }

                string sql = null;
                // The two IN conditions are ANDed. An index linked to the object but lacking one
                // of the attributes is dropped, and so is one holding all the attributes but not
                // linked to the object.
                sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM "+
                    "VPATTRINDEX I "+
                    "WHERE I.ATCID IN "+
                    "(SELECT E.ATCID FROM VPATTRINDEXELEMENT E "+
                    "WHERE ATID IN ("+attrList+") "+
                    "GROUP BY E.ATCID HAVING COUNT(*) = "+attrIds.GetLength(0)+") " +
                    "AND I.ATCID IN " +
                    "(SELECT O.ATCID FROM VPATTRINDEXOBJECT O " +
                    "WHERE O.OBJID = '"+EscapeSqlValue(item.ItemId)+"')";
				
                this.gIDbCommand.CommandText = sql;

                ArrayList idList = new ArrayList(100);
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                while (this.gIDReader.Read())
                {
                    MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                    idList.Add(attrIndex);
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;

                MetaDataAttrIndex[] attrIndexArray = new MetaDataAttrIndex[idList.Count];
                // The result comes from ToArray, so an empty match yields a zero-length
                // MetaDataAttrIndex array.
                attrIndexArray = (MetaDataAttrIndex[])idList.ToArray(typeof(MetaDataAttrIndex));

                return attrIndexArray;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting indexes containing attributes", ex);
                throw(ex);
            }
        }

        public MetaDataAttrIndex[] GetIndexesForObject(MetaDataItem item)
        {
            // item.ItemId is read outside any try, so a null item throws here without going
            // through HandleMethodException.
            return this.GetIndexesForObject(item.ItemId);
        }

        /// <summary>
        /// Returns every index linked to the object through VPATTRINDEXOBJECT, or an empty array
        /// when there are none. A null or blank id is rejected first.
        /// </summary>
        public MetaDataAttrIndex[] GetIndexesForObject(string itemId)
        {
            try
            {
                if (itemId == null || itemId.Trim().Length == 0)
                {
                    throw new ArgumentNullException("itemId");
                }

                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string sql = null;
                sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM "+
                    "VPATTRINDEX I "+
                    "WHERE I.ATCID IN "+
                    "(SELECT O.ATCID FROM VPATTRINDEXOBJECT O " +
                    "WHERE O.OBJID IN ('"+EscapeSqlValue(itemId)+"'))";
                this.gIDbCommand.CommandText = sql;

                ArrayList idList = new ArrayList(100);
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                while (this.gIDReader.Read())
                {
                    MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                    idList.Add(attrIndex);
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;

                MetaDataAttrIndex[] attrIndexArray = new MetaDataAttrIndex[idList.Count];
                attrIndexArray = (MetaDataAttrIndex[])idList.ToArray(typeof(MetaDataAttrIndex));

                return attrIndexArray;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting indexes containing attributes", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Wraps the single attribute. With createIndex true, a missing one-attribute index is
        /// created rather than null returned.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrs(MetaDataAttr attr, bool createIndex)
        {
            MetaDataAttr[] attrs = new MetaDataAttr[] {attr};
            return this.GetIndexFromAttrs(attrs, createIndex);
        }

        /// <summary>
        /// Defaults to creating the index when none matches.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrs(MetaDataAttr[] attrs)
        {
            return this.GetIndexFromAttrs(attrs, true);
        }

        /// <summary>
        /// Finds the index whose attribute set is exactly attrs. When none exists and createIndex
        /// is true, it passes the attributes to CreateIndexFromAttrs and returns that result;
        /// otherwise it returns null.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrs(MetaDataAttr[] attrs, bool createIndex)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string attrList = null;
                string[] ids = new string[attrs.GetLength(0)];
                // One pass builds both the quoted list for the IN clause and the plain ids for
                // GetSortedString.
                for(int i=0; i < attrs.GetLength(0);i++)
                {
                    if(i==0)
                    {
                        attrList = "'" + EscapeSqlValue(attrs[i].AttrId) + "'";
                    }
                    else 
                    {
                        attrList = attrList + ",'" + EscapeSqlValue(attrs[i].AttrId) + "'";
                    }
                    ids[i] = attrs[i].AttrId;
                }
                // attrString is the only input to each of the three code expressions below. An
                // index is found only if its stored ATCCODE equals what the active branch produces
                // from this string.
                string attrString = this.GetSortedString(ids);
                string sql = null;
                string fullMD5 = null;
                string checksumAlg = null;
                // When useHashAlgorithm is set, the code is computed in C# and compared as a
                // quoted literal. Otherwise the SQL carries a database expression that the server
                // evaluates.
                if (this.useHashAlgorithm)
                {
                    fullMD5 = GetMD5Hash(attrString);
                    checksumAlg = "'" + fullMD5 + "' ";
                }
                else if (gDbType == JalrolioDbType.Firebird)
                {
                    // For Firebird the quoting is stripped before MD5SUM. If attrString were
                    // 'A','B', the first Replace gives 'AB', the second gives AB, and the SQL
                    // holds MD5SUM('AB').
                    string withoutQuotes = attrString.Replace("','", "");
                    withoutQuotes = withoutQuotes.Replace("'", ""); 
                    checksumAlg = "MD5SUM('" + withoutQuotes + "') ";
                }
                else 
                {
                    // Other database types get CHECKSUM with attrString placed in the call as its
                    // argument list.
                    checksumAlg = "CHECKSUM(" + attrString + ") ";
                }
                // The hash path relies on the code alone: a one-table query with no check of
                // element rows.
                if (this.useHashAlgorithm)
                {
                    sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM " +
                        "VPATTRINDEX I WHERE I.ATCCODE = " + checksumAlg;
                }
                else
                {
                    // The non-hash path checks elements twice. The subquery keeps indexes with the
                    // matching code and one element row per passed id. The outer query groups all
                    // element rows of those indexes and requires that total to equal the id count
                    // too, so extra attributes exclude an index. Example: attrs A,B. Index X with
                    // A,B,C passes the subquery with 2 but fails the outer count of 3. Index Y
                    // with A,B passes both.
                    sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
                        "WHERE I.ATCID = E.ATCID AND I.ATCCODE = " + checksumAlg +
                        "AND E.ATCID IN " +
                        "(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I WHERE E.ATID IN (" + attrList + ") "
                        + "AND I.ATCID = E.ATCID AND I.ATCCODE = " + checksumAlg +
                        "GROUP BY E.ATCID HAVING COUNT(*) = " + attrs.GetLength(0) +
                        ") GROUP BY I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT " +
                        "HAVING COUNT(*) = " + ids.GetLength(0);
                }
				this.gIDbCommand.CommandText = sql;
				this.gIDReader = this.gIDbCommand.ExecuteReader();
                // Only the first row is used if several indexes qualify.
                if (this.gIDReader.Read())
                {
                    MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                    // The reader field is released on both branches before returning, so it is
                    // null when CreateIndexFromAttrs starts.
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                    return(attrIndex);
                }
                else 
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                    if (createIndex)
                    {
                        // The MetaDataAttr objects, not just their ids, are handed to
                        // CreateIndexFromAttrs.
                        return(this.CreateIndexFromAttrs(attrs));
                    }
                    else
                    {
                        return null;
                    }
                }
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting index from attrs by metadataattr", ex);
                throw(ex);
            }
        }

        public MetaDataAttrIndex GetIndexFromAttrs(string attrId)
        {
            return this.GetIndexFromAttrs(attrId, true);
        }

        /// <summary>
        /// Wraps the single id. The flag decides whether a missing index is created.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrs(string attrId, bool createIndex)
        {
            string[] attrs = new String[] {attrId};
            return this.GetIndexFromAttrs(attrs, createIndex);
        }

        /// <summary>
        /// Defaults to creating the index when none matches, like the MetaDataAttr[] overload.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrs(string[] attrIds)
        {
            return this.GetIndexFromAttrs(attrIds, true);
        }

        /// <summary>
        /// Uses the same lookup as the MetaDataAttr[] overload, working from id strings. On a miss
        /// with createIndex true, it creates the index from those strings.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrs(string[] attrIds, bool createIndex)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                string attrList = null;
                for(int i=0; i < attrIds.GetLength(0);i++)
                {
                    if(i==0)
                    {
                        attrList = "'" + EscapeSqlValue(attrIds[i]) + "'";
                    }
                    else 
                    {
                        attrList = attrList + ",'" + EscapeSqlValue(attrIds[i]) + "'";
                    }
                }
                string attrString = this.GetSortedString(attrIds);
                string sql = null;
                // hash and checksum end up holding the same text in every branch. The hash path
                // uses one name and the element-checking SQL uses the other.
                string hash = null;
                string checksum = null;
                if (this.useHashAlgorithm)
                {
                    string fullHash = GetMD5Hash(attrString);
                    hash = "'" + fullHash + "' ";
                    checksum = hash;
                }
                else if (this.gDbType == JalrolioDbType.Firebird)
                {
                    string withoutQuotes = attrString.Replace("','", "");
                    withoutQuotes = withoutQuotes.Replace("'", "");
                    hash = "MD5SUM('" + withoutQuotes + "') ";
                    checksum = hash;
                }
                else 
                {
                    hash = "CHECKSUM(" + attrString + ") ";
                    checksum = hash;
                }
                // As in the MetaDataAttr[] overload, the hash path matches on ATCCODE only. The
                // other path also needs the exact element set, counted against
                // attrIds.GetLength(0) in both HAVING clauses.
                if (this.useHashAlgorithm)
                {
                    sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM " +
                        "VPATTRINDEX I WHERE I.ATCCODE = " + hash;
                }
                else
                {
                    sql = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM VPATTRINDEXELEMENT E, VPATTRINDEX I " +
                        "WHERE I.ATCID = E.ATCID AND I.ATCCODE = " + checksum +
                        "AND E.ATCID IN " +
                        "(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTRINDEX I WHERE E.ATID IN (" + attrList + ") "
                        + "AND I.ATCID = E.ATCID AND I.ATCCODE = " + checksum +
                        "GROUP BY E.ATCID HAVING COUNT(*) = " + attrIds.GetLength(0) +
                        ") GROUP BY I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT " +
                        "HAVING COUNT(*) = " + attrIds.GetLength(0);
                }
                this.gIDbCommand.CommandText = sql;
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                // Only the first qualifying row is read. The reader is released before either
                // return or the create call.
                if (this.gIDReader.Read())
                {
                    MetaDataAttrIndex attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                    return(attrIndex);
                }
                else 
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                    if (createIndex)
                    {
                        return(this.CreateIndexFromAttrs(attrIds));
                    }
                    else
                    {
                        return null;
                    }
                }
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting index from attrs", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// The two-argument form never creates an index, unlike the GetIndexFromAttrs overloads
        /// without a flag, which default to creating one.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrAndIndex(string attrId, string indexId)
        {
            return this.GetIndexFromAttrAndIndex(attrId, indexId, false);
        }

        /// <summary>
        /// Looks up the index for the attribute set of indexId extended by attrId. Example: an
        /// index holding A,B plus attrId C searches for exactly A,B,C.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromAttrAndIndex(string attrId, string indexId, bool createIndex)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }

                // The existing ids are copied to the front of an array one longer, and attrId
                // fills the last slot.
                string[] oldIndexIds = this.GetAttrIdsByIndexId(indexId);
                string[] newAttrIds = new String[oldIndexIds.GetLength(0) + 1];
                oldIndexIds.CopyTo(newAttrIds, 0);
                newAttrIds.SetValue(attrId, oldIndexIds.GetLength(0));

                // If attrId already belongs to the index, the array holds it twice. On the
                // non-hash path the element counts then fall short of the array length, so no
                // index matches.
                MetaDataAttrIndex index = this.GetIndexFromAttrs(newAttrIds, createIndex);
                return (index);
            }
            catch (Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting index from attr and index", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Returns the index referenced by the folder's row in VPFOLDER, or null when no row is
        /// found. Only the first row is read.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromFolderId(string folderId)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }
                string sqlAttrIndex = null;
                sqlAttrIndex = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM VPATTRINDEX I " +
                    "WHERE I.ATCID IN (SELECT F.ATCID FROM VPFOLDER F WHERE F.FLDRID = '"+EscapeSqlValue(folderId)+"')";
                this.gIDbCommand.CommandText = sqlAttrIndex;
                MetaDataAttrIndex attrIndex = null;
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                if (this.gIDReader.Read())
                {
                    attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;
                return attrIndex;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting index from attrs", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Looks up by ATCCODE, the same column that GetIndexFromAttrs compares its computed code
        /// against. Returns null when no row matches. A null or blank code is rejected before any
        /// query.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromIndexCode(string indexCode)
        {
            try
            {
                if (indexCode == null || indexCode.Trim().Length == 0)
                {
                    throw new ArgumentNullException("indexCode");
                }

                if (!this.IsDbOpen())
                {
                    this.Open();
                }
                string sqlAttrIndex = null;
                sqlAttrIndex = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM VPATTRINDEX I " +
                    "WHERE I.ATCCODE = '" + EscapeSqlValue(indexCode) + "'";
                this.gIDbCommand.CommandText = sqlAttrIndex;
                MetaDataAttrIndex attrIndex = null;
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                if (this.gIDReader.Read())
                {
                    attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;
                return attrIndex;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting index from index code", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Looks up by ATCID and returns null when no row matches. There is no blank-id check here,
        /// unlike GetIndexFromIndexCode.
        /// </summary>
        public MetaDataAttrIndex GetIndexFromIndexId(string indexId)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }
                string sqlAttrIndex = null;
                sqlAttrIndex = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM VPATTRINDEX I " +
                    "WHERE I.ATCID = '"+EscapeSqlValue(indexId)+"'";
                this.gIDbCommand.CommandText = sqlAttrIndex;
                MetaDataAttrIndex attrIndex = null;
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                if (this.gIDReader.Read())
                {
                    attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;
                return attrIndex;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting index from attrs", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Finds a link row of the item whose index has at least one element with an attribute type
        /// of Year, Month or Day. Returns null when there is none.
        /// </summary>
        public MetaDataAttrIndex GetDateIndexForItem(MetaDataItem item)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }
                // Enum.GetName yields the member names, so sqlValues becomes 'Year','Month','Day'
                // and is compared with ATTYPE as text.
                string year = Enum.GetName(typeof(MetaDataAttr.AttrTypes), MetaDataAttr.AttrTypes.Year);
                string month = Enum.GetName(typeof(MetaDataAttr.AttrTypes), MetaDataAttr.AttrTypes.Month);
                string day = Enum.GetName(typeof(MetaDataAttr.AttrTypes), MetaDataAttr.AttrTypes.Day);
                string sqlValues = "'" + year + "','" + month + "','" + day + "'";

                string sqlAttrIndex = null;
                // The outer query reads from VPATTRINDEXOBJECT and is tied to the item twice:
                // through O.OBJID in the subquery and I.OBJID outside it. Only that item's links
                // are returned. With no ORDER BY, which row is first when several qualify is left
                // to the database.
                sqlAttrIndex = "SELECT I.ATCID, I.ATCCODE, I.ATCAGGCODE, I.ATCATTRCOUNT FROM VPATTRINDEXOBJECT I "+
                    "WHERE I.ATCID IN "+
                    "(SELECT E.ATCID FROM VPATTRINDEXELEMENT E, VPATTR A, VPATTRINDEXOBJECT O " +
                    "WHERE E.ATID = A.ATID AND A.ATTYPE IN ("+sqlValues+") " +
                    "AND E.ATCID = O.ATCID AND O.OBJID = '"+EscapeSqlValue(item.ItemId)+"') " +
                    "AND I.OBJID = '"+EscapeSqlValue(item.ItemId)+"'";
                this.gIDbCommand.CommandText = sqlAttrIndex;
                MetaDataAttrIndex attrIndex = null;
                this.gIDReader = this.gIDbCommand.ExecuteReader();
                if (this.gIDReader.Read())
                {
                    attrIndex = new MetaDataAttrIndex(this.gIDReader.GetString(0),this.gIDReader.GetString(1),this.gIDReader.GetInt32(2),this.gIDReader.GetInt32(3));
                }
                this.gIDReader.Close();
                this.gIDReader.Dispose();
                this.gIDReader = null;
                return attrIndex;
            }
            catch (Exception ex)
            {
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting date index for item", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Gets the attribute set from GetAttrsForSpecialIndexes and passes createIndex true, so a
        /// missing special index is created rather than returned as null.
        /// </summary>
        public MetaDataAttrIndex GetSpecialIndex(MetaDataSpecialIndexes specialIndexType)
        {
            try
            {
                MetaDataAttr[] attrs = this.GetAttrsForSpecialIndexes(specialIndexType);
                return (this.GetIndexFromAttrs(attrs, true));
            }
            catch (Exception ex)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting special index", ex);
                throw(ex);
            }
        }

        /// <summary>
        /// Returns the ids of every index containing all attributes of indexId. That includes
        /// indexId itself, since it holds its own attributes. Returns null when the index has no
        /// attributes or nothing matches.
        /// </summary>
        public string[] GetCommonIndexIds(string indexId)
        {
            try
            {
                if (!this.IsDbOpen())
                {
                    this.Open();
                }
                string[] attrIds = this.GetAttrIdsByIndexId(indexId);
                string whereClause = null;
                // Adds one IN condition per attribute, joined by AND. For attributes A and B this
                // gives WHERE I.ATCID IN (... ATID = 'A') AND I.ATCID IN (... ATID = 'B').
                for (int i = 0; i < attrIds.GetLength(0); i++)
                {
                    string id = attrIds[i];
                    if (i == 0)
                    {
                        whereClause = "WHERE ";
                    }
                    else
                    {
                        whereClause += "AND ";
                    }
                    whereClause += "I.ATCID IN (SELECT ATCID FROM VPATTRINDEXELEMENT WHERE ATID = '"+EscapeSqlValue(id)+"') ";
                }
                // whereClause stays null only when attrIds is empty. In that case no query is run.
                if (whereClause == null)
                {
                    return (null);
                }
                else
                {
                    string sql = "SELECT I.ATCID FROM VPATTRINDEX I " + whereClause;
                    this.gIDbCommand.CommandText = sql;
                    this.gIDReader = this.gIDbCommand.ExecuteReader();
                    ArrayList indexIds = new ArrayList();
                    while (this.gIDReader.Read())
                    {
                        string val = this.gIDReader.GetString(0);
                        indexIds.Add(val);
                    }
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                    // No rows returns null rather than an empty array, matching the
                    // empty-attribute case above.
                    if (indexIds.Count == 0)
                    {
                        return (null);
                    }
                    else
                    {
                        string[] indexIdsArray = (string[])indexIds.ToArray(typeof(string));
                        return (indexIdsArray);
                    }
                }
            }
            catch (Exception ex)
            {
                // The same release as elsewhere. The reader is open only if the failure came while
                // reading rows.
                if (this.gIDReader != null && !this.gIDReader.IsClosed)
                {
                    this.gIDReader.Close();
                    this.gIDReader.Dispose();
                    this.gIDReader = null;
                }
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error getting common indexids for index", ex);
                throw(ex);
            }
        }
    }
}
