namespace OpcUaSimApi.OpcUaContract
{
    public enum OpenConnectionResult
    {
        SuccessfullyOpened,
        FailureNotConnected,
        /// <summary>
        /// The connection is open, but a licence is missing.
        /// </summary>
        WarningLicenceMissing
    }
}
