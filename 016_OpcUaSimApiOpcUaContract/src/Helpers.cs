/*
 * Tells whether a type id is in namespace 0; null gives false.
 */
using NormeTra.UaBase;

namespace OpcUaSimApi.OpcUaContract
{
    public static class Helpers
    {
        public static bool IsPredefinedType(ExpandedNodeId typeId)
        {
            return typeId?.NamespaceIndex == 0;
        }
    }
}
