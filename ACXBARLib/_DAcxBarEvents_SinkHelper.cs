/*
 * Receives the control's event calls and forwards them to a managed delegate. The event provider
 * creates one helper per subscribed handler and stores the matching delegate. It then advises the
 * helper on the control's connection point and keeps the returned cookie for Unadvise. All helpers
 * share one connection point, so every helper receives every event. Each method forwards only when
 * its own delegate is set, so a helper made for Click ignores AlarmEvent. ClassInterfaceType.None
 * means COM sees the class only through _DAcxBarEvents.
 */
namespace ACXBARLib
{
    using System.Runtime.InteropServices;

    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class _DAcxBarEvents_SinkHelper : _DAcxBarEvents
    {
        // Fields
        public int m_dwCookie;
        /// <summary>
        /// The provider sets just one of these per helper. The remove_ methods find a helper with
        /// Delegate.Equals against the field for their event, so unsubscribing needs an equal
        /// delegate with the same target and method.
        /// </summary>
        public _DAcxBarEvents_AlarmEventEventHandler m_AlarmEventDelegate;
        public _DAcxBarEvents_RangeOverEventHandler m_RangeOverDelegate;
        public _DAcxBarEvents_OnErrorEventHandler m_OnErrorDelegate;
        public _DAcxBarEvents_ClickEventHandler m_ClickDelegate;
        public _DAcxBarEvents_DblClickEventHandler m_DblClickDelegate;
        public _DAcxBarEvents_MouseDownEventHandler m_MouseDownDelegate;
        public _DAcxBarEvents_MouseUpEventHandler m_MouseUpDelegate;

        // Methods
        internal _DAcxBarEvents_SinkHelper()
        {
            // A zero cookie and null delegates mark a helper that is not yet advised. The provider
            // assigns the cookie returned by Advise and then one delegate.
            this.m_dwCookie = 0;
            this.m_AlarmEventDelegate = null;
            this.m_RangeOverDelegate = null;
            this.m_OnErrorDelegate = null;
            this.m_ClickDelegate = null;
            this.m_DblClickDelegate = null;
            this.m_MouseDownDelegate = null;
            this.m_MouseUpDelegate = null;
        }

        public void AlarmEvent(short alarmStatus, short barNumber)
        {
            // The null check makes a helper ignore events it was not created for, since the
            // control calls every advised sink. Each event method below repeats this pattern.
            if (this.m_AlarmEventDelegate != null)
            {
                // The control's arguments pass through unchanged, in the same order as the
                // delegate's parameters.
                this.m_AlarmEventDelegate(alarmStatus, barNumber);
            }
        }

        public void Click()
        {
            if (this.m_ClickDelegate != null)
            {
                this.m_ClickDelegate();
            }
        }

        public void DblClick()
        {
            if (this.m_DblClickDelegate != null)
            {
                this.m_DblClickDelegate();
            }
        }

        public void MouseDown(short button, short shift, int x, int y)
        {
            if (this.m_MouseDownDelegate != null)
            {
                this.m_MouseDownDelegate(button, shift, x, y);
            }
        }

        public void MouseUp(short button, short shift, int x, int y)
        {
            if (this.m_MouseUpDelegate != null)
            {
                this.m_MouseUpDelegate(button, shift, x, y);
            }
        }

        public void OnError(short status)
        {
            if (this.m_OnErrorDelegate != null)
            {
                this.m_OnErrorDelegate(status);
            }
        }

        public void RangeOver(short rangeStatus, short barNumber)
        {
            if (this.m_RangeOverDelegate != null)
            {
                this.m_RangeOverDelegate(rangeStatus, barNumber);
            }
        }
    }
}
