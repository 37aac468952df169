/*
 * Hosts an ActiveX control as a Windows Forms control through AxHost, forwarding typed properties
 * and methods to the control's COM dispatch interface and relaying its two COM events to .NET
 * subscribers. AxHost first calls AttachInterfaces, which stores the control's interface in ocx,
 * and then calls CreateSink, which connects an AxAcxSPCEventMulticaster to the control's event
 * connection point. When the COM control fires an event, the multicaster builds an argument object
 * and calls the matching internal Raise method on the host, which invokes any subscribed
 * delegates. Every property, indexer and method checks ocx first and throws
 * InvalidActiveXStateException while it is null. DetachSink uses the stored cookie to disconnect
 * the sink.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AxACXSPCLib
{
    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated, so COM reaches this sink only
    /// through the _DAcxSPCEvents interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxAcxSPCEventMulticaster : ACXSPCLib._DAcxSPCEvents
    {
        /// <summary>
        /// This is the host control whose Raise methods the sink calls; it is set once here and
        /// passed on as the sender of every event.
        /// </summary>
        AxAcxSPC parent;
        public AxAcxSPCEventMulticaster(AxAcxSPC parent)
        {
            this.parent = parent;
        }
        
        /// <summary>
        /// The COM control calls this through the connection point. The error code is wrapped
        /// unchanged and raised on the parent, with the parent as sender, so handlers see the host
        /// control rather than this sink.
        /// </summary>
        public virtual void OnError(short sErrorCode)
        {
            _DAcxSPCEvents_OnErrorEvent e = new _DAcxSPCEvents_OnErrorEvent(sErrorCode);
            parent.RaiseOnOnError(parent, e);
        }
        /// <summary>
        /// Both integers from the COM control are forwarded unchanged, in the same order, to the
        /// parent's RangeOverHistogram event.
        /// </summary>
        public virtual void RangeOverHistogram(int lMaximumNumber, int lMinimumNumber)
        {
            _DAcxSPCEvents_RangeOverHistogramEvent e = new _DAcxSPCEvents_RangeOverHistogramEvent(lMaximumNumber, lMinimumNumber);
            parent.RaiseOnRangeOverHistogram(parent, e);
        }
    }
    public delegate void _DAcxSPCEvents_OnErrorEventHandler(object sender, _DAcxSPCEvents_OnErrorEvent e);
    /// <summary>
    /// The argument type is a plain class with a public field, not an EventArgs subclass, and it
    /// carries the code exactly as the COM event delivered it.
    /// </summary>
    public class _DAcxSPCEvents_OnErrorEvent
    {
    
        /// <summary>
        /// This has the same short type that GetErrorString accepts, so a handler can pass it
        /// straight to that method.
        /// </summary>
        public short sErrorCode;
        
        public _DAcxSPCEvents_OnErrorEvent(short sErrorCode)
        {
            this.sErrorCode = sErrorCode;
        }
    }
    public delegate void _DAcxSPCEvents_RangeOverHistogramEventHandler(object sender, _DAcxSPCEvents_RangeOverHistogramEvent e);
    /// <summary>
    /// This holds the two integers delivered by the RangeOverHistogram COM event as public fields,
    /// with no validation.
    /// </summary>
    public class _DAcxSPCEvents_RangeOverHistogramEvent
    {
    
        public int lMaximumNumber;
    
        public int lMinimumNumber;
        
        public _DAcxSPCEvents_RangeOverHistogramEvent(int lMaximumNumber, int lMinimumNumber)
        {
            this.lMaximumNumber = lMaximumNumber;
            this.lMinimumNumber = lMinimumNumber;
        }
    }
    /// <summary>
    /// ClsidAttribute names the COM class that AxHost instantiates. It is the same GUID passed to
    /// the base constructor below.
    /// </summary>
    [DefaultEvent("OnError")]
    [DefaultProperty("Item")]
    [DesignTimeVisible(true)]
    [AxHost.ClsidAttribute("{fcf7b646-468a-11d3-a633-004033aaf1a6}")]
    public class AxAcxSPC : AxHost
    {
	    /// <summary>
	    /// This stays null until AttachInterfaces succeeds, and every member below throws
	    /// InvalidActiveXStateException while it is null.
	    /// </summary>
	    private ACXSPCLib._DAcxSPC  ocx = null;
        private AxAcxSPCEventMulticaster eventMulticaster = null;
        /// <summary>
        /// CreateSink sets this and DetachSink uses it to disconnect the multicaster. It stays null
        /// if CreateSink failed.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;
        public AxAcxSPC() : base("fcf7b646-468a-11d3-a633-004033aaf1a6")
        {
            // Registering AboutBox here lets AxHost call it when it shows the control's about box.
            SetAboutBoxDelegate(new AboutBoxDelegate(this.AboutBox));
        }

    #region Properties
        /// <summary>
        /// Hidden keeps the designer from writing this value into generated form code, so it is
        /// only set at run time. DispId matches the COM dispatch id of the property.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1)]
        public virtual int DataPointNumber
        {
            get 
            {
                // The PropertyGet or PropertySet kind tells the exception which access failed; the
                // same guard pattern repeats in every member below.
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DataPointNumber", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.DataPointNumber;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("DataPointNumber", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.DataPointNumber = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(2)]
        public virtual float MaximumRange
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("MaximumRange", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.MaximumRange;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("MaximumRange", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.MaximumRange = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(3)]
        public virtual float MinimumRange
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("MinimumRange", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.MinimumRange;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("MinimumRange", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.MinimumRange = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(4)]
        public virtual short SeparateNumber
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("SeparateNumber", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.SeparateNumber;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("SeparateNumber", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.SeparateNumber = value; 
            }
        }
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(5)]
        public virtual int AcxSPCID
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AcxSPCID", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.AcxSPCID;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("AcxSPCID", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.AcxSPCID = value; 
            }
        }
        /// <summary>
        /// DispId 0 marks this as the COM default member, and IndexerName gives the compiled
        /// indexer the name _Value. It forwards to get__Value and set__Value, the same calls that
        /// get_Value and set_Value make.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(0)] 
        [System.Runtime.CompilerServices.IndexerName("_Value")]
        public virtual float this[int lArrayNumber]
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("_Value", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.get__Value(lArrayNumber);
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("_Value", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.set__Value(lArrayNumber, value); 
            }
        }
        #endregion

        #region Events 
        public event _DAcxSPCEvents_OnErrorEventHandler OnError;
        public event _DAcxSPCEvents_RangeOverHistogramEventHandler RangeOverHistogram;
        #endregion

        #region Method Handlers 
        /// <summary>
        /// The argument is passed to COM as an untyped object (a VARIANT), and the control's short
        /// result is returned unchanged.
        /// </summary>
        public virtual Int16 SetDataValue(object vInData)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("SetDataValue", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.SetDataValue(vInData);
            return ret_val;
        }
        public virtual float GetAverageData()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetAverageData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            float ret_val =  ocx.GetAverageData();
            return ret_val;
        }
        public virtual float GetMaximumData()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetMaximumData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            float ret_val =  ocx.GetMaximumData();
            return ret_val;
        }
        public virtual float GetMinimumData()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetMinimumData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            float ret_val =  ocx.GetMinimumData();
            return ret_val;
        }
        public virtual float GetStdDevData()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetStdDevData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            float ret_val =  ocx.GetStdDevData();
            return ret_val;
        }
        public virtual float GetSumData()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetSumData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            float ret_val =  ocx.GetSumData();
            return ret_val;
        }
        /// <summary>
        /// Because the argument is passed by value, the control cannot replace the caller's
        /// reference. GetHistogramDataEx passes it by ref for that purpose.
        /// </summary>
        public virtual Int16 GetHistogramData(object vOutData)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetHistogramData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.GetHistogramData(vOutData);
            return ret_val;
        }
        public virtual string GetErrorString(Int16 sErrorCode)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetErrorString", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            string ret_val =  ocx.GetErrorString(sErrorCode);
            return ret_val;
        }
        public virtual bool ShowProperty()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("ShowProperty", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            bool ret_val =  ocx.ShowProperty();
            return ret_val;
        }
        public virtual float get_Value(int lArrayNumber)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("get_Value", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            float ret_val =  ocx.get__Value(lArrayNumber);
            return ret_val;
        }
        public virtual void set_Value(int lArrayNumber, float param0)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("set_Value", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            ocx.set__Value(lArrayNumber, param0);
        }
        /// <summary>
        /// The single int is passed by reference, so the control can write a value back into the
        /// caller's variable.
        /// </summary>
        public virtual Int16 GetHistogramDataInLONG(ref int outData)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetHistogramDataInLONG", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.GetHistogramDataInLONG(ref outData);
            return ret_val;
        }
        /// <summary>
        /// The search start goes in, and the maximum's value and index come back through the two
        /// ref parameters. The int return value is forwarded as is.
        /// </summary>
        public virtual int GetMaximumDataEx(int startIndexNumber, ref float maximumValue, ref int maximumIndexNumber)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetMaximumDataEx", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            int ret_val =  ocx.GetMaximumDataEx(startIndexNumber, ref maximumValue, ref maximumIndexNumber);
            return ret_val;
        }
        /// <summary>
        /// This mirrors GetMaximumDataEx for the minimum, with the same in and ref-out pattern.
        /// </summary>
        public virtual int GetMinimumDataEx(int lStartIndexNumber, ref float fMinimumValue, ref int lMinimumIndexNumber)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetMinimumDataEx", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            int ret_val =  ocx.GetMinimumDataEx(lStartIndexNumber, ref fMinimumValue, ref lMinimumIndexNumber);
            return ret_val;
        }
        /// <summary>
        /// By ref, the control may replace the object the caller passed, so callers should read
        /// vOutData again after the call.
        /// </summary>
        public virtual Int16 GetHistogramDataEx(ref object vOutData)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("GetHistogramDataEx", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.GetHistogramDataEx(ref vOutData);
            return ret_val;
        }
        /// <summary>
        /// This is also the target of the about-box delegate registered in the constructor, so it
        /// throws if invoked before ocx is attached.
        /// </summary>
        public virtual void AboutBox()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("AboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            ocx.AboutBox();
        }
        #endregion

  #region Overriden AxHost methods

        /// <summary>
        /// Any exception while creating or connecting the sink is swallowed. The control then works
        /// but raises no events, and cookie can remain null.
        /// </summary>
        protected override  void CreateSink()
        {
	    try{
                eventMulticaster = new AxAcxSPCEventMulticaster(this);
                cookie = new AxHost.ConnectionPointCookie(this.ocx, eventMulticaster, typeof(ACXSPCLib._DAcxSPCEvents));
	    }catch(Exception){
	    }
        }

        /// <summary>
        /// The catch also absorbs the failure from calling Disconnect when CreateSink never set
        /// cookie, so detaching never throws.
        /// </summary>
        protected override  void DetachSink()
        {
	    try{
                cookie.Disconnect();
	    }catch(Exception){
	    }
        }

        /// <summary>
        /// If GetOcx fails or the object does not support _DAcxSPC, the exception is swallowed and
        /// ocx stays null. Every later member then throws InvalidActiveXStateException instead.
        /// </summary>
        protected override  void AttachInterfaces()
        {
	    try{
                this.ocx = (ACXSPCLib._DAcxSPC)this.GetOcx();
	    }catch(Exception){
	    }
        }
   #endregion

	#region Raising events
        /// <summary>
        /// With no subscribers the event field is null, so the check makes raising a no-op.
        /// Otherwise each handler runs in subscription order.
        /// </summary>
        internal void RaiseOnOnError(object sender, _DAcxSPCEvents_OnErrorEvent e)
        {
            if (OnError != null)
                OnError(sender, e);
        }
        /// <summary>
        /// This is called only by the multicaster's RangeOverHistogram and follows the same null
        /// check as RaiseOnOnError.
        /// </summary>
        internal void RaiseOnRangeOverHistogram(object sender, _DAcxSPCEvents_RangeOverHistogramEvent e)
        {
            if (RangeOverHistogram != null)
                RangeOverHistogram(sender, e);
        }
	#endregion

    }
}
