/*
 * One tenant in the JSON, with its contract ID, dates, deleted flag and the projects it contains.
 */
using System;
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    /// <summary>
    /// The date fields are non-nullable, so a missing field leaves DateTime.MinValue and a missing
    /// deleted flag leaves false; Projects stays null when the JSON has no projects field.
    /// </summary>
    public class TenantResponseData
    {
        /// <summary>
        /// テナントID
        /// </summary>
        [JsonPropertyName("tenantId")]
        public Guid TenantId { set; get;}

        /// <summary>
        /// テナント名
        /// </summary>
        [JsonPropertyName("tenantName")]
        public string TenantName { set; get; } = string.Empty;

        /// <summary>
        /// テナント作成日時
        /// </summary>
        [JsonPropertyName("createdDate")]
        public DateTime CreatedDate { set; get; }

        /// <summary>
        /// 基本契約ID
        /// </summary>
        [JsonPropertyName("baseContractId")]
        public string BaseContractId { set; get; } = string.Empty;

        /// <summary>
        /// 最終更新日時
        /// </summary>
        [JsonPropertyName("modifiedDate")]
        public DateTime ModifiedDate { set; get; }

        /// <summary>
        /// 削除フラグ
        /// </summary>
        [JsonPropertyName("deleted")]
        public bool Deleted { set; get; }

        /// <summary>
        /// テナントに属するプロジェクトの配列
        /// </summary>
        [JsonPropertyName("projects")]
        public ProjectResponseData[]? Projects { set; get; }
    }
}
