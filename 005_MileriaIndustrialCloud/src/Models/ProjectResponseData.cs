/*
 * One project inside a tenant entry of the JSON; ProjectId is Guid.Empty and ProjectName empty
 * when the JSON leaves them out.
 */
using System;
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    public class ProjectResponseData
    {
        /// <summary>
        /// プロジェクトID
        /// </summary>
        [JsonPropertyName("projectId")]
        public Guid ProjectId { get; set; } = Guid.Empty;

        /// <summary>
        /// プロジェクト名
        /// </summary>
        [JsonPropertyName("projectName")]
        public string ProjectName { get; set; } = string.Empty;
    }
}
