/*
 * Wraps one Outlook item (mail, contact, appointment, journal, note, task, attachment or
 * recipient) and copies its properties into DataRow columns. Properties are read through
 * Redemption safe wrappers where the wrapper has them, and otherwise through the object model or
 * reflection. The constructor resolves the concrete type into baseType and one typed field, then
 * loads a process-wide cache of wrapper property names for that type. GetSafeItemFromType rebuilds
 * the wrapper and sets safeItemName, the key FillDataRow passes to GetColumnValue, so it must run
 * before safe lookups. Child attachments and recipients are filled by wrapping each in a temporary
 * OutlookItem.
 */
using System;
using System.Data;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Collections;
using OutlookLibraries;
using MetaDataExceptionManagement;
using static OutlookLibraries.OutlookSchema;
using Redemption;
using Microsoft.Office.Interop.Outlook;
using Attachment = Microsoft.Office.Interop.Outlook.Attachment;
using Attachments = Microsoft.Office.Interop.Outlook.Attachments;
using AddressEntry = Redemption.AddressEntry;
using MAPIFolder = Microsoft.Office.Interop.Outlook.MAPIFolder;
using Recipient = Microsoft.Office.Interop.Outlook.Recipient;

namespace OutlookLibraries
{
	/// <summary>
	/// Contains methods and properties related to an Outlook 2000/XP item
	/// </summary>
	public class OutlookItem  
	{
		/// <summary>
		/// Process-wide cache from the resolved type name (baseType.ToString()) to the Hashtable of
		/// wrapper property names built by GetSafeItemList. The first constructor call creates it.
		/// Entries are only ever added, so every later instance of a type reuses the list computed
		/// for the first instance of that type.
		/// </summary>
		private static Hashtable safeLists = null;

		/* Outlook Types */
		private object baseObject;
		/// <summary>
		/// Resolved type of the wrapped object. It is the cache key for safeLists and the argument
		/// UsesAttachments and UsesRecipients test. GetSafeItemFromType and GetDefaultTableName
		/// compare it with the OutlookAttachment and OutlookRecipient names when the item has no
		/// Outlook class.
		/// </summary>
		private Type baseType;
		/// <summary>
		/// Dispatch key handed to GetColumnValue for columns the safe wrapper lacks. It is filled
		/// from defaultType on the constructor's fallback path or through the OutlookItemBaseType
		/// setter. While it is null, GetColumnValue reports not found and FillDataRow reads the
		/// column by reflection from baseObject.
		/// </summary>
		private string itemName = null;
		/// <summary>
		/// Name of the wrapper kind last built by GetSafeItemFromType, such as
		/// "Redemption.SafeMailItemClass". FillDataRow uses it as the GetColumnValue key for safe
		/// columns, so it stays null until that method has run once.
		/// </summary>
		private string safeItemName = null;
		private string attachmentName = null;
		private string recipientName = null;
		private string storeId = null;
		/// <summary>
		/// This instance's reference to the shared name table for its type; FillDataRow checks each
		/// column name against it to choose the safe path. An empty table, which GetSafeItemList
		/// returns when no wrapper can be built, sends every column to the object-model path
		/// instead.
		/// </summary>
		private Hashtable safeColumnList = null;
		/// <summary>
		/// Incremented each time the sender-address block in FillDataRow finishes without throwing,
		/// whether or not an address was written.
		/// </summary>
		private int count = 0;
		/// <summary>
		/// Typed references to the same object as baseObject. The constructor sets at most one of
		/// them, and GetColumnValue reads the one whose class name matches its key. The meeting
		/// field is set only by the "is" probes at the end of the constructor's fallback path.
		/// </summary>
		private ContactItemClass contactItem = null;
		private MailItemClass mailItem = null;
		private AppointmentItemClass apptItem = null;
		private Attachment attachItem = null;
		private JournalItemClass journalItem = null;
		private TaskItemClass taskItem = null;
		private Recipient recipientItem = null;
		private NoteItemClass noteItem = null;
		private MeetingItemClass meetItem = null;

		/* Redemption Types */
		private SafeAppointmentItemClass safeApptItem = null;
		/// <summary>
		/// Redemption wrappers kept between calls and read directly by GetColumnValue. Before
		/// creating a replacement bound to baseObject, GetSafeItemFromType releases the existing
		/// wrapper of that kind. A wrapper returned by an earlier call is therefore released once
		/// the method runs again for the same kind.
		/// </summary>
		private SafeContactItemClass safeContactItem = null;
		private SafeJournalItemClass safeJournalItem = null;
		private SafeMailItemClass safeMailItem = null;
		private SafeRecipientClass safeRecipient = null;
		private SafeTaskItemClass safeTaskItem = null;

		/* Constants */
		readonly int PR_SENDER_ADDRTYPE = 0x0C1E001E;
		/// <summary>
		/// MAPI property tags read through the Redemption Fields indexer. The first gives the
		/// sender's address type, whose value "SMTP" or "EX" picks how the sender address is read.
		/// The second gives the address entry's e-mail address, used for the "EX" case.
		/// </summary>
		readonly int PR_EMAIL = 0x39FE001E;

	    /// <summary>
	    /// Get or set the attachment table name
	    /// </summary>
		public string AttachmentTableName
		{
			// Held for callers only; the attachment methods in this class take their DataTable as
			// an argument instead of using this name.
			get{ return attachmentName;}
			set{attachmentName = value;}
		}
	    
	    /// <summary>
	    /// Get or set the outlook item base type
	    /// </summary>
		public string OutlookItemBaseType
		{
			// Setting this changes the key GetColumnValue receives for columns outside the safe
			// list. For example, "Microsoft.Office.Interop.Outlook.MailItemClass" turns on direct
			// mailItem reads. A name whose typed field was not filled makes those reads throw, and
			// FillDataRow logs and rethrows the error.
			get{ return itemName;}
			set{itemName = value;}
		}
	    
	    /// <summary>
	    /// Get or set the recipient table name
	    /// </summary>
		public string RecipientTableName
		{
			// Recipient table name held for callers, like AttachmentTableName; the recipient
			// methods take their DataTable as an argument.
			get{ return recipientName;}
			set{recipientName = value;}
		}
	    
	    /// <summary>
	    /// Get the store ID
	    /// </summary>
		public string StoreId
		{
			// Set once from the constructor argument. Child items built for attachment and
			// recipient rows get null here.
			get{ return storeId;}
		}
	    
	    /// <summary>
	    /// Get the internal base object
	    /// </summary>
		public object BaseObject
		{
			// Null after Dispose or finalization has released the COM object.
			get{return baseObject;}
		}

