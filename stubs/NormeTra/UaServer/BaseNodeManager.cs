// Stand-in for the UA SDK's node manager base (the SDK is not available): owns namespaces and the
// nodes it imports from UANodeSet XML, configures variables whose values its Read and Write
// overrides handle, and by default reads and writes the values kept in the address space.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using NormeTra.Configuration;
using NormeTra.UaBase;

namespace NormeTra.UaServer
{
    /// <summary>
    /// The base of the node managers of a server.
    /// </summary>
    public class BaseNodeManager : IDisposable
    {
        private readonly string[] m_namespaceUris;

        public BaseNodeManager(ServerManager server) : this(server, null)
        {
        }

        public BaseNodeManager(ServerManager server, string[] namespaceUris)
        {
            if (server == null) throw new ArgumentNullException(nameof(server));
            Server = server;
            m_namespaceUris = namespaceUris ?? new string[0];
        }

        /// <summary>
        /// Gets the server the node manager belongs to.
        /// </summary>
        public ServerManager Server { get; private set; }

        /// <summary>
        /// Registers the node manager with its server and adds the namespaces it was created with.
        /// </summary>
        public virtual void Startup()
        {
            Server.AddNodeManager(this);

            foreach (string uri in m_namespaceUris)
            {
                AddNamespaceUri(uri);
            }
        }

        /// <summary>
        /// Removes the node manager from its server.
        /// </summary>
        public virtual void Shutdown()
        {
            Server.RemoveNodeManager(this);
        }

        /// <summary>
        /// Adds the namespace to the server's namespace table (once) and returns its index.
        /// </summary>
        public ushort AddNamespaceUri(string namespaceUri)
        {
            return Server.AddressSpace.GetOrAddNamespace(namespaceUri);
        }

        /// <summary>
        /// Imports a UANodeSet XML document embedded in the assembly (by its full or trailing name).
        /// </summary>
        public void ImportUaNodeset(Assembly assembly, string resourceName)
        {
            string name = assembly.GetManifestResourceNames().FirstOrDefault(n => n == resourceName || n.EndsWith("." + resourceName, StringComparison.Ordinal));

            if (name == null)
            {
                throw new StatusException(StatusCodes.BadConfigurationError, "The resource " + resourceName + " is not embedded in " + assembly.GetName().Name + ".");
            }

            using (Stream stream = assembly.GetManifestResourceStream(name))
            {
                Import(XDocument.Load(stream));
            }
        }

        /// <summary>
        /// Imports a UANodeSet XML file.
        /// </summary>
        public void ImportUaNodeset(FileInfo file)
        {
            if (!file.Exists)
            {
                throw new StatusException(StatusCodes.BadConfigurationError, "The nodeset file " + file.FullName + " does not exist.");
            }

            Import(XDocument.Load(file.FullName));
        }

        private void Import(XDocument document)
        {
            new NodesetImporter(Server.AddressSpace, this).Import(document);
        }

        /// <summary>
        /// Sets how the value of a variable is handled and the user data its operation handles carry.
        /// </summary>
        public void SetVariableConfiguration(NodeId nodeId, NodeHandleType handleType, object userData)
        {
            UaNode node = FindVariable(nodeId);
            node.Handle = new NodeHandle { NodeId = nodeId, HandleType = handleType, NodeManager = this, UserData = userData };
        }

        /// <summary>
        /// Sets the access level of a variable whose value the Read and Write overrides handle.
        /// </summary>
        public void SetVariableConfiguration(NodeId nodeId, byte accessLevel, object userData)
        {
            SetVariableConfiguration(nodeId, NodeHandleType.ExternalPolled, userData);
            FindVariable(nodeId).AccessLevel = accessLevel;
        }

        private UaNode FindVariable(NodeId nodeId)
        {
            UaNode node = Server.AddressSpace.Find(nodeId);

            if (node == null || node.NodeClass != NodeClass.Variable)
            {
                throw new StatusException(StatusCodes.BadNodeIdUnknown, "No variable " + nodeId + ".");
            }

            return node;
        }

        /// <summary>
        /// Reads the values of variables configured as ExternalPolled; completes each operation with the
        /// transaction's ReadCompleteEventHandler. By default the values kept in the address space.
        /// </summary>
        protected virtual void Read(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<ReadValueId> settings)
        {
            ReadCompleteEventHandler callback = (ReadCompleteEventHandler)transaction.Callback;

            foreach (NodeAttributeOperationHandle handle in operationHandles)
            {
                callback(handle, transaction.CallbackData, Server.AddressSpace.ReadAttribute(Server.AddressSpace.Find(handle.NodeId), handle.AttributeId), false);
            }
        }

        /// <summary>
        /// Writes the values of variables configured as ExternalPolled; completes each operation with the
        /// transaction's WriteCompleteEventHandler. By default into the address space.
        /// </summary>
        protected virtual void Write(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<WriteValue> settings)
        {
            WriteCompleteEventHandler callback = (WriteCompleteEventHandler)transaction.Callback;

            for (int ii = 0; ii < operationHandles.Count; ii++)
            {
                UaNode node = Server.AddressSpace.Find(operationHandles[ii].NodeId);
                callback(operationHandles[ii], transaction.CallbackData, Server.AddressSpace.WriteValue(node, settings[ii].AttributeId, settings[ii].IndexRange, settings[ii].Value), false);
            }
        }

        /// <summary>
        /// Runs a method of an object that the node manager imported; fills the output arguments. By default
        /// the node manager has no methods.
        /// </summary>
        protected virtual StatusCode Call(RequestContext context, NodeId objectId, NodeId methodId, IList<Variant> inputArguments, IList<Variant> outputArguments)
        {
            return StatusCodes.BadMethodInvalid;
        }

        internal StatusCode CallMethod(RequestContext context, NodeId objectId, NodeId methodId, IList<Variant> inputArguments, IList<Variant> outputArguments)
        {
            return Call(context, objectId, methodId, inputArguments, outputArguments);
        }

        internal void CallRead(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<ReadValueId> settings)
        {
            Read(context, transaction, operationHandles, settings);
        }

        internal void CallWrite(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<WriteValue> settings)
        {
            Write(context, transaction, operationHandles, settings);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }
}
