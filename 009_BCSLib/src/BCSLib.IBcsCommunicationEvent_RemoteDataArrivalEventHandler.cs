/*
 * Same shape for remote arrivals: queue name as a BSTR, int returned.
 */
namespace BCSLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate int IBcsCommunicationEvent_RemoteDataArrivalEventHandler([MarshalAs(UnmanagedType.BStr)] string szQueueName);
}
