/*
 * Tears down the control's event connection: while holding a lock on the provider, it unadvises
 * each sink helper's cookie from the connection point, then drops both the sink list and the
 * point.
 */
namespace WBOCXLib
{
    internal sealed partial class _DWbocxEvents_EventProvider
    {
#pragma warning disable CS0465 // Dispose calls this method by name; it is not a destructor.
        /// <summary>
        /// Detaches every sink from the connection point and lets the point go.
        /// </summary>
        public void Finalize()
#pragma warning restore CS0465
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                if (m_ConnectionPoint != null && m_aEventSinkHelpers != null)
                {
                    foreach (_DWbocxEvents_SinkHelper sink in m_aEventSinkHelpers)
                    {
                        m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    }
                }
                // Clearing both fields means a repeat call finds nulls and unadvises nothing.
                m_aEventSinkHelpers = null;
                m_ConnectionPoint = null;
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }
    }
}
