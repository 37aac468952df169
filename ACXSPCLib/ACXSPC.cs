/*
 * Declares the managed view of a COM control so .NET code can call it through IDispatch and
 * subscribe to its callbacks. Calls on AcxSPCClass go straight to the COM object by dispatch ID,
 * and _DAcxSPC lists the same members as an interface. Subscriptions go the other way:
 * _DAcxSPCEvents_Event names _DAcxSPCEvents_EventProvider. On each add, that provider wraps the
 * handler in a _DAcxSPCEvents_SinkHelper, registers it with the control's connection point for
 * _DAcxSPCEvents, and keeps the returned cookie. A remove unregisters by that cookie, and once no
 * sink is left the connection point is released and looked up again on the next add.
 */
#pragma warning disable CS1591
namespace ACXSPCLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// Dispatch interface: calls reach the component through IDispatch by the DispId on each
    /// member, so those numbers, not member names or order, must match the component. FHidden marks
    /// it as hidden in the type library.
    /// </summary>
    [ComImport, Guid("FCF7B644-468A-11D3-A633-004033AAF1A6"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface _DAcxSPC
    {
        /// <summary>
        /// A property's getter and setter share one DispId; the property-get or property-put
        /// dispatch kind tells the two apart.
        /// </summary>
        [DispId(1)]
        int DataPointNumber { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] set; }
        [DispId(2)]
        float MaximumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)]
        float MinimumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(4)]
        short SeparateNumber { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] set; }
        [DispId(5)]
        int AcxSPCID { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)] set; }
        /// <summary>
        /// Struct marshalling passes the argument as a VARIANT, so any object that converts to one,
        /// such as an array, can be handed over.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        short SetDataValue([MarshalAs(UnmanagedType.Struct)] object vInData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        float GetAverageData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        float GetMaximumData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(9)]
        float GetMinimumData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        float GetStdDevData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(11)]
        float GetSumData();
        /// <summary>
        /// The VARIANT goes in by value here. GetHistogramDataEx below is the by-reference form,
        /// through which a value the component stores into the argument is copied back to the
        /// caller's variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        short GetHistogramData([MarshalAs(UnmanagedType.Struct)] object vOutData);
        /// <summary>
        /// The returned BSTR becomes a managed string. The parameter has the same short type as the
        /// code that OnError delivers.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        string GetErrorString(short sErrorCode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(14)]
        bool ShowProperty();
        /// <summary>
        /// The int goes by reference, so the component can both read the caller's value and
        /// overwrite it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10)]
        short GetHistogramDataInLONG(ref int OutData);
        /// <summary>
        /// Two results come back through ref arguments in addition to the int return value;
        /// GetMinimumDataEx below has the same shape.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x11)]
        int GetMaximumDataEx(int StartIndexNumber, ref float MaximumValue, ref int MaximumIndexNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x12)]
        int GetMinimumDataEx(int lStartIndexNumber, ref float fMinimumValue, ref int lMinimumIndexNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x13)]
        short GetHistogramDataEx([MarshalAs(UnmanagedType.Struct)] ref object vOutData);
        /// <summary>
        /// DispId 0 is the dispatch default member. get__Value and set__Value form its getter and
        /// setter, indexed by an int, and SpecialName marks them as accessor methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0), SpecialName]
        float get__Value(int lArrayNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0), SpecialName]
        void set__Value(int lArrayNumber, float p1);
        /// <summary>
        /// DispId -552 is the standard dispatch ID for showing an about box.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(-552)]
        void AboutBox();
    }

    /// <summary>
    /// Source interface the control calls back on. The control does not implement it; the sinks
    /// that subscribers register do, here _DAcxSPCEvents_SinkHelper.
    /// </summary>
    [ComImport, Guid("FCF7B645-468A-11D3-A633-004033AAF1A6"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _DAcxSPCEvents
    {
        /// <summary>
        /// Callbacks arrive by DispId 1 and 2, so these numbers must match what the control fires.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void OnError(short sErrorCode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)]
        void RangeOverHistogram(int lMaximumNumber, int lMinimumNumber);
    }

    /// <summary>
    /// ComVisible(false) keeps these delegate types out of COM exposure; only managed subscribers
    /// use them.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAcxSPCEvents_OnErrorEventHandler ([In]short sErrorCode);
    [ComVisible(false)]
    public delegate void _DAcxSPCEvents_RangeOverHistogramEventHandler ([In]int lMaximumNumber, [In]int lMinimumNumber);

    /// <summary>
    /// Sink handed to the connection point on each subscription. It implements every member of
    /// _DAcxSPCEvents, but the provider fills only one delegate per instance. A helper made for
    /// OnError therefore answers RangeOverHistogram calls by doing nothing, and the reverse.
    /// ClassInterface None exposes only the interface it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class _DAcxSPCEvents_SinkHelper : _DAcxSPCEvents
    {
        public _DAcxSPCEvents_OnErrorEventHandler m_OnErrorDelegate;
        public _DAcxSPCEvents_RangeOverHistogramEventHandler m_RangeOverHistogramDelegate;
        /// <summary>
        /// Cookie returned by Advise; Unadvise needs it to detach this exact sink.
        /// </summary>
        public int m_dwCookie;

        public void OnError(short sErrorCode)
        {
            // The null check covers helpers created for the other event, whose delegate for this
            // one stays null.
            if (m_OnErrorDelegate != null)
            {
                m_OnErrorDelegate(sErrorCode);
            }
        }

        public void RangeOverHistogram(int lMaximumNumber, int lMinimumNumber)
        {
            if (m_RangeOverHistogramDelegate != null)
            {
                m_RangeOverHistogramDelegate(lMaximumNumber, lMinimumNumber);
            }
        }

        /// <summary>
        /// Internal, so only code in this assembly, the provider here, creates helpers.
        /// </summary>
        internal _DAcxSPCEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnErrorDelegate = null;
            m_RangeOverHistogramDelegate = null;
        }
    }


    /// <summary>
    /// COM-imported class: its extern members have no managed body, and the runtime forwards each
    /// call to the created COM object by DispId. ComSourceInterfaces takes the event interface as a
    /// null-separated list ending in a double null. The type library flags mark the class as
    /// creatable, licensed and a control.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("ACXSPCLib._DAcxSPCEvents\0\0"), Guid("FCF7B646-468A-11D3-A633-004033AAF1A6"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    public class AcxSPCClass : _DAcxSPC, AcxSPC, _DAcxSPCEvents_Event
    {
        [DispId(1)]
        public virtual extern int DataPointNumber { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] set; }
        [DispId(2)]
        public virtual extern float MaximumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)]
        public virtual extern float MinimumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(4)]
        public virtual extern short SeparateNumber { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] set; }
        [DispId(5)]
        public virtual extern int AcxSPCID { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(5)] set; }
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(6)]
        public virtual extern short SetDataValue([MarshalAs(UnmanagedType.Struct)] object vInData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        public virtual extern float GetAverageData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        public virtual extern float GetMaximumData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(9)]
        public virtual extern float GetMinimumData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        public virtual extern float GetStdDevData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(11)]
        public virtual extern float GetSumData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        public virtual extern short GetHistogramData([MarshalAs(UnmanagedType.Struct)] object vOutData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(13)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetErrorString(short sErrorCode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(14)]
        public virtual extern bool ShowProperty();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x10)]
        public virtual extern short GetHistogramDataInLONG(ref int OutData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x11)]
        public virtual extern int GetMaximumDataEx(int StartIndexNumber, ref float MaximumValue, ref int MaximumIndexNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x12)]
        public virtual extern int GetMinimumDataEx(int lStartIndexNumber, ref float fMinimumValue, ref int lMinimumIndexNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x13)]
        public virtual extern short GetHistogramDataEx([MarshalAs(UnmanagedType.Struct)] ref object vOutData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0), SpecialName]
        public virtual extern float get__Value(int lArrayNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0), SpecialName]
        public virtual extern void set__Value(int lArrayNumber, float p1);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(-552)]
        public virtual extern void AboutBox();

        /// <summary>
        /// The event accessors are extern too. Through the _DAcxSPCEvents_Event mapping, the
        /// runtime routes add and remove to a _DAcxSPCEvents_EventProvider.
        /// </summary>
        public virtual extern event _DAcxSPCEvents_OnErrorEventHandler OnError;
        public virtual extern event _DAcxSPCEvents_RangeOverHistogramEventHandler RangeOverHistogram;
    }

    /// <summary>
    /// Runs add and remove for both events. All state is guarded by locking on the instance, and
    /// both events share one sink list and one connection point.
    /// </summary>
    internal sealed class _DAcxSPCEvents_EventProvider : _DAcxSPCEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and kept for the provider's life, so Init can run again
        /// after the connection point is released.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds sinks of both events together. It is null before the first add and again after the
        /// last remove or Dispose.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Null here doubles as the not-connected flag that each add checks before calling Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Init connects lazily on the first add. It looks up the connection point for the event
        /// interface, identified by its GUID, and starts an empty sink list.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint pConnectionPoint = null;
            Guid eventsGuid = typeof(_DAcxSPCEvents).GUID;

            // FindConnectionPoint hands the point back through the out argument. If the lookup
            // fails it throws, and add leaves before any field changes.
            m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out pConnectionPoint);
            m_ConnectionPoint = pConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public event _DAcxSPCEvents_OnErrorEventHandler OnError
        {
            add
            {
                // Monitor.Enter sits before the try, so Exit in finally runs only once the lock is
                // held.
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }

                    // Every add gets its own helper and its own Advise, even for a handler already
                    // added. Adding the same handler twice gives two sinks, and the control calls
                    // it twice per event.
                    var helper = new _DAcxSPCEvents_SinkHelper();
                    int cookie;

                    // Advise runs before the helper is stored, so if it throws, nothing is added
                    // to the list. The delegate is set after Advise, so an event fired in between
                    // finds it null and is dropped.
                    m_ConnectionPoint.Advise(helper, out cookie);
                    helper.m_dwCookie = cookie;
                    helper.m_OnErrorDelegate = value;
                    m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        // count is taken before RemoveAt. The loop breaks right after removing, so
                        // the shrunken list is never indexed past its end.
                        int count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            var current = (_DAcxSPCEvents_SinkHelper)m_aEventSinkHelpers[i];
                            // Delegate equality compares target and method, so a new delegate
                            // built from the same method and instance matches. Only the first
                            // match goes per call: after two adds of handler h, one remove leaves
                            // one sink. A handler never added matches nothing, and the call does
                            // nothing.
                            if ((current.m_OnErrorDelegate != null) && current.m_OnErrorDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(current.m_dwCookie);
                                // count includes sinks of both events. With one OnError sink and
                                // one RangeOverHistogram sink, removing the OnError one sees count
                                // 2 and keeps the connection point; removing the other then sees 1
                                // and releases it.
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    // Both fields go back to null, so the next add runs Init and
                                    // looks up the connection point again.
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// Same scheme as OnError, storing the handler in m_RangeOverHistogramDelegate. Because the
        /// list and connection point are shared, either event's add may be the one that runs Init.
        /// </summary>
        public event _DAcxSPCEvents_RangeOverHistogramEventHandler RangeOverHistogram
        {
            add
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (m_ConnectionPoint == null)
                    {
                        Init();
                    }

                    var helper = new _DAcxSPCEvents_SinkHelper();
                    int cookie;

                    m_ConnectionPoint.Advise(helper, out cookie);
                    helper.m_dwCookie = cookie;
                    helper.m_RangeOverHistogramDelegate = value;
                    m_aEventSinkHelpers.Add(helper);
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
            remove
            {
                System.Threading.Monitor.Enter(this);
                try
                {
                    if (m_aEventSinkHelpers != null)
                    {
                        int count = m_aEventSinkHelpers.Count;
                        for (int i = 0; i < count; i++)
                        {
                            var current = (_DAcxSPCEvents_SinkHelper)m_aEventSinkHelpers[i];
                            // Only helpers made for this event carry a non-null
                            // m_RangeOverHistogramDelegate, so OnError sinks in the shared list
                            // are skipped.
                            if ((current.m_RangeOverHistogramDelegate != null) && current.m_RangeOverHistogramDelegate.Equals(value))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(current.m_dwCookie);
                                if (count <= 1)
                                {
                                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }
                                break;
                            }
                        }
                    }
                }
                finally
                {
                    System.Threading.Monitor.Exit(this);
                }
            }
        }

        /// <summary>
        /// The cast throws InvalidCastException if the object does not implement
        /// IConnectionPointContainer. No connection is made until the first add.
        /// </summary>
        public _DAcxSPCEvents_EventProvider(object container)
        {
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)container;
        }

        /// <summary>
        /// Unadvises every sink still in the list and releases the connection point, as the last
        /// remove does.
        /// </summary>
        public void Dispose()
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                // When nothing was added, or everything was already removed, there is nothing to
                // detach.
                if (m_ConnectionPoint != null)
                {
                    // m_aEventSinkHelpers is non-null whenever m_ConnectionPoint is, since Init
                    // and every release path set or clear both together.
                    foreach (_DAcxSPCEvents_SinkHelper helper in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    // A later add still works after Dispose: the container is kept, so add runs
                    // Init again.
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// Exposes just the two events; AcxSPCClass implements it next to _DAcxSPC.
    /// </summary>
    public interface AcxSPC
    {
        event _DAcxSPCEvents_OnErrorEventHandler OnError;
        event _DAcxSPCEvents_RangeOverHistogramEventHandler RangeOverHistogram;
    }

    /// <summary>
    /// ComEventInterface pairs the source interface with the provider type. The runtime creates a
    /// _DAcxSPCEvents_EventProvider for the COM object and sends every add and remove of these
    /// events to it.
    /// </summary>
    [ComEventInterface(typeof(_DAcxSPCEvents), typeof(_DAcxSPCEvents_EventProvider))]
    public interface _DAcxSPCEvents_Event
    {
        /// <summary>
        /// These DispIds match those on _DAcxSPCEvents.
        /// </summary>
        [DispId(1)]
        event _DAcxSPCEvents_OnErrorEventHandler OnError;
        [DispId(2)]
        event _DAcxSPCEvents_RangeOverHistogramEventHandler RangeOverHistogram;
    }
}
#pragma warning restore CS1591
