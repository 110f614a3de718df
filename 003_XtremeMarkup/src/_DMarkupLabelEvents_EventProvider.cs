/*
 * Wraps a COM object's connection point for markup label events. The constructor stores the object
 * as an IConnectionPointContainer, and Init, which needs that container, looks up the connection
 * point for one fixed interface GUID and creates an empty sink-helper list.
 */
namespace XtremeMarkup
{
    using System;
    using System.Runtime.InteropServices.ComTypes;
    using stdole;

    internal sealed class _DMarkupLabelEvents_EventProvider : _DMarkupLabelEvents_Event, IDisposable
    {
        private void Init()
        {
            IConnectionPoint pCP = null;
            Guid riid = new Guid("39851BEA-6B68-4E54-BC24-2F891C6C2167");
            // The resulting connection point is stored as-is.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref riid, out pCP);
            this.m_ConnectionPoint = pCP;
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public _DMarkupLabelEvents_EventProvider(object RCWOfAttachedObject)
        {
            // The cast throws InvalidCastException if the object lacks IConnectionPointContainer.
            this.m_ConnectionPointContainer = (IConnectionPointContainer) RCWOfAttachedObject;
        }

        public void Dispose()
        {
            // Invokes Finalize via reflection, then suppresses the finalizer so it doesn't run
            // again.
            typeof(object).GetMethod("Finalize", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(this, null);
            GC.SuppressFinalize(this);
        }

        private IConnectionPointContainer m_ConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private IConnectionPoint m_ConnectionPoint;
    }
}
