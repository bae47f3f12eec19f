/*
 * Declares the managed interop surface for a licensed, creatable COM control: the class
 * SKSystemInfoClass, whose calls are routed through the IDispatch interface _DSKSystemInfo by
 * DispId, and the event plumbing for an event interface that declares no events. Each query method
 * takes a VARIANT by reference for the control to fill, and every method but AboutBox hands back
 * the raw HRESULT as an int, because PreserveSig stops the runtime from turning failures into
 * exceptions. Event hookup goes through _DSKSystemInfoEvents_EventProvider, which wraps the
 * control's IConnectionPointContainer and keeps a list of sink helpers.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.CompilerServices;
using System.Collections;

namespace SKSYSTEMINFOLib
{
    /// <summary>
    /// Hidden from the type library and given no generated class interface, so COM sees it only as
    /// the empty _DSKSystemInfoEvents sink it implements.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _DSKSystemInfoEvents_SinkHelper : _DSKSystemInfoEvents
    {
        /// <summary>
        /// Public field sized for the DWORD cookie an IConnectionPoint hands out; it is a plain
        /// field so other code in the assembly can store and read it directly.
        /// </summary>
        public int m_dwCookie;

        internal _DSKSystemInfoEvents_SinkHelper()
        {
            // Starts at zero; the constructor is internal, so only this assembly can create sinks.
            m_dwCookie = 0;
        }
    }

    /// <summary>
    /// Named by the ComEventInterface attribute on _DSKSystemInfoEvents_Event as that interface's
    /// provider, so it is the object that connects .NET event subscribers to the control.
    /// </summary>
    internal sealed class _DSKSystemInfoEvents_EventProvider : _DSKSystemInfoEvents_Event, IDisposable
    {
        /// <summary>
        /// Taken from the control's runtime callable wrapper in the constructor; Init needs it to
        /// find the connection point.
        /// </summary>
        private IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Untyped list meant for _DSKSystemInfoEvents_SinkHelper instances; it stays null until
        /// Init runs.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        /// <summary>
        /// Filled by Init through an out argument and null before that.
        /// </summary>
        private IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Must run after the constructor, since it calls through m_ConnectionPointContainer; it
        /// also creates the sink list.
        /// </summary>
        private void Init()
        {
            // typeof(...).GUID reads the Guid attribute of the events interface, so the lookup
            // asks for the point on which _DSKSystemInfoEvents is fired.
            Guid riid = typeof(_DSKSystemInfoEvents).GUID;
            // The IID goes by ref as the COM signature requires; this ComTypes method returns
            // void, so a failed lookup surfaces as an exception and m_ConnectionPoint is not
            // assigned.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out this.m_ConnectionPoint);
            this.m_aEventSinkHelpers = new ArrayList();
        }

        /// <summary>
        /// RCWFromUnknown is the wrapper of the live control; the cast throws InvalidCastException
        /// if that object does not implement IConnectionPointContainer.
        /// </summary>
        public _DSKSystemInfoEvents_EventProvider(object RCWFromUnknown)
        {
            this.m_ConnectionPointContainer = (IConnectionPointContainer)RCWFromUnknown;
        }

        /// <summary>
        /// Only suppresses finalization; it does not touch the connection point, the sink list or
        /// any cookie.
        /// </summary>
        public void Dispose()
        {
            GC.SuppressFinalize(this);
        }
    }

    /// <summary>
    /// FCanCreate, FLicensed and FControl mark a creatable ActiveX control that needs a license to
    /// instantiate; ComSourceInterfaces names the event interface as a double-null-terminated list.
    /// </summary>
    [ComImport]
    [Guid("6B459CE8-9F97-11D5-B7BA-00C0F02DFC67")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("SKSYSTEMINFOLib._DSKSystemInfoEvents\0\0")]
    public class SKSystemInfoClass : _DSKSystemInfo, SKSystemInfo, _DSKSystemInfoEvents_Event
    {
        /// <summary>
        /// extern with InternalCall means there is no managed body and the runtime forwards the
        /// call to the COM object; a zero result (S_OK) is success, while a failure such as E_FAIL,
        /// 0x80004005, shows up as a negative int, so test the sign before reading the variant.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern int GetAddressTranslationTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarAddressTranslationTableInfo);

        /// <summary>
        /// Same contract as the other query methods: the VARIANT passed by ref is marshalled both
        /// ways, so whatever it holds on entry goes to the control.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetIcmpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIcmpInfo);

        /// <summary>
        /// The result comes back only through the ref variant; the int is the HRESULT.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetInterfacesTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIfcTableInfo);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetIpAddressTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIpAddrTableInfo);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(5)]
        public virtual extern int GetIpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIpInfo);

        /// <summary>
        /// DispId 6; each DispId here has to equal the one on the same method in _DSKSystemInfo and
        /// in the control's type library, or dispatch reaches a different member.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(6)]
        public virtual extern int GetIpRoutingTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIpRoutingTableInfo);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(7)]
        public virtual extern int GetTcpConnectTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarTcpConnTableInfo);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(8)]
        public virtual extern int GetTcpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarTcpInfo);

        [DispId(9)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetUdpConnectTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarUdpConnTableInfo);

        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int GetUdpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarUdpInfo);

        /// <summary>
        /// The endpoint goes as two BSTR addresses and two int ports plus an int flags word; Del
        /// and TcpConnectionReset take exactly the same five arguments in the same order, so one
        /// endpoint tuple fits all three.
        /// </summary>
        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int TcpConnectionBlackListAdd([MarshalAs(UnmanagedType.BStr)] string strLocalAddress, int lLocalPort, [MarshalAs(UnmanagedType.BStr)] string strRemoteAddress, int lRemotePort, int lFlags);

        /// <summary>
        /// Takes the same five arguments as TcpConnectionBlackListAdd.
        /// </summary>
        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int TcpConnectionBlackListDel([MarshalAs(UnmanagedType.BStr)] string strLocalAddress, int lLocalPort, [MarshalAs(UnmanagedType.BStr)] string strRemoteAddress, int lRemotePort, int lFlags);

        /// <summary>
        /// Returns the blacklist through the ref variant like the Get methods rather than through
        /// the five-argument shape.
        /// </summary>
        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int TcpConnectionBlackListGetInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarTcpConnectionBlackListInfo);

        /// <summary>
        /// Uses the endpoint argument order of the blacklist methods: local address, local port,
        /// remote address, remote port, flags.
        /// </summary>
        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int TcpConnectionReset([MarshalAs(UnmanagedType.BStr)] string strLocalAddress, int lLocalPort, [MarshalAs(UnmanagedType.BStr)] string strRemoteAddress, int lRemotePort, int lFlags);

        /// <summary>
        /// -552 is the standard OLE dispatch ID reserved for AboutBox; with a void return under
        /// PreserveSig the HRESULT is discarded, so a failure is not reported.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();
    }

    /// <summary>
    /// This dispinterface carries the same GUID as the SKSystemInfo coclass interface, so both
    /// names refer to one COM interface.
    /// </summary>
    [ComImport]
    [Guid("6B459CE6-9F97-11D5-B7BA-00C0F02DFC67")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DSKSystemInfo
    {
        /// <summary>
        /// Calls go through IDispatch.Invoke with this DispId rather than through a vtable slot, so
        /// the order of members does not matter but each DispId does.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetAddressTranslationTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarAddressTranslationTableInfo);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetIcmpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIcmpInfo);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetInterfacesTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIfcTableInfo);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        int GetIpAddressTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIpAddrTableInfo);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetIpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIpInfo);

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetIpRoutingTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarIpRoutingTableInfo);

        [DispId(7)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetTcpConnectTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarTcpConnTableInfo);

        [DispId(8)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetTcpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarTcpInfo);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(9)]
        int GetUdpConnectTableInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarUdpConnTableInfo);

        [DispId(10)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int GetUdpInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarUdpInfo);

        [DispId(11)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int TcpConnectionBlackListAdd([MarshalAs(UnmanagedType.BStr)] string strLocalAddress, int lLocalPort, [MarshalAs(UnmanagedType.BStr)] string strRemoteAddress, int lRemotePort, int lFlags);

        [DispId(12)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int TcpConnectionBlackListDel([MarshalAs(UnmanagedType.BStr)] string strLocalAddress, int lLocalPort, [MarshalAs(UnmanagedType.BStr)] string strRemoteAddress, int lRemotePort, int lFlags);

        [DispId(13)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int TcpConnectionBlackListGetInfo([MarshalAs(UnmanagedType.Struct)] ref object pvarTcpConnectionBlackListInfo);

        [DispId(14)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int TcpConnectionReset([MarshalAs(UnmanagedType.BStr)] string strLocalAddress, int lLocalPort, [MarshalAs(UnmanagedType.BStr)] string strRemoteAddress, int lRemotePort, int lFlags);

        /// <summary>
        /// Matches the class declaration: void, so no status reaches the caller.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void AboutBox();
    }

    /// <summary>
    /// The control's event dispinterface. It declares no events, so its sinks implement nothing.
    /// </summary>
    [ComImport]
    [Guid("6B459CE7-9F97-11D5-B7BA-00C0F02DFC67")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DSKSystemInfoEvents
    {
    }

    /// <summary>
    /// The .NET event interface for _DSKSystemInfoEvents, served by _DSKSystemInfoEvents_EventProvider.
    /// </summary>
    [ComEventInterface(typeof(_DSKSystemInfoEvents), typeof(_DSKSystemInfoEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _DSKSystemInfoEvents_Event
    {
    }

    /// <summary>
    /// The coclass interface: the control's default interface and its events, created as SKSystemInfoClass.
    /// </summary>
    [ComImport]
    [Guid("6B459CE6-9F97-11D5-B7BA-00C0F02DFC67")]
    [CoClass(typeof(SKSystemInfoClass))]
    public interface SKSystemInfo : _DSKSystemInfo, _DSKSystemInfoEvents_Event
    {
    }
}
