/*
 * Wraps an ActiveX control so .NET code can call it and handle its ClientDoCmd callback as a
 * normal event. Calls go out through the _DACSvc dispatch interface, which ACSvcClass implements
 * with extern methods. When code subscribes to ClientDoCmd, the runtime routes it to
 * _DACSvcEvents_EventProvider. The provider finds the control's connection point once and advises
 * one _DACSvcEvents_SinkHelper per handler. The control then calls each sink's ClientDoCmd, which
 * passes the call on to its delegate.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ACSvcLib
{
    /// <summary>
    /// Sink object that the control calls through the connection point; each instance carries
    /// exactly one handler and the cookie it was registered under.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _DACSvcEvents_SinkHelper : _DACSvcEvents
    {
        /// <summary>
        /// Handler to invoke; the provider sets it right after Advise succeeds.
        /// </summary>
        public _DACSvcEvents_ClientDoCmdEventHandler m_ClientDoCmdDelegate;

        /// <summary>
        /// Cookie returned by Advise; Unadvise needs it to detach this sink.
        /// </summary>
        public int m_dwCookie;

        public void ClientDoCmd(string strCmd, ref object pvarCmdData, ref int pRespCode, ref object pvarRespData)
        {
            // With no handler, the call returns and leaves every ref argument as the control
            // passed it.
            if (m_ClientDoCmdDelegate != null)
            {
                m_ClientDoCmdDelegate(strCmd, ref pvarCmdData, ref pRespCode, ref pvarRespData);
            }
        }

        /// <summary>
        /// Internal, so only the provider in this assembly creates sinks; both fields start empty
        /// until add_ClientDoCmd fills them.
        /// </summary>
        internal _DACSvcEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_ClientDoCmdDelegate = null;
        }
    }
    /// <summary>
    /// Strings marshal as BSTRs and objects as VARIANTs; the ref parameters let a handler write a
    /// response code and response data back to the control.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DACSvcEvents_ClientDoCmdEventHandler([MarshalAs(UnmanagedType.BStr)] string strCmd, [MarshalAs(UnmanagedType.Struct)] ref object pvarCmdData, ref int pRespCode, [MarshalAs(UnmanagedType.Struct)] ref object pvarRespData);

    /// <summary>
    /// Bridges .NET add/remove on ClientDoCmd to COM Advise/Unadvise calls on the control's
    /// connection point, serialising both with a lock on itself.
    /// </summary>
    internal sealed class _DACSvcEvents_EventProvider : _DACSvcEvents_Event, IDisposable
    {
        /// <summary>
        /// Set once by the constructor and kept for the provider's lifetime, so Init can run again
        /// after a full teardown.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// One entry per successful add; null both before the first add and after the last remove.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// A null value means "not connected", and the next add calls Init.
        /// </summary>
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Runs lazily on the first add, and again after the last sink is removed. It looks up the
        /// connection point for the IID of _DACSvcEvents.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint ppCP = null;
            Guid riid = typeof(_DACSvcEvents).GUID;
            // Asks the control for the connection point that serves the _DACSvcEvents interface.
            m_ConnectionPointContainer.FindConnectionPoint(ref riid, out ppCP);
            m_ConnectionPoint = ppCP;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        /// <summary>
        /// Every call advises a new sink, so adding the same delegate twice gives two sinks and two
        /// callbacks per event.
        /// </summary>
        public void add_ClientDoCmd(_DACSvcEvents_ClientDoCmdEventHandler handler)
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    Init();
                }
                _DACSvcEvents_SinkHelper sinkHelper;
                int cookie;
                // The sink is registered before its handler is set; the cookie is kept for the
                // matching Unadvise.
                m_ConnectionPoint.Advise(sinkHelper = new _DACSvcEvents_SinkHelper(), out cookie);
                sinkHelper.m_dwCookie = cookie;
                sinkHelper.m_ClientDoCmdDelegate = handler;
                m_aEventSinkHelpers.Add(sinkHelper);
            }
        }

        /// <summary>
        /// Linear search that detaches only the first sink whose delegate equals the handler; an
        /// unknown handler, or no sinks at all, does nothing.
        /// </summary>
        public void remove_ClientDoCmd(_DACSvcEvents_ClientDoCmdEventHandler handler)
        {
            lock (this)
            {
                if (m_aEventSinkHelpers != null)
                {
                    int count = m_aEventSinkHelpers.Count;
                    int i = 0;
                    if (0 < count)
                    {
                        do
                        {
                            _DACSvcEvents_SinkHelper sinkHelper = (_DACSvcEvents_SinkHelper)m_aEventSinkHelpers[i];
                            if (sinkHelper.m_ClientDoCmdDelegate != null && sinkHelper.m_ClientDoCmdDelegate.Equals(handler))
                            {
                                m_aEventSinkHelpers.RemoveAt(i);
                                m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                                // count is the size before removal, so a value above 1 means other
                                // sinks are still advised. Example: after two adds, the first
                                // remove sees 2 and stops here, and the second sees 1 and falls
                                // through to teardown.
                                if (count > 1)
                                {
                                    break;
                                }
                                // Last sink gone: release the connection point and null both
                                // fields so a later add starts over with Init.
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                                break;
                            }
                            i++;
                        }
                        while (i < count);
                    }
                }
            }
        }

        public _DACSvcEvents_EventProvider(object pConnectionPointContainer)
        {
            // The cast throws InvalidCastException if the object is not a connection point
            // container.
            m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)pConnectionPointContainer;
        }

        /// <summary>
        /// Explicit implementation, so subscribing through the _DACSvcEvents_Event interface lands
        /// on the locking add/remove methods above.
        /// </summary>
        event _DACSvcEvents_ClientDoCmdEventHandler _DACSvcEvents_Event.ClientDoCmd
        {
            add { add_ClientDoCmd(value); }
            remove { remove_ClientDoCmd(value); }
        }

        public void Dispose()
        {
            Cleanup();
            // Cleanup has already run, so the finalizer is skipped.
            GC.SuppressFinalize(this);
        }

        ~_DACSvcEvents_EventProvider()
        {
            Cleanup();
        }

        /// <summary>
        /// Unadvises every sink still held and releases the connection point; no error gets out.
        /// Dispose runs it, or the finalizer when the provider was never disposed.
        /// </summary>
        private void Cleanup()
        {
            lock (this)
            {
                try
                {
                    // Nothing was ever advised, or teardown already happened.
                    if (m_ConnectionPoint == null)
                    {
                        return;
                    }
                    // Every sink still in the list is detached.
                    foreach (_DACSvcEvents_SinkHelper sinkHelper in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
                catch (Exception)
                {
                }
                finally
                {
                    // Runs even when Unadvise or Release throws, so the provider always ends up
                    // disconnected and a later Cleanup call returns early.
                    m_ConnectionPoint = null;
                    m_aEventSinkHelpers = null;
                }
            }
        }
    }
    /// <summary>
    /// Tells the runtime to use _DACSvcEvents_EventProvider whenever code subscribes to this
    /// interface's events on the control.
    /// </summary>
    [ComEventInterface(typeof(_DACSvcEvents), typeof(_DACSvcEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _DACSvcEvents_Event
    {
        event _DACSvcEvents_ClientDoCmdEventHandler ClientDoCmd;
    }
    /// <summary>
    /// The control's coclass interface: callers create the control with new ACSvc().
    /// </summary>
    [ComImport]
    [Guid("99F34C40-B8BD-4CED-B08E-1BB84F611F5B")]
    [CoClass(typeof(ACSvcClass))]
    public interface ACSvc : _DACSvc, _DACSvcEvents_Event
    {
    }
    /// <summary>
    /// Creatable control class; its members are extern, so each call goes to the COM object at run
    /// time.
    /// </summary>
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FControl)]
    [Guid("A17F16FB-7C7F-41FB-9BCA-D6C9C504509C")]
    [ComSourceInterfaces("ACSvcLib._DACSvcEvents\0\0")]
    public class ACSvcClass : _DACSvc, ACSvc, _DACSvcEvents_Event
    {
        /// <summary>
        /// DISPID -552 is the standard dispatch ID for AboutBox.
        /// </summary>
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();

        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int StartServer([MarshalAs(UnmanagedType.BStr)] string strCmd);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int CloseServer();

        /// <summary>
        /// Command data goes in by value; the control can replace pvarRespData with its response.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern int ServerDoCmd([MarshalAs(UnmanagedType.BStr)] string strCmd, [MarshalAs(UnmanagedType.Struct)] object varCmdData, [MarshalAs(UnmanagedType.Struct)] ref object pvarRespData);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void EnVerbose(int En);

        /// <summary>
        /// Subscriptions here go through _DACSvcEvents_EventProvider.
        /// </summary>
        public virtual extern event _DACSvcEvents_ClientDoCmdEventHandler ClientDoCmd;
    }
    /// <summary>
    /// Outgoing dispatch interface; it shares its GUID with ACSvc, so both name the same COM
    /// interface.
    /// </summary>
    [ComImport]
    [Guid("99F34C40-B8BD-4CED-B08E-1BB84F611F5B")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _DACSvc
    {
        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void AboutBox();

        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int StartServer([MarshalAs(UnmanagedType.BStr)] string strCmd);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int CloseServer();

        [DispId(3)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        int ServerDoCmd([MarshalAs(UnmanagedType.BStr)] string strCmd, [MarshalAs(UnmanagedType.Struct)] object varCmdData, [MarshalAs(UnmanagedType.Struct)] ref object pvarRespData);

        [DispId(4)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void EnVerbose(int En);
    }
    /// <summary>
    /// Source interface that the control calls; _DACSvcEvents_SinkHelper implements it.
    /// </summary>
    [ComImport]
    [Guid("AD115694-C1B6-4385-980A-8F878F27F548")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface _DACSvcEvents
    {
        /// <summary>
        /// DISPID 1 is the only callback the control can raise on this interface.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void ClientDoCmd([MarshalAs(UnmanagedType.BStr)] string strCmd, [MarshalAs(UnmanagedType.Struct)] ref object pvarCmdData, ref int pRespCode, [MarshalAs(UnmanagedType.Struct)] ref object pvarRespData);
    }
}
