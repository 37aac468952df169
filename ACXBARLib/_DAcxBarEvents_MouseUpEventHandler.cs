/*
 * Handler type for MouseUp, with pixel x and y, hidden from COM by ComVisible(false).
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAcxBarEvents_MouseUpEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
}
