using System.Runtime.CompilerServices;
using OpcUaSimApi.Adapter;

namespace OpcUaSimApi
{
    /// <summary>
    /// The start that the analysis host loads. It opens the SimApi instance of a settings name as the caller that
    /// Connection admits and hands the host that Connection: node and tag tree, current values, history, write,
    /// settings and logging; Dispose closes it.
    /// </summary>
    public static class SimApi
    {
        /// <summary>
        /// Not inlined: Connection checks the assembly of the method that calls its constructor, which must stay
        /// this one.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Connection Open(string name)
        {
            return new Connection(name);
        }
    }
}
