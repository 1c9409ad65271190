/*
 * One version of a file, read from JSON: when it changed, its size and who changed it.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    public class VersionResponseData
    {
        /// <summary>
        /// Only ModifiedDate is marked [Key], so a version is told apart by its modification time.
        /// </summary>
        [Key]
        [JsonPropertyName("modifiedDate")]
        public DateTime ModifiedDate { get; set; }

        [JsonPropertyName("size")]
        public long Size { get; set; }

        [JsonPropertyName("modifiedBySurname")]
        public string ModifiedBySurname { get; set; } = string.Empty;

        [JsonPropertyName("modifiedByGivenName")]
        public string ModifiedByGivenName { get; set; } = string.Empty;

        [JsonPropertyName("modifiedByUserPrincipalName")]
        public string ModifiedByUserPrincipalName { get; set; } = string.Empty;

        /// <summary>
        /// Kept beside the three name parts as its own field.
        /// </summary>
        [JsonPropertyName("modifiedBy")]
        public string ModifiedBy { get; set; } = string.Empty;


    }
}
