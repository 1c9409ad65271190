/*
 * Response body holding a single URL that carries a SAS token, read from the sasUrl field.
 */
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    public class SasResponse
    {
        /// <summary>
        /// Sasトークン付きのURL
        /// </summary>
        [JsonPropertyName("sasUrl")]
        public string SasUrl { get; set; } = string.Empty;

    }
}
