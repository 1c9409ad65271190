/*
 * A status code and message from an HTTP response body, mapped from the JSON fields status and
 * message.
 */
using System.Text.Json.Serialization;

namespace Mileria.IndustrialCloud.Models
{
    /// <summary>
    /// HTTPレスポンスで返却されるステータスを表すクラスです。
    /// </summary>
    public class ResponseStatus
    {
        public ResponseStatus(int status, string message)
        {
            Status = status;
            Message = message;
        }

        [JsonPropertyName("status")]
        public int Status { get; set; }

        [JsonPropertyName("message")]
        public string? Message { get; set; }
    }
}
