/*
 * Checks that the wrapper, hosted on a form the way designer code hosts it, turns window
 * notifications into its own events with itself as sender, and that a key press handler's change
 * flows back. Each test gets a fresh form and wrapper from the constructor. Dispose disposes the
 * form, which also disposes the wrapper held in its Controls.
 */
namespace AxTALLELIN.Tests {
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;
    using Xunit;

    public class AxUSBLRBXTests : System.IDisposable {
        
        private readonly Form form = new Form();
        
        private readonly AxUSBLRBX ax = new AxUSBLRBX();
        
        /// <summary>
        /// Hosts the wrapper on a form as the designer's InitializeComponent does.
        /// </summary>
        public AxUSBLRBXTests() {
            ((ISupportInitialize)(this.ax)).BeginInit();
            // Adding between BeginInit and EndInit puts the wrapper on the form before
            // initialization ends, matching designer order.
            this.form.Controls.Add(this.ax);
            ((ISupportInitialize)(this.ax)).EndInit();
        }
        
        public void Dispose() {
            this.form.Dispose();
        }
        
        /// <summary>
        /// Raises a window event on the host, as its window would.
        /// </summary>
        private void Raise(string method, System.EventArgs e) {
            // The method is looked up on Control, where the protected On methods are declared.
            // Invoke dispatches virtually, so overrides in the wrapper's base classes run.
            typeof(Control).GetMethod(method, System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this.ax, new object[] { e });
        }
        
        [Fact]
        public void WindowEventsReachTheWrapperWithItAsSender() {
            List<string> raised = new List<string>();
            // Each handler checks that the sender is the wrapper and records the event name, so
            // the final list shows order as well as presence.
            System.EventHandler log(string name) => (sender, e) => { Assert.Same(this.ax, sender); raised.Add(name); };
            this.ax.OnCreate += log("OnCreate");
            this.ax.OnActivate += log("OnActivate");
            this.ax.OnPaint += log("OnPaint");
            this.ax.OnDeactivate += log("OnDeactivate");
            this.ax.OnClick += log("OnClick");
            this.ax.OnDblClick += log("OnDblClick");
            this.ax.OnMouseEnter += log("OnMouseEnter");
            this.ax.OnMouseLeave += log("OnMouseLeave");
            this.ax.OnDestroy += log("OnDestroy");
            this.form.Show();
            this.ax.Refresh();
            this.Raise("OnLeave", System.EventArgs.Empty);
            this.Raise("OnClick", System.EventArgs.Empty);
            this.Raise("OnDoubleClick", System.EventArgs.Empty);
            this.Raise("OnMouseEnter", System.EventArgs.Empty);
            this.Raise("OnMouseLeave", System.EventArgs.Empty);
            this.form.Dispose();
            // The expected order ties Show to create and activate, Refresh to paint, OnLeave to
            // deactivate and the form's Dispose to destroy.
            Assert.Equal(new[] { "OnCreate", "OnActivate", "OnPaint", "OnDeactivate", "OnClick", "OnDblClick", "OnMouseEnter", "OnMouseLeave", "OnDestroy" }, raised);
        }
        
        [Fact]
        public void TheKeyAHandlerWritesGoesBackToTheControl() {
            // 'a' arrives as the short 97. The handler writes 66, which is 'B', and the assertion
            // below expects KeyChar to carry it back.
            this.ax.OnKeyPress += (sender, e) => { Assert.Equal((short)'a', e.key); e.key = (short)'B'; };
            KeyPressEventArgs press = new KeyPressEventArgs('a');
            this.Raise("OnKeyPress", press);
            Assert.Equal('B', press.KeyChar);
        }
    }
}
