using System;
using System.Runtime.InteropServices;
using MetaDataExceptionManagement;

using Redemption;

namespace OutlookLibraries{
	/// <summary>
	/// A wrapper class around the recipient object to provide easier access to the recipient's properties.
	/// </summary>
	public class OutlookRecipient{
		/// <summary>
		/// Exactly one of these two fields is set, depending on which constructor was used. Every
		/// property reads the live object when it exists and falls back to the row otherwise.
		/// </summary>
		private Redemption.SafeRecipientClass baseRecipient = null;
		private OutlookSchema.RecipientItemRow recipRow = null;
		/// <summary>
		/// The address of the recipient of the outlook item
		/// </summary>
		public string Address
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.Address;
                return recipRow.Address;
			}
		}

		/// <summary>
		/// This property returns the Microsoft Outlook object class of a Recipient object
		/// </summary>
		public int Class
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.Class;
                // A wrapper built from a row always reports this fixed value, because the row
                // stores no class.
                return 4;
			}
		}

		/// <summary>
		/// This property returns the addressee display type of a Recipient object
		/// </summary>
		public int DisplayType
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.DisplayType;
                // A wrapper built from a row always reports 0, because the row stores no display
                // type.
                return 0;
			}
		}

		/// <summary>
		/// The EntryID value identifies a Recipient object in a recipient table 
		/// and is guaranteed not to change while the Recipient object exists.
		/// </summary>
		public string EntryID
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.EntryID;
                return recipRow.EntryID;
			}
		}

		/// <summary>
		///  Provides the index of the Recipient object within the recipient collection.
		/// </summary>
		public int Index
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.Index;
                return recipRow.Index;
			}
		}

		/// <summary>
		/// The Name of the recipient of the outlook item
		/// </summary>
		public string Name
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.Name;
                return recipRow.Name;
			}
		}

		/// <summary>
		/// Provides the containing Recipients collection for a Recipient object.
		/// </summary>
		public string ParentID
		{
			get
			{
                if (this.baseRecipient != null)
                {
                    // The live parent is asked for its EntryID by member name. The row variant
                    // returns the stored ParentID instead.
                    object recParent = baseRecipient.Parent;
                    string parID = (string)OutlookUtilityLibrary.GetDataObjectMember(recParent, "EntryID");
                    return parID;
                }
                return recipRow.ParentID;
			}
		}

		/// <summary>
		/// Determines whether the contact information has been verified for the Recipient object
		/// </summary>
		public bool Resolved
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.Resolved;
                return recipRow.Resolved;
			}
		}

		/// <summary>
		/// Indicates the recipient type associated with the Microsoft Outlook Recipient
		/// </summary>
		public int Type
		{
			get
			{
                if (this.baseRecipient != null)
                    return baseRecipient.Type;
                return recipRow.Type;
			}
		}

		/// <summary>
		/// This constructor takes an outlook Recipient object and wraps it into a convenient interface
		/// </summary>
		/// <param name="outlookRecipient"></param>
		public OutlookRecipient(object outlookRecipient){
			try{
				if (outlookRecipient == null){
					throw new System.ArgumentNullException("Null Attachment Object passed to OutlookRecipient Constructor");
				}

				// The cast throws InvalidCastException for any other type. That exception is
				// reported and rethrown like the null case.
				this.baseRecipient = (Redemption.SafeRecipientClass)outlookRecipient;
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating outlook recipient object", e);
				throw e;
			}
		}

		/// <summary>
		/// This constructor takes a row containing recipient schema and wraps
		/// it into an appropriate interface
		/// </summary>
		/// <param name="row">a recipient row to wrap as a OutlookRecipient</param>
		public OutlookRecipient(OutlookSchema.RecipientItemRow row){
			try{
                if (row == null)
                {
                    throw new ArgumentNullException("row");
                }

                this.recipRow = row;
			}
			catch (Exception e){
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error creating outlook recipient object from row", e);
				throw e;
			}
		}

		/// <summary>
		/// Frees up memory and dereferences the recipient object in preparation for garbage collection
		/// </summary>
		~OutlookRecipient(){
			try{
                if (this.baseRecipient != null)
                {
				    // Setting the field to null afterwards stops a second release when both
				    // Dispose and the finalizer run.
				    OutlookUtilityLibrary.ReleaseComObject(this.baseRecipient);
                }
				this.baseRecipient = null;
			}
			catch{}
		}

		/// <summary>
		/// Frees up memory and dereferences the recipient object in preparation for garbage collection
		/// </summary>
		public void Dispose(){
			// Calling this more than once is harmless, because the field is nulled after the first
			// release.
			try{
                if (this.baseRecipient != null)
                {
                    OutlookUtilityLibrary.ReleaseComObject(this.baseRecipient);
                }
				this.baseRecipient = null;
			}
			catch{}
		}
	}
}
