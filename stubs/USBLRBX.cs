// Stand-in for the relay box's ActiveX control and its board, which this machine does not have:
// a plain model of one board (device number 0) with 8 relays and an I²C bus. The ActiveX host
// stand-in creates it by its CLSID. The environment variable USBLRBX_I2C presets what the
// sensors read, e.g. "4D=08 00;49=13 80": a 7-bit address in hex, '=', bytes from register 0.
namespace Stubs
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using System.Windows.Forms;
    using TALLELIN;

    [Guid("F3650A91-BE7A-4E2C-81D3-4C0B437C03A4")]
    public sealed class USBLRBX : IUSBLRBX, IUSBLRBXEvents_Event, IConnectionPointContainer, IConnectionPoint, IDisposable
    {
        private readonly Dictionary<int, IUSBLRBXEvents> sinks = new Dictionary<int, IUSBLRBXEvents>();
        private int lastCookie;
        private IUSBLRBXEvents_Event eventProvider;
        private int status;
        private readonly byte[,] registers = new byte[128, 256];
        private readonly int[] pointers = new int[128];
        private readonly Dictionary<int, byte[]> readings = new Dictionary<int, byte[]>();

        /// <summary>
        /// Relays the host window's events to the sinks, as the control does in its own window.
        /// </summary>
        public USBLRBX(Control host)
        {
            host.HandleCreated += (sender, e) => this.Fire(sink => sink.OnCreate());
            host.HandleDestroyed += (sender, e) => this.Fire(sink => sink.OnDestroy());
            host.Click += (sender, e) => this.Fire(sink => sink.OnClick());
            host.DoubleClick += (sender, e) => this.Fire(sink => sink.OnDblClick());
            host.MouseEnter += (sender, e) => this.Fire(sink => sink.OnMouseEnter());
            host.MouseLeave += (sender, e) => this.Fire(sink => sink.OnMouseLeave());
            host.Paint += (sender, e) => this.Fire(sink => sink.OnPaint());
            host.Enter += (sender, e) => this.Fire(sink => sink.OnActivate());
            host.Leave += (sender, e) => this.Fire(sink => sink.OnDeactivate());
            host.KeyPress += (sender, e) =>
            {
                short key = (short) e.KeyChar;
                this.Fire(sink => sink.OnKeyPress(ref key));
                e.KeyChar = (char) key;
            };
            string preset = Environment.GetEnvironmentVariable("USBLRBX_I2C");
            foreach (string entry in (preset ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] parts = entry.Split('=');
                this.readings[Convert.ToInt32(parts[0].Trim(), 16)] = ParseHex(parts[1]);
            }
        }

        public int REL_DeviceNo { get; set; }

        public TxI2C_Speed I2C_Speed { get; set; }

        private bool Present
        {
            get { return this.REL_DeviceNo == 0; }
        }

        public int REL_Status
        {
            get { return this.Present ? this.status : 0; }
            set
            {
                if (this.Present && (value & 0xFF) != this.status)
                {
                    this.status = value & 0xFF;
                    this.Fire(sink => sink.OnRelayStatusChange());
                }
            }
        }

        public int REL_1
        {
            get { return this.REL_Status & 1; }
            set { this.REL_Status = value != 0 ? this.status | 1 : this.status & ~1; }
        }

        public void I2C_Write(int Address, int Register, int Value)
        {
            this.Write(Address, new[] { (byte) Register, (byte) Value });
        }

        public void I2C_WriteEEPROM(int EEPROMType, int StartAddress, string Data)
        {
            this.Write(0x50, new[] { (byte) StartAddress }.Concat(ParseHex(Data)));
        }

        public void I2C_ReadEEPROM(int EEPROMType, int StartAddress, int Count, ref object Data)
        {
            if (this.Present)
            {
                this.Write(0x50, new[] { (byte) StartAddress });
                Data = this.Read(0x50, Count);
            }
        }

        /// <summary>
        /// The line's first byte is the 8-bit address; the rest is written, then Count bytes are
        /// read back.
        /// </summary>
        public void I2C_Stream(string LineStream, int Count, ref object Response)
        {
            byte[] line = ParseHex(LineStream);
            if (this.Present)
            {
                this.Write(line[0] >> 1, line.Skip(1));
                Response = this.Read(line[0] >> 1, Count);
            }
        }

        public void HexToValue(string Hex, ref int Value)
        {
            Value = Hex.Length == 0 ? 0 : Convert.ToInt32(Hex, 16);
        }

        private static byte[] ParseHex(string text)
        {
            return text.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(token => Convert.ToByte(token, 16)).ToArray();
        }

        /// <summary>
        /// A write's first byte sets the register pointer, the rest is stored from there on.
        /// </summary>
        private void Write(int address, IEnumerable<byte> data)
        {
            byte[] bytes = data.ToArray();
            if (this.Present && bytes.Length > 0)
            {
                this.pointers[address] = bytes[0];
                for (int i = 1; i < bytes.Length; i++)
                {
                    this.registers[address, (bytes[0] + i - 1) & 0xFF] = bytes[i];
                }
            }
        }

        /// <summary>
        /// Reads from the pointer on, as hex text. A sensor's preset reading is what it measures,
        /// so writes to the bus do not change it.
        /// </summary>
        private string Read(int address, int count)
        {
            byte[] reading;
            this.readings.TryGetValue(address, out reading);
            return string.Join(" ", Enumerable.Range(this.pointers[address], count).Select(r => r & 0xFF)
                .Select(r => (reading != null && r < reading.Length ? reading[r] : this.registers[address, r]).ToString("X2")));
        }

        private void Fire(Action<IUSBLRBXEvents> call)
        {
            foreach (IUSBLRBXEvents sink in this.sinks.Values.ToList())
            {
                call(sink);
            }
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(IUSBLRBXEvents).GUID)
            {
                throw new COMException("No connection point for this interface.", unchecked((int) 0x80040200));
            }
            ppCP = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = ++this.lastCookie;
            // A COM connection point refuses a sink that lacks the event interface with
            // CONNECT_E_CANNOTCONNECT. Here the cast throws InvalidCastException instead.
            this.sinks.Add(pdwCookie, (IUSBLRBXEvents) pUnkSink);
        }

        public void Unadvise(int dwCookie)
        {
            // A COM connection point answers an unknown cookie with CONNECT_E_NOCONNECTION. In
            // this stub, Dictionary.Remove ignores it without error.
            this.sinks.Remove(dwCookie);
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            // This throws, where a COM connection point container returns an enumerator of its
            // connection points. Only FindConnectionPoint works in this stub.
            throw new NotImplementedException();
        }

        public void GetConnectionInterface(out Guid pIID)
        {
            // This throws, where a COM connection point returns the IID of its event interface,
            // here IUSBLRBXEvents. GetConnectionPointContainer and EnumConnections below throw
            // likewise, instead of returning the container and the current connections.
            throw new NotImplementedException();
        }

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
        {
            throw new NotImplementedException();
        }

        public void EnumConnections(out IEnumConnections ppEnum)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// The runtime serves a COM object's events through one provider of the type that the
        /// event interface's [ComEventInterface] names, made for that object; so does this.
        /// </summary>
        private IUSBLRBXEvents_Event EventProvider
        {
            get
            {
                if (this.eventProvider == null)
                {
                    ComEventInterfaceAttribute attribute = (ComEventInterfaceAttribute) Attribute.GetCustomAttribute(typeof(IUSBLRBXEvents_Event), typeof(ComEventInterfaceAttribute));
                    this.eventProvider = (IUSBLRBXEvents_Event) Activator.CreateInstance(attribute.EventProvider, this);
                }
                return this.eventProvider;
            }
        }

        /// <summary>
        /// Releasing the object ends its event provider, as the runtime does for a COM object.
        /// </summary>
        public void Dispose()
        {
            if (this.eventProvider != null)
            {
                ((IDisposable) this.eventProvider).Dispose();
            }
        }

        event IUSBLRBXEvents_OnActivateEventHandler IUSBLRBXEvents_Event.OnActivate { add { this.EventProvider.OnActivate += value; } remove { this.EventProvider.OnActivate -= value; } }
        event IUSBLRBXEvents_OnClickEventHandler IUSBLRBXEvents_Event.OnClick { add { this.EventProvider.OnClick += value; } remove { this.EventProvider.OnClick -= value; } }
        event IUSBLRBXEvents_OnCreateEventHandler IUSBLRBXEvents_Event.OnCreate { add { this.EventProvider.OnCreate += value; } remove { this.EventProvider.OnCreate -= value; } }
        event IUSBLRBXEvents_OnDblClickEventHandler IUSBLRBXEvents_Event.OnDblClick { add { this.EventProvider.OnDblClick += value; } remove { this.EventProvider.OnDblClick -= value; } }
        event IUSBLRBXEvents_OnDestroyEventHandler IUSBLRBXEvents_Event.OnDestroy { add { this.EventProvider.OnDestroy += value; } remove { this.EventProvider.OnDestroy -= value; } }
        event IUSBLRBXEvents_OnDeactivateEventHandler IUSBLRBXEvents_Event.OnDeactivate { add { this.EventProvider.OnDeactivate += value; } remove { this.EventProvider.OnDeactivate -= value; } }
        event IUSBLRBXEvents_OnKeyPressEventHandler IUSBLRBXEvents_Event.OnKeyPress { add { this.EventProvider.OnKeyPress += value; } remove { this.EventProvider.OnKeyPress -= value; } }
        event IUSBLRBXEvents_OnMouseEnterEventHandler IUSBLRBXEvents_Event.OnMouseEnter { add { this.EventProvider.OnMouseEnter += value; } remove { this.EventProvider.OnMouseEnter -= value; } }
        event IUSBLRBXEvents_OnMouseLeaveEventHandler IUSBLRBXEvents_Event.OnMouseLeave { add { this.EventProvider.OnMouseLeave += value; } remove { this.EventProvider.OnMouseLeave -= value; } }
        event IUSBLRBXEvents_OnPaintEventHandler IUSBLRBXEvents_Event.OnPaint { add { this.EventProvider.OnPaint += value; } remove { this.EventProvider.OnPaint -= value; } }
        event IUSBLRBXEvents_OnRelayStatusChangeEventHandler IUSBLRBXEvents_Event.OnRelayStatusChange { add { this.EventProvider.OnRelayStatusChange += value; } remove { this.EventProvider.OnRelayStatusChange -= value; } }
    }
}
