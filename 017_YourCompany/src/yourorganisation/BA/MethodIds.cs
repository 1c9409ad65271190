#region Using Directives
using NormeTra.UaBase;
using NormeTra.UaServer;
using NormeTra.Configuration;
#endregion

namespace yourorganisation.BA
{
    /// <summary>
    /// A class that declares constants for all Methods in the Model.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("UaModeler", "1.2.1")]
    public static class MethodIds
    {
        /// <summary>
        /// The identifier for the ControllerType_Start Method.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_Start = new ExpandedNodeId(7001u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerType_Stop Method.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_Stop = new ExpandedNodeId(7002u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the AirConditionerControllerType_StartWithSetPoint Method.
        /// </summary>
        public static readonly ExpandedNodeId AirConditionerControllerType_StartWithSetPoint = new ExpandedNodeId(7003u, "http://yourorganisation.org/BuildingAutomation/");
    }
}
