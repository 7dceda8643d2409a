/*
 * Declares managed views of COM objects so that .NET code can call them through runtime wrappers.
 * Interfaces and classes carry a Guid with ComImport, every member is bodiless, and the runtime
 * forwards each call to the COM object while the DispId identifies the member for IDispatch
 * callers. Data crosses under the MarshalAs rules: strings as BSTR, object parameters as VARIANT,
 * and returned objects as IDispatch or typed interface pointers. SyncObjectEvents and its four
 * delegates describe callbacks a sync object raises, and the three task request classes share one
 * member layout, differing only in Guid and implemented interfaces. No state is kept on the
 * managed side; every value lives in the COM object.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace Outlook
{
    /// <summary>
    /// Casting a COM object to this interface asks the object for the Guid below through
    /// QueryInterface, so an object that does not support it makes the cast throw
    /// InvalidCastException.
    /// </summary>
    [ComImport()]
    [Guid("00063087-0000-0000-C000-000000000046")]
    [TypeLibType(4160)]
    public interface Selection
    {
        /// <summary>
        /// Application, Parent, Class and Session reuse DispIds 61440, 61441, 61450 and 61451 in
        /// SyncObjectClass and SyncObjects too, so a late-bound caller using one DispId reaches the
        /// matching property on each type.
        /// </summary>
        [DispId(61440)]
        Outlook.Application Application { [return: MarshalAs(UnmanagedType.Interface)] [DispId(61440)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61450)]
        Outlook.OlObjectClass Class { [DispId(61450)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61451)]
        Outlook.NameSpace Session { [return: MarshalAs(UnmanagedType.Interface)] [DispId(61451)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Parent comes back as a bare IDispatch object, so the caller must cast it to a known
        /// interface or use late binding to reach its members.
        /// </summary>
        [DispId(61441)]
        object Parent { [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(61441)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Count pairs with Item below; the same DispIds 80 and 81 are used by SyncObjects, keeping
        /// the two collections alike for dispatch callers.
        /// </summary>
        [DispId(80)]
        int Count { [DispId(80)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }
        /// <summary>
        /// Index is marshaled as a VARIANT, so any boxed value convertible to one can be passed;
        /// which values are valid is decided by the COM object, and a failing HRESULT from it is
        /// raised as an exception because PreserveSig is absent.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(81)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object Item([In][MarshalAs(UnmanagedType.Struct)] object Index);
    }

    /// <summary>
    /// ClassInterface None means no class interface is generated, so members are reached through
    /// the implemented interfaces; ComSourceInterfaces names SyncObjectEvents as the outgoing
    /// interface whose callbacks back the events of SyncObjectEvents_Event.
    /// </summary>
    [ComImport()]
    [Guid("00063084-0000-0000-C000-000000000046")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces(typeof(Outlook.SyncObjectEvents))]
    public class SyncObjectClass : Outlook._SyncObject, Outlook.SyncObject, Outlook.SyncObjectEvents_Event
    {
        /// <summary>
        /// Each extern member has no IL body; InternalCall with Runtime code type tells the runtime
        /// to supply the call through to the COM object.
        /// </summary>
        [DispId(61440)]
        public extern virtual Outlook.Application Application { [return: MarshalAs(UnmanagedType.Interface)] [DispId(61440)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61450)]
        public extern virtual Outlook.OlObjectClass Class { [DispId(61450)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61451)]
        public extern virtual Outlook.NameSpace Session { [return: MarshalAs(UnmanagedType.Interface)] [DispId(61451)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61441)]
        public extern virtual object Parent { [return: MarshalAs(UnmanagedType.IDispatch)] [DispId(61441)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Name arrives as a BSTR and is converted to a managed string on return.
        /// </summary>
        [DispId(8448)]
        public extern virtual string Name { [return: MarshalAs(UnmanagedType.BStr)] [DispId(8448)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Start returns nothing, so any report of progress or errors during a run has to come from
        /// the SyncObjectEvents callbacks; a failure of the call itself surfaces as an exception.
        /// </summary>
        [DispId(8449)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Start();

        /// <summary>
        /// Stop shares the no-argument, no-result shape of Start and carries its own DispId, 8450.
        /// </summary>
        [DispId(8450)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Stop();
    }

    /// <summary>
    /// Managed code does not call this interface; the runtime implements it in an event sink, and
    /// its DispIds 61441 to 61444 are scoped to this interface, so 61441 here does not clash with
    /// Parent elsewhere.
    /// </summary>
    [ComImport()]
    [Guid("00063085-0000-0000-C000-000000000046")]
    [TypeLibType(0x1000)]
    [InterfaceType(2)]
    public interface SyncObjectEvents
    {
        /// <summary>
        /// PreserveSig keeps the void signature exactly as written instead of the usual
        /// HRESULT-returning form.
        /// </summary>
        [DispId(61441)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void SyncStart();

        /// <summary>
        /// Value and Max arrive as a pair of plain ints; a handler turning them into a percentage
        /// should check Max for zero first, and with Value 3 and Max 12, Value * 100 / Max gives
        /// 25.
        /// </summary>
        [DispId(61442)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Progress([In] Outlook.OlSyncState State, [MarshalAs(UnmanagedType.BStr)] [In] string Description, [In] int Value, [In] int Max);

        /// <summary>
        /// An error reaches managed code here as a callback with an int Code and a BSTR Description
        /// rather than as an exception.
        /// </summary>
        [DispId(61443)]
        [PreserveSig]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void OnError([In] int Code, [MarshalAs(UnmanagedType.BStr)] [In] string Description);

        /// <summary>
        /// SyncEnd carries no arguments, so a handler that needs the final state must have kept it
        /// from earlier Progress or OnError calls.
        /// </summary>
        [DispId(61444)]
        [PreserveSig]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void SyncEnd();
    }

    /// <summary>
    /// Each delegate mirrors the parameter list of one SyncObjectEvents method, including MarshalAs
    /// on Description, so a handler gets the same values; ComVisible false keeps these delegate
    /// types out of what is exposed to COM.
    /// </summary>
    [ComVisible(false)]
    public delegate void SyncObjectEvents_OnErrorEventHandler([In] int Code, [MarshalAs(UnmanagedType.BStr)] [In] string Description);

    /// <summary>
    /// Matches Progress parameter for parameter, so State, Description, Value and Max reach the
    /// handler in that order.
    /// </summary>
    [ComVisible(false)]
    public delegate void SyncObjectEvents_ProgressEventHandler([In] Outlook.OlSyncState State, [MarshalAs(UnmanagedType.BStr)] [In] string Description, [In] int Value, [In] int Max);

    /// <summary>
    /// Matches SyncEnd, which takes no arguments.
    /// </summary>
    [ComVisible(false)]
    public delegate void SyncObjectEvents_SyncEndEventHandler();

    /// <summary>
    /// Matches SyncStart, which takes no arguments.
    /// </summary>
    [ComVisible(false)]
    public delegate void SyncObjectEvents_SyncStartEventHandler();

    /// <summary>
    /// Laid out like Selection, but Item returns a typed SyncObject interface instead of IDispatch,
    /// so callers need no cast.
    /// </summary>
    [ComImport()]
    [TypeLibType(4160)]
    [Guid("00063086-0000-0000-C000-000000000046")]
    public interface SyncObjects
    {
        [DispId(61440)]
        Outlook.Application Application { [return: MarshalAs(UnmanagedType.Interface)] [DispId(61440)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61450)]
        Outlook.OlObjectClass Class { [DispId(61450)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61451)]
        Outlook.NameSpace Session { [DispId(61451)] [return: MarshalAs(UnmanagedType.Interface)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(61441)]
        object Parent { [DispId(61441)] [return: MarshalAs(UnmanagedType.IDispatch)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        [DispId(80)]
        int Count { [DispId(80)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)] get; }

        /// <summary>
        /// The return is marshaled as an interface pointer and wrapped as SyncObject; the Index
        /// VARIANT follows the same rules as in Selection.
        /// </summary>
        [DispId(81)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Outlook.SyncObject Item([In][MarshalAs(UnmanagedType.Struct)] object Index);
    }

    /// <summary>
    /// Besides Guid and interfaces, the members below use the same DispIds as the first eight
    /// members of each task request class, so dispatch calls such as Save resolve alike on all four
    /// item classes.
    /// </summary>
    [ComImport()]
    [Guid("00061032-0000-0000-C000-000000000046")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces(typeof(Outlook.ItemEvents))]
    public class TaskItemClass : Outlook._TaskItem, Outlook.TaskItem, Outlook.ItemEvents_Event
    {
        /// <summary>
        /// SaveMode is an OlInspectorClose enum, passed to the COM object as its integral value.
        /// </summary>
        [DispId(61475)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Close([In] Outlook.OlInspectorClose SaveMode);

        /// <summary>
        /// Copy returns the new item as a bare IDispatch object that the caller casts to the
        /// interface it needs.
        /// </summary>
        [DispId(61490)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Copy();

        [DispId(61514)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Delete();

        /// <summary>
        /// Modal is marked Optional and marshaled as a VARIANT, so C# callers may leave it out and
        /// the missing value is passed instead.
        /// </summary>
        [DispId(61606)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Display([In][Optional][MarshalAs(UnmanagedType.Struct)] object Modal);

        /// <summary>
        /// DestFldr is passed as a MAPIFolder interface pointer, and the moved item comes back as
        /// an IDispatch object.
        /// </summary>
        [DispId(61492)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Move([In][MarshalAs(UnmanagedType.Interface)] Outlook.MAPIFolder DestFldr);

        [DispId(61491)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void PrintOut();

        [DispId(61512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Save();

        /// <summary>
        /// Path goes out as a BSTR, while Type is an optional VARIANT that C# callers may omit.
        /// </summary>
        [DispId(61521)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void SaveAs([In][MarshalAs(UnmanagedType.BStr)] string Path, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Type);

        /// <summary>
        /// Assign returns a typed TaskItem interface rather than an IDispatch object.
        /// </summary>
        [DispId(63008)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Outlook.TaskItem Assign();

        [DispId(63010)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void CancelResponseState();

        [DispId(61605)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void ClearRecurrencePattern();

        [DispId(61604)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Outlook.RecurrencePattern GetRecurrencePattern();

        [DispId(62989)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void MarkComplete();

        /// <summary>
        /// fNoUI and fAdditionalTextDialog are VARIANTs without Optional, so a value must be passed
        /// for each; the result comes back as a typed TaskItem.
        /// </summary>
        [DispId(63009)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Outlook.TaskItem Respond([In] Outlook.OlTaskResponse Response, [In][MarshalAs(UnmanagedType.Struct)] object fNoUI, [In][MarshalAs(UnmanagedType.Struct)] object fAdditionalTextDialog);

        [DispId(61557)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Send();

        [DispId(63012)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual bool SkipRecurrence();

        /// <summary>
        /// StatusReport returns its result as a bare IDispatch object for the caller to cast.
        /// </summary>
        [DispId(62994)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object StatusReport();
    }

    /// <summary>
    /// Shares the first eight members and their DispIds with TaskItemClass and adds
    /// GetAssociatedTask.
    /// </summary>
    [ComImport()]
    [Guid("00061052-0000-0000-C000-000000000046")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces(typeof(Outlook.ItemEvents))]
    public class TaskRequestAcceptItemClass : Outlook._TaskRequestAcceptItem, Outlook.TaskRequestAcceptItem, Outlook.ItemEvents_Event
    {
        [DispId(61475)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Close([In] Outlook.OlInspectorClose SaveMode);

        [DispId(61490)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Copy();

        [DispId(61514)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Delete();

        [DispId(61606)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Display([In][Optional][MarshalAs(UnmanagedType.Struct)] object Modal);

        [DispId(61492)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Move([In][MarshalAs(UnmanagedType.Interface)] Outlook.MAPIFolder DestFldr);

        [DispId(61491)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void PrintOut();

        [DispId(61512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Save();

        [DispId(61521)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void SaveAs([In][MarshalAs(UnmanagedType.BStr)] string Path, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Type);

        /// <summary>
        /// GetAssociatedTask uses DispId 61460 in all three task request classes; AddToTaskList
        /// goes in as a bool and a typed TaskItem comes back.
        /// </summary>
        [DispId(61460)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Outlook.TaskItem GetAssociatedTask([In] bool AddToTaskList);
    }

    /// <summary>
    /// Same member list and DispIds as TaskRequestAcceptItemClass; only the Guid and implemented
    /// interfaces differ.
    /// </summary>
    [ComImport()]
    [Guid("00061053-0000-0000-C000-000000000046")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces(typeof(Outlook.ItemEvents))]
    public class TaskRequestDeclineItemClass : Outlook._TaskRequestDeclineItem, Outlook.TaskRequestDeclineItem, Outlook.ItemEvents_Event
    {
        [DispId(61475)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Close([In] Outlook.OlInspectorClose SaveMode);

        [DispId(61490)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Copy();

        [DispId(61514)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Delete();

        [DispId(61606)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Display([In][Optional][MarshalAs(UnmanagedType.Struct)] object Modal);

        [DispId(61492)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Move([In][MarshalAs(UnmanagedType.Interface)] Outlook.MAPIFolder DestFldr);

        [DispId(61491)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void PrintOut();

        [DispId(61512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Save();

        [DispId(61521)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void SaveAs([In][MarshalAs(UnmanagedType.BStr)] string Path, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Type);

        [DispId(61460)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Outlook.TaskItem GetAssociatedTask([In] bool AddToTaskList);
    }

    /// <summary>
    /// Same member list and DispIds as the other two task request classes, differing only in Guid
    /// and implemented interfaces.
    /// </summary>
    [ComImport()]
    [Guid("00061050-0000-0000-C000-000000000046")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces(typeof(Outlook.ItemEvents))]
    public class TaskRequestItemClass : Outlook._TaskRequestItem, Outlook.TaskRequestItem, Outlook.ItemEvents_Event
    {
        [DispId(61475)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Close([In] Outlook.OlInspectorClose SaveMode);

        [DispId(61490)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Copy();

        [DispId(61514)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Delete();

        [DispId(61606)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Display([In][Optional][MarshalAs(UnmanagedType.Struct)] object Modal);

        [DispId(61492)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        public extern virtual object Move([In][MarshalAs(UnmanagedType.Interface)] Outlook.MAPIFolder DestFldr);

        [DispId(61491)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void PrintOut();

        [DispId(61512)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Save();

        [DispId(61521)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void SaveAs([In][MarshalAs(UnmanagedType.BStr)] string Path, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Type);

        /// <summary>
        /// As in the other request classes, the returned TaskItem is an interface pointer wrapped
        /// by the runtime.
        /// </summary>
        [DispId(61460)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public extern virtual Outlook.TaskItem GetAssociatedTask([In] bool AddToTaskList);
    }
}
