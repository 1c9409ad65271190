// Stand-in for the UA SDK's server request types (the SDK is not available): the handles a node
// manager's Read and Write overrides receive and the callbacks they complete each operation with.
using System;
using NormeTra.Configuration;
using NormeTra.UaBase;

namespace NormeTra.Configuration
{
    /// <summary>
    /// How the values of a variable are handled.
    /// </summary>
    public enum NodeHandleType
    {
        /// <summary>The server keeps the value in its address space.</summary>
        Internal,
        /// <summary>The node manager's Read and Write overrides get and set the value.</summary>
        ExternalPolled
    }
}

namespace NormeTra.UaServer
{
    /// <summary>
    /// Completes one read operation.
    /// </summary>
    public delegate void ReadCompleteEventHandler(NodeAttributeOperationHandle operationHandle, object callbackData, DataValue value, bool doNotBlockThread);

    /// <summary>
    /// Completes one write operation.
    /// </summary>
    public delegate void WriteCompleteEventHandler(NodeAttributeOperationHandle operationHandle, object callbackData, StatusCode result, bool doNotBlockThread);

    /// <summary>
    /// The context of a request: the session that sent it.
    /// </summary>
    public class RequestContext
    {
        public object SessionId { get; internal set; }
        public string UserName { get; internal set; }
    }

    /// <summary>
    /// One service call handed to a node manager: the callback that completes each operation and its data.
    /// </summary>
    public class TransactionHandle
    {
        public Delegate Callback { get; internal set; }
        public object CallbackData { get; internal set; }
    }

    /// <summary>
    /// The configuration of a node: its handle type and the user data its node manager attached.
    /// </summary>
    public class NodeHandle
    {
        public NodeId NodeId { get; internal set; }
        public NodeHandleType HandleType { get; internal set; }
        public BaseNodeManager NodeManager { get; internal set; }
        public object UserData { get; set; }
    }

    /// <summary>
    /// One attribute operation on a node.
    /// </summary>
    public class NodeAttributeOperationHandle
    {
        public NodeId NodeId { get { return NodeHandle.NodeId; } }
        public uint AttributeId { get; internal set; }
        public NodeHandle NodeHandle { get; internal set; }
        internal int Index { get; set; }
    }
}
