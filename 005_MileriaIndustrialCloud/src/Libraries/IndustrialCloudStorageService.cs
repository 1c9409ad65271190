/*
 * Calls the cloud platform and storage web APIs for tenants, folders, versions and files. Public
 * methods build a URI through the private Uri helpers and send it through GetAsync or PutAsync.
 * These attach the bearer token from ApplicationEnvironment, log in again once after a 401, check
 * the Deprecation header and deserialize the JSON body. File transfer takes two steps: the API
 * returns a SAS URL, then the blob is read or written directly at that URL without the bearer
 * token. Failures surface as IndustrialCloudHttpResponseException or its subclasses, and most
 * public methods turn a null body into NotFound or InternalServerError.
 */
using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;
using System.Windows;
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Services;
using Mileria.IndustrialCloud.Properties;

namespace Mileria.IndustrialCloud.Libraries {
    public static class IndustrialCloudStorageService {
#region Header common
        /// <summary>
        /// These are Azure Blob Storage headers. A Put Blob request must name its blob type,
        /// x-ms-meta- headers store blob metadata, and the version-id header comes back on uploads
        /// to a container with versioning enabled.
        /// </summary>
        static readonly string BlobTypeHeader = "x-ms-blob-type";
        static readonly string BlobTypeHeaderContent = "BlockBlob";
        static readonly string ModifiedByHeader = "x-ms-meta-modifiedby";
        static readonly string BlobVersionIdHeader = "x-ms-version-id";
#endregion
#region Api enviroment
        /// <summary>
        /// Sent as the applicationId query parameter on uploads and inside the getUserApplication
        /// path.
        /// </summary>
        static readonly string ApplicationId = "00000000-0000-0000-0000-000000000000";
#endregion
#region Services
        /// <summary>
        /// An empty tenant list is returned as it is; only a null deserialized body becomes
        /// NotFound.
        /// </summary>
        public static async Task<TenantResponse> GetTenantsAsync() {
            using var logger = new Logger();
            // Get tenant list without projects
            var response = await GetAsync<TenantResponse>(TenantsUri()).ConfigureAwait(false);
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.NotFound));
            return response;
        }

        /// <summary>
        /// The Guid goes unquoted into the OData filter, and includeProject adds an $expand limited
        /// to project id and name. In this overload, a missing or empty Tenants array also throws
        /// NotFound.
        /// </summary>
        public static async Task<TenantResponse> GetTenantAsync(Guid tenantId, bool includeProject = false) {
            using var logger = new Logger();
            Uri uri;
            // Get tenant with projects
            if (includeProject) uri = new Uri(TenantsUri().ToString() + $"?$filter=tenantId eq {tenantId}&$expand=projects($select=projectId,projectName)");
            // Get tenant without projects
            else uri = new Uri(TenantsUri().ToString() + $"?$filter=tenantId eq {tenantId}");
            var response = await GetAsync<TenantResponse>(uri).ConfigureAwait(false);
            if (response == null || response.Tenants == null || response.Tenants.Length == 0) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.NotFound));
            return response;
        }

        public static async Task<TenantResponse> GetTenantAsync(string tenantName, bool includeProject = false) {
            using var logger = new Logger();
            Uri uri;
            // Single quotes are doubled for the OData string literal, then the value is
            // percent-escaped. For example, it's becomes it''s, and A&B becomes A%26B so the
            // ampersand cannot start a new query parameter. A null name filters on an empty
            // string.
            var filterName = Uri.EscapeDataString(tenantName?.Replace("'", "''") ?? string.Empty);
            // Get tenant with projects
            if (includeProject) uri = new Uri(TenantsUri().ToString() + "?$filter=tenantName eq '" + filterName + "'&$expand=projects($select=projectId,projectName)");
            // Get tenant without projects
            else uri = new Uri(TenantsUri().ToString() + "?$filter=tenantName eq '" + filterName + "'");
            var response = await GetAsync<TenantResponse>(uri).ConfigureAwait(false);
            // Unlike the Guid overload, an empty Tenants array is not an error here, so callers
            // must check it.
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.NotFound));
            return response;
        }

        /// <summary>
        /// Any failure yields false, whether a 401 after the retry, a 403, a network error or no
        /// login at all. The response body is discarded. The URI helper runs inside the try, so its
        /// Unauthorized throw is caught as well.
        /// </summary>
        public static async Task<bool> AuthorizateTenant(Guid tenantId) {
            using var logger = new Logger();
            try {
                await GetAsync<UserApplicationResponse>(GetUserApplicationUri(tenantId)).ConfigureAwait(false);
                return true;
            }
            catch {
                return false;
            }
        }

        public static async Task<FolderResponse> GetFoldersAsync(Guid guid, string path) {
            using var logger = new Logger();
            // The path is escaped, so characters like '&' or '#' in it stay part of the path
            // value.
            var response = await GetAsync<FolderResponse>(new Uri(FolderUri(guid).ToString() + "?path=" + Uri.EscapeDataString(path))).ConfigureAwait(false);
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.NotFound));
            return response;
        }
        
        public static async Task<VersionResponse> GetVersionsAsync(Guid guid, string path) {
            using var logger = new Logger();
            var response = await GetAsync<VersionResponse>(new Uri(VersionUri(guid).ToString() + "?path=" + Uri.EscapeDataString(path))).ConfigureAwait(false);
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.NotFound));
            return response;
        }

        /// <summary>
        /// The date is written with a literal Z and seven fractional digits, without conversion, so
        /// it must already be UTC. The saveFile length is checked against
        /// ElviviaService.ElviviaMaxPath only after the SAS URL is fetched, and
        /// PathTooLongException is not one of this library's exception types.
        /// </summary>
        public static async Task<string> DownloadVersionAsync(Guid guid, string path, DateTime dateTime, string saveFile) {
            using var logger = new Logger();
            var response = await GetAsync<SasResponse>(new Uri(VersionDownloadUri(guid).ToString() + $"?path={Uri.EscapeDataString(path)}&modifiedDate={dateTime:yyyy-MM-ddTHH:mm:ss.fffffffZ}")).ConfigureAwait(false);
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.InternalServerError));
            if (saveFile.Length > ElviviaService.ElviviaMaxPath) {
                throw new PathTooLongException();
            }
            return await DownloadBlobWithSasTokenAsync(response.SasUrl, saveFile).ConfigureAwait(false);
        }

        /// <summary>
        /// The saved file keeps the last segment of the cloud path. For example, path
        /// docs/a/plan.txt with saveFolder C:\work is saved as C:\work\plan.txt, replacing any file
        /// already there.
        /// </summary>
        public static async Task<string> DownloadFileAsync(Guid guid, string path, string saveFolder) {
            using var logger = new Logger();
            var response = await GetAsync<SasResponse>(new Uri(FileUri(guid).ToString() + "?path=" + Uri.EscapeDataString(path))).ConfigureAwait(false);
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.InternalServerError));
            else return await DownloadBlobWithSasTokenAsync(response.SasUrl, System.IO.Path.Combine(saveFolder, System.IO.Path.GetFileName(path))).ConfigureAwait(false);
        }

        /// <summary>
        /// modifiedDate is sent as If-Unmodified-Since by the blob upload, so a cloud copy changed
        /// after that date raises IndustrialCloudPreconditionFileException. The returned value is
        /// the new modified date from the blob upload.
        /// </summary>
        public static async Task<DateTime> UploadFileAsync(Guid guid, string path, DateTime modifiedDate, string sourceFilePath) {
            using var logger = new Logger();
            var response = await PutAsync<SasResponse>(new Uri(FileUri(guid).ToString() + "?path=" + Uri.EscapeDataString(path) + "&applicationId=" + ApplicationId)).ConfigureAwait(false);
            if (response == null) throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.InternalServerError));
            else return await UploadBlobWithSasTokenAsync(response.SasUrl, modifiedDate, sourceFilePath).ConfigureAwait(false);
        }
