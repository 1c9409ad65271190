using System;
using NormeTra.UaBase;
using NormeTra.UaServer;
using NormeTra.Configuration;

namespace YourCompany.GettingStarted
{
    class GettingStartedServerManager : ServerManager
    {
        #region Overridden Methods
        /// <summary>
        /// Invoked when a node manager that supports dynamic child nodes is started.
        /// </summary>
        /// <remarks>
        /// A typical implmentation will use the the AddNodeManager() method to create the child nodes.
        /// </remarks>
        protected override void OnRootNodeManagerStarted(RootNodeManager nodeManager)
        {
            // the node mangers need to be created outside of the server lock so that
            // calls to the underlying system are not allowed to block the server.
            System.Console.WriteLine("Creating Node Managers.");

            Lesson3aNodeManager nodeManagerLesson3a = new Lesson3aNodeManager(this);
            // Startup catches and only logs its own failures, so the server keeps running,
            // possibly without this manager's nodes.
            nodeManagerLesson3a.Startup();

        }
        #endregion
    }
}
