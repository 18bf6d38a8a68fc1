/*
 * Bridges a COM connection point's events to .NET delegates: the constructor receives a container
 * object, and the first subscription asks it for the connection point matching a fixed interface
 * id. Every add_ call creates a fresh sink helper, advises it on that connection point, and
 * records its cookie and delegate in a shared list. Every remove_ call finds the first helper
 * holding an equal delegate, drops and unadvises it. Once the last helper goes, it releases the
 * connection point so a later add starts over through Init. All adds and removes lock on the
 * instance.
 */
namespace VideoOS.RemoteViewer.AudioPlayerActiveXSmartClient
{
    using System;
    using System.Collections;
    using System.Resources;
    using System.Runtime.InteropServices;
    using System.Security;
    using System.Windows.Forms;

    internal sealed partial class IAudioPlayerActiveXEvents_EventProvider : IAudioPlayerActiveXEvents_Event, IDisposable
    {
        /// <summary>
        /// Set only by the constructor from the caller's object, so a non-container object fails
        /// the cast there.
        /// </summary>
        private System.Runtime.InteropServices.UCOMIConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per subscribed delegate; null before Init and again after the last
        /// helper is removed.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.UCOMIConnectionPoint m_ConnectionPoint;

        /// <summary>
        /// Reached only while m_ConnectionPoint is null, which is also when the helper list is
        /// null, so replacing the list loses no subscriptions.
        /// </summary>
        private void Init()
        {
            System.Runtime.InteropServices.UCOMIConnectionPoint uCOMIConnectionPoint = null;
            Guid iid = new Guid(new byte[] { 0xe3, 0xc1, 0xdd, 0xe7, 0x5e, 0xb6, 0x34, 0x45, 0x87, 0x99, 190, 0xa6, 0x3d, 140, 0x8f, 0x5f });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref iid, out uCOMIConnectionPoint);
            this.m_ConnectionPoint = uCOMIConnectionPoint;
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_OnConnectionLost(IAudioPlayerActiveXEvents_OnConnectionLostEventHandler value)
        {
            lock (this)
            {
                int cookie;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                IAudioPlayerActiveXEvents_SinkHelper helper = new IAudioPlayerActiveXEvents_SinkHelper();
                // Advise returns the cookie that Unadvise needs later, so the cookie is stored on
                // the helper before the helper joins the list.
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnConnectionLostDelegate = value;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        /// <summary>
        /// Follows the same pattern as add_OnConnectionLost; each helper carries only one delegate
        /// type, which the remove_ methods rely on when matching.
        /// </summary>
        public void add_OnConnectionAttemptCompleted(IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler value)
        {
            lock (this)
            {
                int cookie;
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }
                IAudioPlayerActiveXEvents_SinkHelper helper = new IAudioPlayerActiveXEvents_SinkHelper();
                this.m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_OnConnectionAttemptCompletedDelegate = value;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }


        public void remove_OnConnectionLost(IAudioPlayerActiveXEvents_OnConnectionLostEventHandler value)
        {
            lock (this)
            {
                // Treats a never-initialised or fully released provider as having no subscribers,
                // so removal then does nothing.
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    IAudioPlayerActiveXEvents_SinkHelper helper = (IAudioPlayerActiveXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnConnectionLostDelegate != null) && helper.m_OnConnectionLostDelegate.Equals(value))
                    {
                        // Only the first matching helper is removed, so a delegate added twice
                        // needs two removes; the break right after RemoveAt keeps the stale count
                        // from indexing past the shortened list.
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        // count was read before RemoveAt, so 1 means the list just emptied: one
                        // subscriber removed leaves zero helpers, the connection point is
                        // released, and both fields go null for Init to rebuild.
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Mirrors remove_OnConnectionLost but matches only helpers carrying a connection-attempt
        /// delegate.
        /// </summary>
        public void remove_OnConnectionAttemptCompleted(IAudioPlayerActiveXEvents_OnConnectionAttemptCompletedEventHandler value)
        {
            lock (this)
            {
                int count = (this.m_aEventSinkHelpers == null) ? 0 : this.m_aEventSinkHelpers.Count;
                for (int i = 0; i < count; i++)
                {
                    IAudioPlayerActiveXEvents_SinkHelper helper = (IAudioPlayerActiveXEvents_SinkHelper) this.m_aEventSinkHelpers[i];
                    if ((helper.m_OnConnectionAttemptCompletedDelegate != null) && helper.m_OnConnectionAttemptCompletedDelegate.Equals(value))
                    {
                        this.m_aEventSinkHelpers.RemoveAt(i);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                        if (count == 1)
                        {
                            Marshal.ReleaseComObject(this.m_ConnectionPoint);
                            this.m_ConnectionPoint = null;
                            this.m_aEventSinkHelpers = null;
                        }
                        break;
                    }
                }
            }
        }

        public IAudioPlayerActiveXEvents_EventProvider(object container)
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.UCOMIConnectionPointContainer) container;
        }

        /// <summary>
        /// Cleanup runs first, and suppressing finalization afterwards stops the GC from calling a
        /// finalizer on this object.
        /// </summary>
        public void Dispose()
        {
            this.Cleanup();
            GC.SuppressFinalize(this);
        }


    }
}