		/*************************************************************/
		/***************** CONSTRUCTORS ******************************/
		/*************************************************************/
		/// <summary>
		/// OutlookItem constructor
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="defaultType"></param>
		/// <param name="storeID"></param>
		public OutlookItem( object outlookItem, Type defaultType, string storeID )
		{
			// Resolution runs in up to three stages: match the object's runtime type name, then
			// match defaultType's name and cast to it, then probe with "is" checks. A cast in the
			// second stage throws InvalidCastException when defaultType names a class the object
			// is not. The catch below logs and rethrows it, so no instance is produced.
			try
			{
				if( outlookItem == null )
				{
					throw new ArgumentNullException( "Null outlook item passed to OutlookItem constructor" );
				}
				if( defaultType == null )
				{
					throw new ArgumentNullException( "Null item type passed to OutlookItem constructor" );
				}

				// Stored before the type switch because the fallback probes test baseObject and
				// GetSafeItemList, run at the end, wraps it.
				baseObject = outlookItem;

				// get the type
				switch( outlookItem.GetType().ToString() )
				{
					// Matching is by full type name string. An object whose runtime type is a
					// general COM wrapper rather than one of these class names falls through to
					// the default case and is resolved from defaultType.
					case "Microsoft.Office.Interop.Outlook.AppointmentItemClass" :	// Appointment
						baseType = outlookItem.GetType();
						apptItem = (AppointmentItemClass)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.Attachment" :			// Attachment
						baseType = outlookItem.GetType();
						attachItem = (Attachment)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.ContactItemClass" :		// Contact
						baseType = outlookItem.GetType();
						contactItem = (ContactItemClass)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.MailItemClass" :			// Email
						baseType = outlookItem.GetType();
						mailItem = (MailItemClass)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.NoteItemClass" :			// Note
						baseType = outlookItem.GetType();
						noteItem = (NoteItemClass)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.JournalItemClass" :		// Journal
						baseType = outlookItem.GetType();
						journalItem = (JournalItemClass)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.Recipient" :				// Recipient			
						baseType = outlookItem.GetType();
						recipientItem = (Recipient)outlookItem;
						break;
					case "Microsoft.Office.Interop.Outlook.TaskItemClass" :			// Task
						baseType = outlookItem.GetType();
						taskItem = (TaskItemClass)outlookItem;
						break;
					// Reached for objects whose runtime type name is not one of the known class
					// names; itemName is only set on this path, so for items resolved by the outer
					// switch it keeps whatever value it already had.
					default:														// Unknown item type
						baseObject = outlookItem;
						// From here the caller's type decides the resolution. For example, passing
						// typeof(MailItemClass) with an object whose runtime name differs makes
						// the inner switch cast the object to MailItemClass.
						baseType = defaultType;
						// itemName takes the same name, which later routes non-safe FillDataRow
						// columns into the matching interop branch of GetColumnValue.
						itemName = baseType.ToString();
						switch( itemName )
						{
							case "Microsoft.Office.Interop.Outlook.AppointmentItemClass" :	// Appointment
								apptItem = (AppointmentItemClass)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.Attachment" :			// Attachment
								attachItem = (Attachment)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.ContactItemClass" :		// Contact
								contactItem = (ContactItemClass)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.MailItemClass" :			// Email
								mailItem = (MailItemClass)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.NoteItemClass" :			// Note
								noteItem = (NoteItemClass)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.JournalItemClass" :		// Journal
								journalItem = (JournalItemClass)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.Recipient" :				// Recipient	
								recipientItem = (Recipient)outlookItem;
								break;
							case "Microsoft.Office.Interop.Outlook.TaskItemClass" :			// Task
								taskItem = (TaskItemClass)outlookItem;
								break;
							// Neither the runtime type nor defaultType named a known class, so the
							// object is probed with "is" checks in this order; mail is tested
							// first, and a meeting item is only reached when nothing earlier
							// matched. If nothing matches, baseType stays as defaultType.
							default:
								// Determine the typed element
								if( baseObject is MailItemClass )
								{
									// Each probe casts, reassigns baseObject to the same reference
									// through its typed field, and replaces defaultType with the
									// object's runtime type as baseType.
									mailItem = (MailItemClass)baseObject;
									baseObject = mailItem;
									baseType = mailItem.GetType();
								}
								else if( baseObject is ContactItemClass )
								{
									contactItem = (ContactItemClass)baseObject;
									baseObject = contactItem;
									baseType = contactItem.GetType();
								}
								else if( baseObject is AppointmentItemClass )
								{
									apptItem = (AppointmentItemClass)baseObject;
									baseObject = apptItem;
									baseType = apptItem.GetType();
								}
								else if( baseObject is Attachment )
								{
									attachItem = (Attachment)baseObject;
									baseObject = attachItem;
									baseType = attachItem.GetType();
								}
								else if( baseObject is NoteItemClass )
								{
									noteItem = (NoteItemClass)baseObject;
									baseObject = noteItem;
									baseType = noteItem.GetType();
								}
								else if( baseObject is JournalItemClass )
								{
									journalItem = (JournalItemClass)baseObject;
									baseObject = journalItem;
									baseType = journalItem.GetType();
								}
								else if( baseObject is Recipient )
								{
									recipientItem = (Recipient)baseObject;
									baseObject = recipientItem;
									baseType = recipientItem.GetType();
								}
								else if( baseObject is TaskItemClass )
								{
									taskItem = (TaskItemClass)baseObject;
									baseObject = taskItem;
									baseType = taskItem.GetType();
								}
								else if( baseObject is MeetingItemClass )
								{
									meetItem = (MeetingItemClass)baseObject;
									baseObject = meetItem;
									baseType = meetItem.GetType();
								}
								break;
						}
						break;
				}

				// Recorded as given, null included, and written into any StoreId column by
				// FillDataRow.
				storeId = storeID;

				// determine if the item is in the list of safe item lists and
				// if not then get the safe item column list
				if( safeLists == null )
				{
					safeLists = new Hashtable();
				}
				// The per-type column list is cached in a static table keyed by the resolved type
				// name, so GetSafeItemList runs once per type for the whole process; the cache is
				// shared across instances and has no locking.
				safeColumnList = (Hashtable)safeLists[baseType.ToString()];
				// On a cache miss, the name list is built from a freshly created wrapper. An empty
				// list is cached just like a full one, so a type for which no wrapper can be built
				// is not retried by later instances.
				if( safeColumnList == null )
				{
					// Building the list creates a safe wrapper through GetSafeItemFromType, so
					// baseObject and baseType must already be set before this point.
					safeColumnList = GetSafeItemList();
					safeLists.Add( baseType.ToString(), safeColumnList );
				}
				
			}
			catch( Exception e )
			{
				// Every failure in the constructor, the two null checks included, reaches the
				// caller only after this handler has seen it.
				ExceptionHandler.HandleMethodException( "Error processing outlook item constructor", e );
				// Rethrowing with "throw e" resets the stack trace to this frame; the handler
				// above is expected to have recorded the original details.
				throw e;
			}
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with AppointmentItem as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( AppointmentItem outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with Attachment as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( Attachment outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with ContactItem as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( ContactItem outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with JournalItem as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( JournalItem outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with MailItem as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( MailItem outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with NoteItem as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( NoteItem outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with Recipient as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( Recipient outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// Scaled-down OutlookItem Costructor with TaskItem as input
		/// </summary>
		/// <param name="outlookItem"></param>
		/// <param name="storeID"></param>
		public OutlookItem( TaskItem outlookItem, string storeID ) :
			this( outlookItem, outlookItem.GetType(), storeID )
		{
		}

		/// <summary>
		/// OutlookItem Destructor
		/// </summary>
		~OutlookItem()
		{
			// Runs on the finalizer thread and releases the COM object only if Dispose has not
			// already cleared the field. Dispose does not suppress finalization, so this still
			// runs afterwards and finds baseObject null. Exceptions are swallowed because one
			// escaping a finalizer ends the process.
			try
			{
				if( baseObject != null )
				{
					OutlookUtilityLibrary.ReleaseComObject( baseObject );
					baseObject = null;
				}
			}
			catch
			{
			}
		}

		/*************************************************************/
		/******************* PUBLIC METHODS **************************/
		/*************************************************************/
		/// <summary>
		/// Fill the containing data row from items of the outlook item
		/// </summary>
		/// <param name="dataRow">DataRow to fill</param>
		/// <returns>(1) for success</returns>
		public int FillDataRow( DataRow dataRow )
		{
			// Returns 1 on success and otherwise throws. Columns are visited in table order, and
			// each is filled by the first matching rule: StoreId, the mail SenderAddress case, a
			// name in safeColumnList, or the object-model fallback. A null result leaves the
			// column as it was.
			object safeItem;
			bool propertyFound = false;
			bool redemptionRequired;
			object obj;

			try
			{
				// The row's own Table supplies the column list, so the schema to fill always comes
				// with the row.
				if( dataRow == null )
				{
					throw new ArgumentNullException( "Invalid Item DataTable passed to FillDataRow" );
				}
				// Save the item out as the specified type
				safeItem = GetSafeItemFromType();

				// The wrapper is created once, just before this loop. That call also sets
				// safeItemName and, for mail and notes, safeMailItem, which the branches below
				// depend on.
				foreach( DataColumn column in dataRow.Table.Columns )
				{
					try
					{
						// Catch the StoreId first to call the local StoreId
						// because everything else will default to a null storeid
						if( column.ColumnName.Equals( "StoreId" ) )
						{
							dataRow[column] = storeId;
						}
						else if( safeItem != null && safeItem.GetType().ToString().Equals( "Redemption.SafeMailItemClass" ) && column.ColumnName.Equals( "SenderAddress" ) )
						{
							// safeMailItem is filled by the GetSafeItemFromType call above for
							// both mail and note items, since notes are also wrapped as
							// SafeMailItemClass. A note table with a SenderAddress column
							// therefore comes here too.
							if( safeMailItem != null )
							{
								try
								{
									// Worked cases: address type "SMTP" takes entry.Address, and
									// "EX" takes the PR_EMAIL field of the entry. Any other value,
									// or a null type, leaves addrObj null, so the column is not
									// written. The string cast throws if the field holds another
									// type, which sends control to the SenderName fallback.
									string type = (string)safeMailItem.Fields[PR_SENDER_ADDRTYPE];
									if( safeMailItem.Sender != null )
									{
										AddressEntry entry = safeMailItem.Sender;
										object addrObj = null;
										if( type != null )
										{
											if( type.Equals( "SMTP" ) )
											{
												addrObj = entry.Address;
											}
											else if( type.Equals( "EX" ) )
											{
												addrObj = entry.Fields[PR_EMAIL];
											}
										}

										if( addrObj != null )
										{
											dataRow[column] = addrObj;
										}

										// Releases the address entry that was obtained from
										// Sender.
										entry.Cleanup();
									}
									// Reached whether or not Sender was null, so the counter
									// tracks completed attempts rather than addresses written.
									count++;
								}
								catch
								{
									// Fallback when reading the address throws: the column gets
									// the sender's display name instead of an address. Because
									// safeItemName is the mail key here, GetColumnValue reports
									// the property as found, and the reflection line does not run.
									// Any failure here is swallowed, and the column stays unset.
									try
									{
										redemptionRequired = false;
										obj = GetColumnValue( safeItemName, "SenderName", ref redemptionRequired );
										if( !redemptionRequired )
										{
											obj = OutlookUtilityLibrary.GetDataObjectMember( safeItem, "SenderName" );
										}
										if( obj != null )
										{
											dataRow[column] = obj;
										}
									}
									catch
									{
									}
								}
							}
						}
						else if( safeColumnList.Contains( column.ColumnName ) )
						{
							// Get the safe value
							redemptionRequired = false;
							// The Contacts column is filled from the ContactNames property instead
							// of Contacts.
							if( column.ColumnName.Equals( "Contacts" ) )
							{
								// For a task or journal, the key resolves ContactNames directly.
								// For example, "Redemption.SafeTaskItemClass" returns
								// safeTaskItem.ContactNames. For other wrappers, the flag stays
								// false and the name is read by reflection from the wrapper.
								obj = GetColumnValue( safeItemName, "ContactNames", ref redemptionRequired );
								if( !redemptionRequired )
								{
									obj = OutlookUtilityLibrary.GetDataObjectMember( safeItem, "ContactNames" );
								}
							}
							else
							{
								// The flag doubles as "found". For example, column "Body" on a
								// mail returns safeMailItem.Body and sets it true. A listed column
								// that the mail branch of GetColumnValue does not name leaves it
								// false and is read by reflection from the wrapper.
								obj = GetColumnValue( safeItemName, column.ColumnName, ref redemptionRequired );
								if( !redemptionRequired )
								{
									obj = OutlookUtilityLibrary.GetDataObjectMember( safeItem, column.ColumnName );
								}
							}
							if( obj != null )
							{
								dataRow[column] = obj;
							}
						}
						else
						{
							// Not Redemption-safe
							obj = null;
							propertyFound = false;
							// itemName is null whenever the constructor matched the runtime type
							// directly. GetColumnValue then takes its default branch, and the
							// column is read from baseObject by reflection. When itemName holds an
							// interop class name, the typed field is read directly.
							obj = GetColumnValue( itemName, column.ColumnName, ref propertyFound );
							if( !propertyFound )
							{
								obj = OutlookUtilityLibrary.GetDataObjectMember( baseObject, column.ColumnName );
							}
							if( obj != null )
							{
								dataRow[column] = obj;
							}
						}
					}
					catch( Exception e )
					{
						// A message of exactly "Invalid property" is treated as a column the item
						// does not have, and the loop moves on. Any other error is logged,
						// rethrown and stops the loop, leaving earlier columns written and later
						// ones untouched. The outer handler then logs it a second time.
						if( !e.Message.Equals( "Invalid property" ) )
						{
							ExceptionHandler.HandleMethodException( "Error filling data row", e );
							throw e;
						}
					}
				}
				// The fixed 1 carries no count; failure is signalled only by an exception.
				return 1;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error filling data row in dataset", e );
				throw e;
			}
		}

		/// <summary>
		/// Test to see if this item has attachments
		/// </summary>
		/// <returns>True is it has attachments</returns>
		public bool HasAttachments()
		{
			// Counts by reading the raw object's Attachments member, so an item without one gives
			// false rather than an error.
			try
			{
				int cnt = GetAttachmentCount();
				if( cnt > 0 )
				{
					return true;
				}
				return false;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error determining if an object has attachments", e );
				throw e;
			}
		}

		/// <summary>
		/// Get the number of recipients on this item
		/// </summary>
		/// <returns>The recipient count</returns>
		public int GetRecipientCount()
		{
			// Counts through the Redemption wrapper rather than the raw object. Rebuilding the
			// wrapper here releases any earlier wrapper of the same kind held by this instance.
			try
			{
				object safeItem = GetSafeItemFromType();

				// For mail, note, contact, journal, task and appointment items,
				// GetSafeItemFromType has already set Item; this assigns it again by reflection.
				if( safeItem != null 
					&& !safeItem.GetType().ToString().Equals( "Redemption.AttachmentClass" )
					&& !safeItem.GetType().ToString().Equals( "Redemption.SafeRecipientClass" )
					&& !safeItem.GetType().ToString().Equals( "OutlookLibraries.OutlookAttachment" ) )
				{
					// Points the safe wrapper at the current base object before its Recipients are
					// read.
					OutlookUtilityLibrary.SetDataObjectMember( safeItem, "Item", baseObject );
				}
			

				object o = OutlookUtilityLibrary.GetDataObjectMember( safeItem, "Recipients" );
				if( o != null )
				{
					// The cast throws InvalidCastException if Recipients holds another type, and
					// the catch logs and rethrows it. A null member gives 0.
					SafeRecipients recipients = (SafeRecipients)o;
					return recipients.Count;
				}
				return 0;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error determining recipient count", e );
				throw e;
			}
		}

		/// <summary>
		/// Test to see if this item has recipients
		/// </summary>
		/// <returns>True is it has recipients</returns>
		public bool HasRecipients()
		{
			// True when GetRecipientCount is above zero. Errors from the count are logged again
			// here and rethrown.
			try
			{
				int cnt = GetRecipientCount();
				if( cnt > 0 )
				{
					return true;
				}
				return false;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error determining if an object has attachments", e );
				throw e;
			}
		}

		/// <summary>
		/// Get the number of attachments on this object
		/// </summary>
		/// <returns></returns>
		public int GetAttachmentCount()
		{
			// Reads Attachments by reflection on the raw object rather than a wrapper, so the
			// wrapper fields are left alone. Any failure to read the member, for instance on an
			// item type without it, becomes 0 rather than an error.
			try
			{
				object obj = null;

				try
				{
					obj = OutlookUtilityLibrary.GetDataObjectMember( baseObject, "Attachments" );
				}
				catch
				{
					obj = null;
				}
				if( obj != null )
				{
					// The cast sits outside the inner try, so a member of another type throws and
					// is logged by the outer handler.
					Attachments attachments = (Attachments)obj;
					// The count is taken first because the collection is released next.
					int cnt = attachments.Count;
					try
					{
						// The collection is released straight after counting so that the COM
						// reference is not kept until garbage collection.
						OutlookUtilityLibrary.ReleaseComObject( attachments );
						attachments = null;
					}
					catch
					{
					}
					return cnt;
				}
				return 0;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error determining attachment count", e );
				throw e;
			}
		}
 
		/// <summary>
		/// Get an attachment with the specified display name
		/// </summary>
		/// <param name="displayName">Display name to find</param>
		/// <returns>OutlookAttachment object</returns>
		internal OutlookAttachment GetAttachment( string displayName )
		{
			// Linear search returning the first attachment whose DisplayName equals displayName
			// exactly (ordinal, case-sensitive), or null when none does. A null, empty or
			// whitespace-only name is rejected with ArgumentNullException before any COM call.
			try
			{
				if( displayName == null || displayName.Trim().Length == 0 )
				{
					throw new ArgumentNullException( "displayName" );
				}
				// Mail items get a new throwaway wrapper. Other classes, including the -1 returned
				// for OutlookAttachment and OutlookRecipient wrappers, go through
				// GetSafeItemFromType. For those two wrappers it returns baseObject itself, so
				// Attachments is read from them by reflection.
				int itemClass = GetOutlookClass();
				Redemption.Attachments redemptionAttachments = null;

				// Mail items are wrapped in a fresh SafeMailItemClass here rather than through
				// GetSafeItemFromType.
				if( itemClass == (int)OlObjectClass.olMail )
				{
					SafeMailItemClass item = new SafeMailItemClass();
					// Binding the wrapper to baseObject is what gives it an Attachments collection
					// to read; the safeMailItem field is left as it was.
					item.Item = baseObject;
					redemptionAttachments = item.Attachments;
				}
				else
				{
					object safeItem = GetSafeItemFromType();

					if( safeItem != null )
					{
						string type = safeItem.GetType().ToString();
						if( !type.Equals( "Redemption.AttachmentClass" )
							&& !type.Equals( "Redemption.SafeRecipientClass" )
							&& !type.Equals( "OutlookLibraries.OutlookAttachment" ) )
						{
							OutlookUtilityLibrary.SetDataObjectMember( safeItem, "Item", baseObject );
						}
					}

					// The cast fails with InvalidCastException when the member holds another type.
					// A null member gives null here, and the method returns null just below.
					object attachmentsObj = OutlookUtilityLibrary.GetDataObjectMember( safeItem, "Attachments" );
					redemptionAttachments = (Redemption.Attachments)attachmentsObj;
				}

				if( redemptionAttachments == null )
				{
					return null;
				}
				// An empty collection returns null just as a failed search does, so callers cannot
				// tell the two apart.
				int attCount = redemptionAttachments.Count;
				if( attCount == 0 )
				{
					return null;
				}

				OutlookAttachment att;
				object obj;
				// The attachments collection is indexed from 1, so the loop runs from 1 up to and
				// including the count.
				for( int i = 1; i <= attCount; ++i )
				{
					// Item takes a 1-based index. For example, with three attachments the calls
					// are Item(1), Item(2) and Item(3).
					obj = redemptionAttachments.Item( i );
					if( obj == null )
					{
						// A null entry ends the search early, and the method then returns null.
						break;
					}
					// Each candidate is wrapped so its DisplayName can be read; a null DisplayName
					// does not match.
					att = new OutlookAttachment( obj );

					if( att.DisplayName != null && att.DisplayName.Equals( displayName ) )
					{
						return att;
					}
				}
				return null;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error opening attachment", e );
				throw e;
			}
		}

		/// <summary>
		/// Fill a data table attachment data rows 
		/// </summary>
		/// <param name="attachmentTable">Attachment data table to fill</param>
		/// <returns></returns>
		public DataRow[] GetAttachmentRows( DataTable attachmentTable )
		{
			// Builds one row per attachment from attachmentTable's schema and returns them. NewRow
			// creates rows that are not yet in the table, so adding them is left to the caller.
			// Returns null when no collection is found. When the count is zero it returns an empty
			// array without touching attachmentTable.
			try
			{
				int itemClass = GetOutlookClass();
				Redemption.Attachments redemptionAttachments = null;

				if( itemClass == (int)OlObjectClass.olMail )
				{
					SafeMailItemClass item = new SafeMailItemClass();
					item.Item = baseObject;
					redemptionAttachments = item.Attachments;
				}
				else
				{
					object safeItem = GetSafeItemFromType();

					if( safeItem != null )
					{
						string type = safeItem.GetType().ToString();
						if( !type.Equals( "Redemption.AttachmentClass" )
							&& !type.Equals( "Redemption.SafeRecipientClass" )
							&& !type.Equals( "OutlookLibraries.OutlookAttachment" ) )
						{
							OutlookUtilityLibrary.SetDataObjectMember( safeItem, "Item", baseObject );
						}
					}

					object attachmentsObj = OutlookUtilityLibrary.GetDataObjectMember( safeItem, "Attachments" );
					redemptionAttachments = (Redemption.Attachments)attachmentsObj;
				}

				if( redemptionAttachments == null )
				{
					return null;
				}
				int attCount = redemptionAttachments.Count;
				// Sized from Count before the loop. For example, Count 3 gives slots 0 to 2,
				// filled from items 1 to 3.
				DataRow[] rows = new DataRow[attCount];
				OutlookAttachment att;
				OutlookItem newOutlookItem;
				object obj;
				for( int i = 1; i <= attCount; ++i )
				{
					// The row is created before the item is fetched, so if a null item ends the
					// loop early, that slot holds an empty row and every later slot stays null.
					rows[i - 1] = attachmentTable.NewRow();
					obj = redemptionAttachments.Item( i );
					if( obj == null )
					{
						break;
					}
					att = new OutlookAttachment( obj );
					// Wraps the attachment as its own OutlookItem so that FillDataRow takes the
					// OutlookAttachment path, with a null store id.
					newOutlookItem = new OutlookItem( att, att.GetType(), null );
					// Tracing the child: its runtime type name matches no case, so baseType ends
					// as OutlookLibraries.OutlookAttachment and GetOutlookClass returns -1.
					// GetSafeItemFromType therefore returns the OutlookAttachment itself, and the
					// name cache is keyed by that name. GetColumnValue has no branch for that key,
					// so every column is read by reflection from the OutlookAttachment.
					newOutlookItem.FillDataRow( rows[i - 1] );
					// Releases the temporary wrapper as soon as its row is filled, rather than
					// leaving it for the finalizer.
					newOutlookItem.Dispose();
				}
				try
				{
					// Released only after all rows are filled, because the loop reads items from
					// it; a failure to release is ignored.
					OutlookUtilityLibrary.ReleaseComObject( redemptionAttachments );
					redemptionAttachments = null;
				}
				catch
				{
				}
				return rows;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error filling attachment data row", e );
				throw e;
			}
		}

		/// <summary>
		/// Fill a data table with recipient data rows 
		/// </summary>
		/// <param name="recipientTable">Recipient data table to fill</param>
		/// <returns></returns>
		public DataRow[] GetRecipientRows( DataTable recipientTable )
		{
			// Builds recipient rows the same way GetAttachmentRows builds attachment rows. Unlike
			// that method, it returns null both when no collection is found and when the
			// collection is empty. Each item is cast to SafeRecipientClass, so an item of another
			// type throws and the whole call fails after logging.
			try
			{
				int itemClass = GetOutlookClass();
				SafeRecipients redemptionRecipients = null;

				if( itemClass == (int)OlObjectClass.olMail )
				{
					SafeMailItemClass item = new SafeMailItemClass();
					item.Item = baseObject;
					redemptionRecipients = item.Recipients;
				}
				else
				{
					object safeItem = GetSafeItemFromType();

					if( safeItem != null )
					{
						string type = safeItem.GetType().ToString();
						if( !type.Equals( "Redemption.AttachmentClass" )
							&& !type.Equals( "Redemption.SafeRecipientClass" )
							&& !type.Equals( "OutlookLibraries.OutlookAttachment" ) )
						{
							OutlookUtilityLibrary.SetDataObjectMember( safeItem, "Item", baseObject );
						}
					}

					object recipientsObj = OutlookUtilityLibrary.GetDataObjectMember( safeItem, "Recipients" );
					if( recipientsObj == null )
					{
						// A missing Recipients member returns null before any row is built or any
						// release is attempted.
						return null;
					}
					redemptionRecipients = (SafeRecipients)recipientsObj;
				}

				int recCount = redemptionRecipients.Count;

				if( recCount > 0 )
				{
					DataRow[] rows = new DataRow[recCount];
					object obj;
					SafeRecipientClass recipient;
					OutlookRecipient rec;
					OutlookItem newOutlookItem;
					for( int i = 1; i <= recCount; ++i )
					{
						// As in GetAttachmentRows, a null item leaves an empty row at this slot
						// and nulls after it.
						rows[i - 1] = recipientTable.NewRow();
						obj = redemptionRecipients.Item( i );
						if( obj == null )
						{
							break;
						}
						recipient = (SafeRecipientClass)obj;
						rec = new OutlookRecipient( recipient );
						// As with attachments, the child has no Outlook class, so the
						// OutlookRecipient acts as its own wrapper. Its cached names are keyed
						// "OutlookLibraries.OutlookRecipient", and its columns are read by
						// reflection.
						newOutlookItem = new OutlookItem( rec, rec.GetType(), null );
						newOutlookItem.FillDataRow( rows[i - 1] );
						newOutlookItem.Dispose();
					}
					try
					{
						OutlookUtilityLibrary.ReleaseComObject( redemptionRecipients );
						redemptionRecipients = null;
					}
					catch
					{
					}
					return rows;
				}
				// Zero recipients: the collection is still released before null is returned.
				try
				{
					OutlookUtilityLibrary.ReleaseComObject( redemptionRecipients );
					redemptionRecipients = null;
				}
				catch
				{
				}
				return null;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error filling recipient data row", e );
				throw e;
			}
		}

		/// <summary>
		/// Create a new data table based on the schema from the item
		/// </summary>
		/// <returns>A copy of the item's schema</returns>
		public DataTable CreateTableFromSchema()
		{
			// Picks a typed DataTable for the item's Outlook class. Returns null for the
			// OutlookAttachment and OutlookRecipient wrappers (class -1). It also returns null for
			// classes with no table here, such as documents, posts, remote items, reports and
			// meeting items.
			try
			{
				DataTable table = null;
				int itemClass = GetOutlookClass();
				// detect if the object has no outlook class
				if( itemClass < 0 )
				{
					return table;
				}
				switch( (OlObjectClass)itemClass )
				{
					case OlObjectClass.olAppointment:
						table = new AppointmentItemDataTable();
						break;
					case OlObjectClass.olAttachment:
						table = new AttachmentItemDataTable();
						break;
					case OlObjectClass.olContact:
						table = new ContactItemDataTable();
						break;
					case OlObjectClass.olDocument:
						break;
					case OlObjectClass.olJournal:
						table = new JournalItemDataTable();
						break;
					case OlObjectClass.olMail:
						table = new MailItemDataTable();
						break;
					case OlObjectClass.olNote:
						table = new NoteItemDataTable();
						break;
					case OlObjectClass.olPost:
						break;
					case OlObjectClass.olRecipient:
						table = new RecipientItemDataTable();
						break;
					case OlObjectClass.olRemote:
						break;
					case OlObjectClass.olReport:
						break;
					case OlObjectClass.olTask:
						table = new TaskItemDataTable();
						break;
					default:
						break;
				}

				return table;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error creating table from schema", e );
				throw e;
			}
		}

		/// <summary>
		/// Return the default table name based on the base object type
		/// </summary>
		/// <returns>Returns a string representing the default table name</returns>
		public string GetDefaultTableName()
		{
			// Returns "AttachmentItem" for an OutlookAttachment wrapper, even though
			// CreateTableFromSchema gives no table for it. Returns null for an OutlookRecipient
			// wrapper and for classes not listed below, such as meeting items.
			try
			{
				int itemClass = GetOutlookClass();
				if( itemClass < 0 )
				{
					// Detect if the item is an attachment
					if( baseType.ToString().Equals( "OutlookLibraries.OutlookAttachment" ) )
					{
						return "AttachmentItem";
					}
					return null;
				}
				switch( (OlObjectClass)itemClass )
				{
					case OlObjectClass.olAppointment:
						return "AppointmentItem";
					case OlObjectClass.olAttachment:
						return "AttachmentItem";
					case OlObjectClass.olContact:
						return "ContactItem";
					case OlObjectClass.olJournal:
						return "JournalItem";
					case OlObjectClass.olMail:
						return "MailItem";
					case OlObjectClass.olNote:
						return "NoteItem";
					case OlObjectClass.olRecipient:
						return "RecipientItem";
					case OlObjectClass.olTask:
						return "TaskItem";
					default:
						return null;
				}
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting default table name for object", e );
				throw e;
			}
		}

		/// <summary>
		/// Will determine if this object has parent attachments or not
		/// </summary>
		/// <returns>True if the object has attachments</returns>
		public bool UsesAttachments()
		{
			// Decided from baseType alone. For example, a contact gives true here but false from
			// UsesRecipients, and a note gives false from both.
			return UsesAttachments( baseType );
		}

		/// <summary>
		/// Will determine if this object has recipients or not
		/// </summary>
		/// <returns>True if the object has recipients</returns>
		public bool UsesRecipients()
		{
			// Decided from baseType alone; contacts, notes, attachments and recipients give false.
			return UsesRecipients( baseType );
		}

		/// <summary>
		/// Dispose the outlook item
		/// </summary>
		public  void Dispose()
		{
			// Releases only baseObject; the Redemption wrapper fields are left as they are.
			// Afterwards, methods that go through GetOutlookClass, such as FillDataRow, throw
			// because baseObject is null. The finalizer still runs later but finds the field
			// already cleared.
			try
			{
				if( baseObject != null )
				{
					OutlookUtilityLibrary.ReleaseComObject( baseObject );
					baseObject = null;
				}
			}
			catch
			{
			}
		}

		/// <summary>
		/// Get the outlook folder path from the item
		/// </summary>
		/// <returns>An OutlookFolderInfo object</returns>
		public OutlookFolderInfo GetParentFolderInfo()
		{
			// Reads the item's Parent by reflection and summarises that folder. Failures reading
			// the name, EntryID or StoreID propagate, while the path and counts have fallbacks.
			// For example, if GetPath throws, FolderPath becomes the folder's bare name.
			try
			{
				object parentObj = OutlookUtilityLibrary.GetDataObjectMember( baseObject, "Parent" );
				MAPIFolder parentFolder = (MAPIFolder)parentObj;
				if( parentFolder == null )
				{
					// The cast above would already have thrown for a parent of another type; this
					// catches a parent that is missing.
					throw new ArgumentNullException( "Null folder given to get folder info" );
				}
				OutlookFolderInfo folderInfo = new OutlookFolderInfo();

				// The OutlookFolder is used only to compute the path and is disposed before a
				// successful return.
				OutlookFolder tempFolder = new OutlookFolder(parentFolder);
				folderInfo.FolderName = parentFolder.Name;
				try
				{
					folderInfo.FolderPath = tempFolder.GetPath();
				}
				catch
				{
					folderInfo.FolderPath = parentFolder.Name;
				}
				try
				{
					// A folder whose Folders or Items cannot be read reports 0 instead of failing
					// the whole call.
					folderInfo.SubFolderCount = parentFolder.Folders.Count;
				}
				catch
				{
					folderInfo.SubFolderCount = 0;
				}
				try
				{
					folderInfo.ItemCount = parentFolder.Items.Count;
				}
				catch
				{
					folderInfo.ItemCount = 0;
				}
				// The time of this read, in local time, is recorded as the sync time.
				folderInfo.LastSync = DateTime.Now;
				// Unlike the counts above, these two reads are unguarded, so a failure is logged
				// and rethrown by the outer handler.
				folderInfo.EntryId = parentFolder.EntryID;
				folderInfo.StoreId = parentFolder.StoreID;
				string defaultType = null;

				// Folder types not listed here leave DefaultItemType null.
				switch( parentFolder.DefaultItemType )
				{
					case OlItemType.olAppointmentItem:
						defaultType = "AppointmentItem";
						break;
					case OlItemType.olContactItem:
						defaultType = "ContactItem";
						break;
					case OlItemType.olJournalItem:
						defaultType = "JournalItem";
						break;
					case OlItemType.olMailItem:
						defaultType = "MailItem";
						break;
					case OlItemType.olNoteItem:
						defaultType = "NoteItem";
						break;
					case OlItemType.olTaskItem:
						defaultType = "TaskItem";
						break;
				}
				folderInfo.DefaultItemType = defaultType;
				try
				{
					tempFolder.Dispose();
				}
				catch
				{
				}
				tempFolder = null;

				return folderInfo;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting parent folder info", e );
				throw e;
			}
		}

		/*************************************************************/
		/******************* PUBLIC STATIC METHODS ***********************/
		/*************************************************************/
		/// <summary>
		/// Static method to determine if an object uses recipients
		/// </summary>
		/// <param name="itemType"></param>
		/// <returns></returns>
		public static bool UsesRecipients( System.Type itemType )
		{
			// Compares type names, so both interface types such as typeof(MailItem) and runtime
			// classes such as MailItemClass match. Mail, appointment, journal and task count;
			// contacts, notes, attachments and recipients do not. A null itemType throws
			// NullReferenceException, which is logged and rethrown.
			try
			{
				if( itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.AppointmentItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.JournalItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.MailItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.TaskItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.AppointmentItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.JournalItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.MailItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.TaskItemClass" ) )
				{
					return true;
				}
				return false;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error determining if object uses recipients", e );
				throw e;
			}
		}

		/// <summary>
		/// Static method to determine if an object uses attachments
		/// </summary>
		/// <param name="itemType"></param>
		/// <returns></returns>
		public static bool UsesAttachments( Type itemType )
		{
			// Same name test as UsesRecipients, with contacts added to the accepted set.
			try
			{
				if( itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.AppointmentItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.JournalItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.MailItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.ContactItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.TaskItem" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.AppointmentItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.JournalItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.MailItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.ContactItemClass" )
					|| itemType.ToString().Equals( "Microsoft.Office.Interop.Outlook.TaskItemClass" ) )
				{
					return true;
				}
				return false;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error determining if object uses attachments", e );
				throw e;
			}
		}

		/// <summary>
		/// Determine if the outlook item passed is a valid value
		/// </summary>
		/// <param name="itemType"></param>
		/// <returns></returns>
		public static bool IsValidType( string itemType )
		{
			// Accepts interface and class names for six item kinds. Attachment and recipient names
			// return false, even though the constructor accepts those objects. A null string
			// matches no case and returns false.
			try
			{
				switch( itemType )
				{
					case "Microsoft.Office.Interop.Outlook.AppointmentItemClass":
					case "Microsoft.Office.Interop.Outlook.ContactItemClass":
					case "Microsoft.Office.Interop.Outlook.JournalItemClass":
					case "Microsoft.Office.Interop.Outlook.MailItemClass":
					case "Microsoft.Office.Interop.Outlook.NoteItemClass":
					case "Microsoft.Office.Interop.Outlook.TaskItemClass":
					case "Microsoft.Office.Interop.Outlook.AppointmentItem":
					case "Microsoft.Office.Interop.Outlook.ContactItem":
					case "Microsoft.Office.Interop.Outlook.JournalItem":
					case "Microsoft.Office.Interop.Outlook.MailItem":
					case "Microsoft.Office.Interop.Outlook.NoteItem":
					case "Microsoft.Office.Interop.Outlook.TaskItem":
						return true;
					default:
						return false;
				}
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error checking if this is a valid type", e );
				throw e;
			}
		}

		/*************************************************************/
		/******************* PROTECTED METHODS ***********************/
		/*************************************************************/
		/// <summary>
		/// Get the Outlook class of any item
		/// </summary>
		/// <returns></returns>
		protected int GetOutlookClass()
		{
			// Maps baseObject's runtime type name to an OlObjectClass value; for example,
			// "Microsoft.Office.Interop.Outlook.TaskItemClass" gives olTask. This library's two
			// wrapper classes give -1, which callers treat as "no Outlook class". Any other object
			// is asked for its Class property by reflection. A null baseObject, as after Dispose,
			// throws here.
			object obj;
			try
			{
				switch( baseObject.GetType().ToString() )
				{
					case "Microsoft.Office.Interop.Outlook.AppointmentItemClass" :
					case "Microsoft.Office.Interop.Outlook.AppointmentItem" :			
						return (int)OlObjectClass.olAppointment;
					case "Microsoft.Office.Interop.Outlook.Attachment" :
						return (int)OlObjectClass.olAttachment;
					case "Microsoft.Office.Interop.Outlook.ContactItemClass" :			
					case "Microsoft.Office.Interop.Outlook.ContactItem":					
						return (int)OlObjectClass.olContact;
					case "Microsoft.Office.Interop.Outlook.JournalItemClass" :			
					case "Microsoft.Office.Interop.Outlook.JournalItem" :					
						return (int)OlObjectClass.olJournal;
					case "Microsoft.Office.Interop.Outlook.MailItemClass" :				
					case "Microsoft.Office.Interop.Outlook.MailItem":						
						return (int)OlObjectClass.olMail;
					case "Microsoft.Office.Interop.Outlook.NoteItemClass" :				
					case "Microsoft.Office.Interop.Outlook.NoteItem":						
						return (int)OlObjectClass.olNote;
					case "Microsoft.Office.Interop.Outlook.Recipient" :					
						return (int)OlObjectClass.olRecipient;
					case "Microsoft.Office.Interop.Outlook.TaskItemClass" :				
					case "Microsoft.Office.Interop.Outlook.TaskItem":						
						return (int)OlObjectClass.olTask;
					default:											
						if( baseObject.GetType().ToString().Equals( "OutlookLibraries.OutlookAttachment" )
							|| baseObject.GetType().ToString().Equals( "OutlookLibraries.OutlookRecipient" ) )
						{
							return -1;
						}
						// For example, a meeting item whose runtime name matches no case returns
						// whatever class value its own Class property reports.
						obj = OutlookUtilityLibrary.GetDataObjectMember( baseObject, "Class" );
						if( obj == null )
						{
							MailItemClass temp = (MailItemClass)baseObject;
							obj = OutlookUtilityLibrary.GetDataObjectMember( baseObject, "Class" );
						}
						// Unboxing to int throws if the reflected Class value is still null, and
						// the exception is then logged and rethrown.
						return (int)obj;
				}
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting outlook class", e );
				throw e;
			}
		}

		/// <summary>
		/// Get a list of strings that represent all of the columns in a safe
		/// item's properties
		/// </summary>
		/// <returns>Returns a string representing the set</returns>
		protected Hashtable GetSafeItemList()
		{
			// Builds the set of wrapper property names FillDataRow treats as safe, each mapped to
			// itself. Building it calls GetSafeItemFromType, which creates a wrapper and sets
			// safeItemName. A System.String property is kept, a System.Object property is dropped,
			// and a property of an Ol enum type is kept. A property of another Redemption type is
			// kept only if named Attachments, Contacts or Recipients.
			try
			{
				Hashtable list = new Hashtable();
				object safeItem = GetSafeItemFromType();
				// No wrapper, as for meeting items, leaves the table empty.
				if( safeItem != null )
				{
					Type t = safeItem.GetType();
					// GetProperties() with no arguments returns public properties only, so
					// non-public members never enter the list.
					PropertyInfo[] pi = t.GetProperties();
					PropertyInfo pInfo;
					for( int i = 0; i < pi.GetLength( 0 ); i++ )
					{
						pInfo = pi[i];
						string field  = pInfo.Name;
						Type type = pInfo.PropertyType;
						// This is a substring test on the type name, so array and nested System
						// types such as "System.String[]" also match.
						if( ( type.ToString().IndexOf( "System." ) >= 0 
							&& type.ToString().IndexOf( "System.Object" ) == -1 )
							|| type.ToString().IndexOf( "Microsoft.Office.Interop.Outlook.Ol" ) >= 0
							|| field.Equals( "Attachments" ) || field.Equals( "Contacts" )
							|| field.Equals( "Recipients" ) )
						{
							list.Add( field, field );
						}
					}
				}
				return list;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting safe item list", e );
				throw e;
			}
		}

		/// <summary>
		/// Create a SafeItem based on the appropriate classification
		/// </summary>
		/// <returns>returns an object that corresponds to the safe item</returns>
		protected object GetSafeItemFromType()
		{
			// Returns the object FillDataRow and the count methods read safe properties from, and
			// records its kind in safeItemName. For mail, note, contact, journal, task and
			// appointment classes, each call releases the previous wrapper of that kind and binds
			// a new one to baseObject. Attachments, recipients and this library's two wrapper
			// classes are returned as baseObject itself. Anything else gives null, with
			// safeItemName null.
			try
			{
				int itemClass = GetOutlookClass();
				if( itemClass < 0 )
				{
					// Detect if the item is an attachment
					if( baseType.ToString().Equals( "OutlookLibraries.OutlookAttachment" ) )
					{
						// The library's own attachment and recipient wrappers are returned
						// unwrapped, with their class name as the key.
						safeItemName = "OutlookLibraries.OutlookAttachment";
						OutlookAttachment attach = (OutlookAttachment)baseObject;
						return attach;
					}
					if( baseType.ToString().Equals( "OutlookLibraries.OutlookRecipient" ) )
					{
						safeItemName = "OutlookLibraries.OutlookRecipient";
						OutlookRecipient recipient = (OutlookRecipient)baseObject;
						return recipient;
					}
					return null;
				}
				switch( (OlObjectClass)itemClass )
				{
					case OlObjectClass.olAppointment:
						if( safeApptItem != null )
						{
							OutlookUtilityLibrary.ReleaseComObject( safeApptItem );
							safeApptItem = null;
						}
						// For example, two successive calls for an appointment leave only the
						// second wrapper live in safeApptItem.
						safeApptItem = new SafeAppointmentItemClass();
						safeApptItem.Item = baseObject;
						safeItemName = "Redemption.SafeAppointmentItemClass";
						return safeApptItem;
					case OlObjectClass.olAttachment:
						// The attachment is cast and returned as is; no wrapper field is involved
						// and nothing is released.
						Redemption.Attachment a = (Redemption.Attachment)baseObject;
						safeItemName = "Redemption.Attachment";
						return a;
					case OlObjectClass.olContact:
						if( safeContactItem != null )
						{
							OutlookUtilityLibrary.ReleaseComObject( safeContactItem );
							safeContactItem = null;
						}
						safeContactItem = new SafeContactItemClass();
						safeContactItem.Item = baseObject;
						safeItemName = "Redemption.SafeContactItemClass";
						return safeContactItem;
					case OlObjectClass.olJournal:
						if( safeJournalItem != null )
						{
							OutlookUtilityLibrary.ReleaseComObject( safeJournalItem );
							safeJournalItem = null;
						}
						safeJournalItem = new SafeJournalItemClass();
						safeJournalItem.Item = baseObject;
						safeItemName = "Redemption.SafeJournalItemClass";
						return safeJournalItem;
					case OlObjectClass.olMail:
						if( safeMailItem != null )
						{
							OutlookUtilityLibrary.ReleaseComObject( safeMailItem );
							safeMailItem = null;
						}
						safeMailItem = new SafeMailItemClass();
						safeMailItem.Item = baseObject;
						safeItemName = "Redemption.SafeMailItemClass";
						return safeMailItem;
					// Notes are wrapped as mail items and share the safeMailItem field and its
					// name key.
					case OlObjectClass.olNote:
						if( safeMailItem != null )
						{
							OutlookUtilityLibrary.ReleaseComObject( safeMailItem );
							safeMailItem = null;
						}
						safeMailItem = new SafeMailItemClass();
						safeMailItem.Item = baseObject;
						safeItemName = "Redemption.SafeMailItemClass";
						return safeMailItem;
					case OlObjectClass.olRecipient:
						SafeRecipient r = (SafeRecipient)baseObject;
						// This key has no matching case in GetColumnValue, so recipient columns
						// fall back to reflection.
						safeItemName = "Redemption.SafeRecipient";
						return r;
					case OlObjectClass.olTask:
						if( safeTaskItem != null )
						{
							OutlookUtilityLibrary.ReleaseComObject( safeTaskItem );
							safeTaskItem = null;
						}
						safeTaskItem = new SafeTaskItemClass();
						safeTaskItem.Item = baseObject;
						safeItemName = "Redemption.SafeTaskItemClass";
						return safeTaskItem;
					default:
						// For example, meeting items reach here. With no wrapper and an empty
						// cached name list, FillDataRow sends every column through the
						// object-model path.
						safeItemName = null;
						return null;
				}
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting safe item from type", e );
				throw e;
			}
		}

		/// <summary>
		/// Get the sender's address of the mail item
		/// </summary>
		/// <returns></returns>
		protected string GetSenderAddress()
		{
			// Applies the same SMTP and EX choice as FillDataRow's inline sender block and returns
			// the result as a string. Unlike that block, it has no SenderName fallback: errors are
			// logged and rethrown. Casting the wrapper to SafeMailItemClass throws for other
			// wrapper kinds. A null address type throws once a sender entry exists.
			try
			{
				SafeMailItemClass safeItem = (SafeMailItemClass)GetSafeItemFromType();
				if( safeItem != null && safeItem.GetType().ToString().Equals( "Redemption.SafeMailItemClass" ) )
				{
					string type = (string)safeItem.Fields[PR_SENDER_ADDRTYPE];
					AddressEntry entry = safeItem.Sender;
					if( entry != null )
					{
						string addr = null;
						if( type.Equals( "SMTP" ) )
						{
							addr = entry.Address;
						}
						else if( type.Equals( "EX" ) )
						{
							addr = (string)entry.Fields[PR_EMAIL];
						}
						entry.Cleanup();
						return addr;
					}
				}
				return null;
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting sender's addres", e );
				throw e;
			}
		}

		/// <summary>
		/// Get the column value from the internal base object
		/// </summary>
		/// <param name="objectName"></param>
		/// <param name="propertyName"></param>
		/// <param name="propertyFound"></param>
		/// <returns></returns>
		protected object GetColumnValue( string objectName, string propertyName, ref bool propertyFound )
		{
			// Dispatches on objectName to read propertyName from the typed field matching that
			// key. propertyFound is set true for listed names and false otherwise, so the caller
			// can fall back to reflection. A Redemption key reads the wrapper GetSafeItemFromType
			// last stored; an interop key reads the field the constructor set. A null or unknown
			// key returns null with propertyFound false.
			try
			{
				switch( objectName )
				{
					// Used for both mail and note items, since GetSafeItemFromType wraps notes as
					// mail.
					case "Redemption.SafeMailItemClass":
						// Each branch sets the flag true on entry and clears it in its default
						// case, so only the names listed in that branch count as found.
						propertyFound = true;
						switch( propertyName )
						{
							case "ReplyRecipientNames":
								return safeMailItem.ReplyRecipientNames;
							case "ReceivedOnBehalfOfName":
								return safeMailItem.ReceivedOnBehalfOfName;
							case "CC":
								return safeMailItem.CC;
							case "Recipients":
								return safeMailItem.Recipients;
							case "SenderName":
								// A failure reading SenderName gives null with propertyFound still
								// true. FillDataRow then does not retry by reflection, and the
								// column stays unset.
								try
								{
									return safeMailItem.SenderName;
								}
								catch
								{
									return null;
								}
							case "Version":
								return safeMailItem.Version;
							case "To":
								return safeMailItem.To;
							case "RTFBody":
								return safeMailItem.RTFBody;
							case "Attachments":
								return safeMailItem.Attachments;
							case "BCC":
								return safeMailItem.BCC;
							case "SentOnBehalfOfName":
								return safeMailItem.SentOnBehalfOfName;
							case "ReceivedByName":
								return safeMailItem.ReceivedByName;
							case "Body":
								return safeMailItem.Body;
							default:
								propertyFound = false;
								return null;
						}
					// Covers the e-mail address fields and a few others. Contact properties not
					// listed here come back not found and are read by reflection from the wrapper.
					case "Redemption.SafeContactItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Email2DisplayName":
								return safeContactItem.Email2DisplayName;
							case "Email2AddressType":
								return safeContactItem.Email2AddressType;
							case "Email3AddressType":
								return safeContactItem.Email3AddressType;
							case "NetMeetingAlias":
								return safeContactItem.NetMeetingAlias;
							case "Email3EntryID":
								return safeContactItem.Email3EntryID;
							case "RTFBody":
								return safeContactItem.RTFBody;
							case "Email3Address":
								return safeContactItem.Email3Address;
							case "Body":
								return safeContactItem.Body;
							case "Email2Address":
								return safeContactItem.Email2Address;
							case "Email2EntryID":
								return safeContactItem.Email2EntryID;
							case "Version":
								return safeContactItem.Version;
							case "Recipients":
								return safeContactItem.Recipients;
							case "Email3DisplayName":
								return safeContactItem.Email3DisplayName;
							case "Attachments":
								return safeContactItem.Attachments;
							case "Email1AddressType":
								return safeContactItem.Email1AddressType;
							case "Email1EntryID":
								return safeContactItem.Email1EntryID;
							case "ReferredBy":
								return safeContactItem.ReferredBy;
							case "Email1Address":
								return safeContactItem.Email1Address;
							case "Email1DisplayName":
								return safeContactItem.Email1DisplayName;
							default:
								propertyFound = false;
								return null;
						}
					case "Redemption.SafeJournalItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Recipients":
								return safeJournalItem.Recipients;
							case "Body":
								return safeJournalItem.Body;
							case "Version":
								return safeJournalItem.Version;
							case "RTFBody":
								return safeJournalItem.RTFBody;
							case "Attachments":
								return safeJournalItem.Attachments;
							case "ContactNames":
								return safeJournalItem.ContactNames;
							default:
								propertyFound = false;
								return null;
						}
					// "Contacts" is listed here, but FillDataRow asks for ContactNames whenever
					// the column is named Contacts, so this case only serves other callers.
					case "Redemption.SafeTaskItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Contacts":
								return safeTaskItem.Contacts;
							case "StatusOnCompletionRecipients":
								return safeTaskItem.StatusOnCompletionRecipients;
							case "ContactNames":
								return safeTaskItem.ContactNames;
							case "Recipients":
								return safeTaskItem.Recipients;
							case "Delegator":
								return safeTaskItem.Delegator;
							case "Owner":
								return safeTaskItem.Owner;
							case "RTFBody":
								return safeTaskItem.RTFBody;
							case "Attachments":
								return safeTaskItem.Attachments;
							case "Version":
								return safeTaskItem.Version;
							case "Body":
								return safeTaskItem.Body;
							case "StatusUpdateRecipients":
								return safeTaskItem.StatusUpdateRecipients;
							default:
								propertyFound = false;
								return null;
						}
					case "Redemption.SafeRecipientClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Address":
								return safeRecipient.Address;
							case "AddressEntry":
								return safeRecipient.AddressEntry;
							case "Class":
								return safeRecipient.Class;
							case "DisplayType":
								return safeRecipient.DisplayType;
							case "EntryID":
								return safeRecipient.EntryID;
							case "Index":
								return safeRecipient.Index;
							case "Name":
								return safeRecipient.Name;
							case "Resolved":
								return safeRecipient.Resolved;
							case "Type":
								return safeRecipient.Type;
							default:
								propertyFound = false;
								return null;
						}
					case "Redemption.SafeAppointmentItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "RequiredAttendees":
								return safeApptItem.RequiredAttendees;
							case "NetMeetingOrganizerAlias":
								return safeApptItem.NetMeetingOrganizerAlias;
							case "Recipients":
								return safeApptItem.Recipients;
							case "OptionalAttendees":
								return safeApptItem.OptionalAttendees;
							case "RTFBody":
								return safeApptItem.RTFBody;
							case "Attachments":
								return safeApptItem.Attachments;
							case "Version":
								return safeApptItem.Version;
							case "Resources":
								return safeApptItem.Resources;
							case "Body":
								return safeApptItem.Body;
							case "Organizer":
								return safeApptItem.Organizer;
							default:
								propertyFound = false;
								return null;
						}
					// These plain object-model cases are used through itemName, which is only set
					// when the constructor fell back to defaultType.
					case "Microsoft.Office.Interop.Outlook.MailItemClass":
						// Reached when itemName equals this class name. On the constructor's
						// fallback path, that also means mailItem was cast from the object.
						propertyFound = true;
						switch( propertyName )
						{
							case "Class":
								return mailItem.Class;
							case "BillingInformation":
								return mailItem.BillingInformation;
							case "Body":
								return mailItem.Body;
							case "Categories":
								return mailItem.Categories;
							case "Companies":
								return mailItem.Companies;
							case "ConversationIndex":
								return mailItem.ConversationIndex;
							case "ConversationTopic":
								return mailItem.ConversationTopic;
							case "CreationTime":
								return mailItem.CreationTime;
							case "EntryID":
								return mailItem.EntryID;
							case "Importance":
								return mailItem.Importance;
							case "LastModificationTime":
								return mailItem.LastModificationTime;
							case "MessageClass":
								return mailItem.MessageClass;
							case "Mileage":
								return mailItem.Mileage;
							case "NoAging":
								return mailItem.NoAging;
							case "OutlookInternalVersion":
								return mailItem.OutlookInternalVersion;
							case "OutlookVersion":
								return mailItem.OutlookVersion;
							case "Saved":
								return mailItem.Saved;
							case "Sensitivity":
								return mailItem.Sensitivity;
							case "Size":
								return mailItem.Size;
							case "Subject":
								return mailItem.Subject;
							case "UnRead":
								return mailItem.UnRead;
							case "AlternateRecipientAllowed":
								return mailItem.AlternateRecipientAllowed;
							case "AutoForwarded":
								return mailItem.AutoForwarded;
							case "BCC":
								return mailItem.BCC;
							case "CC":
								return mailItem.CC;
							case "DeferredDeliveryTime":
								return mailItem.DeferredDeliveryTime;
							case "DeleteAfterSubmit":
								return mailItem.DeleteAfterSubmit;
							case "ExpiryTime":
								return mailItem.ExpiryTime;
							case "FlagDueBy":
								return mailItem.FlagDueBy;
							case "FlagRequest":
								return mailItem.FlagRequest;
							case "FlagStatus":
								return mailItem.FlagStatus;
							case "HTMLBody":
								return mailItem.HTMLBody;
							case "OriginatorDeliveryReportRequested":
								return mailItem.OriginatorDeliveryReportRequested;
							case "ReadReceiptRequested":
								return mailItem.ReadReceiptRequested;
							case "ReceivedByEntryID":
								return mailItem.ReceivedByEntryID;
							case "ReceivedByName":
								return mailItem.ReceivedByName;
							case "ReceivedOnBehalfOfEntryID":
								return mailItem.ReceivedOnBehalfOfEntryID;
							case "ReceivedOnBehalfOfName":
								return mailItem.ReceivedOnBehalfOfName;
							case "ReceivedTime":
								return mailItem.ReceivedTime;
							case "RecipientReassignmentProhibited":
								return mailItem.RecipientReassignmentProhibited;
							case "ReminderOverrideDefault":
								return mailItem.ReminderOverrideDefault;
							case "ReminderPlaySound":
								return mailItem.ReminderPlaySound;
							case "ReminderSet":
								return mailItem.ReminderSet;
							case "ReminderSoundFile":
								return mailItem.ReminderSoundFile;
							case "ReminderTime":
								return mailItem.ReminderTime;
							case "RemoteStatus":
								return mailItem.RemoteStatus;
							case "ReplyRecipientNames":
								return mailItem.ReplyRecipientNames;
							case "Sent":
								return mailItem.Sent;
							case "SentOn":
								return mailItem.SentOn;
							case "SentOnBehalfOfName":
								return mailItem.SentOnBehalfOfName;
							case "Submitted":
								return mailItem.Submitted;
							case "To":
								return mailItem.To;
							case "VotingOptions":
								return mailItem.VotingOptions;
							case "VotingResponse":
								return mailItem.VotingResponse;
							// FillDataRow fills a StoreId column before it calls this method, so
							// the StoreId cases serve other callers of this protected method.
							case "StoreId":
								return storeId;
							default:
								propertyFound = false;
								return null;
						}
					// Common item properties plus journal timing and document flags; names not
					// listed come back not found, as in the mail branch.
					case "Microsoft.Office.Interop.Outlook.JournalItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Class":
								return journalItem.Class;
							case "BillingInformation":
								return journalItem.BillingInformation;
							case "Body":
								return journalItem.Body;
							case "Categories":
								return journalItem.Categories;
							case "Companies":
								return journalItem.Companies;
							case "ConversationIndex":
								return journalItem.ConversationIndex;
							case "ConversationTopic":
								return journalItem.ConversationTopic;
							case "CreationTime":
								return journalItem.CreationTime;
							case "EntryID":
								return journalItem.EntryID;
							case "Importance":
								return journalItem.Importance;
							case "LastModificationTime":
								return journalItem.LastModificationTime;
							case "MessageClass":
								return journalItem.MessageClass;
							case "Mileage":
								return journalItem.Mileage;
							case "NoAging":
								return journalItem.NoAging;
							case "OutlookInternalVersion":
								return journalItem.OutlookInternalVersion;
							case "OutlookVersion":
								return journalItem.OutlookVersion;
							case "Saved":
								return journalItem.Saved;
							case "Sensitivity":
								return journalItem.Sensitivity;
							case "Size":
								return journalItem.Size;
							case "Subject":
								return journalItem.Subject;
							case "UnRead":
								return journalItem.UnRead;
							case "ContactNames":
								return journalItem.ContactNames;
							case "DocPosted":
								return journalItem.DocPosted;
							case "DocPrinted":
								return journalItem.DocPrinted;
							case "DocRouted":
								return journalItem.DocRouted;
							case "DocSaved":
								return journalItem.DocSaved;
							case "Duration":
								return journalItem.Duration;
							case "End":
								return journalItem.End;
							case "Type":
								return journalItem.Type;
							case "Start":
								return journalItem.Start;
							case "StoreId":
								return storeId;
							default:
								propertyFound = false;
								return null;
						}
					// Note entries include window position and size. Names common to other items
					// but absent here, such as Companies or Sensitivity, come back not found.
					case "Microsoft.Office.Interop.Outlook.NoteItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Class":
								return noteItem.Class;
							case "Body":
								return noteItem.Body;
							case "Categories":
								return noteItem.Categories;
							case "Color":
								return noteItem.Color;
							case "CreationTime":
								return noteItem.CreationTime;
							case "EntryID":
								return noteItem.EntryID;
							case "Height":
								return noteItem.Height;
							case "LastModificationTime":
								return noteItem.LastModificationTime;
							case "Left":
								return noteItem.Left;
							case "MessageClass":
								return noteItem.MessageClass;
							case "Saved":
								return noteItem.Saved;
							case "Size":
								return noteItem.Size;
							case "Subject":
								return noteItem.Subject;
							case "Top":
								return noteItem.Top;
							case "Width":
								return noteItem.Width;
							case "StoreId":
								return storeId;
							default:
								propertyFound = false;
								return null;
						}
					// Task entries cover completion, delegation, ownership and reminder properties
					// on top of the common item properties.
					case "Microsoft.Office.Interop.Outlook.TaskItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Class":
								return taskItem.Class;
							case "BillingInformation":
								return taskItem.BillingInformation;
							case "Body":
								return taskItem.Body;
							case "Categories":
								return taskItem.Categories;
							case "Companies":
								return taskItem.Companies;
							case "ConversationIndex":
								return taskItem.ConversationIndex;
							case "ConversationTopic":
								return taskItem.ConversationTopic;
							case "CreationTime":
								return taskItem.CreationTime;
							case "EntryID":
								return taskItem.EntryID;
							case "Importance":
								return taskItem.Importance;
							case "LastModificationTime":
								return taskItem.LastModificationTime;
							case "MessageClass":
								return taskItem.MessageClass;
							case "Mileage":
								return taskItem.Mileage;
							case "NoAging":
								return taskItem.NoAging;
							case "OutlookInternalVersion":
								return taskItem.OutlookInternalVersion;
							case "OutlookVersion":
								return taskItem.OutlookVersion;
							case "Sensitivity":
								return taskItem.Sensitivity;
							case "Saved":
								return taskItem.Saved;
							case "Size":
								return taskItem.Size;
							case "Subject":
								return taskItem.Subject;
							case "UnRead":
								return taskItem.UnRead;
							case "ActualWork":
								return taskItem.ActualWork;
							case "CardData":
								return taskItem.CardData;
							case "Complete":
								return taskItem.Complete;
							case "Contacts":
								return taskItem.Contacts;
							case "ContactNames":
								return taskItem.ContactNames;
							case "DateCompleted":
								return taskItem.DateCompleted;
							case "DelegationState":
								return taskItem.DelegationState;
							case "Delegator":
								return taskItem.Delegator;
							case "DueDate":
								return taskItem.DueDate;
							case "IsRecurring":
								return taskItem.IsRecurring;
							case "Ordinal":
								return taskItem.Ordinal;
							case "Owner":
								return taskItem.Owner;
							case "Ownership":
								return taskItem.Ownership;
							case "PercentComplete":
								return taskItem.PercentComplete;
							case "ReminderTime":
								return taskItem.ReminderTime;
							case "ReminderOverrideDefault":
								return taskItem.ReminderOverrideDefault;
							case "ReminderPlaySound":
								return taskItem.ReminderPlaySound;
							case "ReminderSet":
								return taskItem.ReminderSet;
							case "ReminderSoundFile":
								return taskItem.ReminderSoundFile;
							case "ResponseState":
								return taskItem.ResponseState;
							case "Role":
								return taskItem.Role;
							case "SchedulePlusPriority":
								return taskItem.SchedulePlusPriority;
							case "StartDate":
								return taskItem.StartDate;
							case "Status":
								return taskItem.Status;
							case "StatusOnCompletionRecipients":
								return taskItem.StatusOnCompletionRecipients;
							case "StatusUpdateRecipients":
								return taskItem.StatusUpdateRecipients;
							case "TeamTask":
								return taskItem.TeamTask;
							case "TotalWork":
								return taskItem.TotalWork;
							case "StoreId":
								return storeId;
							default:
								propertyFound = false;
								return null;
						}
					// Reached when itemName names the Recipient interface, which the constructor's
					// fallback sets when defaultType is that type.
					case "Microsoft.Office.Interop.Outlook.Recipient":
						propertyFound = true;
						switch( propertyName )
						{
							case "Address" :
								return recipientItem.Address;
							case "DisplayType" :
								return recipientItem.DisplayType;
							case "EntryID" :
								return recipientItem.EntryID;
							case "Index" :
								return recipientItem.Index;
							case "Name" :
								return recipientItem.Name;
							case "Resolved" :
								return recipientItem.Resolved;
							case "Type" :
								return recipientItem.Type;
							default:
								propertyFound = false;
								return null;
						}
					// Appointment entries cover timing, attendees, reminders and online-meeting
					// settings on top of the common item properties.
					case "Microsoft.Office.Interop.Outlook.AppointmentItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Class":
								return apptItem.Class;
							case "BillingInformation":
								return apptItem.BillingInformation;
							case "Body":
								return apptItem.Body;
							case "Categories":
								return apptItem.Categories;
							case "Companies":
								return apptItem.Companies;
							case "ConversationIndex":
								return apptItem.ConversationIndex;
							case "ConversationTopic":
								return apptItem.ConversationTopic;
							case "CreationTime":
								return apptItem.CreationTime;
							case "EntryID":
								return apptItem.EntryID;
							case "Importance":
								return apptItem.Importance;
							case "LastModificationTime":
								return apptItem.LastModificationTime;
							case "MessageClass":
								return apptItem.MessageClass;
							case "Mileage":
								return apptItem.Mileage;
							case "NoAging":
								return apptItem.NoAging;
							case "OutlookInternalVersion":
								return apptItem.OutlookInternalVersion;
							case "OutlookVersion":
								return apptItem.OutlookVersion;
							case "Saved":
								return apptItem.Saved;
							case "Sensitivity":
								return apptItem.Sensitivity;
							case "Size":
								return apptItem.Size;
							case "Subject":
								return apptItem.Subject;
							case "UnRead":
								return apptItem.UnRead;
							case "AllDayEvent":
								return apptItem.AllDayEvent;
							case "BusyStatus":
								return apptItem.BusyStatus;
							case "Duration":
								return apptItem.Duration;
							case "End":
								return apptItem.End;
							case "IsOnlineMeeting":
								return apptItem.IsOnlineMeeting;
							case "IsRecurring":
								return apptItem.IsRecurring;
							case "Location":
								return apptItem.Location;
							case "MeetingStatus":
								return apptItem.MeetingStatus;
							case "NetMeetingAutoStart":
								return apptItem.NetMeetingAutoStart;
							case "NetMeetingOrganizerAlias":
								return apptItem.NetMeetingOrganizerAlias;
							case "NetMeetingServer":
								return apptItem.NetMeetingServer;
							case "NetMeetingType":
								return apptItem.NetMeetingType;
							case "OptionalAttendees":
								return apptItem.OptionalAttendees;
							case "Organizer":
								return apptItem.Organizer;
							case "RecurrenceState":
								return apptItem.RecurrenceState;
							case "ReminderMinutesBeforeStart":
								return apptItem.ReminderMinutesBeforeStart;
							case "ReminderOverrideDefault":
								return apptItem.ReminderOverrideDefault;
							case "ReminderPlaySound":
								return apptItem.ReminderPlaySound;
							case "ReminderSet":
								return apptItem.ReminderSet;
							case "ReminderSoundFile":
								return apptItem.ReminderSoundFile;
							case "ReplyTime":
								return apptItem.ReplyTime;
							case "RequiredAttendees":
								return apptItem.RequiredAttendees;
							case "Resources":
								return apptItem.Resources;
							case "ResponseRequested":
								return apptItem.ResponseRequested;
							case "ResponseStatus":
								return apptItem.ResponseStatus;
							case "Start":
								return apptItem.Start;
							case "NetMeetingDocPathName":
								return apptItem.NetMeetingDocPathName;
							case "NetShowURL":
								return apptItem.NetShowURL;
							case "ConferenceServerAllowExternal":
								return apptItem.ConferenceServerAllowExternal;
							case "ConferenceServerPassword":
								return apptItem.ConferenceServerPassword;
							case "StoreId":
								return storeId;
							default:
								propertyFound = false;
								return null;
						}
					// Contact entries cover names, addresses, telephone numbers and the three
					// e-mail slots on top of the common item properties.
					case "Microsoft.Office.Interop.Outlook.ContactItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "Class":
								return contactItem.Class;
							case "BillingInformation":
								return contactItem.BillingInformation;
							case "Body":
								return contactItem.Body;
							case "Categories":
								return contactItem.Categories;
							case "Companies":
								return contactItem.Companies;
							case "ConversationIndex":
								return contactItem.ConversationIndex;
							case "ConversationTopic":
								return contactItem.ConversationTopic;
							case "CreationTime":
								return contactItem.CreationTime;
							case "EntryID":
								return contactItem.EntryID;
							case "Importance":
								return contactItem.Importance;
							case "LastModificationTime":
								return contactItem.LastModificationTime;
							case "MessageClass":
								return contactItem.MessageClass;
							case "Mileage":
								return contactItem.Mileage;
							case "NoAging":
								return contactItem.NoAging;
							case "OutlookInternalVersion":
								return contactItem.OutlookInternalVersion;
							case "OutlookVersion":
								return contactItem.OutlookVersion;
							case "Saved":
								return contactItem.Saved;
							case "Sensitivity":
								return contactItem.Sensitivity;
							case "Size":
								return contactItem.Size;
							case "Subject":
								return contactItem.Subject;
							case "UnRead":
								return contactItem.UnRead;
							case "Account":
								return contactItem.Account;
							case "Anniversary":
								return contactItem.Anniversary;
							case "AssistantName":
								return contactItem.AssistantName;
							case "AssistantTelephoneNumber":
								return contactItem.AssistantTelephoneNumber;
							case "Birthday":
								return contactItem.Birthday;
							case "Business2TelephoneNumber":
								return contactItem.Business2TelephoneNumber;
							case "BusinessAddress":
								return contactItem.BusinessAddress;
							case "BusinessAddressCity":
								return contactItem.BusinessAddressCity;
							case "BusinessAddressCountry":
								return contactItem.BusinessAddressCountry;
							case "BusinessAddressPostalCode":
								return contactItem.BusinessAddressPostalCode;
							case "BusinessAddressPostOfficeBox":
								return contactItem.BusinessAddressPostOfficeBox;
							case "BusinessAddressState":
								return contactItem.BusinessAddressState;
							case "BusinessAddressStreet":
								return contactItem.BusinessAddressStreet;
							case "BusinessFaxNumber":
								return contactItem.BusinessFaxNumber;
							case "BusinessHomePage":
								return contactItem.BusinessHomePage;
							case "BusinessTelephoneNumber":
								return contactItem.BusinessTelephoneNumber;
							case "CallbackTelephoneNumber":
								return contactItem.CallbackTelephoneNumber;
							case "CarTelephoneNumber":
								return contactItem.CarTelephoneNumber;
							case "Children":
								return contactItem.Children;
							case "CompanyAndFullName":
								return contactItem.CompanyAndFullName;
							case "CompanyLastFirstNoSpace":
								return contactItem.CompanyLastFirstNoSpace;
							case "CompanyLastFirstSpaceOnly":
								return contactItem.CompanyLastFirstSpaceOnly;
							case "CompanyMainTelephoneNumber":
								return contactItem.CompanyMainTelephoneNumber;
							case "CompanyName":
								return contactItem.CompanyName;
							case "ComputerNetworkName":
								return contactItem.ComputerNetworkName;
							case "CustomerID":
								return contactItem.CustomerID;
							case "Department":
								return contactItem.Department;
							case "Email1Address":
								return contactItem.Email1Address;
							case "Email1AddressType":
								return contactItem.Email1AddressType;
							case "Email1DisplayName":
								return contactItem.Email1DisplayName;
							case "Email1EntryID":
								return contactItem.Email1EntryID;
							case "Email2Address":
								return contactItem.Email2Address;
							case "Email2AddressType":
								return contactItem.Email2AddressType;
							case "Email2DisplayName":
								return contactItem.Email2DisplayName;
							case "Email2EntryID":
								return contactItem.Email2EntryID;
							case "Email3Address":
								return contactItem.Email3Address;
							case "Email3AddressType":
								return contactItem.Email3AddressType;
							case "Email3DisplayName":
								return contactItem.Email3DisplayName;
							case "Email3EntryID":
								return contactItem.Email3EntryID;
							case "FileAs":
								return contactItem.FileAs;
							case "FirstName":
								return contactItem.FirstName;
							case "FTPSite":
								return contactItem.FTPSite;
							case "FullName":
								return contactItem.FullName;
							case "FullNameAndCompany":
								return contactItem.FullNameAndCompany;
							case "Gender":
								return contactItem.Gender;
							case "GovernmentIDNumber":
								return contactItem.GovernmentIDNumber;
							case "Hobby":
								return contactItem.Hobby;
							case "Home2TelephoneNumber":
								return contactItem.Home2TelephoneNumber;
							case "HomeAddress":
								return contactItem.HomeAddress;
							case "HomeAddressCity":
								return contactItem.HomeAddressCity;
							case "HomeAddressCountry":
								return contactItem.HomeAddressCountry;
							case "HomeAddressPostalCode":
								return contactItem.HomeAddressPostalCode;
							case "HomeAddressPostOfficeBox":
								return contactItem.HomeAddressPostOfficeBox;
							case "HomeAddressState":
								return contactItem.HomeAddressState;
							case "HomeAddressStreet":
								return contactItem.HomeAddressStreet;
							case "HomeFaxNumber":
								return contactItem.HomeFaxNumber;
							case "HomeTelephoneNumber":
								return contactItem.HomeTelephoneNumber;
							case "Initials":
								return contactItem.Initials;
							case "InternetFreeBusyAddress":
								return contactItem.InternetFreeBusyAddress;
							case "ISDNNumber":
								return contactItem.ISDNNumber;
							case "JobTitle":
								return contactItem.JobTitle;
							case "Journal":
								return contactItem.Journal;
							case "Language":
								return contactItem.Language;
							case "LastFirstAndSuffix":
								return contactItem.LastFirstAndSuffix;
							case "LastFirstNoSpace":
								return contactItem.LastFirstNoSpace;
							case "LastFirstNoSpaceCompany":
								return contactItem.LastFirstNoSpaceCompany;
							case "LastFirstSpaceOnly":
								return contactItem.LastFirstSpaceOnly;
							case "LastFirstSpaceOnlyCompany":
								return contactItem.LastFirstSpaceOnlyCompany;
							case "LastName":
								return contactItem.LastName;
							case "LastNameAndFirstName":
								return contactItem.LastNameAndFirstName;
							case "MailingAddress":
								return contactItem.MailingAddress;
							case "MailingAddressCity":
								return contactItem.MailingAddressCity;
							case "MailingAddressCountry":
								return contactItem.MailingAddressCountry;
							case "MailingAddressPostalCode":
								return contactItem.MailingAddressPostalCode;
							case "MailingAddressPostOfficeBox":
								return contactItem.MailingAddressPostOfficeBox;
							case "MailingAddressState":
								return contactItem.MailingAddressState;
							case "MailingAddressStreet":
								return contactItem.MailingAddressStreet;
							case "ManagerName":
								return contactItem.ManagerName;
							case "MiddleName":
								return contactItem.MiddleName;
							case "MobileTelephoneNumber":
								return contactItem.MobileTelephoneNumber;
							case "NetMeetingAlias":
								return contactItem.NetMeetingAlias;
							case "NetMeetingServer":
								return contactItem.NetMeetingServer;
							case "NickName":
								return contactItem.NickName;
							case "OfficeLocation":
								return contactItem.OfficeLocation;
							case "OrganizationalIDNumber":
								return contactItem.OrganizationalIDNumber;
							case "OtherAddress":
								return contactItem.OtherAddress;
							case "OtherAddressCity":
								return contactItem.OtherAddressCity;
							case "OtherAddressCountry":
								return contactItem.OtherAddressCountry;
							case "OtherAddressPostalCode":
								return contactItem.OtherAddressPostalCode;
							case "OtherAddressPostOfficeBox":
								return contactItem.OtherAddressPostOfficeBox;
							case "OtherAddressState":
								return contactItem.OtherAddressState;
							case "OtherAddressStreet":
								return contactItem.OtherAddressStreet;
							case "OtherFaxNumber":
								return contactItem.OtherFaxNumber;
							case "OtherTelephoneNumber":
								return contactItem.OtherTelephoneNumber;
							case "PagerNumber":
								return contactItem.PagerNumber;
							case "PersonalHomePage":
								return contactItem.PersonalHomePage;
							case "PrimaryTelephoneNumber":
								return contactItem.PrimaryTelephoneNumber;
							case "Profession":
								return contactItem.Profession;
							case "RadioTelephoneNumber":
								return contactItem.RadioTelephoneNumber;
							case "ReferredBy":
								return contactItem.ReferredBy;
							case "SelectedMailingAddress":
								return contactItem.SelectedMailingAddress;
							case "Spouse":
								return contactItem.Spouse;
							case "Suffix":
								return contactItem.Suffix;
							case "TelexNumber":
								return contactItem.TelexNumber;
							case "Title":
								return contactItem.Title;
							case "TTYTDDTelephoneNumber":
								return contactItem.TTYTDDTelephoneNumber;
							case "User1":
								return contactItem.User1;
							case "User2":
								return contactItem.User2;
							case "User3":
								return contactItem.User3;
							case "User4":
								return contactItem.User4;
							case "UserCertificate":
								return contactItem.UserCertificate;
							case "WebPage":
								return contactItem.WebPage;
							case "YomiCompanyName":
								return contactItem.YomiCompanyName;
							case "YomiFirstName":
								return contactItem.YomiFirstName;
							case "YomiLastName":
								return contactItem.YomiLastName;
							case "StoreId":
								return storeId;
							default:
								propertyFound = false;
								return null;
						}
					// The constructor never produces this type name, so this branch is reached
					// only when a caller passes this exact string.
					case "Microsoft.Office.Interop.Outlook.AttachmentItemClass":
						propertyFound = true;
						switch( propertyName )
						{
							case "DisplayName":
								return attachItem.DisplayName;
							case "FileName":
								return attachItem.FileName;
							case "Index":
								return attachItem.Index;
							case "PathName":
								return attachItem.PathName;
							case "Position":
								return attachItem.Position;
							case "Type":
								return attachItem.Type;
							default:
								propertyFound = false;
								return null;
						}
					// Taken for a null key and for keys without a branch, including the
					// OutlookAttachment and OutlookRecipient names and the "Redemption.Attachment"
					// and "Redemption.SafeRecipient" keys.
					default:
						propertyFound = false;
						return null;
				}
			}
			catch( Exception e )
			{
				ExceptionHandler.HandleMethodException( "Error getting column value from base object", e );
				throw e;
			}
		}
	}
}
