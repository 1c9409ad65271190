/*
 * Declares a COM-imported event interface with two void queue-name notifications, plus a matching
 * delegate for local arrival; both pass the queue name as a BSTR.
 */
namespace BCSLib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _ICBCSCommunicationEvents_DataArrivalEventHandler([MarshalAs(UnmanagedType.BStr)] string szQueueName);

    /// <summary>
    /// Members map to COM slots in declaration order, so keep DataArrival before RemoteDataArrival.
    /// </summary>
    [Guid("BE7428B5-E255-11D4-B261-0060089106DF"), ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FOleAutomation)]
    public interface _ICBCSCommunicationEvents
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DataArrival([MarshalAs(UnmanagedType.BStr)] string szQueueName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoteDataArrival([MarshalAs(UnmanagedType.BStr)] string szQueueName);
    }
}
