namespace Outlook
{
    /// <summary>
    /// MeetingItemClass
    /// </summary>
    [global::System.Runtime.InteropServices.ComImport()]
    [global::System.Runtime.InteropServices.GuidAttribute("00061036-0000-0000-C000-000000000046")]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.ComSourceInterfacesAttribute("Outlook.ItemEvents\0\0")]
    public class MeetingItemClass :
        global::Outlook._MeetingItem,
        global::Outlook.MeetingItem,
        global::Outlook.ItemEvents_Event
    {
        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Application 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61440)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Application get_Application();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Class 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61450)]
        public virtual extern global::Outlook.OlObjectClass get_Class();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Session 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61451)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.NameSpace get_Session();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Parent 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61441)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object get_Parent();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Actions 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63511)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Actions get_Actions();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Attachments 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63509)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Attachments get_Attachments();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_BillingInformation 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34101)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_BillingInformation();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_BillingInformation 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34101)]
        public virtual extern void set_BillingInformation([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string BillingInformation);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Body 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(37120)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Body();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Body 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(37120)]
        public virtual extern void set_Body([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Body);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Categories 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(36865)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Categories();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Categories 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(36865)]
        public virtual extern void set_Categories([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Categories);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Companies 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34107)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Companies();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Companies 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34107)]
        public virtual extern void set_Companies([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Companies);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ConversationIndex 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(113)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ConversationIndex();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ConversationTopic 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(112)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_ConversationTopic();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_CreationTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(12295)]
        public virtual extern System.DateTime get_CreationTime();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_EntryID 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61470)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_EntryID();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_FormDescription 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61589)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.FormDescription get_FormDescription();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_GetInspector 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61502)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Inspector get_GetInspector();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Importance 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern global::Outlook.OlImportance get_Importance();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Importance 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual extern void set_Importance([global::System.Runtime.InteropServices.InAttribute()] global::Outlook.OlImportance Importance);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_LastModificationTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(12296)]
        public virtual extern System.DateTime get_LastModificationTime();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_MAPIOBJECT 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61696)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        [global::System.Runtime.InteropServices.TypeLibFuncAttribute(global::System.Runtime.InteropServices.TypeLibFuncFlags.FHidden)]
        public virtual extern object get_MAPIOBJECT();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_MessageClass 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(26)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_MessageClass();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_MessageClass 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(26)]
        public virtual extern void set_MessageClass([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string MessageClass);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Mileage 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34100)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Mileage();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Mileage 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34100)]
        public virtual extern void set_Mileage([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Mileage);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_NoAging 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34062)]
        public virtual extern bool get_NoAging();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_NoAging 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34062)]
        public virtual extern void set_NoAging([global::System.Runtime.InteropServices.InAttribute()] bool NoAging);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_OutlookInternalVersion 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34130)]
        public virtual extern int get_OutlookInternalVersion();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_OutlookVersion 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34132)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_OutlookVersion();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Saved 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61603)]
        public virtual extern bool get_Saved();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Sensitivity 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(54)]
        public virtual extern global::Outlook.OlSensitivity get_Sensitivity();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Sensitivity 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(54)]
        public virtual extern void set_Sensitivity([global::System.Runtime.InteropServices.InAttribute()] global::Outlook.OlSensitivity Sensitivity);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Size 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3592)]
        public virtual extern int get_Size();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Subject 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(55)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_Subject();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_Subject 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(55)]
        public virtual extern void set_Subject([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Subject);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_UnRead 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61468)]
        public virtual extern bool get_UnRead();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_UnRead 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61468)]
        public virtual extern void set_UnRead([global::System.Runtime.InteropServices.InAttribute()] bool UnRead);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_UserProperties 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63510)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.UserProperties get_UserProperties();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Close 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61475)]
        public virtual extern void Close([global::System.Runtime.InteropServices.InAttribute()] global::Outlook.OlInspectorClose SaveMode);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Copy 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61490)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Copy();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Delete 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61514)]
        public virtual extern void Delete();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Display 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61606)]
        public virtual extern void Display([global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Modal);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Move 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61492)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        public virtual extern object Move([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::Outlook.MAPIFolder DestFldr);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.PrintOut 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61491)]
        public virtual extern void PrintOut();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Save 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61512)]
        public virtual extern void Save();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.SaveAs 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61521)]
        public virtual extern void SaveAs([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string Path, [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Struct)] object Type);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_AutoForwarded 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern bool get_AutoForwarded();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_AutoForwarded 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(5)]
        public virtual extern void set_AutoForwarded([global::System.Runtime.InteropServices.InAttribute()] bool AutoForwarded);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_DeferredDeliveryTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern System.DateTime get_DeferredDeliveryTime();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_DeferredDeliveryTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(15)]
        public virtual extern void set_DeferredDeliveryTime([global::System.Runtime.InteropServices.InAttribute()] System.DateTime DeferredDeliveryTime);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_DeleteAfterSubmit 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3585)]
        public virtual extern bool get_DeleteAfterSubmit();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_DeleteAfterSubmit 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3585)]
        public virtual extern void set_DeleteAfterSubmit([global::System.Runtime.InteropServices.InAttribute()] bool DeleteAfterSubmit);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ExpiryTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual extern System.DateTime get_ExpiryTime();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_ExpiryTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual extern void set_ExpiryTime([global::System.Runtime.InteropServices.InAttribute()] System.DateTime ExpiryTime);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_FlagDueBy 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(48)]
        public virtual extern System.DateTime get_FlagDueBy();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_FlagDueBy 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(48)]
        public virtual extern void set_FlagDueBy([global::System.Runtime.InteropServices.InAttribute()] System.DateTime FlagDueBy);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_FlagRequest 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34096)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_FlagRequest();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_FlagRequest 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34096)]
        public virtual extern void set_FlagRequest([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)] string FlagRequest);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_FlagStatus 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(4240)]
        public virtual extern global::Outlook.OlFlagStatus get_FlagStatus();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_FlagStatus 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(4240)]
        public virtual extern void set_FlagStatus([global::System.Runtime.InteropServices.InAttribute()] global::Outlook.OlFlagStatus FlagStatus);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_OriginatorDeliveryReportRequested 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(35)]
        public virtual extern bool get_OriginatorDeliveryReportRequested();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_OriginatorDeliveryReportRequested 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(35)]
        public virtual extern void set_OriginatorDeliveryReportRequested([global::System.Runtime.InteropServices.InAttribute()] bool OriginatorDeliveryReportRequested);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ReceivedTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3590)]
        public virtual extern System.DateTime get_ReceivedTime();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_ReceivedTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3590)]
        public virtual extern void set_ReceivedTime([global::System.Runtime.InteropServices.InAttribute()] System.DateTime ReceivedTime);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Recipients 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63508)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Recipients get_Recipients();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ReminderSet 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34051)]
        public virtual extern bool get_ReminderSet();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_ReminderSet 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34051)]
        public virtual extern void set_ReminderSet([global::System.Runtime.InteropServices.InAttribute()] bool ReminderSet);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ReminderTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34050)]
        public virtual extern System.DateTime get_ReminderTime();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_ReminderTime 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(34050)]
        public virtual extern void set_ReminderTime([global::System.Runtime.InteropServices.InAttribute()] System.DateTime ReminderTime);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_ReplyRecipients 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61459)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Recipients get_ReplyRecipients();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_SaveSentMessageFolder 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(62465)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MAPIFolder get_SaveSentMessageFolder();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.set_SaveSentMessageFolder 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(62465)]
        public virtual extern void set_SaveSentMessageFolder([global::System.Runtime.InteropServices.InAttribute()][global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::Outlook.MAPIFolder SaveSentMessageFolder);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_SenderName 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(3098)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.BStr)]
        public virtual extern string get_SenderName();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Sent 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(62466)]
        public virtual extern bool get_Sent();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_SentOn 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(57)]
        public virtual extern System.DateTime get_SentOn();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Submitted 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(62467)]
        public virtual extern bool get_Submitted();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Forward 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63507)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MeetingItem Forward();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.GetAssociatedAppointment 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63328)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.AppointmentItem GetAssociatedAppointment([global::System.Runtime.InteropServices.InAttribute()] bool AddToCalendar);

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Reply 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63504)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MailItem Reply();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.ReplyAll 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(63505)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.MailItem ReplyAll();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.Send 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(61557)]
        public virtual extern void Send();

        /// <summary>
        /// Method MeetingItemClass._MeetingItem.get_Links 
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [global::System.Runtime.InteropServices.DispIdAttribute(62469)]
        [return: global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)]
        public virtual extern global::Outlook.Links get_Links();
    }
}
