/*
 * Exposes the calls of two COM source interfaces as .NET events. Each event interface names its
 * provider through ComEventInterface, and the provider's explicit event accessors forward to its
 * add_ and remove_ methods. Each provider's finalizer passes its connection point, its list of
 * sink helpers and a function that reads a helper's cookie to EventSinks.Release. Release
 * unadvises those sinks and then drops the connection point.
 */
namespace BCSLib
{
    using System;
    using System.Collections;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;

    /// <summary>
    /// .NET events of the source interface IBcsCommunicationEvent; its provider advises the sinks.
    /// </summary>
    [ComEventInterface(typeof(IBcsCommunicationEvent), typeof(IBcsCommunicationEvent_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface IBcsCommunicationEvent_Event
    {
        /// <summary>
        /// Corresponds to DataArrival, DispId 1 of IBcsCommunicationEvent, which passes a queue
        /// name.
        /// </summary>
        event IBcsCommunicationEvent_DataArrivalEventHandler DataArrival;
        /// <summary>
        /// Corresponds to RemoteDataArrival, DispId 2, which also passes a queue name.
        /// </summary>
        event IBcsCommunicationEvent_RemoteDataArrivalEventHandler RemoteDataArrival;
    }

    /// <summary>
    /// .NET events of the source interface _ICBCSCommunicationEvents; its provider advises the sinks.
    /// </summary>
    [ComEventInterface(typeof(_ICBCSCommunicationEvents), typeof(_ICBCSCommunicationEvents_EventProvider)), ComVisible(false), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface _ICBCSCommunicationEvents_Event
    {
        event _ICBCSCommunicationEvents_DataArrivalEventHandler DataArrival;
        event _ICBCSCommunicationEvents_RemoteDataArrivalEventHandler RemoteDataArrival;
    }

    sealed partial class IBcsCommunicationEvent_EventProvider
    {
        /// <summary>
        /// An explicit implementation, so this event is reached only through the event interface;
        /// both accessors delegate to the provider's own add_ and remove_ methods.
        /// </summary>
        event IBcsCommunicationEvent_DataArrivalEventHandler IBcsCommunicationEvent_Event.DataArrival
        {
            add { add_DataArrival(value); }
            remove { remove_DataArrival(value); }
        }

        event IBcsCommunicationEvent_RemoteDataArrivalEventHandler IBcsCommunicationEvent_Event.RemoteDataArrival
        {
            add { add_RemoteDataArrival(value); }
            remove { remove_RemoteDataArrival(value); }
        }

        ~IBcsCommunicationEvent_EventProvider()
        {
            // The ref arguments let Release clear this provider's own fields. The lambda casts
            // each helper to this provider's sink helper type, because Release sees the helpers
            // only as objects.
            EventSinks.Release(this, ref m_ConnectionPoint, ref m_aEventSinkHelpers, sinkHelper => ((IBcsCommunicationEvent_SinkHelper) sinkHelper).m_dwCookie);
        }
    }

    sealed partial class _ICBCSCommunicationEvents_EventProvider
    {
        event _ICBCSCommunicationEvents_DataArrivalEventHandler _ICBCSCommunicationEvents_Event.DataArrival
        {
            add { add_DataArrival(value); }
            remove { remove_DataArrival(value); }
        }

        event _ICBCSCommunicationEvents_RemoteDataArrivalEventHandler _ICBCSCommunicationEvents_Event.RemoteDataArrival
        {
            add { add_RemoteDataArrival(value); }
            remove { remove_RemoteDataArrival(value); }
        }

        ~_ICBCSCommunicationEvents_EventProvider()
        {
            EventSinks.Release(this, ref m_ConnectionPoint, ref m_aEventSinkHelpers, sinkHelper => ((_ICBCSCommunicationEvents_SinkHelper) sinkHelper).m_dwCookie);
        }
    }

    /// <summary>
    /// The providers' finalizer work: unadvise every sink still advised and release the connection
    /// point, under the same lock as add and remove.
    /// </summary>
    static class EventSinks
    {
        /// <summary>
        /// cookieOf keeps one Release usable for both providers, since each provider stores its
        /// cookie on a different sink helper type.
        /// </summary>
        internal static void Release(object provider, ref IConnectionPoint connectionPoint, ref ArrayList sinkHelpers, Func<object, int> cookieOf)
        {
            System.Threading.Monitor.Enter(provider);
            try
            {
                // A null connection point leaves nothing to release. Because the point is set to
                // null below, a second call does nothing.
                if (connectionPoint != null)
                {
                    foreach (object sinkHelper in sinkHelpers)
                    {
                        // Unadvise takes the cookie that Advise returned for that sink.
                        connectionPoint.Unadvise(cookieOf(sinkHelper));
                    }
                    // Lowers the runtime callable wrapper's reference count on the connection
                    // point.
                    Marshal.ReleaseComObject(connectionPoint);
                    connectionPoint = null;
                    // Clears the list together with the point, so the provider holds no helpers
                    // after release.
                    sinkHelpers = null;
                }
            }
            catch (Exception)
            {
                // A finalizer must not throw; the server may already be gone.
            }
            finally
            {
                // Runs in finally, so the provider's lock is released even after a swallowed
                // exception.
                System.Threading.Monitor.Exit(provider);
            }
        }
    }
}
