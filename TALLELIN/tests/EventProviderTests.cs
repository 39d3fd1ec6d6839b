namespace TALLELIN.Tests
{
    using System.ComponentModel;
    using System.Windows.Forms;
    using Xunit;

    public class EventProviderTests : System.IDisposable
    {
        private readonly Form form = new Form();
        private readonly AxTALLELIN.AxUSBLRBX ax = new AxTALLELIN.AxUSBLRBX();
        private readonly IUSBLRBXEvents_Event control;
        private int calls;

        /// <summary>
        /// Hosts the wrapper on a form as the designer's InitializeComponent does; its control
        /// is the bare object whose events these tests subscribe to. The OnClick subscription
        /// stays, so no removal here empties the provider's list: the release that follows that
        /// calls Marshal.ReleaseComObject, which Mono refuses for a managed object.
        /// </summary>
        public EventProviderTests()
        {
            ((ISupportInitialize) this.ax).BeginInit();
            this.form.Controls.Add(this.ax);
            ((ISupportInitialize) this.ax).EndInit();
            this.control = (IUSBLRBXEvents_Event) this.ax.GetOcx();
            this.control.OnClick += () => { };
            this.ax.REL_DeviceNo = 0;
        }

        public void Dispose()
        {
            this.form.Dispose();
        }

        private void Count()
        {
            this.calls++;
        }

        [Fact]
        public void EventsOfTheBareControlReachTheirDelegatesUntilRemovedOrDisposed()
        {
            this.control.OnRelayStatusChange += this.Count;
            this.ax.REL_Status = 1;
            Assert.Equal(1, this.calls);
            this.control.OnRelayStatusChange -= this.Count;
            this.ax.REL_Status = 2;
            Assert.Equal(1, this.calls);
            this.control.OnRelayStatusChange += this.Count;
            this.form.Dispose();
            ((IUSBLRBX) this.control).REL_Status = 3;
            Assert.Equal(1, this.calls);
        }

        [Fact]
        public void RemoveTakesOnlyOneMatchingSubscriptionOfItsOwnEvent()
        {
            this.control.OnRelayStatusChange += this.Count;
            this.control.OnRelayStatusChange += this.Count;
            this.ax.REL_Status = 1;
            Assert.Equal(2, this.calls);
            this.control.OnRelayStatusChange -= this.Count;
            this.control.OnRelayStatusChange -= () => { };
            this.control.OnCreate -= this.Count;
            this.ax.REL_Status = 2;
            Assert.Equal(3, this.calls);
            this.control.OnRelayStatusChange -= this.Count;
            this.ax.REL_Status = 3;
            Assert.Equal(3, this.calls);
        }
    }
}
