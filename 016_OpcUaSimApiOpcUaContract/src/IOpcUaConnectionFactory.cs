/*
 * Creates IOpcUaConnection instances, so callers need not know the implementing type.
 */
namespace OpcUaSimApi.OpcUaContract
{
    public interface IOpcUaConnectionFactory
    {
        IOpcUaConnection CreateOpcUaConnection();
    }
}
