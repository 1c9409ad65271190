/*
 * Extends the contract's same-named factory interface with a parameterless connection getter.
 */
using OpcUaSimApi.OpcUaContract;
namespace OpcUaSimApi.Adapter
{
    public interface IOpcUaConnectionFactory : OpcUaContract.IOpcUaConnectionFactory
    {
        IOpcUaConnection GetOpcUaConnection();
    }
}
