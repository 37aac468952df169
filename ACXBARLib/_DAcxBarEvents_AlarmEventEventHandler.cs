/*
 * Handler type for AlarmEvent, taking an AlarmStatus and a BarNumber; ComVisible(false) hides it
 * from COM.
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAcxBarEvents_AlarmEventEventHandler(short AlarmStatus, short BarNumber);
}
