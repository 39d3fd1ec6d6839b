#pragma warning disable 1591

namespace AxTALLELIN {
    
    
    /// <summary>
    ///IUSBLRBXEvents_OnKeyPressEventHandler delegate
    ///</summary>
    public delegate void IUSBLRBXEvents_OnKeyPressEventHandler(object sender, IUSBLRBXEvents_OnKeyPressEvent e);
    
    /// <summary>
    ///IUSBLRBXEvents_OnKeyPressEvent structure
    ///</summary>
    public class IUSBLRBXEvents_OnKeyPressEvent {
        
        /// <summary>
        /// Handlers may overwrite this field, because OnKeyPress reads it back after the event has
        /// been raised.
        /// </summary>
        public short key;
        
        public IUSBLRBXEvents_OnKeyPressEvent(short key) {
            this.key = key;
        }
    }
    
    /// <summary>
    ///AxUSBLRBXEventMulticaster Class
    ///</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxUSBLRBXEventMulticaster : TALLELIN.IUSBLRBXEvents {
        
        /// <summary>
        /// Every callback forwards to this control and names it as the sender; the constructor sets
        /// it once and nothing here checks it for null.
        /// </summary>
        private AxUSBLRBX parent;
        
        public AxUSBLRBXEventMulticaster(AxUSBLRBX parent) {
            this.parent = parent;
        }
        
        #region IUSBLRBXEvents Members
        
        /// <summary>
        /// Each no-argument callback follows this pattern and creates a new empty EventArgs on
        /// every call, so handlers never share an instance.
        /// </summary>
        public virtual void OnActivate() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnActivate(parent, e);
        }
        
        public virtual void OnClick() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnClick(parent, e);
        }
        
        public virtual void OnCreate() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnCreate(parent, e);
        }
        
        public virtual void OnDblClick() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnDblClick(parent, e);
        }
        
        public virtual void OnDestroy() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnDestroy(parent, e);
        }
        
        public virtual void OnDeactivate() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnDeactivate(parent, e);
        }
        
        /// <summary>
        /// The key goes out in the event object and is read back after RaiseOnOnKeyPress returns.
        /// For example, if a handler changes key 65 to 0, the caller gets 0; if no handler changes
        /// it, 65 is written back.
        /// </summary>
        public virtual void OnKeyPress(ref short key) {
            IUSBLRBXEvents_OnKeyPressEvent e = new IUSBLRBXEvents_OnKeyPressEvent(key);
            parent.RaiseOnOnKeyPress(parent, e);
            key = e.key;
        }
        
        public virtual void OnMouseEnter() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnMouseEnter(parent, e);
        }
        
        public virtual void OnMouseLeave() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnMouseLeave(parent, e);
        }
        
        public virtual void OnPaint() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnPaint(parent, e);
        }
        
        public virtual void OnRelayStatusChange() {
            System.EventArgs e = new System.EventArgs();
            parent.RaiseOnOnRelayStatusChange(parent, e);
        }
        #endregion
    }
}
#pragma warning restore 1591
