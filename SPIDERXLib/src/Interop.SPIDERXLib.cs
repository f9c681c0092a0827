/*
 * Wraps a COM component whose methods take and return URL, domain and pattern strings, and whose
 * callbacks report progress and ask whether to stop. ISpider declares the calls, SpiderClass binds
 * them to a COM object created from its class ID, and Spider lets callers write `new Spider()`.
 * Strings cross the boundary as BSTRs, and all the work runs inside the component. Callbacks
 * arrive through _ISpiderEvents, and _ISpiderEvents_SinkHelper forwards them to whatever delegates
 * its fields hold. _ISpiderEvents_Event lets those delegates be attached as ordinary .NET events.
 */
namespace SPIDERXLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None means the component can reach this object only through
    /// _ISpiderEvents, not through an extra class interface of its own.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ISpiderEvents_SinkHelper : _ISpiderEvents
    {
        /// <summary>
        /// The delegate run on each PercentDone callback, possibly a combined multicast delegate;
        /// while it is null, progress callbacks are dropped.
        /// </summary>
        public _ISpiderEvents_PercentDoneEventHandler m_PercentDoneDelegate;
        /// <summary>
        /// The delegate run on each AbortCheck callback; while it is null, the component is
        /// answered with 0.
        /// </summary>
        public _ISpiderEvents_AbortCheckEventHandler m_AbortCheckDelegate;
        /// <summary>
        /// Starts at zero. In COM connection points, Advise returns a cookie of this kind, and
        /// Unadvise needs that cookie to detach the sink.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Only code in this assembly can create a sink, and a new sink forwards nothing until a
        /// delegate is stored in one of its fields.
        /// </summary>
        internal _ISpiderEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_PercentDoneDelegate = null;
            this.m_AbortCheckDelegate = null;
        }

        /// <summary>
        /// The component calls this over IDispatch with DispId 1, and the value reaches the handler
        /// unchanged. If the delegate is multicast, each handler runs in turn, and an exception
        /// from any of them goes back to the component as a failing HRESULT.
        /// </summary>
        public void PercentDone(int pctDone)
        {
            if (this.m_PercentDoneDelegate != null)
            {
                this.m_PercentDoneDelegate(pctDone);
            }
        }

        /// <summary>
        /// When several handlers are combined, each one writes the same variable, so the component
        /// sees only the last handler's value: handlers answering 1 and then 0 give the component
        /// 0.
        /// </summary>
        public void AbortCheck(out int abort)
        {
            // Only a handler may overwrite this default. Whatever the delegate leaves in abort is
            // passed straight back to the component.
            abort = 0;
            if (this.m_AbortCheckDelegate != null)
            {
                this.m_AbortCheckDelegate(out abort);
            }
        }
    }

    /// <summary>
    /// The interface is dual, so bound callers go through the vtable in the order the members are
    /// declared here, and moving or inserting a member misroutes every later call. The DispIds
    /// serve late-bound IDispatch callers and must match the component's own.
    /// </summary>
    [ComImport, Guid("0B7CD3A8-D87B-4263-B03A-77524A905AED"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface ISpider
    {
        /// <summary>
        /// The string is marshaled in as a BSTR and copied for the call; this wrapper does not
        /// check what it contains.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void Initialize([In, MarshalAs(UnmanagedType.BStr)] string domain);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void AddUnspidered([In, MarshalAs(UnmanagedType.BStr)] string url);
        /// <summary>
        /// The int comes straight from the component. A failing HRESULT is thrown as a COMException
        /// instead of being returned, because the member does not use PreserveSig.
        /// </summary>
        [DispId(12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int CrawlNext();
        [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ClearSpideredUrls();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20)]
        void ClearFailedUrls();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        void ClearOutboundLinks();
        [DispId(0x16), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int RecrawlLast();
        /// <summary>
        /// The index is passed through unchanged, and the component decides which indexes are valid
        /// and what happens outside them. The marshaler turns the returned BSTR into a string and
        /// frees the BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x17)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetUnspideredUrl([In] int index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x18)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetSpideredUrl([In] int index);
        [DispId(0x19), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetFailedUrl([In] int index);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1a)]
        string GetOutboundLink([In] int index);
        /// <summary>
        /// The pattern is handed over as it stands, with no syntax check on this side; its format
        /// is whatever the component accepts.
        /// </summary>
        [DispId(0x1b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddAvoidPattern([In, MarshalAs(UnmanagedType.BStr)] string pattern);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetAvoidPattern([In] int index);
        [DispId(0x1d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddAvoidOutboundLinkPattern([In, MarshalAs(UnmanagedType.BStr)] string pattern);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30)]
        void AddMustMatchPattern([In, MarshalAs(UnmanagedType.BStr)] string pattern);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x20)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string FetchRobotsText();
        [DispId(0x21), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SkipUnspidered([In] int index);
        [DispId(0x2a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Sleep([In] int numSeconds);
        /// <summary>
        /// The int result is passed back unchanged, and the file name goes out as a BSTR.
        /// </summary>
        [DispId(0x2f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int SaveLastError([In, MarshalAs(UnmanagedType.BStr)] string filename);
        [DispId(0x30), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SleepMs([In] int millisec);
        [DispId(0x31), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetDomain([In, MarshalAs(UnmanagedType.BStr)] string url);
        [DispId(50), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetBaseDomain([In, MarshalAs(UnmanagedType.BStr)] string domain);
        /// <summary>
        /// The URL goes out and the result comes back as BSTRs, and the conversion itself is done
        /// entirely by the component.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x33), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string CanonicalizeUrl([In, MarshalAs(UnmanagedType.BStr)] string url);
    }

    /// <summary>
    /// Coclass interface of the component: it carries ISpider's GUID, and `new Spider()` creates a
    /// SpiderClass through CoClass.
    /// </summary>
    [ComImport, Guid("0B7CD3A8-D87B-4263-B03A-77524A905AED"), CoClass(typeof(SpiderClass))]
    public interface Spider : ISpider, _ISpiderEvents_Event
    {
    }

    /// <summary>
    /// When this class is constructed, the runtime passes its Guid to COM as the class ID. The
    /// ComSourceInterfaces string is a list of event interface names, each ended by a null
    /// character, with a final extra null closing the list.
    /// </summary>
    [Guid("40991876-DC68-4286-92A7-4CC486B1BA28"), ComImport, ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("SPIDERXLib._ISpiderEvents\0\0"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class SpiderClass : ISpider, Spider, _ISpiderEvents_Event
    {
        /// <summary>
        /// These extern members have no managed body. The runtime sends each call to the matching
        /// ISpider slot of the wrapped COM object, so every signature and marshaling attribute here
        /// must match ISpider exactly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        public virtual extern void Initialize([In, MarshalAs(UnmanagedType.BStr)] string domain);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddUnspidered([In, MarshalAs(UnmanagedType.BStr)] string url);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(12)]
        public virtual extern int CrawlNext();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x13)]
        public virtual extern void ClearSpideredUrls();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20)]
        public virtual extern void ClearFailedUrls();
        [DispId(0x15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ClearOutboundLinks();
        [DispId(0x16), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int RecrawlLast();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x17)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetUnspideredUrl([In] int index);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x18), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern string GetSpideredUrl([In] int index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x19)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetFailedUrl([In] int index);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x1a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern string GetOutboundLink([In] int index);
        [DispId(0x1b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddAvoidPattern([In, MarshalAs(UnmanagedType.BStr)] string pattern);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x1c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetAvoidPattern([In] int index);
        [DispId(0x1d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AddAvoidOutboundLinkPattern([In, MarshalAs(UnmanagedType.BStr)] string pattern);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(30)]
        public virtual extern void AddMustMatchPattern([In, MarshalAs(UnmanagedType.BStr)] string pattern);
        [DispId(0x20), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string FetchRobotsText();
        [DispId(0x21), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SkipUnspidered([In] int index);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x2a)]
        public virtual extern void Sleep([In] int numSeconds);
        [DispId(0x2f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SaveLastError([In, MarshalAs(UnmanagedType.BStr)] string filename);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x30)]
        public virtual extern void SleepMs([In] int millisec);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x31)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetDomain([In, MarshalAs(UnmanagedType.BStr)] string url);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(50)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetBaseDomain([In, MarshalAs(UnmanagedType.BStr)] string domain);
        [DispId(0x33), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string CanonicalizeUrl([In, MarshalAs(UnmanagedType.BStr)] string url);
        /// <summary>
        /// The runtime supplies add and remove for this event and hands them to the event provider
        /// that _ISpiderEvents_Event names.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern event _ISpiderEvents_PercentDoneEventHandler PercentDone;
        [method: MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern event _ISpiderEvents_AbortCheckEventHandler AbortCheck;
    }

    /// <summary>
    /// This interface is IDispatch-only, so the component calls it by DispId alone. Member order
    /// does not matter here, but ids 1 and 2 must stay as they are.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch), ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable), Guid("362E2A17-2EE8-4BEB-AAC6-AA30AAE14F94")]
    public interface _ISpiderEvents
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void PercentDone([In] int pctDone);
        /// <summary>
        /// Whatever the sink writes to abort is exactly what the component receives.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void AbortCheck(out int abort);
    }

    /// <summary>
    /// Managed face of the event interface. The runtime creates the provider that
    /// ComEventInterface names and forwards adding and removing handlers to it.
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(_ISpiderEvents), typeof(_ISpiderEvents_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _ISpiderEvents_Event
    {
        event _ISpiderEvents_PercentDoneEventHandler PercentDone;
        event _ISpiderEvents_AbortCheckEventHandler AbortCheck;
    }

    /// <summary>
    /// The C# compiler requires every handler to assign abort before it returns, so a handler that
    /// wants no stop must write 0 itself.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISpiderEvents_AbortCheckEventHandler(out int abort);

    /// <summary>
    /// The handler receives the component's int unchanged; nothing on this side checks its range.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISpiderEvents_PercentDoneEventHandler([In] int pctDone);
}
