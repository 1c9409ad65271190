/*
 * Hosts a console OPC UA server whose address space comes from two imported XML nodeset files.
 * Main registers licenses, starts a ValberelServerManager, waits for enter and then stops the
 * server. When the root node manager has started, the server manager creates an XMLNodeManager and
 * calls its Startup, which registers namespaces, imports the models and opens one variable for
 * reading and writing. That manager answers every read with the same fixed double and reports
 * every write as Good without storing the value, logging each request to the console.
 */
using System;
using System.Collections.Generic;
using NormeTra.UaBase;
using NormeTra.UaServer;
using System.Reflection;
using System.IO;

namespace valberel
{

    #region Xml Node Manager Class

    class XMLNodeManager : BaseNodeManager
    {
        #region Internal Classes
        private class SystemAddress
        {
            public int Address;
            public int Offset;
        }

        /// <summary>
        /// Startup sets both indices from registering the same namespace URI.
        /// </summary>
        public ushort InstanceNamespaceIndex { get; set; }
        public ushort TypeNamespaceIndex { get; set; }
        #endregion
        #region Public Methods
        /// <summary>
        /// Starts the node manager.
        /// </summary>
        public override void Startup()
        {
            // Any exception from the base startup or the imports is caught and only printed, so
            // the server keeps running even if the models are not loaded.
            try
            {
                Console.WriteLine("Starting XMLNodeManager.");

                base.Startup();
                InstanceNamespaceIndex = AddNamespaceUri("http://www.valberel.at/DI_test/");
                TypeNamespaceIndex = AddNamespaceUri("http://www.valberel.at/DI_test/");


                Console.WriteLine("Loading XML Models.");
                
                // The relative paths resolve against the process's current working directory, and
                // the DI nodeset is imported before the test model.
                ImportUaNodeset(new FileInfo(@"../../Model/Opc.Ua.Di.NodeSet2.xml"));
                ImportUaNodeset(new FileInfo(@"../../Model/di_test.xml"));
                SetVariableConfiguration(new NodeId(6010, 2), AccessLevels.CurrentReadOrWrite, null); //sets read/write access for the variable with the Node ID 6010
            }
            catch (Exception e)
            {
                Console.WriteLine("Failed to start Lesson3aNodeManager. " + e.Message);
            }
        }

        /// <summary>
        /// Shuts down the node manager.
        /// </summary>
        public override void Shutdown()
        {
            try
            {
                Console.WriteLine("Stopping Lesson3aNodeManager.");
                base.Shutdown();
            }
            catch (Exception e)
            {
                Console.WriteLine("Failed to stop Lesson3aNodeManager. " + e.Message);
            }
        }
        #endregion

        

        #region Protected Methods
        /// <summary>
        /// Reads a set of node attributes.
        /// </summary>
        protected override void Read(
            RequestContext context,
            TransactionHandle transaction,
            IList<NodeAttributeOperationHandle> operationHandles,
            IList<ReadValueId> settings)
        {
            // process the request.
            for (int ii = 0; ii < operationHandles.Count; ii++)
            {
                DataValue datavalue = null;

                Console.WriteLine(String.Format("Read NodeId: {0}", operationHandles[ii].NodeId));
                // The value ignores the requested node and attribute, so every handle gets 1234.56
                // stamped with the current UTC time, and the callback runs once per handle before
                // Read returns.
                datavalue = new DataValue(new Variant(1234.56), DateTime.UtcNow);

                ((ReadCompleteEventHandler)transaction.Callback)(operationHandles[ii], transaction.CallbackData, datavalue, false);
            }
        }
        protected override void Write(
            RequestContext context,
            TransactionHandle transaction,
            IList<NodeAttributeOperationHandle> operationHandles,
            IList<WriteValue> settings)
        {
            // process the request.
            for (int ii = 0; ii < operationHandles.Count; ii++)
            {
                // settings[ii] is read for every handle index, and since nothing is stored, later
                // reads still return 1234.56.
                StatusCode result = StatusCodes.Good;

                Console.WriteLine(String.Format("Write Value: {0}, NodeId: {1}", settings[ii].Value.Value, operationHandles[ii].NodeId));
                
                ((WriteCompleteEventHandler)transaction.Callback)(operationHandles[ii], transaction.CallbackData, result, false);
            }
        }
        /// <summary>
        /// An overrideable version of the Dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
            }
        }
        #endregion
        #region Public Constructor
        public XMLNodeManager(ServerManager server) : base(server)
        {
        }
        #endregion
    }

    #endregion
    class Program
    {


        static void Main(string[] args)
        {
            try
            {
                // Licenses are registered before the server manager is created or started.
                ApplicationLicenseManager.AddProcessLicenses(Assembly.GetExecutingAssembly(), "License.lic");
                Console.WriteLine("Starting Server.");
                ValberelServerManager server = new ValberelServerManager();
                // Once the root node manager is running, OnRootNodeManagerStarted below creates
                // the XML node manager.
                ApplicationInstance.Default.Start(server, null, server);


                Console.WriteLine(string.Empty);
                Console.WriteLine("Listening at the following endpoints:");

                // list the available endpoints.
                foreach (EndpointDescription ep in ApplicationInstance.Default.Endpoints)
                {
                    StatusCode result = server.Application.GetEndpointStatus(ep);
                    Console.WriteLine("   {0}: Status={1}", ep, result.ToString(true));
                }

                Console.WriteLine(string.Empty);
                Console.WriteLine("Press <enter> to exit the program.");
                // Main waits here until enter is pressed, and only then stops the server.
                Console.ReadLine();
                Console.WriteLine("Stopping Server.");

                server.Stop();
            }
            catch (Exception e)
            {
                // Waiting for enter keeps the error message on screen before the process exits.
                Console.WriteLine("ERROR: {0}", e.Message);
                Console.WriteLine("Press <enter> to exit the program.");
                Console.ReadLine();
            }
        }
    }

    internal class ValberelServerManager : ServerManager
    {
        protected override void OnRootNodeManagerStarted(RootNodeManager nodeManager)
        {
            Console.WriteLine("Creating Node Managers.");

            // create the XML node manager.
            XMLNodeManager xmlNodeManager = new XMLNodeManager(this);
            // The new manager is not kept in a field, and its Startup only prints its own
            // exceptions, so a failed model import does not stop the server.
            xmlNodeManager.Startup();
        }
    }
}
