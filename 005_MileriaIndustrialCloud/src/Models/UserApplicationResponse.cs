/*
 * A user's link to an application within a tenant, read from JSON, with a sequence number, role
 * and dates.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    /// <summary>
    /// Internal to this assembly; TenantId, UserId and ApplicationId are all marked [Key], so the
    /// three together identify one record. No property is nullable, so missing fields keep
    /// Guid.Empty, zero or DateTime.MinValue.
    /// </summary>
    internal class UserApplicationResponse
    {
        /// <summary>
        /// テナントID
        /// </summary>
        [Key]
        [JsonPropertyName("tenantId")]
        public Guid TenantId { set; get; }

        /// <summary>
        /// ユーザーID
        /// </summary>
        [Key]
        [JsonPropertyName("userId")]
        public Guid UserId { set; get; }

        /// <summary>
        /// アプリケーションID
        /// </summary>
        [Key]
        [JsonPropertyName("applicationId")]
        public Guid ApplicationId { set; get; }

        /// <summary>
        /// アプリケーション番号
        /// </summary>
        [JsonPropertyName("applicationSequence")]
        public int ApplicationSequence { set; get; }

        /// <summary>
        /// ロールID
        /// </summary>
        [JsonPropertyName("roleId")]
        public Guid RoleId { set; get; }

        /// <summary>
        /// 作成日時
        /// </summary>
        [JsonPropertyName("createdDate")]
        public DateTime CreatedDate { set; get; }

        /// <summary>
        /// 最終更新日時
        /// </summary>
        [JsonPropertyName("modifiedDate")]
        public DateTime ModifiedDate { set; get; }
    }
}
