// Stand-in for the ActiveX container part of System.Windows.Forms.AxHost, which Mono can't give on
// Linux (there is no COM). Each wrapper namespace declares its own AxHost on AxHostBase, so the
// wrappers' ": AxHost" binds to it. The control object is created as COM would create it: from
// the class of this assembly whose [Guid] is the wrapper's CLSID.
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace ActiveX
{
    /// <summary>
    /// What a control object offers to ConnectionPointCookie: the list of sinks its events call.
    /// </summary>
    internal interface IEventSource
    {
        IList Sinks { get; }
    }

    public abstract class AxHostBase : Control, ISupportInitialize
    {
        private readonly Guid clsid;
        private object ocx;

        protected AxHostBase(string clsid)
        {
            this.clsid = new Guid(clsid);
        }

        /// <summary>
        /// The control's persisted state. The form's resources hold none, so it stays null here.
        /// </summary>
        public System.Windows.Forms.AxHost.State OcxState { get; set; }

        public object GetOcx()
        {
            return ocx;
        }

        /// <summary>
        /// Creates the control object when the window is first created, shows it filling the host
        /// when it is a Control, and then lets the wrapper attach to it and connect its sink.
        /// </summary>
        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (ocx == null)
            {
                Type type = Array.Find(typeof(AxHostBase).Assembly.GetTypes(), t => t.IsClass && t.GUID == clsid);
                ocx = Activator.CreateInstance(type);
                Control control = ocx as Control;
                if (control != null)
                {
                    control.Dock = DockStyle.Fill;
                    Controls.Add(control);
                }
                AttachInterfaces();
            }
            CreateSink();
        }

        protected override void OnHandleDestroyed(EventArgs e)
        {
            DetachSink();
            base.OnHandleDestroyed(e);
        }

        protected virtual void AttachInterfaces()
        {
        }

        protected virtual void CreateSink()
        {
        }

        protected virtual void DetachSink()
        {
        }

        public delegate void AboutBoxDelegate();

        /// <summary>
        /// The delegate serves the designer's About box command; there is no designer here.
        /// </summary>
        protected void SetAboutBoxDelegate(AboutBoxDelegate d)
        {
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        [AttributeUsage(AttributeTargets.Class)]
        public sealed class ClsidAttribute : Attribute
        {
            public ClsidAttribute(string clsid)
            {
            }
        }

        public enum ActiveXInvokeKind
        {
            MethodInvoke,
            PropertyGet,
            PropertySet
        }

        public class InvalidActiveXStateException : Exception
        {
            public InvalidActiveXStateException(string name, ActiveXInvokeKind kind)
                : base(kind + " " + name + ": the ActiveX control has not been created yet.")
            {
            }
        }

        /// <summary>
        /// Connects the sink to the control object's events until Disconnect: the object calls the
        /// sink's methods of the event interface.
        /// </summary>
        public class ConnectionPointCookie
        {
            private readonly IList sinks;
            private readonly object sink;

            public ConnectionPointCookie(object source, object sink, Type eventInterface)
            {
                sinks = ((IEventSource)source).Sinks;
                this.sink = sink;
                sinks.Add(sink);
            }

            public void Disconnect()
            {
                sinks.Remove(sink);
            }
        }
    }
}

namespace AxACXSPCLib
{
    public abstract class AxHost : ActiveX.AxHostBase
    {
        protected AxHost(string clsid) : base(clsid)
        {
        }
    }
}

namespace AxACXBARLib
{
    public abstract class AxHost : ActiveX.AxHostBase
    {
        protected AxHost(string clsid) : base(clsid)
        {
        }
    }
}

namespace AxACXLOGLib
{
    public abstract class AxHost : ActiveX.AxHostBase
    {
        protected AxHost(string clsid) : base(clsid)
        {
        }
    }
}
