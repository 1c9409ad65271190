using OpcUaSimApi.OpcUaContract;
namespace OpcUaSimApi.Adapter
{
    public interface IOpcUaConnectionFactory
    {
        /// <summary>
        /// Callers get a connection without knowing how it is created.
        /// </summary>
        IOpcUaConnection GetOpcUaConnection();
    }
}
