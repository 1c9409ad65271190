/*
 * JSON envelope for a file's version history: an OData context string and an array of version
 * entries, which may be null.
 */
using System.ComponentModel.DataAnnotations;
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    public class VersionResponse
    {
        /// <summary>
        /// ODataを操作するための情報
        /// </summary>
        [JsonPropertyName("@odata.context")]
        public string ODataContext { get; set; } = string.Empty;

        /// <summary>
        /// レスポンスのバージョン情報
        /// </summary>
        [JsonPropertyName("value")]
        public VersionResponseData[]? Value { get; set; }
    }
}
