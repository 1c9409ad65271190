/*
 * JSON envelope for a folder listing: an OData context string and an array of entries.
 */
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    public class FolderResponse
    {
        [JsonPropertyName("@odata.context")]
        public string? ODataContext { set; get; }

        [JsonPropertyName("value")]
        public FolderResponseData[]? Value { get; set; }
    }
}
