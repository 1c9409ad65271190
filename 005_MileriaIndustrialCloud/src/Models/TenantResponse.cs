/*
 * JSON envelope for a tenant list; the value array is exposed as Tenants.
 */
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    public class TenantResponse
    {
        [JsonPropertyName("@odata.context")]
        public string? ODataContext { set; get; }

        [JsonPropertyName("value")]
        public TenantResponseData[]? Tenants { get; set; }
    }
}
