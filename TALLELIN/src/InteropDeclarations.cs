/*
 * Declares the managed side of the relay box's ActiveX control: its properties and I²C calls, its
 * outgoing dispatch event interface, and .NET events that map onto that interface. A handler added
 * to an event of IUSBLRBXEvents_Event is routed by the runtime to the provider named in its
 * attribute. The provider keeps a list of sink helpers, each advised on the control's connection
 * point under the cookie it stores. When the control calls an event method on a sink, the sink
 * calls the delegate stored for it. The provider's Finalize undoes this by unadvising each listed
 * sink by its cookie, then releasing the connection point.
 */
namespace TALLELIN
{
    using System;
    using System.Runtime.InteropServices;
    using System.Threading;

    /// <summary>
    /// The I²C bus speeds, in the order of the demo's speed list.
    /// </summary>
    public enum TxI2C_Speed
    {
        /// <summary>
        /// Values run from 0 to 3 with no gaps, so a position in the list turns into a speed by a
        /// plain cast.
        /// </summary>
        Slow20kHz = 0,
        Normal100kHz = 1,
        Fast400kHz = 2,
        High750kHz = 3
    }

    /// <summary>
    /// Results come back through ref parameters rather than return values: an object for data read
    /// back, and an int for HexToValue.
    /// </summary>
    public interface IUSBLRBX
    {
        int REL_DeviceNo { get; set; }
        int REL_Status { get; set; }
        int REL_1 { get; set; }
        TxI2C_Speed I2C_Speed { get; set; }
        void I2C_Write(int Address, int Register, int Value);
        void I2C_ReadEEPROM(int EEPROMType, int StartAddress, int Count, ref object Data);
        void I2C_WriteEEPROM(int EEPROMType, int StartAddress, string Data);
        void I2C_Stream(string LineStream, int Count, ref object Response);
        void HexToValue(string Hex, ref int Value);
    }

