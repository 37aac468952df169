/*
 * Handler type for OnError, receiving a single short Status; ComVisible(false) hides it from COM.
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAcxBarEvents_OnErrorEventHandler(short Status);
}
