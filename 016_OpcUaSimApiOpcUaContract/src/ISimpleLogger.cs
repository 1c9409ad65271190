/*
 * Minimal logging contract with four severities, each taking a context and message.
 */
namespace OpcUaSimApi.OpcUaContract
{
    public interface ISimpleLogger
    {
        void LogDebugMessage(string context, string message);
        void LogInfoMessage(string context, string message);
        void LogWarningMessage(string context, string message);
        void LogErrorMessage(string context, string message);
    }
}
