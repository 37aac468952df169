/*
 * Describes the dispatch interface the control implements, which AcxBarClass also implements, so
 * the same members are reachable through either type. Because the interface is IDispatch-only,
 * every call is resolved by DispId. The ids must therefore match the control's type library, while
 * member names and declaration order do not affect binding. FHidden marks the interface as one
 * that browsers should not display.
 */
namespace ACXBARLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// InterfaceIsIDispatch means the runtime uses no vtable for this interface. Each call becomes
    /// IDispatch::Invoke with the member's DispId, so changing a DispId breaks the binding even if
    /// the name stays the same.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable), Guid("70703484-1823-11D3-8894-00A0C97799F6"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DAcxBar
    {
        [DispId(1)]
        float DataMaximumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)] set; }
        [DispId(2)]
        short BarNumber { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(2)] set; }
        [DispId(3)]
        float ItemMinimumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(3)] set; }
        [DispId(4)]
        float ItemMaximumRange { [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] get; [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(4)] set; }
        /// <summary>
        /// The VARIANT argument and short result must match the AcxBarClass member with DispId 40,
        /// since both declarations reach the same dispatch member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(40)]
        short DisplayAlarmData([MarshalAs(UnmanagedType.Struct)] object vAlarmData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x29)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetErrorString(short ErrorCode);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(-552)]
        void AboutBox();
        /// <summary>
        /// CopyGraph and ClearAlarmData appear here in the opposite order to AcxBarClass. With
        /// dispatch binding that is harmless, because 0x2b and 0x2a select the member, not its
        /// position.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2b)]
        void CopyGraph();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2a)]
        void ClearAlarmData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(38)]
        short DisplayData([MarshalAs(UnmanagedType.Struct)] object vBarData);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2d)]
        void InitialData();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(0x2c)]
        void PrintGraph();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(39)]
        bool ShowProperty();

        /// <summary>
        /// The default property (DispId 0) and the AlarmStatus and RangeStatus pairs take BarNumber
        /// as an index. In each setter the new value p1 comes after the index, which is how COM
        /// orders property-put arguments.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0)]
        float get__Value(short BarNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0)]
        void set__Value(short BarNumber, float p1);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x2f)]
        short get_AlarmStatus(short BarNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x2f)]
        void set_AlarmStatus(short BarNumber, short p1);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x30)]
        short get_RangeStatus(short BarNumber);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), SpecialName, DispId(0x30)]
        void set_RangeStatus(short BarNumber, short p1);
    }
}
