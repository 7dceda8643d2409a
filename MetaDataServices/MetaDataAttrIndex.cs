/*
 * Keeps a set of attribute ids for one index as the keys of a SortedList with null values, so each
 * id appears once and the ids are read back in sorted order. The public constructors fill that set
 * from attrs or from raw ids. The internal constructor records only an index code, aggregate code
 * and count, and starts with an empty set that UpdateIndexWithNewAttr can grow.
 * AttrIndexCodeString and both static GetAttrIndexCodeString methods turn sorted ids into a
 * comma-separated list of single-quoted literals for queries. The Hashtable overload first adds
 * the ids of synonym attrs obtained through the MetaDataManager's RuleServer.
 */
using System;
using System.Collections;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
    
	/// <summary>
	/// Comparison and keying use the index id alone; the id set, count and codes take no part.
	/// </summary>
	public class MetaDataAttrIndex :   MetaDataObject
	{
		#region Class Properties
        string indexId = null;
        public string AttrIndexId
        {
            get { return indexId; }
            set { indexId = value; }
        }
        string indexCode = null;
        /// <summary>
        /// A counter kept apart from idArray. The Hashtable constructor sets it to the table's
        /// entry count, the string-array constructor leaves it at 0, and UpdateIndexWithNewAttr
        /// adds one for each new id.
        /// </summary>
        int attrCount = 0;
        public int AttrIndexAttrCount
        {
            get { return attrCount; }
            set { attrCount = value; }
        }
        internal string AttrIndexCode
        {
            get { return indexCode; }
            set { indexCode = value; }
        }
        /// <summary>
        /// Rebuilt from the current id set on every read, doubling any single quote inside an id so
        /// each stays one literal. Ids "B7" and "O'N" give "'B7','O''N'", and an empty set gives
        /// "".
        /// </summary>
        public string AttrIndexCodeString
        {
            get 
            {
                string codeStr = "";
                foreach( string idx in this.idArray.GetKeyList())
                {
                    if( codeStr.Equals(""))
                    {
                        codeStr = codeStr + "'" + idx.Replace("'", "''") + "'";
                    }
                    else
                    {
                        codeStr = codeStr + ",'" + idx.Replace("'", "''") + "'";
                    }
                }
                return (codeStr);
            }
        }
        int indexAggCode = 0;
        internal int AttrIndexAggCode 
        {
            get { return indexAggCode; }
            set { indexAggCode = value; }
        }
        /// <summary>
        /// Copies the keys into a new array in sorted order, so changing the returned array leaves
        /// the index unchanged.
        /// </summary>
        internal string[] AttrIds
        {
            get
            {
                string[] ids = new string[ this.idArray.GetKeyList().Count];
                this.idArray.GetKeyList().CopyTo(ids,0);
                return(ids);
            }
        }
        /// <summary>
        /// Only the keys carry meaning; every value added is null.
        /// </summary>
        SortedList idArray = null;
		#endregion

        /// <summary>
        /// Unlike the public constructors, this one leaves the id set empty, so AttrIds and
        /// AttrIndexCodeString return nothing until ids are added. The supplied code and count are
        /// stored unchecked.
        /// </summary>
        internal MetaDataAttrIndex(string attrIndexId, string attrIndexCode, int attrIndexAggCode, int indexElementCount)
        {
            try
            {
                if( attrIndexId == null)
                {
                    throw new NullReferenceException("Null collection id passed into meta data attr collection");
                }
                this.indexId = attrIndexId;
                this.indexCode = attrIndexCode;
                this.indexAggCode = attrIndexAggCode;
                this.attrCount = indexElementCount;
                this.idArray = new SortedList();
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error processing meta data attr collection constructor", ex);
                throw ex;
            }
        }
        
        public MetaDataAttrIndex(string attrIndexId, Hashtable metaDataAttrs)
        {
            try
            {
                // Check input validity
                if( attrIndexId == null)
                {
                    throw new ArgumentNullException("attrIndexId","Null collection id passed into meta data attr collection");
                }
                if( metaDataAttrs == null || metaDataAttrs.Count == 0)
                {
                    throw new ArgumentNullException("metaDataAttrs", "Null or empty attribute collection passed into meta data attr collection");
                }
                // Now process normally
                this.indexId = attrIndexId;
                // Counts every table entry, including entries skipped below for a null value or a
                // repeated id.
                this.attrCount = metaDataAttrs.Count;;
                this.idArray = new SortedList();

                IDictionaryEnumerator iEnum = metaDataAttrs.GetEnumerator();
                while( iEnum.MoveNext() )
                {
                    // Sometimes for uknown reasons because of timing, some collection values are null
                    if( iEnum.Value == null)
                    {
                        // Reported with no exception object and then skipped, so construction
                        // still completes with the remaining attrs.
                        ExceptionHandler.HandleMethodException("Error processing meta data attr collection constructor.  iEnum.Value was null. iEnum.Key = " + iEnum.Key.ToString(), null);
                    }
                    else
                    {
                        MetaDataAttr attr = (MetaDataAttr)iEnum.Value;
                        // Several attrs may share an id, and SortedList.Add would throw on a
                        // duplicate key, so only the first occurrence is added.
                        if( !this.idArray.Contains(attr.AttrId))
                        {
                            this.idArray.Add(attr.AttrId, null);
                        }
                    }
                }
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error processing meta data attr collection constructor", ex);
                throw ex;
            }
        }


        /// <summary>
        /// A null attr throws NullReferenceException here, before the string overload's handler
        /// runs.
        /// </summary>
        public bool ContainsAttr(MetaDataAttr attr)
        {
            return (this.ContainsAttr(attr.AttrId));
        }


        /// <summary>
        /// A null id makes SortedList.Contains throw ArgumentNullException, which is logged and
        /// rethrown rather than returning false.
        /// </summary>
        public bool ContainsAttr(string attrId)
        {
            try
            {
                if( this.idArray.Contains(attrId))
                {
                    return(true);
                }
                else
                {
                    return(false);
                }
            }
            catch(Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error checking if index contains attr", ex);
                throw ex;
            }
        }


		/// <summary>
		/// Repeated ids are kept once. The count stays 0 because this constructor never sets it.
		/// </summary>
		public MetaDataAttrIndex(string attrIndexId, string[] attrIds)
		{
            try
            {
                // Check input validity
                if( attrIndexId == null)
                {
                    throw new ArgumentNullException("attrIndexId","Null collection id passed into meta data attr collection");
                }
                if( attrIds == null || attrIds.GetLength(0) == 0)
                {
                    throw new ArgumentNullException("attrIds", "Null or empty attribute id array passed into meta data attr collection");
                }
                // Now process normally
                this.indexId = attrIndexId;
                this.idArray = new SortedList();

                foreach( string id in attrIds)
                {
                    if( !this.idArray.Contains(id) )
                    {
                        this.idArray.Add(id, null);
                    }
                }
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error processing meta data attr collection constructor", ex);
                throw ex;
            }
		}

		
        /// <summary>
        /// The same runtime type compares by index id using string.CompareTo, and any other type
        /// compares by full type name with the argument's type on the left. A null argument throws
        /// when its type is read.
        /// </summary>
        public int CompareTo(Object value)
        {
            try
            {
                if( value.GetType().ToString().Equals(this.GetType().ToString()) )
                {
                    MetaDataAttrIndex val = (MetaDataAttrIndex)value;
                    return(this.indexId.CompareTo(val.AttrIndexId));
                }
                else
                {
                    return(value.GetType().ToString().CompareTo(this.GetType().ToString()));
                }
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error processing attr index compare", ex);
                throw ex;
            }
        }


        public string GetKey()
        {
            try
            {
                return (indexId);
            }
            catch(Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error getting key for meta data attr index", ex);
                throw ex;
            }
        }


        /// <summary>
        /// Copies only the index code; id, count, aggregate code and id set stay as they were.
        /// Returns 1 for the same runtime type and -1 otherwise.
        /// </summary>
        public int UpdateObject(MetaDataObject newObject)
        {
            try
            {
                if( newObject.GetType().ToString().Equals(this.GetType().ToString()) )
                {
                    MetaDataAttrIndex nObj = (MetaDataAttrIndex)newObject;
                    this.indexCode = nObj.indexCode;
                    return(1);
                }
                else
                {
                    return(-1);
                }
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error update object", ex);
                throw ex;
            }
        }


        /// <summary>
        /// Returns the quoted, sorted list of the attrs' ids plus the ids reached through their
        /// synonyms. The synonym check below treats attrList's keys as upper-cased attr names. A
        /// null value in attrList makes the first pass throw, and the error is logged and rethrown.
        /// </summary>
        public static string GetAttrIndexCodeString(Hashtable attrList, MetaDataManager dataMgr)
        {
            try
            {
                SortedList tmpIds = new SortedList();
                // First get the master list of attrs using attrIds for hash key
                IDictionaryEnumerator iEnum =attrList.GetEnumerator();
                while( iEnum.MoveNext() )
                {
                    MetaDataAttr attr = (MetaDataAttr)iEnum.Value;
                    if( tmpIds.Contains(attr.AttrId) == false)
                    {
                        tmpIds.Add(attr.AttrId, null);
                    }
                }

                // Now check each attr to see if it has any merged attrs
                foreach(DictionaryEntry de in attrList)
                {
                    // The table key itself is passed to the rule server, so every key must be a
                    // string or the cast throws.
                    MetaDataAttr[] mergeAttrs = dataMgr.RuleServer.GetSynonymsForAttr((string)de.Key);
                    if(mergeAttrs != null)
                    {
                        foreach( MetaDataAttr mergeAttr in mergeAttrs)
                        {
                            // We need to determine if this newMergeAttr
                            //  should by merged to another attr.
                            MetaDataAttr newMergeAttr = dataMgr.RuleServer.GetAttrByMergeAttr(mergeAttr.AttrName);
                            if( newMergeAttr == null)
                            {
                                newMergeAttr = mergeAttr;
                            }
                            // CreateAttr runs for every synonym, even one that is then not added.
                            // The id entered in the list comes from the returned attr, not from
                            // the synonym.
                            newMergeAttr =  dataMgr.CreateAttr(newMergeAttr.AttrName,newMergeAttr.AttrType,newMergeAttr.AttrRelevance);
                            
                            // A synonym whose upper-cased name is already a key of attrList is
                            // skipped, because that attr's id came in during the first pass. With
                            // keys "A" and "B", a synonym of "B" named "a" adds nothing.
                            if( !attrList.Contains(mergeAttr.AttrName.ToUpper()) && !tmpIds.Contains(newMergeAttr.AttrId))
                            {
                                tmpIds.Add(newMergeAttr.AttrId, null);
                            }
                        }
                    }
                }

                // Finally, compile the id string for queries
                string indexCode = "";
                // Same quoting and order as AttrIndexCodeString; with no ids and no synonyms the
                // result is "".
                foreach( string idx in tmpIds.GetKeyList())
                {
                    if( indexCode.Equals(""))
                    {
                        indexCode = indexCode + "'" + idx.Replace("'", "''") + "'";
                    }
                    else
                    {
                        indexCode = indexCode + ",'" + idx.Replace("'", "''") + "'";
                    }
                }
                return (indexCode);
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error getting attr index code string", ex);
                throw ex;
            }
        }
        
        /// <summary>
        /// Drops repeated ids and sorts the rest before quoting, so { "B7", "A3", "B7" } gives
        /// "'A3','B7'". A null array throws at the loop and is logged and rethrown.
        /// </summary>
        internal static string GetAttrIndexCodeString(string[] attrIds)
        {
            try
            {
                SortedList tmpIds = new SortedList();

                foreach( string attrId in attrIds)
                {
                    if( tmpIds.Contains(attrId) == false)
                    {
                        tmpIds.Add(attrId, null);
                    }
                }

                // Finally, compile the id string for queries
                string indexCode = "";
               
                foreach( string idx in tmpIds.GetKeyList())
                {
                    if( indexCode.Equals(""))
                    {
                        indexCode = indexCode + "'" + idx.Replace("'", "''") + "'";
                    }
                    else
                    {
                        indexCode = indexCode + ",'" + idx.Replace("'", "''") + "'";
                    }
                }
                return (indexCode);
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error getting attr index code string", ex);
                throw ex;
            }
        }

        
        /// <summary>
        /// Changes the index passed in and returns that same instance. The count rises only when
        /// the id is new, so an attr whose id is already present leaves both count and set
        /// unchanged. A null index or attr throws and is rethrown.
        /// </summary>
        public static MetaDataAttrIndex UpdateIndexWithNewAttr(MetaDataAttrIndex index, MetaDataAttr newAttr)
        {
            try
            {
                if( index.idArray.Contains(newAttr.AttrId) == false )
                {
                    index.attrCount ++;
                    index.idArray.Add(newAttr.AttrId, null);
                }

                return (index);
            }
            catch(Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error getting new index from old and attr", ex);
                throw ex;
            }
        }
    }
}
