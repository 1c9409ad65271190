// Stand-in for the UA SDK's client-side VariableNode (the SDK is not available): the value of a variable node,
// which a caller fills in and hands on as DataValue.WrappedValue of a write.
using NormeTra.UaBase;

namespace NormeTra.UaClient
{
    /// <summary>
    /// A variable node with its value.
    /// </summary>
    public class VariableNode
    {
        public Variant Value { get; set; }
    }
}
