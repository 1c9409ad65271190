/*
 * Remote-arrival callback returning void, unlike the int-returning IBcsCommunicationEvent handler.
 */
namespace BCSLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _ICBCSCommunicationEvents_RemoteDataArrivalEventHandler([MarshalAs(UnmanagedType.BStr)] string szQueueName);
}
