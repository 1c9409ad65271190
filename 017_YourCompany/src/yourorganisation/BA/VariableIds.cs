#region Using Directives
using NormeTra.UaBase;
using NormeTra.UaServer;
using NormeTra.Configuration;
#endregion

namespace yourorganisation.BA
{
    /// <summary>
    /// A class that declares constants for all Variables in the Model.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("UaModeler", "1.2.1")]
    public static class VariableIds
    {
        /// <summary>
        /// The identifier for the ControllerType_State Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_State = new ExpandedNodeId(6001u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerType_Temperature Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_Temperature = new ExpandedNodeId(6002u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerType_TemperatureSetPoint Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_TemperatureSetPoint = new ExpandedNodeId(6003u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerType_PowerConsumption Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_PowerConsumption = new ExpandedNodeId(6004u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerType_Temperature_EURange Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_Temperature_EURange = new ExpandedNodeId(6005u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerType_TemperatureSetPoint_EURange Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerType_TemperatureSetPoint_EURange = new ExpandedNodeId(6006u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the FurnaceControllerType_GasFlow Variable.
        /// </summary>
        public static readonly ExpandedNodeId FurnaceControllerType_GasFlow = new ExpandedNodeId(6007u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the AirConditionerControllerType_Humidity Variable.
        /// </summary>
        public static readonly ExpandedNodeId AirConditionerControllerType_Humidity = new ExpandedNodeId(6008u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the AirConditionerControllerType_StartWithSetPoint_InputArguments Variable.
        /// </summary>
        public static readonly ExpandedNodeId AirConditionerControllerType_StartWithSetPoint_InputArguments = new ExpandedNodeId(6009u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the AirConditionerControllerType_HumiditySetPoint Variable.
        /// </summary>
        public static readonly ExpandedNodeId AirConditionerControllerType_HumiditySetPoint = new ExpandedNodeId(6010u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerEventType_Temperature Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerEventType_Temperature = new ExpandedNodeId(6011u, "http://yourorganisation.org/BuildingAutomation/");

        /// <summary>
        /// The identifier for the ControllerEventType_State Variable.
        /// </summary>
        public static readonly ExpandedNodeId ControllerEventType_State = new ExpandedNodeId(6012u, "http://yourorganisation.org/BuildingAutomation/");
    }
}
