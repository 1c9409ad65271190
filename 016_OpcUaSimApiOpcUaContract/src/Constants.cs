/*
 * Holds the default root node id: the OPC UA Objects folder.
 */
using NormeTra.UaBase;

namespace OpcUaSimApi.OpcUaContract
{
    public static class Constants
    {
        public static readonly NodeId DefaultRootNodeId = ObjectIds.ObjectsFolder;
    }
}
