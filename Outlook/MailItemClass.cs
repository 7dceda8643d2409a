/*
 * Wraps a mail item that lives in a COM object so managed code can read and change it. Every
 * member is an extern method marked InternalCall, so the runtime forwards each call to the COM
 * object by its DispID and converts the arguments and results: strings become BSTRs, interfaces
 * become wrappers, and DateTime, enum and bool values are converted too. Properties appear as
 * get_/set_ method pairs that share a DispID. Actions such as Save, Send, Reply and Move are
 * ordinary methods. The class declares no fields, so all state sits in the COM object and each
 * read shows what that object reports at the moment of the call.
 */
namespace Outlook
{
    /// <summary>
    /// ComImport tells the runtime that instances are backed by COM, and the Guid attribute
    /// supplies the class identifier used when code constructs this type with new.
    /// ClassInterfaceType.None means no extra class interface is exposed, so callers reach members
    /// through the implemented interfaces _MailItem and MailItem. The ComSourceInterfaces string is
    /// a list of event source interface names, each ended by a null character, with a second null
    /// closing the list. It names one interface here, and the runtime uses it to hook managed
    /// handlers for ItemEvents_Event to the COM object's events.
    /// </summary>
    [global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("Outlook.ItemEvents\0\0")]
    [global::System.Runtime.InteropServices.GuidAttribute("00061033-0000-0000-C000-000000000046")]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public class MailItemClass : global::Outlook._MailItem, global::Outlook.MailItem, global::Outlook.ItemEvents_Event
    {
        // Methods
        [global::System.Runtime.InteropServices.DispIdAttribute(61440)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Application get_Application();

        /// <summary>
        /// Read-only: only a getter is declared for DispID 61450. The enum crosses the boundary as
        /// its underlying integer, so compare the result against named OlObjectClass members rather
        /// than raw numbers.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61450)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::Outlook.OlObjectClass get_Class();

        /// <summary>
        /// Read-only NameSpace reached through DispID 61451. The result is marshaled as an
        /// interface pointer, so each call hands back a runtime wrapper that keeps a COM reference
        /// alive until it is collected or released with Marshal.ReleaseComObject.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61451)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.NameSpace get_Session();

        /// <summary>
        /// Marshaled as IDispatch and typed only as object, so the signature does not fix what kind
        /// of object comes back. Test it with "is" or "as" before casting, because a direct cast of
        /// a COM wrapper to an interface the object does not support throws InvalidCastException.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61441)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object get_Parent();

        /// <summary>
        /// Read-only collection interface under DispID 63511. Changes are made through the returned
        /// Actions object, since this class declares no setter for it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63511)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Actions get_Actions();

        /// <summary>
        /// Returns the Attachments collection as an interface wrapper. No setter exists, so
        /// attachments are changed through the returned collection's own members, not by replacing
        /// the collection.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63509)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Attachments get_Attachments();

        /// <summary>
        /// get_BillingInformation and set_BillingInformation share DispID 34101, which COM treats
        /// as one property with a get and a put form. The BSTR result becomes a managed string, and
        /// a null BSTR arrives as null.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34101)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_BillingInformation();

        /// <summary>
        /// The In attribute marks the string as input only: it is copied into a BSTR for the call,
        /// and nothing is copied back. Passing null sends a null BSTR, and the COM object decides
        /// how to treat it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34101)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_BillingInformation([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string BillingInformation);

        /// <summary>
        /// Plain-text property under DispID 37120. get_HTMLBody uses a different DispID, so this
        /// class does not tie the two together; any link between them comes from the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(37120)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Body();

        /// <summary>
        /// Writes DispID 37120. A failure reported by the COM object surfaces as an exception,
        /// because these signatures return the value directly rather than an HRESULT.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(37120)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Body([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Body);

        /// <summary>
        /// String read from DispID 36865. The format of the text inside is not enforced here; it
        /// passes through unchanged as a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(36865)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Categories();

        /// <summary>
        /// Sends the whole string as one BSTR. Any splitting or checking of the value happens in
        /// the COM object, not in managed code.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(36865)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Categories([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Categories);

        /// <summary>
        /// Getter half of the DispID 34107 pair. It has the same null and BSTR handling as the
        /// other string properties.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34107)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Companies();

        /// <summary>
        /// Setter half of the DispID 34107 pair. The argument is copied in and not read back.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34107)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Companies([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Companies);

        /// <summary>
        /// Read-only string under DispID 113. ClearConversationIndex is a separate method with its
        /// own DispID, and whether it changes this value is decided by the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(113)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ConversationIndex();

        /// <summary>
        /// Read-only string under DispID 112, with no setter declared.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(112)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ConversationTopic();

        /// <summary>
        /// Read-only DateTime. The runtime converts the COM DATE value the object returns into a
        /// DateTime.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(12295)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_CreationTime();

        /// <summary>
        /// Read-only string under DispID 61470. Its contents are opaque to this class and are only
        /// passed through.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61470)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_EntryID();

        /// <summary>
        /// Returns a FormDescription interface wrapper. Read-only, since only a getter is declared.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61589)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.FormDescription get_FormDescription();

        /// <summary>
        /// The name is used as it stands. It is a property getter (get_ prefix, no arguments), not
        /// a method, so through the interfaces it is read as the GetInspector property and returns
        /// an Inspector wrapper.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61502)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Inspector get_GetInspector();

        /// <summary>
        /// The Importance enum crosses as its underlying integer. This getter and set_Importance
        /// share DispID 23.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::Outlook.OlImportance get_Importance();

        /// <summary>
        /// Puts an OlImportance value through DispID 23. An integer cast to the enum that is
        /// outside its named members is still passed as is, and the COM object decides whether to
        /// accept it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Importance([global::System.Runtime.InteropServices.In] global::Outlook.OlImportance Importance);

        /// <summary>
        /// Read-only DateTime from DispID 12296, converted from the COM DATE the object returns.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(12296)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_LastModificationTime();

        /// <summary>
        /// Marked hidden by FHidden, so type browsers leave it out, but managed code can still call
        /// it. The result is marshaled as IUnknown rather than IDispatch, so it must be cast to a
        /// specific COM interface type before it can be used.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61696)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        public virtual extern object get_MAPIOBJECT();

        /// <summary>
        /// String under DispID 26, paired with set_MessageClass.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(26)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_MessageClass();

        /// <summary>
        /// Writes DispID 26. The string is copied into a BSTR, and no checking of its form happens
        /// on the managed side.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(26)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_MessageClass([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string MessageClass);

        /// <summary>
        /// String getter for DispID 34100. The value is text, not a number, so any numeric meaning
        /// must be parsed by the caller.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34100)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Mileage();

        /// <summary>
        /// Setter for DispID 34100. It takes any string; nothing here restricts it to numeric text.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34100)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Mileage([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Mileage);

        /// <summary>
        /// Boolean getter for DispID 34062. The runtime converts the COM boolean to a managed bool.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34062)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_NoAging();

        /// <summary>
        /// Boolean setter for DispID 34062.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34062)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_NoAging([global::System.Runtime.InteropServices.In] bool NoAging);

        /// <summary>
        /// Read-only 32-bit signed integer under DispID 34130.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34130)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int get_OutlookInternalVersion();

        /// <summary>
        /// Read-only string under DispID 34132. Being text, it is passed through unparsed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34132)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_OutlookVersion();

        /// <summary>
        /// Read-only boolean under DispID 61603. Only a getter is declared, so its value changes
        /// only as a side effect of other calls on the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61603)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_Saved();

        /// <summary>
        /// OlSensitivity getter under DispID 54, marshaled as the enum's underlying integer.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(54)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::Outlook.OlSensitivity get_Sensitivity();

        /// <summary>
        /// OlSensitivity setter under DispID 54.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(54)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Sensitivity([global::System.Runtime.InteropServices.In] global::Outlook.OlSensitivity Sensitivity);

        /// <summary>
        /// Read-only 32-bit signed int, so the largest value it can report is int.MaxValue,
        /// 2147483647. The unit of the value is not stated in this class.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3592)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern int get_Size();

        /// <summary>
        /// get_Subject and set_Subject both use DispID 55. COM tells them apart by invoke kind
        /// (property get versus property put), which is why one DispID can serve both.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(55)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Subject();

        /// <summary>
        /// Copies the string into a BSTR for DispID 55. A null argument is sent as a null BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(55)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_Subject([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Subject);

        /// <summary>
        /// Boolean getter for DispID 61468.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61468)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_UnRead();

        /// <summary>
        /// Boolean setter for DispID 61468. The runtime converts the managed bool to the COM
        /// boolean form.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61468)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_UnRead([global::System.Runtime.InteropServices.In] bool UnRead);

        /// <summary>
        /// Read-only UserProperties collection wrapper. Entries are managed through the returned
        /// object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63510)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.UserProperties get_UserProperties();

        /// <summary>
        /// SaveMode is an OlInspectorClose enum marshaled as an integer. The COM object acts on the
        /// value, and the call returns nothing.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61475)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Close([global::System.Runtime.InteropServices.In] global::Outlook.OlInspectorClose SaveMode);

        /// <summary>
        /// Returns IDispatch typed as object, unlike Forward, Reply and ReplyAll, which return a
        /// typed MailItem. The caller must cast the result, and should check the type first to
        /// avoid InvalidCastException.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61490)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Copy();

        /// <summary>
        /// Takes no arguments and returns nothing. A failure surfaces as an exception from the
        /// runtime rather than as a return code.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61514)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Delete();

        /// <summary>
        /// Modal is Optional and marshaled as a VARIANT (UnmanagedType.Struct). When C# callers
        /// leave it out, Type.Missing is passed, which COM receives as a missing parameter. Passing
        /// true or false sends a boolean VARIANT instead.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61606)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Display([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Optional] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Modal);

        /// <summary>
        /// DestFldr is marshaled as an interface pointer, so any MAPIFolder wrapper can be passed.
        /// The result is an untyped IDispatch object, and this wrapper and the returned object are
        /// separate references.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61492)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Move([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::Outlook.MAPIFolder DestFldr);

        /// <summary>
        /// A parameterless action with no result. Any error the COM object reports becomes an
        /// exception.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61491)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void PrintOut();

        /// <summary>
        /// A parameterless action. Values set through the setters above sit in the COM object, and
        /// this call is the one member named for saving them.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61512)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Save();

        /// <summary>
        /// Path is a required BSTR. Type is an optional VARIANT, and when it is left out
        /// Type.Missing is sent, so the COM object picks its default format.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61521)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SaveAs([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Path, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Optional] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Type);

        /// <summary>
        /// Boolean getter under DispID 2, paired with the setter below.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_AlternateRecipientAllowed();

        /// <summary>
        /// Boolean setter under DispID 2.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_AlternateRecipientAllowed([global::System.Runtime.InteropServices.In] bool AlternateRecipientAllowed);

        /// <summary>
        /// Boolean getter under DispID 5.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_AutoForwarded();

        /// <summary>
        /// Boolean setter under DispID 5.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_AutoForwarded([global::System.Runtime.InteropServices.In] bool AutoForwarded);

        /// <summary>
        /// String getter under DispID 3586. It is separate from get_Recipients, and this class does
        /// not keep the two in step.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3586)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_BCC();

        /// <summary>
        /// Writes the whole string through DispID 3586 as one BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3586)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_BCC([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string BCC);

        /// <summary>
        /// String getter under DispID 3587.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3587)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_CC();

        /// <summary>
        /// String setter under DispID 3587. The argument is input only.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3587)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_CC([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string CC);

        /// <summary>
        /// DateTime getter under DispID 15, converted from a COM DATE.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(15)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_DeferredDeliveryTime();

        /// <summary>
        /// DateTime setter under DispID 15. The managed DateTime is converted to a COM DATE before
        /// the call, so precision is limited to what a DATE can hold.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(15)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_DeferredDeliveryTime([global::System.Runtime.InteropServices.In] global::System.DateTime DeferredDeliveryTime);

        /// <summary>
        /// Boolean getter under DispID 3585.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3585)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_DeleteAfterSubmit();

        /// <summary>
        /// Boolean setter under DispID 3585.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3585)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_DeleteAfterSubmit([global::System.Runtime.InteropServices.In] bool DeleteAfterSubmit);

        /// <summary>
        /// DateTime getter under DispID 21.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(21)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_ExpiryTime();

        /// <summary>
        /// DateTime setter under DispID 21, with the same DATE conversion as the other DateTime
        /// setters.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(21)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ExpiryTime([global::System.Runtime.InteropServices.In] global::System.DateTime ExpiryTime);

        /// <summary>
        /// DateTime getter under DispID 48.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(48)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_FlagDueBy();

        /// <summary>
        /// DateTime setter under DispID 48.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(48)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_FlagDueBy([global::System.Runtime.InteropServices.In] global::System.DateTime FlagDueBy);

        /// <summary>
        /// String getter under DispID 34096.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34096)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_FlagRequest();

        /// <summary>
        /// String setter under DispID 34096.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34096)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_FlagRequest([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string FlagRequest);

        /// <summary>
        /// OlFlagStatus getter under DispID 4240, marshaled as the enum's integer.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4240)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::Outlook.OlFlagStatus get_FlagStatus();

        /// <summary>
        /// OlFlagStatus setter under DispID 4240. Enum values outside the named members are passed
        /// on unchanged.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4240)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_FlagStatus([global::System.Runtime.InteropServices.In] global::Outlook.OlFlagStatus FlagStatus);

        /// <summary>
        /// String getter under DispID 62468. The markup inside is returned as raw text, and nothing
        /// in managed code parses it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62468)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_HTMLBody();

        /// <summary>
        /// Sends the markup string as is through DispID 62468.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62468)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_HTMLBody([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string HTMLBody);

        /// <summary>
        /// Boolean getter under DispID 35.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(35)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_OriginatorDeliveryReportRequested();

        /// <summary>
        /// Boolean setter under DispID 35.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(35)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_OriginatorDeliveryReportRequested([global::System.Runtime.InteropServices.In] bool OriginatorDeliveryReportRequested);

        /// <summary>
        /// Boolean getter under DispID 41.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(41)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_ReadReceiptRequested();

        /// <summary>
        /// Boolean setter under DispID 41.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(41)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ReadReceiptRequested([global::System.Runtime.InteropServices.In] bool ReadReceiptRequested);

        /// <summary>
        /// Read-only string under DispID 63.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ReceivedByEntryID();

        /// <summary>
        /// Read-only string under DispID 64.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(64)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ReceivedByName();

        /// <summary>
        /// Read-only string under DispID 67.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(67)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ReceivedOnBehalfOfEntryID();

        /// <summary>
        /// Read-only string under DispID 68.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(68)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ReceivedOnBehalfOfName();

        /// <summary>
        /// Read-only DateTime under DispID 3590.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3590)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_ReceivedTime();

        /// <summary>
        /// Boolean getter under DispID 43.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(43)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_RecipientReassignmentProhibited();

        /// <summary>
        /// Boolean setter under DispID 43.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(43)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_RecipientReassignmentProhibited([global::System.Runtime.InteropServices.In] bool RecipientReassignmentProhibited);

        /// <summary>
        /// Read-only collection wrapper. Recipients are added or removed through the returned
        /// object; the To, CC and BCC strings are separate properties.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63508)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Recipients get_Recipients();

        /// <summary>
        /// Boolean getter under DispID 34076.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34076)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_ReminderOverrideDefault();

        /// <summary>
        /// Boolean setter under DispID 34076.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34076)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ReminderOverrideDefault([global::System.Runtime.InteropServices.In] bool ReminderOverrideDefault);

        /// <summary>
        /// Boolean getter under DispID 34078.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34078)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_ReminderPlaySound();

        /// <summary>
        /// Boolean setter under DispID 34078.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34078)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ReminderPlaySound([global::System.Runtime.InteropServices.In] bool ReminderPlaySound);

        /// <summary>
        /// Boolean getter under DispID 34051.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34051)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_ReminderSet();

        /// <summary>
        /// Boolean setter under DispID 34051.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34051)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ReminderSet([global::System.Runtime.InteropServices.In] bool ReminderSet);

        /// <summary>
        /// String getter under DispID 34079. The value is a path string and is not checked against
        /// the file system here.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34079)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ReminderSoundFile();

        /// <summary>
        /// String setter under DispID 34079, copied into a BSTR.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34079)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ReminderSoundFile([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string ReminderSoundFile);

        /// <summary>
        /// DateTime getter under DispID 34050.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34050)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_ReminderTime();

        /// <summary>
        /// DateTime setter under DispID 34050.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34050)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_ReminderTime([global::System.Runtime.InteropServices.In] global::System.DateTime ReminderTime);

        /// <summary>
        /// OlRemoteStatus getter under DispID 34065.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34065)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::Outlook.OlRemoteStatus get_RemoteStatus();

        /// <summary>
        /// OlRemoteStatus setter under DispID 34065.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34065)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_RemoteStatus([global::System.Runtime.InteropServices.In] global::Outlook.OlRemoteStatus RemoteStatus);

        /// <summary>
        /// Read-only string under DispID 80. It is distinct from get_ReplyRecipients, which returns
        /// a collection.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(80)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ReplyRecipientNames();

        /// <summary>
        /// Read-only getter that returns a Recipients collection wrapper. Entries are changed
        /// through that object, since no setter is declared.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61459)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Recipients get_ReplyRecipients();

        /// <summary>
        /// Returns a MAPIFolder interface wrapper and pairs with the setter under DispID 62465.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62465)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MAPIFolder get_SaveSentMessageFolder();

        /// <summary>
        /// Takes a MAPIFolder interface pointer. A null argument is passed as a null pointer, and
        /// the COM object decides how to treat it.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62465)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_SaveSentMessageFolder([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::Outlook.MAPIFolder SaveSentMessageFolder);

        /// <summary>
        /// Read-only string under DispID 3098.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3098)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_SenderName();

        /// <summary>
        /// Read-only boolean under DispID 62466.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62466)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_Sent();

        /// <summary>
        /// Read-only DateTime under DispID 57.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(57)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern global::System.DateTime get_SentOn();

        /// <summary>
        /// String getter under DispID 66.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(66)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_SentOnBehalfOfName();

        /// <summary>
        /// String setter under DispID 66.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(66)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_SentOnBehalfOfName([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string SentOnBehalfOfName);

        /// <summary>
        /// Read-only boolean under DispID 62467.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62467)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern bool get_Submitted();

        /// <summary>
        /// String getter under DispID 3588.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3588)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_To();

        /// <summary>
        /// String setter under DispID 3588. The text is sent unchanged, and any address resolution
        /// happens in the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(3588)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_To([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string To);

        /// <summary>
        /// String getter under DispID 61467.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61467)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_VotingOptions();

        /// <summary>
        /// String setter under DispID 61467.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61467)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_VotingOptions([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string VotingOptions);

        /// <summary>
        /// String getter under DispID 34084.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34084)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_VotingResponse();

        /// <summary>
        /// String setter under DispID 34084.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(34084)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void set_VotingResponse([global::System.Runtime.InteropServices.In] [global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string VotingResponse);

        /// <summary>
        /// Takes no arguments and returns nothing. Its effect on get_ConversationIndex is decided
        /// by the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63522)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void ClearConversationIndex();

        /// <summary>
        /// Returns a typed MailItem interface wrapper, so no cast is needed, unlike Copy and Move.
        /// The returned wrapper and this one are separate references.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63507)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MailItem Forward();

        /// <summary>
        /// Returns a typed MailItem wrapper under DispID 63504.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63504)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MailItem Reply();

        /// <summary>
        /// Returns a typed MailItem wrapper under DispID 63505.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(63505)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MailItem ReplyAll();

        /// <summary>
        /// Takes no arguments and returns nothing. Failures are raised as exceptions by the
        /// runtime.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(61557)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Send();

        /// <summary>
        /// Read-only Links collection wrapper under DispID 62469.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(62469)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Links get_Links();
    }
}
