/*
 * Gives the form the CSV log control's file name, its block layout, and the Start, WriteBlockData
 * and Stop calls. When the window is created, AxHost creates the control object and calls
 * AttachInterfaces, which stores the object in ocx. Each member checks ocx first and throws
 * InvalidActiveXStateException while it is null. Otherwise it forwards to the control unchanged
 * and returns the control's short status where there is one. The wrapper does not check call
 * order; the control object built for this CLSID answers WriteBlockData before Start with a
 * nonzero status.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AxACXLOGLib
{
    /// <summary>
    /// Wrapper of the CSV log control for the form, in the same way as AxAcxSPC, with only the
    /// members that the form calls. Until AxHost has created the control, every member throws
    /// InvalidActiveXStateException.
    /// </summary>
    [DesignTimeVisible(true)]
    [AxHost.ClsidAttribute("{4e03c506-6a55-11d2-9f12-00804c0c0e1d}")]
    public class AxAcxLog : AxHost
    {
        /// <summary>
        /// Set only by AttachInterfaces, and null until then, or for good if the cast fails.
        /// </summary>
        private ACXLOGLib._DAcxLog  ocx = null;

        /// <summary>
        /// The CLSID without braces. AxHost creates the class of this assembly whose Guid equals
        /// it, so it must match the ClsidAttribute above.
        /// </summary>
        public AxAcxLog() : base("4e03c506-6a55-11d2-9f12-00804c0c0e1d")
        {
        }

    #region Properties
        /// <summary>
        /// Hidden keeps the designer from writing the property into form code, because it can only
        /// be read once the control exists.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(1)]
        public virtual string FileName
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("FileName", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.FileName;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("FileName", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.FileName = value; 
            }
        }
        /// <summary>
        /// Number of values WriteBlockData puts on each line.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(2)]
        public virtual short BlockDataColumn
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("BlockDataColumn", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.BlockDataColumn;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("BlockDataColumn", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.BlockDataColumn = value; 
            }
        }
        /// <summary>
        /// Number of array values that WriteBlockData writes; a count of 5 with a column of 2 gives
        /// lines of 2, 2 and 1 values.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [DispId(3)]
        public virtual int BlockDataCount
        {
            get 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("BlockDataCount", AxHost.ActiveXInvokeKind.PropertyGet); 
                
                return ocx.BlockDataCount;
            }

            set 
            {
                if(ocx == null)
                    throw new AxHost.InvalidActiveXStateException("BlockDataCount", AxHost.ActiveXInvokeKind.PropertySet);
                
                ocx.BlockDataCount = value; 
            }
        }
        #endregion

        #region Method Handlers 
        public virtual Int16 Start()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("Start", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.Start();
            return ret_val;
        }
        /// <summary>
        /// data is passed to the control as a VARIANT unchanged, and the short result is the
        /// control's status code.
        /// </summary>
        public virtual Int16 WriteBlockData(object data)
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("WriteBlockData", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.WriteBlockData(data);
            return ret_val;
        }
        /// <summary>
        /// Closes the file; a later Start reopens it and empties it.
        /// </summary>
        public virtual Int16 Stop()
        {
            if(ocx == null)
                throw new AxHost.InvalidActiveXStateException("Stop", AxHost.ActiveXInvokeKind.MethodInvoke);
            
            Int16 ret_val =  ocx.Stop();
            return ret_val;
        }
        #endregion

  #region Overriden AxHost methods

        /// <summary>
        /// AxHost calls this after creating the control; if the cast throws, ocx stays null and
        /// every member keeps throwing.
        /// </summary>
        protected override  void AttachInterfaces()
        {
	    try{
                this.ocx = (ACXLOGLib._DAcxLog)this.GetOcx();
	    }catch(Exception){
	    }
        }
   #endregion

    }
}
