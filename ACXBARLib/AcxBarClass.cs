/*
 * Declares the managed face of a licensed, creatable ActiveX control so .NET code can call it
 * through COM. Every member is extern with InternalCall, so no logic runs in managed code. The
 * runtime forwards each call to the COM object by its DispId. Properties and methods mirror the
 * _DAcxBar dispatch interface, and the events mirror _DAcxBarEvents. The shown
 * _DAcxBarEvents_EventProvider implements the same event interface by advising one
 * _DAcxBarEvents_SinkHelper per subscribed handler. Per-bar values are exposed as get_/set_ method
 * pairs that take a BarNumber as their first argument.
 */
namespace ACXBARLib
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// ComImport with this Guid makes new AcxBarClass() create the COM class with that CLSID.
    /// ClassInterfaceType.None means no generated class interface is exposed, and
    /// ComSourceInterfaces names _DAcxBarEvents as the outgoing event interface. FLicensed means
    /// the control's class factory can require a license before creation succeeds.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("ACXBARLib._DAcxBarEvents\0\0"), Guid("70703486-1823-11D3-8894-00A0C97799F6"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    public class AcxBarClass : _DAcxBar, ACXBARLib.AcxBar, _DAcxBarEvents_Event
    {
        // Methods
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(40)]
        public virtual extern short DisplayAlarmData([MarshalAs(UnmanagedType.Struct)] object vAlarmData);
        /// <summary>
        /// DispIds here are written in both decimal and hex; 0x29 is 41, and together the methods
        /// use ids 38 through 45 with no gaps. The BStr return is converted from a COM BSTR to a
        /// managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x29)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetErrorString(short ErrorCode);
        /// <summary>
        /// -552 is the standard OLE DISPID_ABOUTBOX id, which containers use to show the control's
        /// about dialog.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(-552)]
        public virtual extern void AboutBox();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(42)]
        public virtual extern void ClearAlarmData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2b)]
        public virtual extern void CopyGraph();
        /// <summary>
        /// The argument is marshaled as a VARIANT, so the interop layer converts whatever the
        /// caller passes before the control sees it; vAlarmData in DisplayAlarmData is handled the
        /// same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(38)]
        public virtual extern short DisplayData([MarshalAs(UnmanagedType.Struct)] object vBarData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2d)]
        public virtual extern void InitialData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2c)]
        public virtual extern void PrintGraph();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(39)]
        public virtual extern bool ShowProperty();

        // Properties
        [DispId(1)]
        public virtual extern float DataMaximumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] set; }
        [DispId(2)]
        public virtual extern short BarNumber { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)]
        public virtual extern float ItemMinimumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(4)]
        public virtual extern float ItemMaximumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] set; }
        /// <summary>
        /// DispId 0 is DISPID_VALUE, the default member, so this accessor pair forms an indexed
        /// default property keyed by BarNumber. SpecialName marks them as property accessors,
        /// though C# sees them as plain methods.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0)]
        public virtual extern float get__Value(short BarNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0)]
        public virtual extern void set__Value(short BarNumber, float p1);
        /// <summary>
        /// AlarmStatus (0x2f, 47) and RangeStatus (0x30, 48) follow the same indexed pattern, each
        /// reading or writing a short for one BarNumber.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x2f)]
        public virtual extern short get_AlarmStatus(short BarNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x2f)]
        public virtual extern void set_AlarmStatus(short BarNumber, short p1);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x30)]
        public virtual extern short get_RangeStatus(short BarNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x30)]
        public virtual extern void set_RangeStatus(short BarNumber, short p1);

        // Events
        public virtual extern event _DAcxBarEvents_AlarmEventEventHandler AlarmEvent;
        /// <summary>
        /// Each event matches by name and signature a method of _DAcxBarEvents; handlers run when
        /// the control calls that method on its advised sinks.
        /// </summary>
        public virtual extern event _DAcxBarEvents_RangeOverEventHandler RangeOver;
        public virtual extern event _DAcxBarEvents_OnErrorEventHandler OnError;
        public virtual extern event _DAcxBarEvents_ClickEventHandler Click;
        public virtual extern event _DAcxBarEvents_DblClickEventHandler DblClick;
        public virtual extern event _DAcxBarEvents_MouseDownEventHandler MouseDown;
        public virtual extern event _DAcxBarEvents_MouseUpEventHandler MouseUp;
    }
}
