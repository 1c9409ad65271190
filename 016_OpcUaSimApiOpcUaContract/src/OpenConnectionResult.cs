namespace OpcUaSimApi.OpcUaContract
{
    public enum OpenConnectionResult
    {
        SuccessfullyOpened,
        FailureNotConnected,
        /// <summary>
        /// The connection is open, but a licence is missing.
        /// </summary>
        WarningLicenceMissing,

        // The names the connection and the adapter use for the same results.
        Ok = SuccessfullyOpened,
        ConnectionFailed = FailureNotConnected,
        NotEnoughFreeLicenses = WarningLicenceMissing,
        EvaluationMode = WarningLicenceMissing
    }
}
