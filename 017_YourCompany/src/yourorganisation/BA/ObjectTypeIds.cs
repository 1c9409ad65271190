#region Using Directives
using NormeTra.UaBase;
using NormeTra.UaServer;
using NormeTra.Configuration;
#endregion

namespace yourorganisation.BA
{
    /// <summary>
    /// A class that declares constants for all ObjectTypes in the Model.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("UaModeler", "1.2.1")]
    public static class ObjectTypeIds
    {
        /// <summary>
        /// The identifier for the ControllerType ObjectType.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType = new ExpandedNodeId(1001u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the FurnaceControllerType ObjectType.
        /// </summary>
        public static readonly ExpandedNodeId FurnaceControllerType = new ExpandedNodeId(1002u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the AirConditionerControllerType ObjectType.
        /// </summary>
        public static readonly ExpandedNodeId AirConditionerControllerType = new ExpandedNodeId(1003u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerEventType ObjectType.
        /// </summary>
        public static readonly ExpandedNodeId ControllerEventType = new ExpandedNodeId(1004u, "http://yourorganisation.org/BuildingAutomation/");
    }
}
