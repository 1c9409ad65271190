namespace OpcUaSimApi.Adapter
{
    /// <summary>
    /// reference type that determines what the topmost node is -- what tree type it is
    /// </summary>
    public enum ReferenceType
    {
        /// <summary>
        /// The explicit values keep the numbers fixed if members are reordered or stored as
        /// integers.
        /// </summary>
        Organizes = 0,

        HierarchicalReferences = 1
    }
}
