using Outlook = Microsoft.Office.Interop.Outlook;

using System;
using System.Runtime.InteropServices;

using MetaDataExceptionManagement;

namespace OutlookLibraries
{
	/// <summary>
	/// OutlookAttachment isolates the complexity of dealign with the 
	/// Attachment Object directly with a Wrapper.
	/// </summary>
	public class OutlookAttachment
    {

		private Redemption.Attachment baseAttachmentObj;

        public int Class // Read only property.
        {
			get {return this.baseAttachmentObj.Class; }
        }

        public string DisplayName  // Read only property.
        {
            get {return this.baseAttachmentObj.DisplayName; }
        }

        public string FileName  // Read only property.
        {
            get { return this.baseAttachmentObj.FileName; }
        }

        public int Index // Read only property.
        {
            get { return this.baseAttachmentObj.Index; }
        }

        public string ParentID // Read only property.
        {
            get { 
                object parentObj = this.baseAttachmentObj.Parent;

                // This is actually of course the parent's entryID.
                string id = (string) OutlookUtilityLibrary.GetDataObjectMember(parentObj, "EntryID");
                
                return id; 
            }
        }

        public string PathName // Read Only property, returns the Attachment file name with full path.
        {
            get 
            {
                // Embedded items and OLE objects return null here instead of a path, so callers
                // must handle a null value.
                if (this.baseAttachmentObj.Type == (int) Outlook.OlAttachmentType.olEmbeddeditem || this.baseAttachmentObj.Type == (int) Outlook.OlAttachmentType.olOLE)
                {
                    return null;
                }
                else
                {
                    return this.baseAttachmentObj.PathName;
                }
            }
        }

        /// <summary>
        /// Position property returns the relative position of the attachment within the mail item.
        /// The line number where the file attachment icon appears in the Read Pane and Open Form header.
        /// The character offset within the body of the message where the OLE object attachment should be rendered.
        /// </summary>
        public int Position // Read only property.
        {
            get { return this.baseAttachmentObj.Position; }
        }

        public int Size // Read only property.
        {
            get { return this.baseAttachmentObj.Size; }
        }

        public int Type
        {
            get { return this.baseAttachmentObj.Type; }
        }


        /// <summary>
        /// Attachment Object Constructor.
        /// </summary>
        /// <param name="outlookAttachment"></param>
        public OutlookAttachment( object outlookAttachment)
        {
            try
            {
                if (outlookAttachment == null)
                {
                    throw new ArgumentNullException("Null Attachment Object passed to OutlookAttachment Constructor");
                }

				// A non-null object that is not a Redemption attachment fails this cast with
				// InvalidCastException, which is logged and rethrown.
				this.baseAttachmentObj = (Redemption.Attachment) outlookAttachment;
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException(
                    "Error creating outlook attachment object", e);

                throw e;
            }
        }

        /// <summary>
        /// The COM reference is released on the finalizer thread, so release time depends on
        /// garbage collection; an exception here is only logged, since one thrown from a finalizer
        /// ends the process.
        /// </summary>
        ~OutlookAttachment()
        {
            try
            {
				OutlookUtilityLibrary.ReleaseComObject(this.baseAttachmentObj);
				this.baseAttachmentObj  = null;
            }
            catch(Exception e)
            {
                ExceptionHandler.HandleMethodException(
                    "Error destroying attachment object", e);
            }
        }

		public void SaveAsFile(string fileName)
		{ 
			try
			{
                // Whitespace-only names are treated as missing.
                if (fileName == null || fileName.Trim().Length == 0)
                {
                    throw new ArgumentNullException("fileName");
                }

                // Once the finalizer has cleared the wrapped object, saving silently does nothing.
                if (this.baseAttachmentObj != null)
                {
					this.baseAttachmentObj.SaveAsFile(fileName);
                }
            }
            catch (Exception e)
            {
                ExceptionHandler.HandleMethodException(
                    "Error opening attachment for item", e);

                throw e;
            }
        }
    }
}
