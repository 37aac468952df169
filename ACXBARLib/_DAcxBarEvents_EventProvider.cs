namespace ACXBARLib
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Threading;

    internal sealed partial class _DAcxBarEvents_EventProvider : _DAcxBarEvents_Event, IDisposable
    {
        // Fields
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// One helper per handler that was added. The list is null until the first add, and is set
        /// back to null once the last matching remove releases the connection point.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;

        // Methods
        public void add_AlarmEvent(_DAcxBarEvents_AlarmEventEventHandler eventHandler)
        {
            // Locks on this object, so that adding and removing handlers never run at the same
            // time as each other or as the creation of the connection point.
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    // Finds the connection point lazily on the first subscription, so a control
                    // with no handlers is never advised.
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                // Advise may throw. If it does, the helper is never added to the list, and the
                // lock is still released in the finally block.
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                // The delegate is assigned after Advise, so an event that arrives in between hits
                // the null check and is dropped.
                wrapper.m_AlarmEventDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Same pattern as add_AlarmEvent: each handler gets its own sink and its own cookie.
        /// </summary>
        public void add_Click(_DAcxBarEvents_ClickEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                wrapper.m_ClickDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_DblClick(_DAcxBarEvents_DblClickEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                wrapper.m_DblClickDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_MouseDown(_DAcxBarEvents_MouseDownEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                wrapper.m_MouseDownDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_MouseUp(_DAcxBarEvents_MouseUpEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                wrapper.m_MouseUpDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_OnError(_DAcxBarEvents_OnErrorEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                wrapper.m_OnErrorDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        public void add_RangeOver(_DAcxBarEvents_RangeOverEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // Create a new _DAcxBarEvents_SinkHelper. 
                _DAcxBarEvents_SinkHelper wrapper = new _DAcxBarEvents_SinkHelper();

                // Initialize the event wrapper.
                if (m_ConnectionPoint == null)
                {
                    Init();
                }

                // Assign server's sink to the callback.
                int cookie = 0;
                m_ConnectionPoint.Advise(wrapper, out cookie);
                wrapper.m_dwCookie = cookie;
                wrapper.m_RangeOverDelegate = eventHandler;
         
                // Add sink helper to our list.
                m_aEventSinkHelpers.Add(wrapper);
            }
            finally
            {
                Monitor.Exit(this);
            }
        }

        /// <summary>
        /// Relies on the partial class's finalizer to do the cleanup. SuppressFinalize then stops
        /// that cleanup from running a second time.
        /// </summary>
        public void Dispose()
        {
            this.Finalize();
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The caller must hold the lock. The GUID has to match the _DAcxBarEvents interface, or
        /// FindConnectionPoint will not return its connection point.
        /// </summary>
        private void Init()
        {
            IConnectionPoint pConnectionPoint = null;

            // Get IConnectionPoint for required interface.
            Guid eventsGuid = typeof(_DAcxBarEvents).GUID;
            // If the container does not support that interface, this call throws before any field
            // changes.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref eventsGuid, out pConnectionPoint);
            this.m_ConnectionPoint = pConnectionPoint;

            // Create the sink helper list.
            m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// Removes only the first helper whose delegate equals the handler. If the same handler was
        /// added twice, it must be removed twice.
        /// </summary>
        public void remove_AlarmEvent(_DAcxBarEvents_AlarmEventEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                // A null list means nothing is subscribed, so the call does nothing.
                if (m_aEventSinkHelpers != null)
                {
                    // Taken before RemoveAt, so a value of 1 means the helper just removed was the
                    // only one.
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_AlarmEventDelegate != null)
                        {
                            // Delegate equality compares the target and the method. A new delegate
                            // built from the same method therefore matches the one that was added.
                            if (sinkHelper.m_AlarmEventDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                // Unadvise runs after the helper has left the list. If it throws,
                                // the helper is gone from the list, but the control still holds
                                // the sink.
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    // Releases the runtime's reference to the connection point.
                                    // The next add calls Init again and builds a fresh connection
                                    // point and list.
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

                                // Stops after one match. This also keeps the loop from reading
                                // past the list, which is one shorter now.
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

        /// <summary>
        /// Same removal logic as remove_AlarmEvent, but matching the Click delegate.
        /// </summary>
        public void remove_Click(_DAcxBarEvents_ClickEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_ClickDelegate != null)
                        {
                            if (sinkHelper.m_ClickDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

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

        public void remove_DblClick(_DAcxBarEvents_DblClickEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_DblClickDelegate != null)
                        {
                            if (sinkHelper.m_DblClickDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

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

        public void remove_MouseDown(_DAcxBarEvents_MouseDownEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_MouseDownDelegate != null)
                        {
                            if (sinkHelper.m_MouseDownDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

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

        public void remove_MouseUp(_DAcxBarEvents_MouseUpEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_MouseUpDelegate != null)
                        {
                            if (sinkHelper.m_MouseUpDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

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

        public void remove_OnError(_DAcxBarEvents_OnErrorEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_OnErrorDelegate != null)
                        {
                            if (sinkHelper.m_OnErrorDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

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

        public void remove_RangeOver(_DAcxBarEvents_RangeOverEventHandler eventHandler)
        {
            Monitor.Enter(this);
            try
            {
                if (m_aEventSinkHelpers != null)
                {
                    int helperCount = m_aEventSinkHelpers.Count;

                    for (int i = 0; i < helperCount; ++i)
                    {
                        _DAcxBarEvents_SinkHelper sinkHelper = (_DAcxBarEvents_SinkHelper)m_aEventSinkHelpers[i];

                        if (sinkHelper.m_RangeOverDelegate != null)
                        {
                            if (sinkHelper.m_RangeOverDelegate.Equals(eventHandler))
                            {
                                // Pass the cookie and remove from our list of sink helpers.
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);

                                // Check if this was the last client sink in sink helper list.
                                // If so, release the connection point as well as our list.
                                if (helperCount <= 1)
                                {
                                    Marshal.ReleaseComObject(m_ConnectionPoint);
                                    m_ConnectionPoint = null;
                                    m_aEventSinkHelpers = null;
                                }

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

        /// <summary>
        /// The argument must implement IConnectionPointContainer. Otherwise this cast throws right
        /// away instead of on the first add.
        /// </summary>
        public _DAcxBarEvents_EventProvider(object connectionPointContainer)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer) connectionPointContainer;
        }

        event _DAcxBarEvents_AlarmEventEventHandler _DAcxBarEvents_Event.AlarmEvent
        {
            add { add_AlarmEvent(value); }
            remove { remove_AlarmEvent(value); }
        }

        event _DAcxBarEvents_RangeOverEventHandler _DAcxBarEvents_Event.RangeOver
        {
            add { add_RangeOver(value); }
            remove { remove_RangeOver(value); }
        }

        event _DAcxBarEvents_OnErrorEventHandler _DAcxBarEvents_Event.OnError
        {
            add { add_OnError(value); }
            remove { remove_OnError(value); }
        }

        event _DAcxBarEvents_ClickEventHandler _DAcxBarEvents_Event.Click
        {
            add { add_Click(value); }
            remove { remove_Click(value); }
        }

        event _DAcxBarEvents_DblClickEventHandler _DAcxBarEvents_Event.DblClick
        {
            add { add_DblClick(value); }
            remove { remove_DblClick(value); }
        }

        event _DAcxBarEvents_MouseDownEventHandler _DAcxBarEvents_Event.MouseDown
        {
            add { add_MouseDown(value); }
            remove { remove_MouseDown(value); }
        }

        event _DAcxBarEvents_MouseUpEventHandler _DAcxBarEvents_Event.MouseUp
        {
            add { add_MouseUp(value); }
            remove { remove_MouseUp(value); }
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
                if (m_ConnectionPoint != null)
                {
                    foreach (_DAcxBarEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
            finally
            {
                Monitor.Exit(this);
            }
        }
    }
}
