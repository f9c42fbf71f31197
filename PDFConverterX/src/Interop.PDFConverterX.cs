/*
 * Declares the COM interop surface of an ActiveX control, which consists of a dual dispatch
 * interface of commands, a coclass whose extern members forward each call to the COM object by
 * DispId, and an outgoing source interface with a single OnError callback. A managed caller
 * subscribes through add_OnError and remove_OnError. A sink helper implements the source interface
 * and relays each OnError call to its stored delegate. Because the error code and message travel
 * by reference, a handler can change what goes back to the control. The event provider holds the
 * connection point and its sinks, and at finalization it unadvises every sink by cookie, under a
 * lock on itself, before releasing the connection point.
 */
namespace PDFConverterX
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Calls on this interface go through IDispatch, so each DispId must match the control's type
    /// library; PDFXClass repeats the same ids member for member.
    /// </summary>
    [ComImport()]
    [Guid("57661E55-E771-4240-A450-39A7AC665EC5")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden)]
    public interface _PDFX
    {
        
        // Restore all of the text settings to default
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809676)]
        void RestoreDefaultTextSettings();
        
        // Display the Convert PDF Form
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809682)]
        void ShowConvertPDFDialog();
        
        // Same as above but displays advanced settings
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809683)]
        void ShowConvertPDFAdvancedDialog();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809684)]
        int ConvertPDFToFile();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809687)]
        bool SaveSettingsUser();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809688)]
        bool LoadSettingsUser();

        // Display about box
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809691)]
        void ShowAbout();

        // Display the registration Dialog
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809692)]
        void ShowRegistration();
    }
    
    /// <summary>
    /// Creating this ComImport class with new activates the COM object by its Guid, and
    /// ComSourceInterfaces names __PDFX as the interface whose calls arrive as OnError events.
    /// </summary>
    [ComImport()]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FControl)]
    [Guid("F8973950-2E29-40A9-B4A7-95647C2CC053")]
    [ComSourceInterfaces(typeof(__PDFX))]
    public class PDFXClass : _PDFX, __PDFX_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809676)]
        public virtual extern void RestoreDefaultTextSettings();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809682)]
        public virtual extern void ShowConvertPDFDialog();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809683)]
        public virtual extern void ShowConvertPDFAdvancedDialog();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809684)]
        public virtual extern int ConvertPDFToFile();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809687)]
        public virtual extern bool SaveSettingsUser();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809688)]
        public virtual extern bool LoadSettingsUser();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809691)]
        public virtual extern void ShowAbout();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809692)]
        public virtual extern void ShowRegistration();

        /// <summary>
        /// These accessors are written as plain methods rather than an event declaration, so
        /// callers invoke add_OnError and remove_OnError directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void add_OnError(__PDFX_OnErrorEventHandler handler);

        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void remove_OnError(__PDFX_OnErrorEventHandler handler);
    }

    /// <summary>
    /// The event face of __PDFX: subscribing to OnError advises a sink on the control's connection
    /// point through __PDFX_EventProvider.
    /// </summary>
    [ComVisible(false)]
    public interface __PDFX_Event
    {
        void add_OnError(__PDFX_OnErrorEventHandler handler);

        void remove_OnError(__PDFX_OnErrorEventHandler handler);
    }
    
    [ComImport()]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("F0C58049-C593-425C-B479-ADAE5F3E3C28")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden)]
    public interface __PDFX
    {
        
        /// <summary>
        /// PreserveSig stops HRESULT translation; both parameters are In/Out and sErr is marshaled
        /// as a BSTR, so changes a handler makes are returned to the control.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void OnError(
                    [In()]
                    [Out()]
                    ref int lErr, 
                    [In()]
                    [Out()]
                    [MarshalAs(UnmanagedType.BStr)]
                    ref string sErr);
    }
    
    /// <summary>
    /// The delegate mirrors OnError exactly, so the sink can pass the ref arguments straight
    /// through.
    /// </summary>
    [ComVisible(false)]
    public delegate void __PDFX_OnErrorEventHandler(
                [In()]
                [Out()]
                ref int lErr, 
                [In()]
                [Out()]
                [MarshalAs(UnmanagedType.BStr)]
                ref string sErr);

    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __PDFX_SinkHelper : __PDFX
    {
        /// <summary>
        /// Identifies this sink to the connection point; Finalize passes it to Unadvise, and it is
        /// zero until set.
        /// </summary>
        public int m_dwCookie;
        public __PDFX_OnErrorEventHandler m_OnErrorDelegate;

        internal __PDFX_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnErrorDelegate = null;
        }

        /// <summary>
        /// With no delegate set, the call does nothing and lErr and sErr go back to the control
        /// unchanged.
        /// </summary>
        public void OnError(ref int lErr, ref string sErr)
        {
            if (m_OnErrorDelegate != null)
            {
                m_OnErrorDelegate(ref lErr, ref sErr);
            }
        }
    }

    internal sealed partial class __PDFX_EventProvider
    {
        /// <summary>
        /// Unadvises every sink still attached and releases the connection point, as remove_OnError
        /// does for the last listener.
        /// </summary>
        private void Finalize()
        {
            // Locking on the provider itself keeps other code that locks this instance from
            // changing the connection point or sink list during teardown.
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint != null)
                {
                    // The list is assumed non-null whenever a connection point exists, and each
                    // sink is unadvised before the connection point is released, since Unadvise
                    // needs it.
                    foreach (__PDFX_SinkHelper sinkHelper in m_aEventSinkHelpers!)
                    {
                        m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
                // Both fields are cleared even when no connection point existed, so the provider
                // ends in the unconnected state.
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
            finally
            {
                // Exiting in finally releases the lock even if Unadvise or ReleaseComObject
                // throws.
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
