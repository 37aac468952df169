/*
 * Handler type for RangeOver, taking a RangeStatus and a BarNumber; ComVisible(false) hides it
 * from COM.
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAcxBarEvents_RangeOverEventHandler(short RangeStatus, short BarNumber);
}
