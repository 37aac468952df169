/*
 * Declares the bar-graph control's seven events twice. AcxBar lists them, and _DAcxBarEvents_Event
 * binds each one to a DispId of the _DAcxBarEvents source interface, which the paired event
 * provider uses to reach .NET handlers. AcxBarClass implements both, so the two lists must name
 * the same events.
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    public interface AcxBar
    {
        event _DAcxBarEvents_AlarmEventEventHandler AlarmEvent;
        event _DAcxBarEvents_RangeOverEventHandler RangeOver;
        event _DAcxBarEvents_OnErrorEventHandler OnError;
        event _DAcxBarEvents_ClickEventHandler Click;
        event _DAcxBarEvents_DblClickEventHandler DblClick;
        event _DAcxBarEvents_MouseDownEventHandler MouseDown;
        event _DAcxBarEvents_MouseUpEventHandler MouseUp;
    }

    /// <summary>
    /// The events of the _DAcxBarEvents source interface, served by _DAcxBarEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_DAcxBarEvents), typeof(_DAcxBarEvents_EventProvider))]
    public interface _DAcxBarEvents_Event
    {
        /// <summary>
        /// DispIds 1 to 3 are the control's own events and must match its type library.
        /// </summary>
        [DispId(1)]
        event _DAcxBarEvents_AlarmEventEventHandler AlarmEvent;
        [DispId(2)]
        event _DAcxBarEvents_RangeOverEventHandler RangeOver;
        [DispId(3)]
        event _DAcxBarEvents_OnErrorEventHandler OnError;
        /// <summary>
        /// -600, -601, -605 and -607 are the standard stock-event DispIds for click, double-click,
        /// mouse down and mouse up.
        /// </summary>
        [DispId(-600)]
        event _DAcxBarEvents_ClickEventHandler Click;
        [DispId(-601)]
        event _DAcxBarEvents_DblClickEventHandler DblClick;
        [DispId(-605)]
        event _DAcxBarEvents_MouseDownEventHandler MouseDown;
        [DispId(-607)]
        event _DAcxBarEvents_MouseUpEventHandler MouseUp;
    }
}
