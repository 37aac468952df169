/*
 * Parameterless handler type for the DblClick event, hidden from COM by ComVisible(false).
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAcxBarEvents_DblClickEventHandler();
}
