/*
 * Wraps the Simple MAPI functions in MAPI32.dll behind static methods. Each wrapper calls the
 * native entry point, passes zero for every reserved argument and returns the raw integer status,
 * which GetMapiErrorMessage turns into text. Messages travel as MapiMessage objects that hold
 * recipient and attachment lists. MarshalMapiMessageToPtr copies such an object into unmanaged
 * MAPIMessageHelper, MAPIRecipientHelper and MAPIAttachmentHelper records, and
 * MarshalPtrToMapiMessage reads such memory back. MapiLogon fills a session handle that the other
 * wrappers take as their first argument. Every public static method reports exceptions to
 * ExceptionHandler and rethrows them.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32;
using MetaDataExceptionManagement;

namespace Win32Library
{
  public class MapiLibrary
  {
    #region  Mapi Unsafe Library Functions

    /// <summary>
    /// CharSet.Ansi marshals the string arguments as single-byte strings, which matches the LPStr
    /// fields of the helper records below.
    /// </summary>
    [DllImport("MAPI32.dll", CharSet = CharSet.Ansi)]
    private static extern int MAPILogon(IntPtr handle, string user, string password, int flags, int reserved, ref IntPtr session);

    [DllImport("MAPI32.dll")]
    private static extern int MAPILogoff(IntPtr session, IntPtr handle, int flags, int reserved);

    /// <summary>
    /// On return MAPI fills newRecipientCount and newRecipients with a list it allocated itself, so
    /// that list must be released with MAPIFreeBuffer.
    /// </summary>
    [DllImport("MAPI32.dll", CharSet = CharSet.Ansi)]
    private static extern int MAPIAddress(IntPtr session, IntPtr handle, string caption, int editfields, string labels, int recipientcount, IntPtr recipients, int flags, int reserved, ref int newRecipientCount, ref IntPtr newRecipients);

    /// <summary>
    /// messagePtr receives a MAPI-owned buffer; it is released with MAPIFreeBuffer and not
    /// FreeHGlobal.
    /// </summary>
    [DllImport("MAPI32.dll", CharSet = CharSet.Ansi)]
    private static extern int MAPIReadMail(IntPtr session, IntPtr handle, string messageId, int flags, int reserved, ref IntPtr messagePtr);

    /// <summary>
    /// Releases only memory that MAPI allocated; blocks built by this class with AllocHGlobal are
    /// freed with FreeHGlobal instead.
    /// </summary>
    [DllImport("MAPI32.dll")]
    private static extern int MAPIFreeBuffer(IntPtr bufferPtr);

    [DllImport("MAPI32.dll", CharSet = CharSet.Ansi)]
    private static extern int MAPIDeleteMail(IntPtr session, IntPtr handle, string messageId, int flags, int reserved);

    [DllImport("MAPI32.dll")]
    private static extern int MAPISendMail(IntPtr session, IntPtr handle, IntPtr message, int flags, int reserved);

    /// <summary>
    /// The native call writes the found identifier into messageId in place, so the StringBuilder
    /// must already have enough capacity.
    /// </summary>
    [DllImport("MAPI32.dll", CharSet = CharSet.Ansi)]
    private static extern int MAPIFindNext(IntPtr session, IntPtr handle, string messageType, string seedMessageId, int flags, int reserved, StringBuilder messageId);
    #endregion

    #region  Managed Method Calls

    /// <summary>
    /// Bit values that are OR-ed together into the int flags argument of MapiLogon.
    /// </summary>
    public enum MAPILogonFlags
    {
      LogonUI = 0X00000001,
      NewSession = 0X00000002,
      ExtendedUI = 0X00000020,
      ForceDownload = 0X00001000,
      PasswordUI = 0X00020000
    }

    /// <summary>
    /// Bit values for the flags argument of MapiFindNext; they can be combined with |.
    /// </summary>
    public enum MAPIFindNextFlags
    {
      MAPIUnreadOnly = 0X00000020,
      MAPIGuaranteeFiFo = 0X00000100,
      MAPILongMsgID = 0X00004000
    }

    public enum MAPISendMailFlags
    {
      LogonUI = 0X00000001,
      NewSession = 0X00000002,
      Dialog = 0X00000008
    }

    /// <summary>
    /// Bit values for the flags argument of MapiReadMail.
    /// </summary>
    public enum MAPIReadMailFlags
    {
      MAPIEnvelopeOnly = 0X00000040,
      MAPIPeek = 0X00000080,
      MAPIBodyAsFile = 0X00000200,
      MAPISupressAttachments = 0X00000800
    }

    /// <summary>
    /// Values stored in RecipientType and recipClass: 0 is Originator, 1 To, 2 CC and 3 BCC.
    /// </summary>
    public enum MAPIRecipientFlags
    {
      Originator = 0,
      To,
      CC,
      BCC
    }

    /// <summary>
    /// Bits of MAPIMessageHelper.flags; the marshalling methods map them to and from the Unread,
    /// ReceiptRequested and Sent booleans.
    /// </summary>
    public enum MAPIMessageFlags
    {
      MAPIUnread = 0X00000001,
      MAPIReceiptRequested = 0X00000002,
      MAPISent = 0X00000004
    }

    /// <summary>
    /// Field order and types define the unmanaged message layout, so reordering fields changes
    /// every offset. DeallocMAPIMessageHelperPtr looks up originator, recipCount, recips, fileCount
    /// and files by name through Marshal.OffsetOf. Renaming any of them makes that lookup fail at
    /// run time, and the failure is swallowed there.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    private class MAPIMessageHelper
    {
      public int reserved;
      [MarshalAs(UnmanagedType.LPStr)]
      public string subject;
      [MarshalAs(UnmanagedType.LPStr)]
      public string noteText;
      [MarshalAs(UnmanagedType.LPStr)]
      public string messageType;
      [MarshalAs(UnmanagedType.LPStr)]
      public string dateReceived;
      [MarshalAs(UnmanagedType.LPStr)]
      public string conversationID;
      public int flags;
      /// <summary>
      /// originator points to a single MAPIRecipientHelper, recips to recipCount contiguous
      /// recipient records, and files to fileCount contiguous attachment records.
      /// </summary>
      public IntPtr originator;
      public int recipCount;
      public IntPtr recips;
      public int fileCount;
      public IntPtr files;
    }


    /// <summary>
    /// Unmanaged recipient layout; entryID is a raw pointer to eIDSize bytes and marshalling copies
    /// only the pointer value, not the bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    private class MAPIRecipientHelper
    {
      public int reserved;
      public int recipClass;
      [MarshalAs(UnmanagedType.LPStr)]
      public string name;
      [MarshalAs(UnmanagedType.LPStr)]
      public string address;
      public int eIDSize;
      public IntPtr entryID;
    }

    /// <summary>
    /// Unmanaged attachment layout; type is a raw pointer that is passed through unchanged in both
    /// directions.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    private class MAPIAttachmentHelper
    {
      public int reserved;
      public int flags;
      public int position;
      [MarshalAs(UnmanagedType.LPStr)]
      public string path;
      [MarshalAs(UnmanagedType.LPStr)]
      public string name;
      public IntPtr type;
    }

    /// <summary>
    /// Managed form of a message. The wrappers copy it field by field through MAPIMessageHelper
    /// rather than marshal it directly. MessageId has no native field and is set only by
    /// MapiReadMail from its argument.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public class MapiMessage
    {
      internal int Reserved;
      public string Subject;
      public string Body;
      public string MessageType;
      public string DateReceived;
      public string ConversationId;
      public string MessageId;
      public bool Unread;
      public bool ReceiptRequested;
      public bool Sent;
      public MapiRecipient Sender;
      public MapiRecipientList Recipients;
      public MapiAttachmentList Attachments;

      /// <summary>
      /// Recipients and Attachments start as empty lists, so the marshalling code can read their
      /// Count without checking for null.
      /// </summary>
      public MapiMessage()
      {
        try
        {
          Reserved = 0;
          Subject = null;
          Body = null;
          MessageType = null;
          DateReceived = null;
          ConversationId = null;
          MessageId = null;
          Unread = false;
          ReceiptRequested = false;
          Sent = false;
          Sender = null;
          Recipients = new MapiRecipientList();
          Attachments = new MapiAttachmentList();
        }
        catch (Exception exception)
        {
          ExceptionHandler.HandleMethodException("Error creating new mapi message class", exception);
          throw;
        }
      }
    }

    [StructLayout(LayoutKind.Sequential)]
    public class MapiRecipient
    {
      internal int Reserved;
      public int RecipientType;
      public string Name;
      public string Address;
      /// <summary>
      /// EntryID and its length are internal, so code outside this assembly cannot set them;
      /// MapiReadMail zeroes both on every recipient it returns.
      /// </summary>
      internal int EntryIDLength;
      internal IntPtr EntryID;

      /// <summary>
      /// RecipientType 0 is Originator in MAPIRecipientFlags, so a recipient that is added without
      /// setting its type is marshalled with the originator class.
      /// </summary>
      public MapiRecipient()
      {
        Reserved = 0;
        RecipientType = 0;
        Name = null;
        Address = null;
        EntryIDLength = 0;
        EntryID = new IntPtr(0);
      }
    }

    /// <summary>
    /// Managed form of an attachment; Type defaults to a zero pointer and is copied as a raw
    /// pointer by the marshalling methods.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public class MapiAttachment
    {
      internal int Reserved;
      public int AttachmentFlags;
      public int Position;
      public string Path;
      public string Name;
      internal IntPtr Type;

      public MapiAttachment()
      {
        try
        {
          Reserved = 0;
          AttachmentFlags = 0;
          Position = 0;
          Path = null;
          Name = null;
          Type = new IntPtr(0);
        }
        catch (Exception exception)
        {
          ExceptionHandler.HandleMethodException("Error creating new mapi attachment class", exception);
          throw;
        }
      }
    }

    /// <summary>
    /// Typed list over ArrayList. Add returns the same instance, so callers can add a recipient and
    /// then set its fields. The hiding indexer casts each element to MapiRecipient and has only a
    /// getter.
    /// </summary>
    public class MapiRecipientList : ArrayList
    {
      public MapiRecipient Add(MapiRecipient item)
      {
        base.Add(item);
        return item;
      }

      public new MapiRecipient this[int index]
      {
        get { return (MapiRecipient)base[index]; }
      }
    }

    /// <summary>
    /// Same pattern as MapiRecipientList: Add returns the added attachment, and the read-only
    /// indexer casts elements to MapiAttachment.
    /// </summary>
    public class MapiAttachmentList : ArrayList
    {
      public MapiAttachment Add(MapiAttachment item)
      {
        base.Add(item);
        return item;
      }

      public new MapiAttachment this[int index]
      {
        get { return (MapiAttachment)base[index]; }
      }
    }

    /// <summary>
    /// Maps the status codes returned by the wrappers to text; codes 0 through 26 have their own
    /// entries and any other value falls to the default case, so 30 yields "Unknown error (30)".
    /// </summary>
    public static string GetMapiErrorMessage(int mapiErrorCode)
    {
      string errorMessage;
      try
      {
        switch (mapiErrorCode)
        {
          case 0:
            errorMessage = "Successfully completed";
            break;
          case 1:
            errorMessage = "User canceled";
            break;
          case 2:
            errorMessage = "General MAPI failure";
            break;
          case 3:
            errorMessage = "MAPI login failed";
            break;
          case 4:
            errorMessage = "Disk full";
            break;
          case 5:
            errorMessage = "Insufficient memory";
            break;
          case 6:
            errorMessage = "Access denied";
            break;
          case 7:
            errorMessage = "Unknown MAPI Error (7)";
            break;
          case 8:
            errorMessage = "Too many sessions open";
            break;
          case 9:
            errorMessage = "Too many attachments";
            break;
          case 10:
            errorMessage = "Too many recipients";
            break;
          case 11:
            errorMessage = "Specified attachment was not found";
            break;
          case 12:
            errorMessage = "Attachment open failure";
            break;
          case 13:
            errorMessage = "Attachment write failure";
            break;
          case 14:
            errorMessage = "Unknown recipient";
            break;
          case 15:
            errorMessage = "Bad recipient type";
            break;
          case 16:
            errorMessage = "No messages";
            break;
          case 17:
            errorMessage = "Invalid message";
            break;
          case 18:
            errorMessage = "Text too large";
            break;
          case 19:
            errorMessage = "Invalid session";
            break;
          case 20:
            errorMessage = "Type not supported";
            break;
          case 21:
            errorMessage = "Recipient was ambiguous";
            break;
          case 22:
            errorMessage = "Message in use";
            break;
          case 23:
            errorMessage = "Network failure";
            break;
          case 24:
            errorMessage = "Invalid edit field";
            break;
          case 25:
            errorMessage = "Invalid recipients";
            break;
          case 26:
            errorMessage = "Not supported";
            break;
          default:
            errorMessage = "Unknown error (" + Convert.ToString(mapiErrorCode) + ")";
            break;
        }
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error getting mapi error message", exception);
        throw;
      }
      return errorMessage;
    }

    /// <summary>
    /// Reads the default value of HKLM\Software\Clients\Mail. If the key is missing, OpenSubKey
    /// returns null and the next call throws NullReferenceException, which is reported and
    /// rethrown. A key with no default value yields null.
    /// </summary>
    public static string GetMapiDefaultClientName()
    {
      try
      {
        RegistryKey registryKey = Registry.LocalMachine;
        RegistryKey mailRegistryKey = registryKey.OpenSubKey("Software\\Clients\\Mail");
        mailRegistryKey.GetValueNames();
        string s = (String)(mailRegistryKey.GetValue(""));
        return s;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error getting default mapi client name", exception);
        throw;
      }
    }

    /// <summary>
    /// flags takes MAPILogonFlags bits; the native call writes the new session handle into session,
    /// and the status is returned unchanged, with 0 meaning success.
    /// </summary>
    public static int MapiLogon(IntPtr handle, string user, string password, int flags, ref IntPtr session)
    {
      try
      {
        int returnValue = MAPILogon(handle, user, password, flags, 0, ref session);
        return (returnValue);
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error logging on to mapi session", exception);
        throw;
      }
    }

    /// <summary>
    /// Ends the session obtained from MapiLogon and returns the native status unchanged.
    /// </summary>
    public static int MapiLogoff(IntPtr session, IntPtr handle, int flags)
    {
      try
      {
        int returnValue = MAPILogoff(session, handle, flags, 0);
        return (returnValue);
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error logging off of mapi session", exception);
        throw;
      }
    }

    /// <summary>
    /// recipients is an unmanaged pointer supplied by the caller, for example from
    /// MarshalMapiRecipientToPtr. The list that MAPI returns is freed before returning, so only the
    /// status code reaches the caller.
    /// </summary>
    public static int MapiAddress(IntPtr session, IntPtr handle, string caption, int editfields, string labels, int recipientcount, IntPtr recipients, int flags)
    {
      try
      {
        int newRecipientCount = 0;
        IntPtr newRecipients = IntPtr.Zero;
        int returnValue = MAPIAddress(session, handle, caption, editfields, labels, recipientcount, recipients, flags, 0, ref newRecipientCount, ref newRecipients);
        // The release is skipped when MAPI handed back no list, which leaves the pointer at its
        // initial zero.
        if (newRecipients != IntPtr.Zero)
          MAPIFreeBuffer(newRecipients);
        return (returnValue);
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error getting mapi address", exception);
        throw;
      }
    }

    /// <summary>
    /// On failure, or when MAPI hands back no buffer, message is set to null and the native status
    /// is returned. On success, PtrToStructure has already copied every string into managed memory,
    /// so the native buffer can be freed. The returned value then becomes the MAPIFreeBuffer
    /// status.
    /// </summary>
    public static int MapiReadMail(IntPtr session, IntPtr handle, string messageId, int flags, ref MapiMessage message)
    {
      try
      {
        IntPtr messagePtr = IntPtr.Zero;
        int returnValue = MAPIReadMail(session, handle, messageId, flags, 0, ref messagePtr);
        if (returnValue != 0 || messagePtr == IntPtr.Zero)
        {
          message = null;
        }
        else
        {
          message = MarshalPtrToMapiMessage(messagePtr);
          message.MessageId = messageId;
          // Entry IDs point into the buffer freed below, so they are not kept.
          ClearEntryID(message.Sender);
          foreach (MapiRecipient recipient in message.Recipients)
            ClearEntryID(recipient);
          // Replaces the read status with the free status, so a successful read followed by a
          // failed free reports the free's error code.
          returnValue = MAPIFreeBuffer(messagePtr);
        }
        return returnValue;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error reading mail", exception);
        throw;
      }
    }

    /// <summary>
    /// Zeroes the entry ID pointer and length of one recipient; a null recipient, such as a message
    /// with no sender, is ignored.
    /// </summary>
    private static void ClearEntryID(MapiRecipient recipient)
    {
      if (recipient == null)
        return;
      recipient.EntryID = IntPtr.Zero;
      recipient.EntryIDLength = 0;
    }

    /// <summary>
    /// Passes messageId and flags straight to MAPIDeleteMail and returns its status.
    /// </summary>
    public static int MapiDeleteMail(IntPtr session, IntPtr handle, string messageId, int flags)
    {
      try
      {
        int returnValue = MAPIDeleteMail(session, handle, messageId, flags, 0);
        return returnValue;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error deleting mail", exception);
        throw;
      }
    }

    /// <summary>
    /// Builds the unmanaged message, sends it, then releases it. A null message marshals to a zero
    /// pointer, which is passed to MAPI, and the release step then does nothing.
    /// </summary>
    public static int MapiSendMail(IntPtr session, IntPtr handle, MapiMessage message, int flags)
    {
      try
      {
        IntPtr messagePtr = IntPtr.Zero;
        messagePtr = MarshalMapiMessageToPtr(message);
        int returnValue = MAPISendMail(session, handle, messagePtr, flags, 0);
        // The unmanaged tree was allocated by this class, so it is released with
        // DeallocMAPIMessageHelperPtr and not MAPIFreeBuffer.
        DeallocMAPIMessageHelperPtr(messagePtr);
        return returnValue;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error sending mail", exception);
        throw;
      }
    }

    /// <summary>
    /// Returns in messageId the identifier that MAPI writes into a buffer of 600 characters.
    /// Passing a returned identifier back as seedMessageId continues the search from that message.
    /// </summary>
    public static int MapiFindNext(IntPtr session, IntPtr handle, string messageType, string seedMessageId, int flags, ref string messageId)
    {
      try
      {
        StringBuilder sb = new StringBuilder(600);
        int returnValue = MAPIFindNext(session, handle, messageType, seedMessageId, flags, 0, sb);
        messageId = sb.ToString();
        return returnValue;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error find next", exception);
        throw;
      }
    }

    /// <summary>
    /// Releases a tree built by MarshalMapiMessageToPtr. DestroyStructure frees the LPStr strings
    /// that StructureToPtr allocated, and FreeHGlobal frees each block. Child blocks are freed
    /// first because their pointers are read from the parent block. Use it only on pointers from
    /// MarshalMapiMessageToPtr, never on buffers from MAPI.
    /// </summary>
    private static void DeallocMAPIMessageHelperPtr(IntPtr pNativeData)
    {
      // Offset of the originator pointer within MAPIMessageHelper
      int recipientOffset = (int)Marshal.OffsetOf(typeof(MAPIMessageHelper), "originator");

      // Offset of the recipient count within MAPIMessageHelper
      int filesOffset = (int)Marshal.OffsetOf(typeof(MAPIMessageHelper), "recipCount");

      try
      {
        // Don't throw any errors...try to free as much memory as possible
        if (pNativeData != IntPtr.Zero)
        {
          // Parse out direct structure variables
          IntPtr originatorPtr = Marshal.ReadIntPtr(pNativeData, recipientOffset);
          if (originatorPtr != IntPtr.Zero)
          {
            Marshal.DestroyStructure(originatorPtr, typeof(MAPIRecipientHelper));
            Marshal.FreeHGlobal(originatorPtr);
          }
          // Parse out Recipients
          int fileCount = Marshal.ReadInt32(pNativeData, filesOffset);
          // The recipient array is one allocation: with two recipients of size s at p, the loop
          // destroys the records at p and p+s, then frees p once.
          IntPtr pNativeIndexRecips = Marshal.ReadIntPtr(pNativeData, (int)Marshal.OffsetOf(typeof(MAPIMessageHelper), "recips"));
          IntPtr indexRecips = pNativeIndexRecips;
          int recipientSize = Marshal.SizeOf(typeof(MAPIRecipientHelper));

          if (pNativeIndexRecips != IntPtr.Zero)
          {
            for (int i = 0; i < fileCount; i++)
            {
              Marshal.DestroyStructure(indexRecips, typeof(MAPIRecipientHelper));
              indexRecips = indexRecips + recipientSize;
            }
            Marshal.FreeHGlobal(pNativeIndexRecips);
          }

          // Parse out Files
          int attachmentCount = Marshal.ReadInt32(pNativeData, (int)Marshal.OffsetOf(typeof(MAPIMessageHelper), "fileCount"));
          // Attachments are walked the same way, stepping by the attachment record size, and the
          // block is freed once.
          IntPtr pNativeIndexFiles = Marshal.ReadIntPtr(pNativeData, (int)Marshal.OffsetOf(typeof(MAPIMessageHelper), "files"));
          IntPtr indexFiles = pNativeIndexFiles;
          int attachmentSize = Marshal.SizeOf(typeof(MAPIAttachmentHelper));

          if (pNativeIndexFiles != IntPtr.Zero)
          {
            for (int i = 0; i < attachmentCount; i++)
            {
              Marshal.DestroyStructure(indexFiles, typeof(MAPIAttachmentHelper));
              indexFiles = indexFiles + attachmentSize;
            }
            Marshal.FreeHGlobal(pNativeIndexFiles);
          }

          // The message record is destroyed last; this frees its strings but not its IntPtr
          // fields, which is why those blocks were freed above.
          Marshal.DestroyStructure(pNativeData, typeof(MAPIMessageHelper));
          Marshal.FreeHGlobal(pNativeData);
        }
      }
      catch
      {

      }
    }

    /// <summary>
    /// Copies a managed message into freshly allocated unmanaged memory laid out as
    /// MAPIMessageHelper, with separate blocks for the sender, the recipient array and the
    /// attachment array. A null message returns a zero pointer. MapiSendMail releases the result
    /// with DeallocMAPIMessageHelperPtr.
    /// </summary>
    public static IntPtr MarshalMapiMessageToPtr(MapiMessage message)
    {
      try
      {
        if (message != null)
        {
          IntPtr pNativeData = Marshal.AllocHGlobal((Marshal.SizeOf(typeof(MAPIMessageHelper))));
          MAPIMessageHelper messageHelper = new MAPIMessageHelper();

          messageHelper.reserved = message.Reserved;
          messageHelper.subject = message.Subject;
          messageHelper.noteText = message.Body;
          messageHelper.messageType = message.MessageType;
          messageHelper.dateReceived = message.DateReceived;
          messageHelper.conversationID = message.ConversationId;
          // Flags are rebuilt from the booleans; for example Unread and Sent give 0x1 | 0x4 = 0x5.
          messageHelper.flags = 0;
          if (message.Unread)
            messageHelper.flags = messageHelper.flags | (int)MAPIMessageFlags.MAPIUnread;
          if (message.Sent)
            messageHelper.flags = messageHelper.flags | (int)MAPIMessageFlags.MAPISent;
          if (message.ReceiptRequested)
            messageHelper.flags = messageHelper.flags | (int)MAPIMessageFlags.MAPIReceiptRequested;

          IntPtr originatorIntPtr = IntPtr.Zero;
          int recipientSize = Marshal.SizeOf(typeof(MAPIRecipientHelper));
          MAPIRecipientHelper maRecipientHelper;

          if (message.Sender != null)
          {
            // The sender gets its own block; without a sender, originator stays zero.
            originatorIntPtr = Marshal.AllocHGlobal((recipientSize));
            maRecipientHelper = new MAPIRecipientHelper();
            maRecipientHelper.reserved = message.Sender.Reserved;
            maRecipientHelper.recipClass = message.Sender.RecipientType;
            maRecipientHelper.name = message.Sender.Name;
            maRecipientHelper.address = message.Sender.Address;
            maRecipientHelper.eIDSize = message.Sender.EntryIDLength;
            maRecipientHelper.entryID = message.Sender.EntryID;

            // The last argument is false because fresh memory holds no earlier strings that would
            // need freeing.
            Marshal.StructureToPtr(maRecipientHelper, originatorIntPtr, false);
          }
          messageHelper.originator = originatorIntPtr;

          messageHelper.recipCount = message.Recipients.Count;

          IntPtr recipIntPtr = IntPtr.Zero;
          if (message.Recipients.Count > 0)
          {
            // Recipients go into one contiguous block of Count times the record size, each written
            // at its index times that size, which is the layout MAPI expects for recips.
            recipIntPtr = Marshal.AllocHGlobal(message.Recipients.Count * recipientSize);
            IntPtr recipPtrInt32 = recipIntPtr;

            for (int i = 0; i < message.Recipients.Count; i++)
            {
              MapiRecipient mapiRecipient = message.Recipients[i];
              maRecipientHelper = new MAPIRecipientHelper();
              maRecipientHelper.reserved = mapiRecipient.Reserved;
              maRecipientHelper.recipClass = mapiRecipient.RecipientType;
              maRecipientHelper.name = mapiRecipient.Name;
              maRecipientHelper.address = mapiRecipient.Address;
              maRecipientHelper.eIDSize = mapiRecipient.EntryIDLength;
              maRecipientHelper.entryID = mapiRecipient.EntryID;

              Marshal.StructureToPtr(maRecipientHelper, recipPtrInt32, false);
              recipPtrInt32 = recipPtrInt32 + recipientSize;
            }
          }
          messageHelper.recips = recipIntPtr;

          int attachmentSize = Marshal.SizeOf(typeof(MAPIAttachmentHelper));

          messageHelper.fileCount = message.Attachments.Count;

          IntPtr fileIntPtr = IntPtr.Zero;
          if (message.Attachments.Count > 0)
          {
            // Attachments use the same contiguous layout, stepping by the attachment record size.
            fileIntPtr = Marshal.AllocHGlobal(message.Attachments.Count * attachmentSize);
            IntPtr fileInt32Ptr = fileIntPtr;

            for (int i = 0; i < message.Attachments.Count; i++)
            {
              MapiAttachment mapiAttachment = message.Attachments[i];
              MAPIAttachmentHelper attachmentHelper = new MAPIAttachmentHelper();
              attachmentHelper.reserved = mapiAttachment.Reserved;
              attachmentHelper.flags = mapiAttachment.AttachmentFlags;
              attachmentHelper.position = mapiAttachment.Position;
              attachmentHelper.path = mapiAttachment.Path;
              attachmentHelper.name = mapiAttachment.Name;
              attachmentHelper.type = mapiAttachment.Type;

              Marshal.StructureToPtr(attachmentHelper, fileInt32Ptr, false);
              fileInt32Ptr = fileInt32Ptr + attachmentSize;
            }
          }
          messageHelper.files = fileIntPtr;
          // The message record is written last, after all of its pointer fields hold their blocks.
          Marshal.StructureToPtr(messageHelper, pNativeData, false);
          return pNativeData;
        }
        return IntPtr.Zero;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error marshallling mapi message to ptr", exception);
        throw;
      }
    }

    /// <summary>
    /// Reads an unmanaged MAPIMessageHelper tree into a new MapiMessage; a zero pointer returns
    /// null. Strings are copied into managed memory, while entry ID and attachment type pointers
    /// still point into the source memory.
    /// </summary>
    public static MapiMessage MarshalPtrToMapiMessage(IntPtr pNativeData)
    {
      try
      {
        if (pNativeData != IntPtr.Zero)
        {
          MAPIMessageHelper messageHelper = new MAPIMessageHelper();
          // PtrToStructure copies each LPStr field into a managed string and copies IntPtr fields
          // only as values.
          Marshal.PtrToStructure(pNativeData, messageHelper);

          if (messageHelper == null) { return null; }

          MapiMessage message = new MapiMessage();
          message.Reserved = messageHelper.reserved;
          message.Subject = messageHelper.subject;
          message.Body = messageHelper.noteText;
          message.MessageType = messageHelper.messageType;
          message.DateReceived = messageHelper.dateReceived;
          message.ConversationId = messageHelper.conversationID;

          // Each flag bit is tested separately, so 0x5 sets Unread and Sent and leaves
          // ReceiptRequested false.
          if ((messageHelper.flags & (int)MAPIMessageFlags.MAPIUnread) == (int)MAPIMessageFlags.MAPIUnread)
            message.Unread = true;
          if ((messageHelper.flags & (int)MAPIMessageFlags.MAPISent) == (int)MAPIMessageFlags.MAPISent)
            message.Sent = true;
          if ((messageHelper.flags & (int)MAPIMessageFlags.MAPIReceiptRequested) == (int)MAPIMessageFlags.MAPIReceiptRequested)
            message.ReceiptRequested = true;

          IntPtr pNative = IntPtr.Zero;
          if (messageHelper.originator != IntPtr.Zero)
          {
            pNative = messageHelper.originator;
            message.Sender = MarshalPtrToMapiRecipient(pNative);
          }

          // A recipient array is read only when the count is positive and the pointer is non-zero;
          // records are read at each step of the recipient record size.
          if (messageHelper.recipCount > 0 && messageHelper.recips != IntPtr.Zero)
          {
            int recipientSize = Marshal.SizeOf(typeof(MAPIRecipientHelper));
            pNative = messageHelper.recips;

            for (int i = 0; i < messageHelper.recipCount; i++)
            {
              MapiRecipient recipient = MarshalPtrToMapiRecipient(pNative);
              message.Recipients.Add(recipient);
              pNative = pNative + recipientSize;
            }
          }
          // Attachments are read under the same two conditions, stepping by the attachment record
          // size.
          if (messageHelper.fileCount > 0 && messageHelper.files != IntPtr.Zero)
          {
            int attachmentSize = Marshal.SizeOf(typeof(MAPIAttachmentHelper));
            pNative = messageHelper.files;

            for (int i = 0; i < messageHelper.fileCount; i++)
            {
              MapiAttachment attachment = MarshalPtrToMapiAttachment(pNative);
              message.Attachments.Add(attachment);
              pNative = pNative + attachmentSize;
            }
          }
          return message;
        }
        return null;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error marshaling ptr to mapi message", exception);
        throw;
      }
    }

    /// <summary>
    /// Releases one record from MarshalMapiRecipientToPtr: it frees the strings first and then the
    /// block; a zero pointer does nothing.
    /// </summary>
    public static void DeallocMAPIRecipientHelperPtr(IntPtr pNativeData)
    {
      try
      {
        if (pNativeData != IntPtr.Zero)
        {
          Marshal.DestroyStructure(pNativeData, typeof(MAPIRecipientHelper));
          Marshal.FreeHGlobal(pNativeData);
        }
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error cleanup mapi recipient native ptr", exception);
        throw;
      }
    }

    /// <summary>
    /// Allocates and fills one unmanaged recipient record, to be released with
    /// DeallocMAPIRecipientHelperPtr. There is no null check, so a null recipient raises
    /// NullReferenceException, which is reported and rethrown.
    /// </summary>
    public static IntPtr MarshalMapiRecipientToPtr(MapiRecipient recipient)
    {
      try
      {
        int recipientSize = Marshal.SizeOf(typeof(MAPIRecipientHelper));
        IntPtr pNativeData = Marshal.AllocHGlobal(recipientSize);
        MAPIRecipientHelper recipientHelper = new MAPIRecipientHelper();
        recipientHelper.reserved = recipient.Reserved;
        recipientHelper.recipClass = recipient.RecipientType;
        recipientHelper.name = recipient.Name;
        recipientHelper.address = recipient.Address;
        recipientHelper.eIDSize = recipient.EntryIDLength;
        recipientHelper.entryID = recipient.EntryID;

        Marshal.StructureToPtr(recipientHelper, pNativeData, false);
        return pNativeData;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error marshallling mapi recipient to ptr", exception);
        throw;
      }
    }

    /// <summary>
    /// Copies one recipient record into a new MapiRecipient; a zero pointer returns null. EntryID
    /// keeps the raw pointer, so it is valid only while the source memory lives, which is why
    /// MapiReadMail clears it.
    /// </summary>
    public static MapiRecipient MarshalPtrToMapiRecipient(IntPtr pNativeData)
    {
      try
      {
        if (pNativeData != IntPtr.Zero)
        {
          MAPIRecipientHelper recipientHelper = new MAPIRecipientHelper();
          Marshal.PtrToStructure(pNativeData, recipientHelper);

          if (recipientHelper != null)
          {
            MapiRecipient messageRecipient = new MapiRecipient();
            messageRecipient.Reserved = recipientHelper.reserved;
            messageRecipient.RecipientType = recipientHelper.recipClass;
            messageRecipient.Address = recipientHelper.address;
            messageRecipient.Name = recipientHelper.name;
            messageRecipient.EntryIDLength = recipientHelper.eIDSize;
            messageRecipient.EntryID = recipientHelper.entryID;
            return messageRecipient;
          }
          return null;
        }
        return null;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error marshallling ptr to mapi recipient", exception);
        throw;
      }
    }

    /// <summary>
    /// Releases one record from MarshalMapiAttachmentToPtr: it frees the strings and then the
    /// block; a zero pointer does nothing.
    /// </summary>
    public static void DeallocMAPIAttachmentHelperPtr(IntPtr pNativeData)
    {
      try
      {
        if (pNativeData != IntPtr.Zero)
        {
          Marshal.DestroyStructure(pNativeData, typeof(MAPIAttachmentHelper));
          Marshal.FreeHGlobal(pNativeData);
        }
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error cleanup mapi attachment list native ptr", exception);
        throw;
      }
    }

    /// <summary>
    /// Allocates and fills one unmanaged attachment record, to be released with
    /// DeallocMAPIAttachmentHelperPtr; a null attachment returns a zero pointer.
    /// </summary>
    public static IntPtr MarshalMapiAttachmentToPtr(MapiAttachment attachment)
    {
      try
      {
        if (attachment != null)
        {
          int fileAttachmentSize = Marshal.SizeOf(typeof(MAPIAttachmentHelper));
          IntPtr pNativeData = Marshal.AllocHGlobal(fileAttachmentSize);
          MAPIAttachmentHelper attachmentHelper = new MAPIAttachmentHelper();
          attachmentHelper.reserved = attachment.Reserved;
          attachmentHelper.flags = attachment.AttachmentFlags;
          attachmentHelper.position = attachment.Position;
          attachmentHelper.path = attachment.Path;
          attachmentHelper.name = attachment.Name;
          attachmentHelper.type = attachment.Type;

          Marshal.StructureToPtr(attachmentHelper, pNativeData, false);
          return pNativeData;
        }
        else
        {
          return IntPtr.Zero;
        }
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error marshalling mapi attachment to ptr", exception);
        throw;
      }
    }

    /// <summary>
    /// Copies one attachment record into a new MapiAttachment; a zero pointer returns null, and
    /// Type keeps the raw pointer from the source memory.
    /// </summary>
    public static MapiAttachment MarshalPtrToMapiAttachment(IntPtr pNativeData)
    {
      try
      {
        if (pNativeData != IntPtr.Zero)
        {
          MAPIAttachmentHelper attachmentHelper = new MAPIAttachmentHelper();
          Marshal.PtrToStructure(pNativeData, attachmentHelper);

          if (attachmentHelper != null)
          {
            MapiAttachment attachment = new MapiAttachment();
            attachment.Reserved = attachmentHelper.reserved;
            attachment.AttachmentFlags = attachmentHelper.flags;
            attachment.Position = attachmentHelper.position;
            attachment.Path = attachmentHelper.path;
            attachment.Name = attachmentHelper.name;
            attachment.Type = attachmentHelper.type;
            return attachment;
          }
          return null;
        }
        return null;
      }
      catch (Exception exception)
      {
        ExceptionHandler.HandleMethodException("Error marshalling ptr to mapi attachment", exception);
        throw;
      }
    }
    #endregion
  }
}
