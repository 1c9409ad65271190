// Stand-in for the missing NormeTra UA SDK: the application type of the configuration schema (IConfiguration,
// ConfigurationInMemory, SecuredApplication); 018's ApplicationInstanceBase casts it to and from UaBase's.
using System.Runtime.Serialization;
using NormeTra.UaBase;

namespace NormeTra.UaSchema
{
    #region ApplicationType Enumeration
    /// <summary>
    /// The type of UA application in a configuration (same members and values as NormeTra.UaBase.ApplicationType).
    /// </summary>
    [DataContract(Namespace = Namespaces.UaSdkSchema)]
    public enum ApplicationType
    {
        [EnumMember(Value = "Server_0")]
        Server = 0,

        [EnumMember(Value = "Client_1")]
        Client = 1,

        [EnumMember(Value = "ClientAndServer_2")]
        ClientAndServer = 2,

        [EnumMember(Value = "DiscoveryServer_3")]
        DiscoveryServer = 3
    }
    #endregion
}
