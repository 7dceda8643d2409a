/*
 * Describes one metadata attribute as an id, a length-capped name, a type from AttrTypes and an
 * index relevance, and maps each AttrTypes member to a display category read from its Category
 * attribute. The constructors validate and store these values and truncate names the same way the
 * AttrName setter does. String type names are accepted only when they exactly match a member name.
 * CompareTo orders attributes by case-insensitive name and then by numeric type, GetKey exposes
 * the stored name, and UpdateObject copies name and type from another instance of the same runtime
 * type. Each method logs failures through ExceptionHandler before rethrowing.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	[Serializable]
	public class MetaDataAttr :  MetaDataObject
    {
        /// <summary>
        /// Several members share one category string: Month and MONTH both show as "Months", and
        /// News, Misc, NEWS and NEWS_UPDATE all show as "News Sites". A display name therefore
        /// cannot be turned back into a single member.
        /// </summary>
        public enum AttrTypes : int
		{
            /// <summary>
            /// None through Person use single bits, from None = 1 and Directory = 2 up to Person =
            /// 4096, so they can be combined or tested bitwise. The block that follows starts above
            /// them at 8192.
            /// </summary>
            [Category("None")]	    None                = 1,
            [Category("Scanned Content")] Directory     = (1<<1),    // File System
			[Category("Years")]			Year			= (1<<2),
			[Category("Months")]		Month			= (1<<3),
			[Category("Days")]			Day				= (1<<4),
			[Category("Types")]		    Application     = (1<<5),
			[Category("Email Addresses")] EmailAddress     = (1<<6),
			[Category("News Sites")]	   News          = (1<<7),
            [Category("Web Sites")]     Website         = (1<<8), 
            [Category("Companies")]		Company      = (1<<9),
			[Category("Groupings")]		Grouping      = (1<<10),
			[Category("Projects")]		Project      = (1<<11),
			[Category("Contacts")]     Person        = (1<<12),
			// The names the other parts use, in sequence, not bits: an alias could take over a stored name.
			[Category("Addresses")] Address = 8192,
			[Category("Types")] APPLICATION = 8193,
			[Category("Attributes")] ATTR = 8194,
			[Category("Days")] CalendarDay = 8195,
			[Category("Months")] CalendarMonth = 8196,
			[Category("Years")] CalendarYear = 8197,
			[Category("Categories")] Category = 8198,
			[Category("Channels")] CHANNEL = 8199,
			[Category("Companies")] COMPANY = 8200,
			[Category("Company Attributes")] CompanyAttribute = 8201,
			[Category("Contact Descriptions")] ContactDescription = 8202,
			[Category("Contact Lists")] ContactList = 8203,
			[Category("Contacts Folders")] ContactsFolder = 8204,
			[Category("Countries")] COUNTRY = 8205,
			[Category("Dates")] Date = 8206,
			[Category("Days")] DAY = 8207,
			[Category("Email")] EMAIL = 8208,
			[Category("Email Addresses")] EMAILADDRESS = 8209,
			[Category("Extensions")] ExtensionAttr = 8210,
			[Category("Folders")] Folder = 8211,
			[Category("Groups")] Group = 8212,
			[Category("Groupings")] GROUPING = 8213,
			[Category("Identifiers")] IDENTIFIER = 8214,
			[Category("Keywords")] Keyword = 8215,
			[Category("News Sites")] Misc = 8216,
			[Category("Months")] MONTH = 8217,
			[Category("News Sites")] NEWS = 8218,
			[Category("News Sites")] NEWS_UPDATE = 8219,
			[Category("None")] NONE = 8220,
			[Category("Organizations")] Organization = 8221,
			[Category("Outlook Folders")] OutlookFolder = 8222,
			[Category("Contacts")] PERSON = 8223,
			[Category("Phones")] PHONE = 8224,
			[Category("Postal Codes")] POSTALCODE = 8225,
			[Category("Projects")] PROJECT = 8226,
			[Category("Service IDs")] SERVICEID = 8227,
			[Category("Source Sites")] SourceSite = 8228,
			[Category("Subjects")] Subject = 8229,
			[Category("Sub Names")] SubName = 8230,
			[Category("Tags")] UserTagAttr = 8231,
			[Category("Value Types")] ValueType = 8232,
			[Category("Email")] VEmail = 8233,
			[Category("Web Sites")] WEBSITE = 8234,
			[Category("Weeks")] Week = 8235,
			[Category("Years")] YEAR = 8236
										
        }
        /// <summary>
        /// Gets the member name for the value, looks up that member by reflection and returns the
        /// text of its first CategoryAttribute, so AttrTypes.Year gives the name "Year" and then
        /// "Years". A value with no named member yields a null name, which makes GetMember throw;
        /// that failure is logged and rethrown.
        /// </summary>
        public static string GetAttrTypeDisplayName(AttrTypes attrType)
        {
            try
            {
                string enumName = Enum.GetName(typeof(AttrTypes), attrType);
                // The default-valued instance only supplies the enum's Type; its value plays no
                // part in the lookup.
                AttrTypes at = new AttrTypes();
                MemberInfo[] memberInfo = at.GetType().GetMember(enumName);
                object[] attributes = memberInfo[0].GetCustomAttributes(typeof(CategoryAttribute), true);
                CategoryAttribute ca = (CategoryAttribute)attributes[0];
                return (ca.Category);
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error getting attr type name", ex);
                throw ex;
            }
        }
		#region Class Properties
        /// <summary>
        /// Stays NotSet unless the four-argument constructor or the setter assigns it; the
        /// constructor taking an AttrTypes leaves it NotSet.
        /// </summary>
        AttrIndexRelevance rel = AttrIndexRelevance.NotSet;
        public AttrIndexRelevance AttrRelevance
        {
            get { return rel;}
            set { rel = value; }
        }
        string atId = null;
        public string AttrId
        {
            get { return atId; }
            set { atId = value; }
        }
		
		string atName = null;
		public string AttrName
		{
			get{ return atName;}
            // Null is stored as is. A longer name keeps only its first MetaDatabase.VPATTR_ATNAME
            // characters, matching the truncation in the constructors.
            set
            {
                if( (value != null) && (value.Length > MetaDatabase.VPATTR_ATNAME))
                {
                    atName = value.Substring(0, MetaDatabase.VPATTR_ATNAME);
                }
                else
                {
                    atName = value;
                }
            }
		}
		
		AttrTypes atType = AttrTypes.None;
        public AttrTypes AttrType
		{
			get{return atType;}
			set{atType = value;}
		}
        public string AttrTypeString
        {
            // "G" gives the member name, such as "Year" for AttrTypes.Year, or the number as text
            // for a value with no named member.
            get {return atType.ToString("G");}
            set
            {
                // Enum.IsDefined matches member names case-sensitively, so "Year" and "YEAR" are
                // accepted as two distinct members. "year" or a numeric string such as "4" throws,
                // even though the Parse below would ignore case.
                if( Enum.IsDefined(atType.GetType(),value))
                {
                    atType = (AttrTypes) Enum.Parse( atType.GetType(), value, true);
                }
                else
                {
                    throw new ArgumentOutOfRangeException(value, "String value is not a defined attr type value");
                }
            }
        }
		#endregion
        /// <summary>
        /// Delegates with relevance NotSet, so the same validation applies.
        /// </summary>
        public MetaDataAttr(string attrId, string attrName, string attrType) : this(attrId, attrName, attrType, AttrIndexRelevance.NotSet)
        {
        }

        /// <summary>
        /// Id, name and type string must each be non-null and not just whitespace, otherwise
        /// ArgumentNullException is thrown. Every failure, including the
        /// ArgumentOutOfRangeException for an unknown type, goes through ExceptionHandler and is
        /// rethrown.
        /// </summary>
        public MetaDataAttr(string attrId, string attrName, string attrType, AttrIndexRelevance relevance)
        {
            try
            {
                // argument checking
                if( (attrId == null) || (attrId.Trim().Length == 0) )
                {
                    throw new ArgumentNullException("attrId");
                }
                if( (attrName == null) || (attrName.Trim().Length == 0) )
                {
                    throw new ArgumentNullException("attrName");
                }
                if( (attrType == null) || (attrType.Trim().Length == 0) )
                {
                    throw new ArgumentNullException("attrType");
                }
                this.atId = attrId;

                if (attrName.Length > MetaDatabase.VPATTR_ATNAME)
                {
                    this.atName = attrName.Substring(0, MetaDatabase.VPATTR_ATNAME);
                }
                else
                {
                    this.atName = attrName;
                }
                rel = relevance;
                // Same exact-name rule as the AttrTypeString setter: the string must be a member
                // name in matching case.
                if( Enum.IsDefined(atType.GetType(),attrType))
                {
                    this.atType = (AttrTypes) Enum.Parse( atType.GetType(), attrType, true);
                }
                else
                {
                    throw new ArgumentOutOfRangeException(attrType, "String value for attr type is not a defined AttrTypes value");
                }
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error create meta data attr", ex);
                throw ex;
            }
        }
		/// <summary>
		/// Validates id and name like the string-type constructor but stores the AttrTypes value
		/// unchecked, and leaves relevance NotSet.
		/// </summary>
		public MetaDataAttr( string attrId, string attrName, AttrTypes attrType)
        {
            try
            {
                // argument checking
                if( (attrId == null) || (attrId.Trim().Length == 0) )
                {
                    throw new ArgumentNullException("attrId");
                }
                if( (attrName == null) || (attrName.Trim().Length == 0) )
                {
                    throw new ArgumentNullException("attrName");
                }
                this.atId = attrId;

                if (attrName.Length > MetaDatabase.VPATTR_ATNAME)
                {
                    this.atName = attrName.Substring(0, MetaDatabase.VPATTR_ATNAME);
                }
                else
                {
                    this.atName = attrName;
                }
                this.atType = attrType;
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error create meta data attr", ex);
                throw ex;
            }
        }
        

        /// <summary>
        /// Instances of the same runtime type compare by upper-cased name first and numeric type
        /// second. For "apple"/Year (4) against "APPLE"/Month (8) the names are equal, so 4 is
        /// compared with 8 and the result is negative. Other types compare by full type name, with
        /// the argument's type name on the left.
        /// </summary>
        public int CompareTo(Object value)
        {
            int retVal = 0; 
            try
            {
                if( value.GetType().ToString().Equals(this.GetType().ToString()) )
                {
                    MetaDataAttr val = (MetaDataAttr)value;
                    int n = this.atName.ToUpper().CompareTo(val.AttrName.ToUpper());
                    if( n == 0)
                    {
                        retVal = ((int) this.AttrType).CompareTo((int)val.AttrType);                  
                    }
                    else
                    {
                        retVal = n;
                    }
                }
                else
                {
                    retVal = value.GetType().ToString().CompareTo(this.GetType().ToString());
                }
            }
            catch(Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error comparing two data attrs", ex);
                throw ex;
            }
            return(retVal);
        }


        /// <summary>
        /// The key is the stored, possibly truncated, name alone with its case kept, so two attrs
        /// with equal names but different types share a key.
        /// </summary>
        public string GetKey()
        {
            
            try
            {
                return atName;
            }
            catch(Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error getting key for " + this.GetType().ToString(), ex);
                throw ex;
            }
        }


        /// <summary>
        /// Returns 1 after copying name and type from an object of exactly the same runtime type,
        /// or -1 with no change otherwise. Id and relevance are never copied, and the name passes
        /// through the truncating setter.
        /// </summary>
        public int UpdateObject(MetaDataObject newObject)
        {
            try
            {
                if( newObject.GetType().ToString().Equals(this.GetType().ToString()) )
                {
                    MetaDataAttr nObj = (MetaDataAttr)newObject;
                    this.AttrName = nObj.AttrName;
                    this.AttrType = nObj.AttrType;
                    return(1);
                }
                else
                {
                    return(-1);
                }
            }
            catch( Exception ex)
            {
                ExceptionHandler.HandleMethodException("Error updating item", ex);
                throw ex;
            }
        }
	}
}
