using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using ACXBARLib;
#pragma warning disable 0108

namespace AxACXBARLib
{
    public delegate void _DAcxBarEvents_AlarmEventEventHandler(object sender, _DAcxBarEvents_AlarmEventEvent e);

    public delegate void _DAcxBarEvents_MouseDownEventHandler(object sender, _DAcxBarEvents_MouseDownEvent e);

    public delegate void _DAcxBarEvents_MouseUpEventHandler(object sender, _DAcxBarEvents_MouseUpEvent e);

    public delegate void _DAcxBarEvents_OnErrorEventHandler(object sender, _DAcxBarEvents_OnErrorEvent e);

    public delegate void _DAcxBarEvents_RangeOverEventHandler(object sender, _DAcxBarEvents_RangeOverEvent e);

    public class _DAcxBarEvents_AlarmEventEvent
    {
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
        public short status;

        public _DAcxBarEvents_OnErrorEvent(short status)
        {
            this.status = status;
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
}