    /// <summary>
    /// The control's outgoing event interface. Its GUID is the one the event provider's Init
    /// looks up.
    /// </summary>
    [Guid("276C5270-F5EC-4B5A-B583-F4F71DFA224E")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IUSBLRBXEvents
    {
        /// <summary>
        /// The sink helper implements every method here. Adding a method therefore also needs a
        /// delegate type, a delegate field and forwarding method in the sink helper, and an event
        /// in IUSBLRBXEvents_Event.
        /// </summary>
        void OnActivate();
        void OnClick();
        void OnCreate();
        void OnDblClick();
        void OnDestroy();
        void OnDeactivate();
        void OnKeyPress(ref short key);
        void OnMouseEnter();
        void OnMouseLeave();
        void OnPaint();
        void OnRelayStatusChange();
    }

    /// <summary>
    /// There is one delegate type per event method, with the same parameters, so a sink method can
    /// pass its arguments on unchanged.
    /// </summary>
    public delegate void IUSBLRBXEvents_OnActivateEventHandler();
    public delegate void IUSBLRBXEvents_OnClickEventHandler();
    public delegate void IUSBLRBXEvents_OnCreateEventHandler();
    public delegate void IUSBLRBXEvents_OnDblClickEventHandler();
    public delegate void IUSBLRBXEvents_OnDestroyEventHandler();
    public delegate void IUSBLRBXEvents_OnDeactivateEventHandler();
    public delegate void IUSBLRBXEvents_OnKeyPressEventHandler(ref short key);
    public delegate void IUSBLRBXEvents_OnMouseEnterEventHandler();
    public delegate void IUSBLRBXEvents_OnMouseLeaveEventHandler();
    public delegate void IUSBLRBXEvents_OnPaintEventHandler();
    public delegate void IUSBLRBXEvents_OnRelayStatusChangeEventHandler();

    /// <summary>
    /// The control's events as .NET events on the control object itself. The runtime serves them
    /// through the provider named here.
    /// </summary>
    [ComEventInterface(typeof(IUSBLRBXEvents), typeof(IUSBLRBXEvents_EventProvider))]
    public interface IUSBLRBXEvents_Event
    {
        /// <summary>
        /// Each event has the same name and parameters as a method of IUSBLRBXEvents and uses that
        /// method's delegate type.
        /// </summary>
        event IUSBLRBXEvents_OnActivateEventHandler OnActivate;
        event IUSBLRBXEvents_OnClickEventHandler OnClick;
        event IUSBLRBXEvents_OnCreateEventHandler OnCreate;
        event IUSBLRBXEvents_OnDblClickEventHandler OnDblClick;
        event IUSBLRBXEvents_OnDestroyEventHandler OnDestroy;
        event IUSBLRBXEvents_OnDeactivateEventHandler OnDeactivate;
        event IUSBLRBXEvents_OnKeyPressEventHandler OnKeyPress;
        event IUSBLRBXEvents_OnMouseEnterEventHandler OnMouseEnter;
        event IUSBLRBXEvents_OnMouseLeaveEventHandler OnMouseLeave;
        event IUSBLRBXEvents_OnPaintEventHandler OnPaint;
        event IUSBLRBXEvents_OnRelayStatusChangeEventHandler OnRelayStatusChange;
    }

    /// <summary>
    /// The sink of one subscription: only the delegate of the event it was added for is set, and
    /// each event method calls its delegate when there is one.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class IUSBLRBXEvents_SinkHelper : IUSBLRBXEvents
    {
        /// <summary>
        /// Finalize passes this cookie to Unadvise to detach the sink, so it must hold the value
        /// the connection point returned when the sink was advised.
        /// </summary>
        public int m_dwCookie;
        public IUSBLRBXEvents_OnActivateEventHandler m_OnActivateDelegate;
        public IUSBLRBXEvents_OnClickEventHandler m_OnClickDelegate;
        public IUSBLRBXEvents_OnCreateEventHandler m_OnCreateDelegate;
        public IUSBLRBXEvents_OnDblClickEventHandler m_OnDblClickDelegate;
        public IUSBLRBXEvents_OnDestroyEventHandler m_OnDestroyDelegate;
        public IUSBLRBXEvents_OnDeactivateEventHandler m_OnDeactivateDelegate;
        public IUSBLRBXEvents_OnKeyPressEventHandler m_OnKeyPressDelegate;
        public IUSBLRBXEvents_OnMouseEnterEventHandler m_OnMouseEnterDelegate;
        public IUSBLRBXEvents_OnMouseLeaveEventHandler m_OnMouseLeaveDelegate;
        public IUSBLRBXEvents_OnPaintEventHandler m_OnPaintDelegate;
        public IUSBLRBXEvents_OnRelayStatusChangeEventHandler m_OnRelayStatusChangeDelegate;

        public void OnActivate()
        {
            // The null check lets the control call every event method on every sink, whatever
            // event that sink was made for.
            if (this.m_OnActivateDelegate != null)
            {
                this.m_OnActivateDelegate();
            }
        }

        public void OnClick()
        {
            if (this.m_OnClickDelegate != null)
            {
                this.m_OnClickDelegate();
            }
        }

        public void OnCreate()
        {
            if (this.m_OnCreateDelegate != null)
            {
                this.m_OnCreateDelegate();
            }
        }

        public void OnDblClick()
        {
            if (this.m_OnDblClickDelegate != null)
            {
                this.m_OnDblClickDelegate();
            }
        }

        public void OnDestroy()
        {
            if (this.m_OnDestroyDelegate != null)
            {
                this.m_OnDestroyDelegate();
            }
        }

        public void OnDeactivate()
        {
            if (this.m_OnDeactivateDelegate != null)
            {
                this.m_OnDeactivateDelegate();
            }
        }

        public void OnKeyPress(ref short key)
        {
            if (this.m_OnKeyPressDelegate != null)
            {
                // The key goes to the delegate by reference, so a change a handler makes to it
                // reaches the control through this method's own ref parameter.
                this.m_OnKeyPressDelegate(ref key);
            }
        }

        public void OnMouseEnter()
        {
            if (this.m_OnMouseEnterDelegate != null)
            {
                this.m_OnMouseEnterDelegate();
            }
        }

        public void OnMouseLeave()
        {
            if (this.m_OnMouseLeaveDelegate != null)
            {
                this.m_OnMouseLeaveDelegate();
            }
        }

        public void OnPaint()
        {
            if (this.m_OnPaintDelegate != null)
            {
                this.m_OnPaintDelegate();
            }
        }

        public void OnRelayStatusChange()
        {
            if (this.m_OnRelayStatusChangeDelegate != null)
            {
                this.m_OnRelayStatusChangeDelegate();
            }
        }
    }

    internal sealed partial class IUSBLRBXEvents_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still in the list and releases the connection point. Dispose
        /// calls it; what fails here is left alone, since this is cleanup.
        /// </summary>
        public void Finalize()
        {
            // The lock is taken before the try, so the Exit in finally runs only once Enter has
            // succeeded. It holds off any other code that locks the provider until teardown is
            // done.
            Monitor.Enter(this);
            try
            {
                // With no connection point there is nothing to unadvise or release, and the list
                // is not walked.
                if (this.m_ConnectionPoint != null)
                {
                    foreach (IUSBLRBXEvents_SinkHelper helper in this.m_aEventSinkHelpers)
                    {
                        // Each sink is detached by the cookie it stored. If one Unadvise throws,
                        // the catch ends the loop: later sinks stay advised and the connection
                        // point is not released.
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    // This comes only after every sink is unadvised, because Unadvise needs the
                    // connection point.
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                // This runs even when an exception was swallowed, so the lock is not left held.
                Monitor.Exit(this);
            }
        }
    }
}
