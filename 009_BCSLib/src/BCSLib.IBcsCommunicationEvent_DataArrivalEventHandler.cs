/*
 * Callback type: queue name in as a COM BSTR, int result out.
 */
namespace BCSLib
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate int IBcsCommunicationEvent_DataArrivalEventHandler([MarshalAs(UnmanagedType.BStr)] string szQueueName);
}
