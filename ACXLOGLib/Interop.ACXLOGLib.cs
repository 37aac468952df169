/*
 * Wraps an ActiveX logging control for .NET through COM interop. AcxLogClass creates the control
 * and forwards its properties and methods to it by dispatch id, while the control's OnError event
 * reaches .NET handlers through a COM connection point. When a handler is added to OnError on the
 * object, the runtime follows the ComEventInterface attribute and builds a
 * _DAcxLogEvents_EventProvider around the COM object. The provider looks up the connection point
 * on the first add, advises one _DAcxLogEvents_SinkHelper per added handler, and keeps the helpers
 * with their cookies in a list. Removing the last helper, or disposing, unadvises and releases the
 * connection point, so a later add starts over.
 */
namespace ACXLOGLib
{
    using System;
    using System.Collections;
    using System.Diagnostics.CodeAnalysis;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Threading;
    using ComTypes = System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// Serves as the COM sink for one subscription: it receives the control's OnError callbacks and
    /// passes the status to the single handler it holds.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class _DAcxLogEvents_SinkHelper : ACXLOGLib._DAcxLogEvents
    {
        /// <summary>
        /// Holds the handler for this subscription. It is null from construction until the add
        /// accessor assigns it, which happens after Advise.
        /// </summary>
        public _DAcxLogEvents_OnErrorEventHandler m_OnErrorDelegate;
        /// <summary>
        /// Cookie returned by Advise; remove and Finalize pass it to Unadvise to detach exactly
        /// this sink.
        /// </summary>
        public int m_dwCookie;

        public void OnError(short Status)
        {
            // A callback that arrives between Advise and the delegate assignment finds null here
            // and is dropped instead of throwing.
            if (this.m_OnErrorDelegate != null)
            {
                this.m_OnErrorDelegate(Status);
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly, such as the provider's add accessor, creates
        /// sinks.
        /// </summary>
        internal _DAcxLogEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnErrorDelegate = null;
        }
    }

    internal sealed partial class _DAcxLogEvents_EventProvider : _DAcxLogEvents_Event, IDisposable
    {
        /// <summary>
        /// The COM object cast in the constructor; only Init uses it, to look up the connection
        /// point.
        /// </summary>
        private ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one helper per add call, in subscription order. It is null before the first add
        /// and after the last remove or Finalize, together with m_ConnectionPoint: Init sets both
        /// and every teardown clears both.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Add calls this whenever m_ConnectionPoint is null, so it runs again after every full
        /// teardown and starts a fresh, empty helper list.
        /// </summary>
        private void Init()
        {
            ComTypes.IConnectionPoint connectionPoint = null;
            // FindConnectionPoint needs the IID of the _DAcxLogEvents interface declared below to
            // reach the control's error event source.
            Guid eventsGuid = typeof(_DAcxLogEvents).GUID;
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out connectionPoint);
            this.m_ConnectionPoint = connectionPoint;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public event _DAcxLogEvents_OnErrorEventHandler OnError
        {
            add
            {
                // Both accessors and Finalize lock on this same object, so list changes and
                // Advise/Unadvise calls do not interleave.
                Monitor.Enter(this);
                try
                {
                    int cookie;
                    if (this.m_ConnectionPoint == null)
                    {
                        this.Init();
                    }
                    // Each add gets its own sink and cookie even when the same handler is added
                    // twice, so the handler runs once for each advised sink the control calls.
                    _DAcxLogEvents_SinkHelper sinkHelper = new _DAcxLogEvents_SinkHelper();
                    // Advise runs before the list add, so if Advise throws, no helper without a
                    // valid cookie is kept.
                    this.m_ConnectionPoint.Advise(sinkHelper, out cookie);
                    sinkHelper.m_dwCookie = cookie;
                    // Combining with a null first operand yields value itself, so the helper's
                    // delegate equals the handler, which the equality check in remove relies on.
                    sinkHelper.m_OnErrorDelegate = (_DAcxLogEvents_OnErrorEventHandler) Delegate.Combine(sinkHelper.m_OnErrorDelegate, value);
                    this.m_aEventSinkHelpers.Add(sinkHelper);
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
            remove
            {
                Monitor.Enter(this);
                try
                {
                    // Removing a handler when nothing is subscribed, or a handler that was never
                    // added, leaves everything unchanged.
                    if (this.m_aEventSinkHelpers != null)
                    {
                        int count = this.m_aEventSinkHelpers.Count;
                        int index = 0;
                        if (0 < count)
                        {
                            while (true)
                            {
                                _DAcxLogEvents_SinkHelper helper = (_DAcxLogEvents_SinkHelper) this.m_aEventSinkHelpers[index];
                                // Only the first helper whose delegate equals value is removed, so
                                // with duplicates each remove detaches one.
                                if ((helper.m_OnErrorDelegate != null) && helper.m_OnErrorDelegate.Equals(value))
                                {
                                    this.m_aEventSinkHelpers.RemoveAt(index);
                                    this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                                    // count was read before RemoveAt, so this branch runs when the
                                    // list held one helper and is now empty. Example: after two
                                    // adds count is 2, so the first remove keeps the connection
                                    // point; the second remove sees count 1 and releases it.
                                    if (count <= 1)
                                    {
                                        Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                        this.m_ConnectionPoint = null;
                                        this.m_aEventSinkHelpers = null;
                                    }
                                    break;
                                }
                                index++;
                                if (index >= count)
                                {
                                    break;
                                }
                            }
                        }
                    }
                }
                finally
                {
                    Monitor.Exit(this);
                }
            }
        }

        public void Dispose()
        {
            // Performs the same teardown as the last remove, whatever handlers are still
            // subscribed.
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        public _DAcxLogEvents_EventProvider(object connectionPointContainer)
        {
            // The cast queries the COM object for IConnectionPointContainer and throws
            // InvalidCastException if the object does not implement it.
            this.m_ConnectionPointContainer = (ComTypes.IConnectionPointContainer) connectionPointContainer;
        }

        /// <summary>
        /// Unadvises every sink still in the list and releases the connection point, as the last
        /// remove does.
        /// </summary>
        private void Finalize()
        {
            Monitor.Enter(this);
            try
            {
                // Null means no subscriptions remain, so there is nothing to unadvise. Because the
                // fields are cleared together, a non-null connection point means the list is
                // non-null too.
                if (this.m_ConnectionPoint != null)
                {
                    foreach (_DAcxLogEvents_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }

    /// <summary>
    /// The Guid is the class id used to create the control on new. The members have no bodies: the
    /// runtime turns each call into an IDispatch invoke with the DispId shown. ComSourceInterfaces
    /// names _DAcxLogEvents as the event source, and the double null ends that list.
    /// </summary>
    [ComImport, Guid("4E03C506-6A55-11D2-9F12-00804C0C0E1D"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl), DefaultMember("_FileName"), ComSourceInterfaces("ACXLOGLib._DAcxLogEvents\0\0")]
    public class AcxLogClass : _DAcxLog, AcxLog, _DAcxLogEvents_Event
    {
        [DispId(1)]
        public virtual extern string FileName { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] set; }
        [DispId(2)]
        public virtual extern short BlockDataColumn { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] set; }
        [DispId(3)]
        public virtual extern int BlockDataCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] set; }
        /// <summary>
        /// -552 is the standard OLE dispatch id for an about box.
        /// </summary>
        [DispId(-552), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void AboutBox();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12), PreserveSig]
        public virtual extern short Start();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x13)]
        public virtual extern short Stop();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetErrorString(short ErrorCode);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x17), PreserveSig]
        public virtual extern bool ShowProperty();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(20), PreserveSig]
        public virtual extern short WriteBlockData([MarshalAs(UnmanagedType.Struct)] object Data);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x16), PreserveSig]
        public virtual extern short WriteLineData([MarshalAs(UnmanagedType.Struct)] object Data);

        /// <summary>
        /// Adding or removing a handler here goes through _DAcxLogEvents_EventProvider, as named by
        /// ComEventInterface on _DAcxLogEvents_Event.
        /// </summary>
        public virtual extern event _DAcxLogEvents_OnErrorEventHandler OnError;
    }

    /// <summary>
    /// ComVisible(false) keeps the delegate out of what is exposed to COM. Status is the value the
    /// control passes to _DAcxLogEvents.OnError.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAcxLogEvents_OnErrorEventHandler(short Status);

    /// <summary>
    /// Outgoing dispatch interface that the control calls. The sink helper implements it, and its
    /// GUID is what Init looks up.
    /// </summary>
    [ComImport, Guid("4E03C505-6A55-11D2-9F12-00804C0C0E1D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _DAcxLogEvents
    {
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void OnError(short Status);
    }

    /// <summary>
    /// Has the same members and DispIds as AcxLogClass, so a call through this interface reaches
    /// the control the same way.
    /// </summary>
    [ComImport, Guid("4E03C504-6A55-11D2-9F12-00804C0C0E1D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), DefaultMember("_FileName")]
    public interface _DAcxLog
    {
        [DispId(1)]
        string FileName { [return: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] get; [param: MarshalAs(UnmanagedType.BStr)] [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)] set; }
        [DispId(2)]
        short BlockDataColumn { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)] set; }
        [DispId(3)]
        int BlockDataCount { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)] set; }
        [PreserveSig, DispId(0x17), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool ShowProperty();
        [PreserveSig, DispId(20), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short WriteBlockData([MarshalAs(UnmanagedType.Struct)] object Data);
        [DispId(0x16), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        short WriteLineData([MarshalAs(UnmanagedType.Struct)] object Data);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x15)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetErrorString(short ErrorCode);
        [DispId(-552), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AboutBox();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x12)]
        short Start();
        [DispId(0x13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        short Stop();
    }

    /// <summary>
    /// Carries only the OnError event; AcxLogClass implements it alongside the other two
    /// interfaces.
    /// </summary>
    public interface AcxLog
    {
        event _DAcxLogEvents_OnErrorEventHandler OnError;
    }

    /// <summary>
    /// Tells the runtime which interface supplies the events and which provider class to build when
    /// a handler is added to or removed from the COM object.
    /// </summary>
    [ComEventInterface(typeof(_DAcxLogEvents), typeof(_DAcxLogEvents_EventProvider))]
    public interface _DAcxLogEvents_Event
    {
        [DispId(1)]
        event _DAcxLogEvents_OnErrorEventHandler OnError;
    }
}
