/*
 * One entry of a folder listing as sent in JSON, with its path, display name, type, size, and who
 * created, modified and locked it and when. Properties the JSON leaves out keep their defaults:
 * empty strings, Guid.Empty, or null for size and dates.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    /// <summary>
    /// TenantId and PhysicalPath are both marked [Key], so together they identify an entry.
    /// </summary>
    public class FolderResponseData
    {
        /// <summary>
        /// テナントID
        /// </summary>
        [Key]
        [JsonPropertyName("tenantId")]
        public Guid TenantId { set; get; } = Guid.Empty;

        /// <summary>
        /// パス
        /// </summary>
        [Key]
        [JsonPropertyName("physicalPath")]
        public string PhysicalPath { set; get; } = string.Empty;

        /// <summary>
        /// 表示名称
        /// </summary>
        [JsonPropertyName("displayName")]
        public string DisplayName { set; get; } = string.Empty;

        /// <summary>
        /// アイテム種別
        /// </summary>
        [JsonPropertyName("itemType")]
        public string ItemType { set; get; } = string.Empty;

        /// <summary>
        /// 容量
        /// </summary>
        [JsonPropertyName("size")]
        public long? Size { set; get; } = null;

        /// <summary>
        /// 更新日
        /// </summary>
        [JsonPropertyName("modifiedDate")]
        public DateTime? ModifiedDate { set; get; } = null;

        /// <summary>
        /// Nullable, so it becomes null only when the JSON holds an explicit null; when the field
        /// is missing it stays false.
        /// </summary>
        [JsonPropertyName("hasChildFolder")]
        public bool? HasChildFolder { set; get; } = false;

        /// <summary>
        /// Surname, given name and principal name of the last modifier come as three separate
        /// fields.
        /// </summary>
        [JsonPropertyName("modifiedBySurname")]
        public string ModifiedBySurname { set; get; } = string.Empty;

        [JsonPropertyName("modifiedByGivenName")]
        public string ModifiedByGivenName { set; get; } = string.Empty;

        [JsonPropertyName("modifiedByUserPrincipalName")]
        public string ModifiedByUserPrincipalName { set; get; } = string.Empty;

        /// <summary>
        /// 作成日
        /// </summary>
        [JsonPropertyName("createdDate")]
        public DateTime? CreatedDate { set; get; } = null;

        /// <summary>
        /// The creator's name arrives split into the same three parts as the modifier's.
        /// </summary>
        [JsonPropertyName("createdBySurname")]
        public string CreatedBySurname { set; get; } = string.Empty;

        [JsonPropertyName("createdByGivenName")]
        public string CreatedByGivenName { set; get; } = string.Empty;

        [JsonPropertyName("createdByUserPrincipalName")]
        public string CreatedByUserPrincipalName { set; get; } = string.Empty;

        /// <summary>
        /// ロック日
        /// </summary>
        [JsonPropertyName("lockedDate")]
        public DateTime? LockedDate { set; get; } = null;

        /// <summary>
        /// The lock holder's name parts; together with LockedDate these stay at their defaults when
        /// the JSON carries none.
        /// </summary>
        [JsonPropertyName("lockedBySurname")]
        public string LockedBySurname { set; get; } = string.Empty;

        [JsonPropertyName("lockedByGivenName")]
        public string LockedByGivenName { set; get; } = string.Empty;

        [JsonPropertyName("lockedByUserPrincipalName")]
        public string LockedByUserPrincipalName { set; get; } = string.Empty;
    }
}
