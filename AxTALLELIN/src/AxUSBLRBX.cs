/*
 * Exposes the relay box control's properties, methods and events to Windows Forms code by
 * forwarding each call to the control interface held in ocx. The base class drives the setup:
 * AttachInterfaces fetches that interface, CreateSink connects an event multicaster to the
 * control's event interface, and DetachSink disconnects it. The multicaster is built with this
 * wrapper, and the internal RaiseOn methods fire the public events.
 */
namespace AxTALLELIN {
    
    
    /// <summary>
    /// The Windows Forms wrapper of the relay box's control. Its base is the ActiveX host
    /// stand-in, since Mono's AxHost hosts nothing on Linux.
    /// </summary>
    public class AxUSBLRBX : Stubs.AxHost {
        
        /// <summary>
        /// Set only by AttachInterfaces and read by every property and method below, so each of
        /// them throws NullReferenceException while this is still null.
        /// </summary>
        private TALLELIN.IUSBLRBX ocx;
        
        /// <summary>
        /// Created in CreateSink and given this wrapper; it is the sink object passed to the
        /// connection.
        /// </summary>
        private AxUSBLRBXEventMulticaster eventMulticaster;
        
        /// <summary>
        /// Holds the connection made in CreateSink, and DetachSink disconnects it, so DetachSink
        /// needs CreateSink to have run first.
        /// </summary>
        private Stubs.AxHost.ConnectionPointCookie cookie;
        
        public AxUSBLRBX() : 
                base("f3650a91-be7a-4e2c-81d3-4c0b437c03a4") {
        }
        
        /// <summary>
        /// Each property reads and writes the control directly with no caching, so a get returns
        /// whatever the control reports at that moment.
        /// </summary>
        public virtual int REL_DeviceNo {
            get {
                return this.ocx.REL_DeviceNo;
            }
            set {
                this.ocx.REL_DeviceNo = value;
            }
        }
        
        public virtual int REL_Status {
            get {
                return this.ocx.REL_Status;
            }
            set {
                this.ocx.REL_Status = value;
            }
        }
        
        public virtual int REL_1 {
            get {
                return this.ocx.REL_1;
            }
            set {
                this.ocx.REL_1 = value;
            }
        }
        
        public virtual TALLELIN.TxI2C_Speed I2C_Speed {
            get {
                return this.ocx.I2C_Speed;
            }
            set {
                this.ocx.I2C_Speed = value;
            }
        }
        
        public event System.EventHandler OnActivate;
        
        /// <summary>
        /// The new modifier hides the inherited Control member of the same name, so code holding an
        /// AxUSBLRBX subscribes here, while code holding it as a Control reaches the base member.
        /// </summary>
        public new event System.EventHandler OnClick;
        
        public event System.EventHandler OnCreate;
        
        public event System.EventHandler OnDblClick;
        
        public event System.EventHandler OnDestroy;
        
        public event System.EventHandler OnDeactivate;
        
        /// <summary>
        /// Its handler type carries event data of its own, unlike the other events, which use
        /// System.EventHandler.
        /// </summary>
        public new event IUSBLRBXEvents_OnKeyPressEventHandler OnKeyPress;
        
        public new event System.EventHandler OnMouseEnter;
        
        public new event System.EventHandler OnMouseLeave;
        
        public new event System.EventHandler OnPaint;
        
        public event System.EventHandler OnRelayStatusChange;
        
        public virtual void I2C_Write(int address, int register, int value) {
            this.ocx.I2C_Write(address, register, value);
        }
        
        /// <summary>
        /// data is passed by ref, so whatever the control stores in it is what the caller sees
        /// after the call.
        /// </summary>
        public virtual void I2C_ReadEEPROM(int eEPROMType, int startAddress, int count, ref object data) {
            this.ocx.I2C_ReadEEPROM(eEPROMType, startAddress, count, ref data);
        }
        
        public virtual void I2C_WriteEEPROM(int eEPROMType, int startAddress, string data) {
            this.ocx.I2C_WriteEEPROM(eEPROMType, startAddress, data);
        }
        
        public virtual void I2C_Stream(string lineStream, int count, ref object response) {
            this.ocx.I2C_Stream(lineStream, count, ref response);
        }
        
        public virtual void HexToValue(string hex, ref int value) {
            this.ocx.HexToValue(hex, ref value);
        }
        
        /// <summary>
        /// Order matters: the multicaster must exist before the cookie is built from it, and ocx
        /// must already be set by AttachInterfaces because the cookie connects to it.
        /// </summary>
        protected override void CreateSink() {
            this.eventMulticaster = new AxUSBLRBXEventMulticaster(this);
            this.cookie = new Stubs.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(TALLELIN.IUSBLRBXEvents));
        }
        
        protected override void DetachSink() {
            this.cookie.Disconnect();
        }
        
        protected override void AttachInterfaces() {
            // The cast throws InvalidCastException if the object from GetOcx does not implement
            // IUSBLRBX.
            this.ocx = ((TALLELIN.IUSBLRBX)(this.GetOcx()));
        }
        
        /// <summary>
        /// With no subscriber the event field is null and the call is skipped; sender and e pass
        /// through unchanged, so handlers see whatever sender the caller supplies.
        /// </summary>
        internal void RaiseOnOnActivate(object sender, System.EventArgs e) {
            if ((this.OnActivate != null)) {
                this.OnActivate(sender, e);
            }
        }
        
        internal void RaiseOnOnClick(object sender, System.EventArgs e) {
            if ((this.OnClick != null)) {
                this.OnClick(sender, e);
            }
        }
        
        internal void RaiseOnOnCreate(object sender, System.EventArgs e) {
            if ((this.OnCreate != null)) {
                this.OnCreate(sender, e);
            }
        }
        
        internal void RaiseOnOnDblClick(object sender, System.EventArgs e) {
            if ((this.OnDblClick != null)) {
                this.OnDblClick(sender, e);
            }
        }
        
        internal void RaiseOnOnDestroy(object sender, System.EventArgs e) {
            if ((this.OnDestroy != null)) {
                this.OnDestroy(sender, e);
            }
        }
        
        internal void RaiseOnOnDeactivate(object sender, System.EventArgs e) {
            if ((this.OnDeactivate != null)) {
                this.OnDeactivate(sender, e);
            }
        }
        
        /// <summary>
        /// The same event data object goes to every handler, so a change one handler makes is
        /// visible to later handlers and to the caller once this returns.
        /// </summary>
        internal void RaiseOnOnKeyPress(object sender, IUSBLRBXEvents_OnKeyPressEvent e) {
            if ((this.OnKeyPress != null)) {
                this.OnKeyPress(sender, e);
            }
        }
        
        internal void RaiseOnOnMouseEnter(object sender, System.EventArgs e) {
            if ((this.OnMouseEnter != null)) {
                this.OnMouseEnter(sender, e);
            }
        }
        
        internal void RaiseOnOnMouseLeave(object sender, System.EventArgs e) {
            if ((this.OnMouseLeave != null)) {
                this.OnMouseLeave(sender, e);
            }
        }
        
        internal void RaiseOnOnPaint(object sender, System.EventArgs e) {
            if ((this.OnPaint != null)) {
                this.OnPaint(sender, e);
            }
        }
        
        internal void RaiseOnOnRelayStatusChange(object sender, System.EventArgs e) {
            if ((this.OnRelayStatusChange != null)) {
                this.OnRelayStatusChange(sender, e);
            }
        }
    }
}
