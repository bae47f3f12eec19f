/*
 * Hosts a COM control, identified by a fixed CLSID, inside a Windows Forms AxHost so that a form
 * can place it and call its methods. AxHost creates the control and then calls AttachInterfaces,
 * which caches the control's interface in ocx. Each public method checks ocx and passes its
 * arguments and result through unchanged. CreateSink connects an event multicaster to the
 * control's event connection point, and DetachSink disconnects it through the saved cookie. The
 * multicaster only keeps a reference to its host and defines no event methods.
 */
namespace AxSKSYSTEMINFOLib {
    /// <summary>
    /// AxHost reads this attribute to know which COM class to create, so its GUID must match the
    /// string passed to the base constructor.
    /// </summary>
    [System.Windows.Forms.AxHost.ClsidAttribute("{6b459ce8-9f97-11d5-b7ba-00c0f02dfc67}")]
    [System.ComponentModel.DesignTimeVisible(true)]
    public class AxSKSystemInfo : System.Windows.Forms.AxHost {
        /// <summary>
        /// Stays null until AttachInterfaces succeeds, and stays null if the cast there fails.
        /// Every public method checks it before forwarding a call.
        /// </summary>
        private SKSYSTEMINFOLib._DSKSystemInfo ocx;

        /// <summary>
        /// Created in CreateSink and handed to the connection point as the object that receives the
        /// control's events.
        /// </summary>
        private AxSKSystemInfoEventMulticaster eventMulticaster;

        /// <summary>
        /// Comes from connecting the multicaster in CreateSink, and DetachSink uses it to undo that
        /// connection. It stays null if the connection attempt throws.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        public AxSKSystemInfo() : 
                base("6b459ce8-9f97-11d5-b7ba-00c0f02dfc67") {
            // Registering AboutBox as the about-box delegate lets AxHost's own about-box handling
            // reach the control through the same null-checked path.
            this.SetAboutBoxDelegate(new System.Windows.Forms.AxHost.AboutBoxDelegate(this.AboutBox));
        }

        /// <summary>
        /// Each Get method follows one pattern: the control fills the ref object, a COM VARIANT,
        /// with its data, and the int it returns is passed back as is. Calling any of them before
        /// the control is attached throws InvalidActiveXStateException, which names the method.
        /// </summary>
        public virtual int GetAddressTranslationTableInfo(ref object pvarAddressTranslationTableInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetAddressTranslationTableInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetAddressTranslationTableInfo(ref pvarAddressTranslationTableInfo);
        }

        public virtual int GetIcmpInfo(ref object pvarIcmpInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetIcmpInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIcmpInfo(ref pvarIcmpInfo);
        }

        public virtual int GetInterfacesTableInfo(ref object pvarIfcTableInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetInterfacesTableInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetInterfacesTableInfo(ref pvarIfcTableInfo);
        }

        public virtual int GetIpAddressTableInfo(ref object pvarIpAddrTableInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetIpAddressTableInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpAddressTableInfo(ref pvarIpAddrTableInfo);
        }

        public virtual int GetIpInfo(ref object pvarIpInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetIpInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpInfo(ref pvarIpInfo);
        }

        public virtual int GetIpRoutingTableInfo(ref object pvarIpRoutingTableInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetIpRoutingTableInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetIpRoutingTableInfo(ref pvarIpRoutingTableInfo);
        }

        public virtual int GetTcpConnectTableInfo(ref object pvarTcpConnTableInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetTcpConnectTableInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetTcpConnectTableInfo(ref pvarTcpConnTableInfo);
        }

        public virtual int GetTcpInfo(ref object pvarTcpInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetTcpInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetTcpInfo(ref pvarTcpInfo);
        }

        public virtual int GetUdpConnectTableInfo(ref object pvarUdpConnTableInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetUdpConnectTableInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetUdpConnectTableInfo(ref pvarUdpConnTableInfo);
        }

        public virtual int GetUdpInfo(ref object pvarUdpInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetUdpInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetUdpInfo(ref pvarUdpInfo);
        }

        /// <summary>
        /// Local and remote address strings, ports and flags go straight to the control without any
        /// checks here, so any validation happens in the control.
        /// </summary>
        public virtual int TcpConnectionBlackListAdd(string strLocalAddress, int lLocalPort, string strRemoteAddress, int lRemotePort, int lFlags) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TcpConnectionBlackListAdd", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TcpConnectionBlackListAdd(strLocalAddress, lLocalPort, strRemoteAddress, lRemotePort, lFlags);
        }

        public virtual int TcpConnectionBlackListDel(string strLocalAddress, int lLocalPort, string strRemoteAddress, int lRemotePort, int lFlags) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TcpConnectionBlackListDel", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TcpConnectionBlackListDel(strLocalAddress, lLocalPort, strRemoteAddress, lRemotePort, lFlags);
        }

        /// <summary>
        /// Uses the same ref-VARIANT pattern as the Get methods, returning the control's current
        /// list through the argument.
        /// </summary>
        public virtual int TcpConnectionBlackListGetInfo(ref object pvarTcpConnectionBlackListInfo) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TcpConnectionBlackListGetInfo", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TcpConnectionBlackListGetInfo(ref pvarTcpConnectionBlackListInfo);
        }

        /// <summary>
        /// Takes the same five-argument shape as the two list methods and forwards it unchanged.
        /// </summary>
        public virtual int TcpConnectionReset(string strLocalAddress, int lLocalPort, string strRemoteAddress, int lRemotePort, int lFlags) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TcpConnectionReset", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TcpConnectionReset(strLocalAddress, lLocalPort, strRemoteAddress, lRemotePort, lFlags);
        }

        /// <summary>
        /// Also serves as the delegate registered in the constructor, so it throws the same
        /// exception if the control is not yet attached.
        /// </summary>
        public virtual void AboutBox() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AboutBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }

        /// <summary>
        /// Any exception is swallowed, so the control still loads when the event connection fails.
        /// In that case eventMulticaster may already be set while cookie stays null.
        /// </summary>
        protected override void CreateSink() {
            try {
                this.eventMulticaster = new AxSKSystemInfoEventMulticaster(this);
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(SKSYSTEMINFOLib._DSKSystemInfoEvents));
            }
            catch (System.Exception ) {
            }
        }

        /// <summary>
        /// If CreateSink failed and cookie is null, this call throws, and the empty catch absorbs
        /// that.
        /// </summary>
        protected override void DetachSink() {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception ) {
            }
        }

        /// <summary>
        /// The cast fails if the created object does not implement _DSKSystemInfo. The catch then
        /// leaves ocx null, so the error shows up later as InvalidActiveXStateException from a
        /// method call rather than here.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                this.ocx = ((SKSYSTEMINFOLib._DSKSystemInfo)(this.GetOcx()));
            }
            catch (System.Exception ) {
            }
        }
    }
    /// <summary>
    /// ClassInterfaceType.None makes COM see only the event interface this class implements, with
    /// no class interface generated for it.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxSKSystemInfoEventMulticaster : SKSYSTEMINFOLib._DSKSystemInfoEvents {
        /// <summary>
        /// Set once by the constructor to the hosting AxSKSystemInfo. Nothing in this class reads
        /// it afterward.
        /// </summary>
        private AxSKSystemInfo parent;

        public AxSKSystemInfoEventMulticaster(AxSKSystemInfo parent) {
            this.parent = parent;
        }
    }
}
