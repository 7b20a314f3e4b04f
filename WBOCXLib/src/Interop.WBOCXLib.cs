/*
 * Exposes a COM object's events to .NET through connection points. The provider casts the object
 * it is given to IConnectionPointContainer, and Init then finds the connection point for the event
 * interface named by a fixed GUID and creates an empty list for sink helpers. Each sink helper
 * carries a cookie that starts at zero.
 */
namespace WBOCXLib {
    
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class _DWbocxEvents_SinkHelper : _DWbocxEvents {
        
        /// <summary>
        /// Stays 0 until some other code assigns it.
        /// </summary>
        public int m_dwCookie;

        internal _DWbocxEvents_SinkHelper() {
            this.m_dwCookie = 0;
        }
    }
    
    internal sealed partial class _DWbocxEvents_EventProvider : _DWbocxEvents_Event, System.IDisposable {
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;

        private System.Collections.ArrayList m_aEventSinkHelpers;

        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

        private void Init() {
            System.Runtime.InteropServices.ComTypes.IConnectionPoint tmpConnectionPoint = null;
            System.Guid tmpEventSinkGuid = new System.Guid(new byte[] {
                        14,
                        208,
                        116,
                        4,
                        127,
                        237,
                        23,
                        72,
                        184,
                        80,
                        237,
                        66,
                        167,
                        18,
                        68,
                        164});
            // m_ConnectionPoint is set only after this lookup returns.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpEventSinkGuid, out tmpConnectionPoint);
            m_ConnectionPoint = tmpConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public _DWbocxEvents_EventProvider(object obj0) {
            // Throws InvalidCastException if obj0 does not implement the interface; the connection
            // point itself is looked up later, in Init.
            m_ConnectionPointContainer = ((System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(obj0));
        }

        public void Dispose() {
            Finalize();
            // Keeps the finalizer from running the same cleanup again after Dispose.
            System.GC.SuppressFinalize(this);
        }
    }
}
