// Stand-in for System.Windows.Forms.AxHost, the ActiveX host. Mono's AxHost hosts nothing on
// Linux and there is no COM, so this plain Control is AxUSBLRBX's base in its place. It keeps
// AxHost's names for what the wrapper uses, creates the stand-in control by its CLSID and draws
// nothing: a blank placeholder.
namespace Stubs
{
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices.ComTypes;
    using System.Windows.Forms;

    public abstract class AxHost : Control, ISupportInitialize
    {
        private readonly Guid clsid;
        private object ocx;

        protected AxHost(string clsid)
        {
            this.clsid = new Guid(clsid);
        }

        public System.Windows.Forms.AxHost.State OcxState { get; set; }

        public void BeginInit()
        {
        }

        /// <summary>
        /// COM's registry lookup, in small: the control is the class of this assembly that
        /// carries the CLSID as its GUID. It is handed this host as its site.
        /// </summary>
        public void EndInit()
        {
            foreach (Type type in typeof(AxHost).Assembly.GetTypes())
            {
                if (type.GUID == this.clsid)
                {
                    this.ocx = Activator.CreateInstance(type, this);
                }
            }
            this.AttachInterfaces();
            this.CreateSink();
        }

        public object GetOcx()
        {
            return this.ocx;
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

        /// <summary>
        /// The window goes first, so its destroy event still reaches the sink; releasing the
        /// control then ends its event provider, as the runtime does for a released COM object.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            if (disposing && this.ocx != null)
            {
                this.DetachSink();
                ((IDisposable) this.ocx).Dispose();
                this.ocx = null;
            }
        }

        /// <summary>
        /// Advises a sink on the source's connection point for the event interface's GUID.
        /// </summary>
        public class ConnectionPointCookie
        {
            private IConnectionPoint connectionPoint;
            private int cookie;

            public ConnectionPointCookie(object source, object sink, Type eventInterface)
            {
                Guid iid = eventInterface.GUID;
                ((IConnectionPointContainer) source).FindConnectionPoint(ref iid, out this.connectionPoint);
                this.connectionPoint.Advise(sink, out this.cookie);
            }

            public void Disconnect()
            {
                this.connectionPoint.Unadvise(this.cookie);
            }
        }
    }
}
