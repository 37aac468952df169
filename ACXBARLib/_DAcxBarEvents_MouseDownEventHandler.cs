/*
 * Handler type for MouseDown; x and y are pixel positions, and ComVisible(false) keeps the type
 * out of COM.
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAcxBarEvents_MouseDownEventHandler(short Button, short Shift, [ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
}
