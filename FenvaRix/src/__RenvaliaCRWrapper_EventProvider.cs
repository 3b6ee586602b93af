/*
 * Casts a COM object to a connection point container and, in Init, asks it for one connection
 * point by interface id, keeping that point alongside an empty list for event sink helpers. The
 * connection point and the list stay null until Init runs.
 */
using System;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using ComTypes = System.Runtime.InteropServices.ComTypes;
using System.Security.Permissions;

namespace FenvaRix {
#region RenvaliaCRWrapper Event and Proxy Interfaces

    /// <summary>
    /// Implementation class for the event provider
    /// </summary>
    internal sealed class __RenvaliaCRWrapper_EventProvider : __RenvaliaCRWrapper_Event, IDisposable {
        // Private refs
        private ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        private System.Collections.ArrayList m_aEventSinkHelpers;
        private ComTypes.IConnectionPoint m_ConnectionPoint;

        // Private methods
        private void Init() {
            ComTypes.IConnectionPoint pPoint = null;
            // Interface id built from a 16-byte array; FindConnectionPoint takes it by ref.
            Guid tmp = new Guid(new byte[] { 0xfc, 0x31, 0x31, 0x9c, 0x72, 0x8b, 0xd5, 0x11, 0xbb, 0x8b, 0xcc, 0x4d, 0xe7, 0xd0, 0xde, 0x76 });

            m_ConnectionPointContainer.FindConnectionPoint(

                   ref tmp, out pPoint
            );

            m_ConnectionPoint = pPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();
        }

        public __RenvaliaCRWrapper_EventProvider(Object container) {
            // The cast throws InvalidCastException if the object does not expose
            // IConnectionPointContainer.
            m_ConnectionPointContainer = (ComTypes.IConnectionPointContainer)container;
        }

        public void Dispose() {
            // Only suppresses finalization; the connection point and list are left as they are.
            System.GC.SuppressFinalize(this);
        }
    }
    #endregion
}
