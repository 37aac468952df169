/*
 * Wraps a COM bar-graph ActiveX control for Windows Forms and turns its COM callbacks into .NET
 * events. AxAcxBar, an AxHost, gets the control's _DAcxBar interface in AttachInterfaces and
 * forwards four properties and DisplayData to it, throwing InvalidActiveXStateException while that
 * interface is null. CreateSink builds an AxAcxBarEventMulticaster around the wrapper and connects
 * it to the control's _DAcxBarEvents connection point. The control then calls the sink, which
 * packs each call's arguments into a small event class and hands it to the wrapper's internal
 * Raise methods, which invoke whatever handlers forms have subscribed. DetachSink breaks that
 * connection through the stored cookie.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ACXBARLib;
#pragma warning disable 0108

namespace AxACXBARLib
{
    /// <summary>
    /// Five delegates pair the wrapper's events with the argument classes below; ClickEvent and
    /// DblClick use plain EventHandler instead.
    /// </summary>
    public delegate void _DAcxBarEvents_AlarmEventEventHandler(object sender, _DAcxBarEvents_AlarmEventEvent e);

    public delegate void _DAcxBarEvents_MouseDownEventHandler(object sender, _DAcxBarEvents_MouseDownEvent e);

    public delegate void _DAcxBarEvents_MouseUpEventHandler(object sender, _DAcxBarEvents_MouseUpEvent e);

    public delegate void _DAcxBarEvents_OnErrorEventHandler(object sender, _DAcxBarEvents_OnErrorEvent e);

    public delegate void _DAcxBarEvents_RangeOverEventHandler(object sender, _DAcxBarEvents_RangeOverEvent e);

    /// <summary>
    /// The argument classes do not derive from EventArgs and expose public mutable fields, so
    /// handlers read the callback values directly from the object.
    /// </summary>
    public class _DAcxBarEvents_AlarmEventEvent
    {
        /// <summary>
        /// Both values are the control's raw shorts, copied with no range check or mapping.
        /// </summary>
        public short alarmStatus;
        public short barNumber;

        public _DAcxBarEvents_AlarmEventEvent(short alarmStatus, short barNumber)
        {
            this.alarmStatus = alarmStatus;
            this.barNumber = barNumber;
        }
    }

    public class _DAcxBarEvents_RangeOverEvent
    {
        /// <summary>
        /// rangeStatus and barNumber are passed through from the control exactly as the COM call
        /// supplied them.
        /// </summary>
        public short rangeStatus;
        public short barNumber;

        public _DAcxBarEvents_RangeOverEvent(short rangeStatus, short barNumber)
        {
            this.rangeStatus = rangeStatus;
            this.barNumber = barNumber;
        }
    }

    public class _DAcxBarEvents_OnErrorEvent
    {
        /// <summary>
        /// status is the control's error code, stored unchanged.
        /// </summary>
        public short status;

        public _DAcxBarEvents_OnErrorEvent(short status)
        {
            this.status = status;
        }
    }

    public class _DAcxBarEvents_MouseDownEvent
    {
        public short button;
        public short shift;
        /// <summary>
        /// x and y keep the int values the control sent, with no coordinate conversion.
        /// </summary>
        public int x;
        public int y;

        public _DAcxBarEvents_MouseDownEvent(short button, short shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    public class _DAcxBarEvents_MouseUpEvent
    {
        public short button;
        public short shift;
        public int x;
        public int y;

        public _DAcxBarEvents_MouseUpEvent(short button, short shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// ClassInterfaceType.None exposes no class interface to COM, so the control reaches this sink
    /// only through the _DAcxBarEvents interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxAcxBarEventMulticaster : ACXBARLib._DAcxBarEvents
    {
        /// <summary>
        /// Every handler dereferences parent, so the sink must be built with a non-null wrapper
        /// before the control starts firing events.
        /// </summary>
        private AxAcxBar parent;

        /// <summary>
        /// The wrapper hands itself in here so each COM callback can be re-raised as a .NET event
        /// on it.
        /// </summary>
        public AxAcxBarEventMulticaster(AxAcxBar parent)
        {
            // The wrapper and its sink hold references to each other, so the sink can reach the
            // wrapper's internal Raise methods.
            this.parent = parent;
        }

        /// <summary>
        /// Each callback copies its COM arguments into an event object and raises it with parent as
        /// the sender, so form handlers see the wrapper rather than this sink.
        /// </summary>
        public virtual void AlarmEvent(short alarmStatus, short barNumber)
        {
            _DAcxBarEvents_AlarmEventEvent e =
                new _DAcxBarEvents_AlarmEventEvent(alarmStatus, barNumber);
            // parent is both the object the event is raised on and the sender handed to handlers.
            parent.RaiseOnAlarmEvent(parent, e);
        }

        public virtual void RangeOver(short rangeStatus, short barNumber)
        {
            _DAcxBarEvents_RangeOverEvent e =
                new _DAcxBarEvents_RangeOverEvent(rangeStatus, barNumber);
            parent.RaiseOnRangeOver(parent, e);
        }

        public virtual void OnError(short status)
        {
            _DAcxBarEvents_OnErrorEvent e =
                new _DAcxBarEvents_OnErrorEvent(status);
            parent.RaiseOnOnError(parent, e);
        }

        /// <summary>
        /// Click and DblClick carry no details, so a fresh empty EventArgs is passed.
        /// </summary>
        public virtual void Click()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnClickEvent(parent, e);
        }

        public virtual void DblClick()
        {
            EventArgs e = new EventArgs();
            parent.RaiseOnDblClick(parent, e);
        }

        /// <summary>
        /// Button and shift arrive as shorts and the position as ints, and they are passed on
        /// unchanged.
        /// </summary>
        public virtual void MouseDown(short button, short shift, int x, int y)
        {
            _DAcxBarEvents_MouseDownEvent e =
                new _DAcxBarEvents_MouseDownEvent(button, shift, x, y);
            parent.RaiseOnMouseDownEvent(parent, e);
        }

        public virtual void MouseUp(short button, short shift, int x, int y)
        {
            _DAcxBarEvents_MouseUpEvent e =
                new _DAcxBarEvents_MouseUpEvent(button, shift, x, y);
            parent.RaiseOnMouseUpEvent(parent, e);
        }
    } 

    /// <summary>
    /// Wrapper of the bar-graph control for the form, in the same way as AxAcxSPC. Until AxHost
    /// has created the control, every member throws InvalidActiveXStateException.
    /// </summary>
    [DefaultEvent("AlarmEvent")]
    [DesignTimeVisible(true)]
    [AxHost.ClsidAttribute("{70703486-1823-11d3-8894-00a0c97799f6}")]
    public class AxAcxBar : AxHost
    {
        /// <summary>
        /// Stays null until AttachInterfaces casts the created control to _DAcxBar; every property
        /// accessor and DisplayData checks it before forwarding.
        /// </summary>
        private ACXBARLib._DAcxBar ocx = null;
        /// <summary>
        /// Keeping the sink in a field gives it a managed reference for as long as the wrapper
        /// exists.
        /// </summary>
        private AxAcxBarEventMulticaster eventMulticaster = null;
        /// <summary>
        /// DetachSink needs this handle to disconnect the sink; it is set only if CreateSink's
        /// connection succeeds.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// The CLSID string given to AxHost matches the ClsidAttribute value, so changing one means
        /// changing the other to keep creating the same control.
        /// </summary>
        public AxAcxBar() : base("70703486-1823-11d3-8894-00a0c97799f6")
        {
        }

    #region Properties
        /// <summary>
        /// Hidden keeps the designer from writing this value into form code, so it lives only in
        /// the running control; the DispId matches the control's dispatch ID for the property.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1)]
        public virtual float DataMaximumRange
        {
            get 
            {
                // Each accessor follows one pattern: throw with the member name and access kind if
                // the interface is missing, otherwise read or write the control's property
                // directly.
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DataMaximumRange", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.DataMaximumRange;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DataMaximumRange", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.DataMaximumRange = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(2)]
        public virtual short BarNumber
        {
            get 
            {
                // BarNumber is a short, the same type the alarm and range callbacks use for their
                // barNumber field.
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("BarNumber", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.BarNumber;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("BarNumber", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.BarNumber = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(3)]
        public virtual float ItemMinimumRange
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ItemMinimumRange", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.ItemMinimumRange;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ItemMinimumRange", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.ItemMinimumRange = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(4)]
        public virtual float ItemMaximumRange
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ItemMaximumRange", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.ItemMaximumRange;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("ItemMaximumRange", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.ItemMaximumRange = value; 
            }
        }
        #endregion

        #region Events 
        /// <summary>
        /// Each event is null until a form subscribes, which is why every Raise method checks
        /// before invoking.
        /// </summary>
        public event _DAcxBarEvents_AlarmEventEventHandler AlarmEvent;
        public event _DAcxBarEvents_RangeOverEventHandler RangeOver;
        public event _DAcxBarEvents_OnErrorEventHandler OnError;
        public event EventHandler ClickEvent;
        public event EventHandler DblClick;
        public event _DAcxBarEvents_MouseDownEventHandler MouseDownEvent;
        public event _DAcxBarEvents_MouseUpEventHandler MouseUpEvent;
        #endregion

        #region Method Handlers 
        /// <summary>
        /// vBarData is passed to the control as a VARIANT unchanged, and the short result is the
        /// control's status code.
        /// </summary>
        public virtual Int16 DisplayData(object vBarData)
        {
            // MethodInvoke marks the failure as a method call, unlike the PropertyGet and
            // PropertySet kinds used by the properties.
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("DisplayData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            // The control's status code is returned as is, with no check on its value.
            Int16 ret_val =  ocx.DisplayData(vBarData);
            return ret_val;
        }
        #endregion

  #region Overriden AxHost methods

        protected override  void CreateSink()
        {
	    // Any exception while building the sink or connecting it is caught, and the cookie then
	    // stays unset.
	    try{
                eventMulticaster = new AxAcxBarEventMulticaster(this);
                // The connection point is looked up on this.ocx, so this step relies on
                // AttachInterfaces having already stored the interface.
                cookie = new AxHost.ConnectionPointCookie(this.ocx, eventMulticaster, typeof(ACXBARLib._DAcxBarEvents));
	    }catch(Exception){
	    }
        }

        protected override  void DetachSink()
        {
	    // Any exception from Disconnect is caught, so detaching never passes an error to the
	    // caller.
	    try{
                cookie.Disconnect();
	    }catch(Exception){
	    }
        }

        protected override  void AttachInterfaces()
        {
	    try{
                // If the created control does not implement _DAcxBar, the cast throws and the
                // exception is caught; ocx then stays null and every member throws
                // InvalidActiveXStateException.
                this.ocx = (ACXBARLib._DAcxBar)this.GetOcx();
	    }catch(Exception){
	    }
        }
   #endregion

	#region Raising events
        internal void RaiseOnAlarmEvent(object sender, _DAcxBarEvents_AlarmEventEvent e)
        {
            // With no subscribers the callback is dropped silently; otherwise every subscribed
            // handler runs in order.
            if (AlarmEvent != null)
                AlarmEvent(sender, e);
        }
        internal void RaiseOnRangeOver(object sender, _DAcxBarEvents_RangeOverEvent e)
        {
            if (RangeOver != null)
                RangeOver(sender, e);
        }
        internal void RaiseOnOnError(object sender, _DAcxBarEvents_OnErrorEvent e)
        {
            if (OnError != null)
                OnError(sender, e);
        }
        internal void RaiseOnClickEvent(object sender, EventArgs e)
        {
            // The event is named ClickEvent, so it does not hide the Control.Click event that
            // AxHost inherits.
            if (ClickEvent != null)
                ClickEvent(sender, e);
        }
        internal void RaiseOnDblClick(object sender, EventArgs e)
        {
            if (DblClick != null)
                DblClick(sender, e);
        }
        internal void RaiseOnMouseDownEvent(object sender, _DAcxBarEvents_MouseDownEvent e)
        {
            if (MouseDownEvent != null)
                MouseDownEvent(sender, e);
        }
        internal void RaiseOnMouseUpEvent(object sender, _DAcxBarEvents_MouseUpEvent e)
        {
            if (MouseUpEvent != null)
                MouseUpEvent(sender, e);
        }
	#endregion

    }
}
