/*
 * Serves a small set of server nodes from an in-process UnderlyingSystem. Startup registers a
 * namespace, imports a nodeset embedded in the entry assembly, initializes the system, and marks
 * one variable as externally polled with a SystemAddress attached, so the server routes value
 * reads and writes for it to the Read and Write overrides. Read answers every operation with the
 * fixed value 1234.56. Write looks up the attached address and passes the value to the underlying
 * system. Both report one status per operation through the transaction callback.
 */
using System;
using System.Reflection;
using System.Collections.Generic;
using NormeTra.UaBase;
using NormeTra.UaServer;
using NormeTra.Configuration;


namespace YourCompany.GettingStarted
{
    class Lesson3aNodeManager : BaseNodeManager
    {

        /// <summary>
        /// Location handed to m_system.Write; Address and Offset are passed through unchanged.
        /// </summary>
        private class SystemAddress
        {
            public int Address;
            public int Offset;
        }

        #region Public Properties
        public ushort InstanceNamespaceIndex
        {
            get;
            set;
        }

        public ushort TypeNamespaceIndex
        {
            get;
            set;
        }
        #endregion

        #region Overridden Methods
        /// <summary>
        /// The steps run in order: the nodeset import creates the node that
        /// SetVariableConfiguration then configures, and Initialize runs before any write can reach
        /// m_system. Any exception is only printed, so a failure leaves the earlier steps in effect
        /// and the manager still in place.
        /// </summary>
        public override void Startup()
        {
            try
            {
                System.Console.WriteLine("Starting Lesson3aNodeManager.");
                base.Startup();
                // add the namespace used by this node manager.
                InstanceNamespaceIndex = AddNamespaceUri("http://www.device-lab.example/DI_test/");
                TypeNamespaceIndex = AddNamespaceUri("http://www.device-lab.example/DI_test/");

                // make local copies of the model information.
                System.Reflection.Assembly assembly = System.Reflection.Assembly.GetEntryAssembly();

                // Import Nodeset from embedded nodeset xml file.
                System.Console.WriteLine("Loading the Controller Model.");
                ImportUaNodeset(System.Reflection.Assembly.GetEntryAssembly(), "Opc.Ua.Di.NodeSet2.xml");

                // initialize the underlying system.
                m_system.Initialize();

                // ExternalPolled sends value requests for this node to the Read and Write
                // overrides below. The attached address tells Write where the value lives in the
                // underlying system.
                SetVariableConfiguration(new NodeId(6010, 2), NodeHandleType.ExternalPolled, new SystemAddress() { Address = UnderlyingSystem.ControllerAddress, Offset = UnderlyingSystem.ValueOffset });
            }
            catch (Exception ex)
            {
                System.Console.WriteLine("Failed to start Lesson3aNodeManager. " + ex.Message);
            }

        }
        public override void Shutdown()
        {
            try
            {
                System.Console.WriteLine("Stopping Lesson3aNodeManager.");
                base.Shutdown();
            }
            catch (Exception ex)
            {

                System.Console.WriteLine("Failed to stop Lesson3aNodeManager. " + ex.Message);
            }

        }

        protected override void Read(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<ReadValueId> settings)
        {
            // Every operation gets the same value, 1234.56 stamped with the current UTC time,
            // whatever node or attribute it names; the callback is called once per handle, in
            // order.
            for (int i = 0; i < operationHandles.Count; i++)
            {

                DataValue value = null;

                value = new DataValue(new Variant(1234.56), DateTime.UtcNow);

                // send notificaiton when the data cannot be read
                if (value == null)
                {
                    value = new DataValue(StatusCodes.BadNodeIdUnknown);
                }

                ReadCompleteEventHandler callback = transaction.Callback as ReadCompleteEventHandler;
                callback(operationHandles[i], transaction.CallbackData, value, false);
            }
        }

        protected override void Write(RequestContext context, TransactionHandle transaction, IList<NodeAttributeOperationHandle> operationHandles, IList<WriteValue> settings)
        {
            for (int i = 0; i < operationHandles.Count; i++)
            {
                StatusCode result = (StatusCode)StatusCodes.Good;

                // Only the node given a SystemAddress in Startup carries one here; any other node
                // falls through to BadNodeIdUnknown.
                SystemAddress systemAddress = operationHandles[i].NodeHandle.UserData as SystemAddress;

                if (systemAddress != null)
                {
                    // return error if indexed ranges are used.
                    if (!String.IsNullOrEmpty(settings[i].IndexRange))
                    {
                        // A non-empty IndexRange rejects the operation before anything is written,
                        // so partial array writes never reach m_system.
                        result = (StatusCode)StatusCodes.BadIndexRangeInvalid;
                    }
                    // write value.
                    else if (!this.m_system.Write(systemAddress.Address, systemAddress.Offset, settings[i].Value.Value))
                    {
                        // Any false return from m_system.Write is reported as BadUserAccessDenied,
                        // whatever the underlying reason.
                        result = (StatusCode)StatusCodes.BadUserAccessDenied;
                    }
                }
                // report an unknown node.
                else
                {
                    result = (StatusCode)StatusCodes.BadNodeIdUnknown;
                }

                // send response.
                WriteCompleteEventHandler callback = transaction.Callback as WriteCompleteEventHandler;
                callback(operationHandles[i], transaction.CallbackData, result, false);
            }
        }
        #endregion
        #region Public Methods
        /// <summary>
        /// Initializes the instance.
        /// </summary>
        public Lesson3aNodeManager(ServerManager server)
        :
            base(
                server,
                new string[] { }
            )
        {
            // Created here rather than in Startup so the instance exists before Startup calls
            // Initialize on it.
            m_system = new UnderlyingSystem();
        }
        #endregion
        #region IDisposable Members
        /// <summary>
        /// An overrideable version of the Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
        }
        #endregion
        #region Member Variables
        /// <summary>
        /// Shared by Startup, which initializes it, and Write, which stores client values in it.
        /// </summary>
        private UnderlyingSystem m_system;
        #endregion
    }
}