#endregion
#region HttpRequest
        /// <summary>
        /// Sends a PUT with no body and deserializes the JSON reply. The loop runs at most twice: a
        /// first 401 clears retry, calls LoginService.Login and sends again, while any other
        /// failure, or a second 401, throws. On a 400, the body's Status picks the exception: 1
        /// gives the path-too-long error, 2 the invalid-name error, and anything else a plain
        /// BadRequest.
        /// </summary>
        static async Task<TResult> PutAsync<TResult>(Uri webApiUri) where TResult : class {
            using var logger = new Logger();
            var client = HttpClientFactory.HttpClient;
            var retry = true;
            logger.WriteLog($"PutAsync: {webApiUri}", Logger.LogType.Error);
            while(true) {
                // A new HttpRequestMessage is built on each pass because a request message cannot
                // be sent twice. The token is also read again, so the retry carries the one from
                // the fresh login.
                var request = new HttpRequestMessage(HttpMethod.Put, webApiUri);
                // With no stored authentication, the call fails at once with Unauthorized and does
                // not try to log in.
                var authentication = ApplicationEnvironment.GetInstance().Authentication ?? throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.Unauthorized));
                request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", authentication.AccessToken);

                var response = await client.SendAsync(request).ConfigureAwait(false);
                logger.WriteLog(response.ToString(), Logger.LogType.Information);
                if (response.IsSuccessStatusCode) {
                    // A past deprecation date makes even a successful call fail. The exception
                    // gets an empty date, so the expired text is used.
                    if (!CheckDeprecationHeader(response)) throw (new IndustrialCloudDeprecationException(expairedDate:string.Empty));
                    var json = await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                    // Bodies deserialized as SasResponse are logged only by type name, which keeps
                    // the SAS URL out of the log.
                    logger.WriteLog(typeof(TResult) == typeof(SasResponse) ? nameof(SasResponse) : json, Logger.LogType.Information);
                    return System.Text.Json.JsonSerializer.Deserialize<TResult>(json);
                } else if (retry && (response.StatusCode == System.Net.HttpStatusCode.Unauthorized)) {
                    logger.WriteLog("401 Unauthorized --> retry", Logger.LogType.Information);
                    retry = false;
                    await LoginService.Login().ConfigureAwait(false);
                    continue;
                } else if (response.StatusCode == System.Net.HttpStatusCode.BadRequest) {
                    var json = await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                    // A body that is not JSON makes Deserialize throw JsonException instead of one
                    // of the exceptions below.
                    var error = System.Text.Json.JsonSerializer.Deserialize<ResponseStatus>(json);
                    if (error != null && error.Status == 1) {
                        throw (new IndustrialCloudFilePathExcedRangException(System.Net.HttpStatusCode.BadRequest));
                    } else if(error != null && error.Status == 2) {
                        throw (new IndustrialCloudInvalidNameException(System.Net.HttpStatusCode.BadRequest));
                    }
                    throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.BadRequest));
                }
                throw (new IndustrialCloudHttpResponseException(response.StatusCode));
            }
        }

        /// <summary>
        /// Same flow as PutAsync but for GET. Every failure other than the first 401 throws the
        /// status-mapped exception, with no special handling of 400.
        /// </summary>
        static async Task<TResult> GetAsync<TResult>(Uri webApiUri) where TResult : class {
            using var logger = new Logger();
            var client = HttpClientFactory.HttpClient;
            var retry = true;
            while(true) {
                logger.WriteLog($"GetAsync: {webApiUri}", Logger.LogType.Error);
                var request = new HttpRequestMessage(HttpMethod.Get, webApiUri);
                var authentication = ApplicationEnvironment.GetInstance().Authentication ?? throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.Unauthorized));
                request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", authentication.AccessToken);

                var response = await client.SendAsync(request).ConfigureAwait(false);
                logger.WriteLog(response.ToString(), Logger.LogType.Information);
                if (response.IsSuccessStatusCode) {
                    if (!CheckDeprecationHeader(response)) throw (new IndustrialCloudDeprecationException(string.Empty));
                    var json = await response.Content.ReadAsStringAsync().ConfigureAwait(false);
                    logger.WriteLog(typeof(TResult) == typeof(SasResponse) ? nameof(SasResponse) : json, Logger.LogType.Information);
                    return System.Text.Json.JsonSerializer.Deserialize<TResult>(json);
                } else if (retry && (response.StatusCode == System.Net.HttpStatusCode.Unauthorized)) {
                    logger.WriteLog("401 Unauthorized --> retry", Logger.LogType.Information);
                    retry = false;
                    await LoginService.Login().ConfigureAwait(false);
                    continue;
                }
                throw (new IndustrialCloudHttpResponseException(response.StatusCode));
            }
        }

        /// <summary>
        /// Tenant URIs go to the platform service, and the folder, file and version URIs below go
        /// to the storage service. version picks the path segment, e.g. the default 1 gives
        /// {PlatformServiceUri}/v1/tenants.
        /// </summary>
        static System.Uri TenantsUri(uint version = 1) {
            using var logger = new Logger();
            return new Uri($"{CloudEnvironment.GetInstance().PlatformServiceUri}/v{version}/tenants");
        }

        static System.Uri FolderUri(Guid tenantId, uint version = 1) {
            using var logger = new Logger();
            return new Uri($"{CloudEnvironment.GetInstance().StorageServiceUri}/v{version}/tenants/{tenantId}/folders");
        }

        static System.Uri FileUri(Guid tenantId, uint version = 1) {
            using var logger = new Logger();
            return new Uri($"{CloudEnvironment.GetInstance().StorageServiceUri}/v{version}/tenants/{tenantId}/files");
        }

        static System.Uri VersionUri(Guid tenantId, uint version = 1) {
            using var logger = new Logger();
            return new Uri($"{CloudEnvironment.GetInstance().StorageServiceUri}/v{version}/tenants/{tenantId}/versions");
        }

        /// <summary>
        /// Downloads of a specific version use the files route with a specificversion segment
        /// added.
        /// </summary>
        static System.Uri VersionDownloadUri(Guid tenantId, uint version = 1) {
            using var logger = new Logger();
            return new Uri($"{CloudEnvironment.GetInstance().StorageServiceUri}/v{version}/tenants/{tenantId}/files/specificversion");
        }

        static System.Uri GetUserApplicationUri(Guid tenantId, uint version = 1) {
            using var logger = new Logger();
            // Needs a stored login for the user's UniqueId, which goes into the function-style
            // path together with ApplicationId.
            var authentication = ApplicationEnvironment.GetInstance().Authentication ?? throw (new IndustrialCloudHttpResponseException(System.Net.HttpStatusCode.Unauthorized));
            return new Uri($"{CloudEnvironment.GetInstance().PlatformServiceUri}/v{version}/tenants/{tenantId}/getUserApplication({authentication.UniqueId}, {ApplicationId})");
        }

        /// <summary>
        /// Returns false only when a Deprecation header holds a date that is not later than now. A
        /// later date shows the once-per-process warning and returns true, as does a missing
        /// header. Only the first header value is read, and Convert.ToDateTime parses it with the
        /// current culture, throwing FormatException on text it cannot read.
        /// </summary>
        static bool CheckDeprecationHeader(HttpResponseMessage response) {
            // Check if the "Deprecation" header is present in the response headers
            if (response.Headers.TryGetValues("Deprecation", out var deprecationValues)) {
                var expirationDateString = deprecationValues.First();
                var expirationDate = Convert.ToDateTime(expirationDateString);
                var currentDate = DateTime.UtcNow;
                if (currentDate >= expirationDate) {
                    // The deprecation date has passed
                    return false;
                }
                if (currentDate < expirationDate) {
                    // The deprecation data has not passed, but show message to recomend update
                    new IndustrialCloudDeprecationException(expirationDateString).ShowMessageBox();
                }
            }
            return true;
        }

        static async Task<string> DownloadBlobWithSasTokenAsync(string blobUrlWithSasToken, string filePath) {
            using var logger = new Logger();
            // The SAS URL carries its own authorization, so no bearer header is set. By default,
            // GetAsync buffers the whole body before it returns.
            using var response = await HttpClientFactory.HttpClient.GetAsync(blobUrlWithSasToken).ConfigureAwait(false);
            logger.WriteLog(response.ToString(), Logger.LogType.Information);
            // The status is checked before the file is opened, so a failed download neither
            // creates nor truncates the target file.
            if (!response.IsSuccessStatusCode) {
                throw new IndustrialCloudHttpResponseException(response.StatusCode);
            }
            using var contentStream = await response.Content.ReadAsStreamAsync().ConfigureAwait(false);
            var destinationPath = Path.Combine(filePath);
            // File.Create overwrites any existing file at this path.
            using var fileStream = File.Create(destinationPath);
            await contentStream.CopyToAsync(fileStream).ConfigureAwait(false);
            return destinationPath;
        }

        static async Task<DateTime> UploadBlobWithSasTokenAsync(string blobUrlWithSasToken, DateTime modifiedDate, string filePath) {
            using var logger = new Logger();
            var httpClient = HttpClientFactory.HttpClient;
            using var fileStream = File.OpenRead(filePath);
            using var content = new StreamContent(fileStream);
            // Fallback result, taken before sending and used when the response has no version-id
            // header.
            var newModifiedDate = DateTime.UtcNow;
            // The blob-type header goes on the content headers, and the modifiedby metadata is
            // added only when someone is logged in.
            content.Headers.Add(BlobTypeHeader, BlobTypeHeaderContent);
            var authenticationResult = ApplicationEnvironment.GetInstance().Authentication; 
            if (authenticationResult is not null) {
                content.Headers.Add(ModifiedByHeader, authenticationResult.UniqueId);
            }
            var request = new HttpRequestMessage(HttpMethod.Put, blobUrlWithSasToken) { Content = content };
            // The storage service then answers 412 if the blob changed after modifiedDate. HTTP
            // dates carry whole seconds, so any sub-second part is not sent.
            request.Headers.IfUnmodifiedSince = modifiedDate;
            // GetLeftPart(UriPartial.Path) drops the query string, so the SAS token is not logged.
            logger.WriteLog($"{request.Method} {(request.RequestUri is { IsAbsoluteUri: true } requestUri ? requestUri.GetLeftPart(UriPartial.Path) : string.Empty)}", Logger.LogType.Information);
            var response = await httpClient.SendAsync(request).ConfigureAwait(false);
            logger.WriteLog(response.ToString(), Logger.LogType.Information);
            if (!response.IsSuccessStatusCode) {
                if (response.StatusCode == System.Net.HttpStatusCode.PreconditionFailed) {
                    throw new IndustrialCloudPreconditionFileException(System.Net.HttpStatusCode.PreconditionFailed);
                } else {
                    throw new IndustrialCloudHttpResponseException(response.StatusCode);
                }
            }
            // version-idヘッダーの更新後日付をUTC日付で返す
            if (response.Headers.TryGetValues(BlobVersionIdHeader, out var idvalue)) {                
                // Version ids are read as timestamps with seven fractional digits. AssumeUniversal
                // with AdjustToUniversal yields a DateTime of kind Utc, and a value in any other
                // format throws FormatException.
                newModifiedDate = DateTime.ParseExact(idvalue.First(), "yyyy-MM-ddTHH:mm:ss.fffffffZ",
                    System.Globalization.CultureInfo.InvariantCulture,
                    System.Globalization.DateTimeStyles.AssumeUniversal | System.Globalization.DateTimeStyles.AdjustToUniversal);
            }
            return newModifiedDate;
        }
    }
#endregion
}
