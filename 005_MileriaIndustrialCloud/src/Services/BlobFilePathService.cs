/*
 * Interprets a slash-separated storage path whose first segment is a tenant GUID and whose last
 * segment is a file name. The static methods do the work, and the instance methods apply them to
 * the path given to the constructor. Together they derive the file name, the tenant ID, a
 * front-end URI for the containing folder, and a readable path. In the readable path, the tenant
 * and the second segment are replaced by names from the storage service and the signed-in user.
 */
using Mileria.IndustrialCloud.Environments;
using Mileria.IndustrialCloud.Exceptions;
using Mileria.IndustrialCloud.Libraries;
using Mileria.IndustrialCloud.Models;
using Mileria.IndustrialCloud.Properties;
using System;
using System.Linq;
using System.Net;
using System.Text;

namespace Mileria.IndustrialCloud.Services
{
    public class BlobFilePathService
    {
        [CloudString]
        private readonly string blobPath = string.Empty;

        public string BlobPath => blobPath;

        protected static readonly string SpecialFolderName = "share";

        public BlobFilePathService(string path)
        {
            using (new Logger())
            {
                blobPath = path;
            }
        }

        /// <summary>
        /// Returns the text after the last slash, so "T/share/docs/a.gtx" gives "a.gtx". A path
        /// with no slash is returned whole.
        /// </summary>
        public static string GetFileName(string blobPath)
        {
            using (new Logger())
            {
                string[] strings = blobPath.Split('/');
                return strings[^1];
            }
        }

        /// <summary>
        /// Null or empty input is logged and gives Guid.Empty. Otherwise the first segment must be
        /// GUID text, or the Guid constructor throws FormatException.
        /// </summary>
        public static Guid GetTenantId(string blobPath)
        {
            using (var logger = new Logger())
            {
                //TenantIdはblobStoragePath先頭の文字列で取得するためそのように処理
                string tenantIdString;
                if (!String.IsNullOrEmpty(blobPath))
                {
                    if (blobPath.Contains('/'))
                    {
                        tenantIdString = blobPath.Split('/')[0];
                    }
                    else
                    {
                        tenantIdString = blobPath;
                    }
                }
                else
                {
                    logger.WriteLog("Tenant ID cannot created from BlobPath", Logger.LogType.Error);
                    return Guid.Empty;
                }
                return new Guid(tenantIdString);
            }
        }

        /// <summary>
        /// Drops the last segment, the file name, and passes the rest unescaped as the path query.
        /// For example, "T/share/docs/a.gtx" gives "...?path=T/share/docs", and a path without a
        /// slash gives an empty path value.
        /// </summary>
        public static Uri GetStorageServiceUri(string blobPath)
        {
            using (new Logger())
            {
                string[] strings = blobPath.Split('/');
                string[] copiedStrings = new string[strings.Length - 1];
                System.Array.Copy(strings, copiedStrings, copiedStrings.Length);
                string pathFromTenantId = String.Join("/", copiedStrings);
                return new Uri(CloudEnvironment.GetInstance().StorageServiceFeUri + "?path=" + pathFromTenantId);
            }
        }

        /// <summary>
        /// Blocks on the tenant lookup through .Result. The tenant name replaces the first segment
        /// and the final file-name segment is left out. So "T/share/docs/a.gtx" becomes the tenant
        /// name, the shared-folder resource text and "docs", joined by slashes. A two-segment path
        /// yields just the tenant name.
        /// </summary>
        public static string ConvertBlobPathToDisplayPath(string blobPath)
        {
            using (new Logger())
            {
                var stringBuilder = new StringBuilder();
                var splitedStrings = blobPath.Split('/');

                // Split always returns at least one element, so this is always the first segment.
                var tenantIdString = splitedStrings.Length == 0 ? blobPath : splitedStrings.First();

                TenantResponseData[] tenantDataArray = IndustrialCloudStorageService.GetTenantAsync(new Guid(tenantIdString), true).Result.Tenants;
                if (tenantDataArray != null)
                {
                    // Only the first tenant is used; an empty array makes First throw.
                    stringBuilder.Append(tenantDataArray.First().TenantName);
                    if (splitedStrings.Length >= 3)
                    {
                        for (int i = 1; i < splitedStrings.Length - 1; i++)
                        {
                            string displayName = splitedStrings[i];
                            // Only the second segment is mapped, checked in this order: the fixed
                            // shared folder name, then the signed-in user's UniqueId, then a
                            // project ID of the tenant. An unmatched segment is shown as is.
                            if (i == 1)
                            {
                                var authenticationResult = ApplicationEnvironment.GetInstance().Authentication;

                                var projects = tenantDataArray.First().Projects;

                                if (splitedStrings[i] == SpecialFolderName)
                                {
                                    displayName = Resources.TenantSharedFolder;
                                }
                                else if ((authenticationResult != null) && (splitedStrings[i] == authenticationResult.UniqueId.ToString()))
                                {
                                    displayName = Resources.PersonalFolderName;
                                }
                                else if (projects != null)
                                {
                                    var project = projects.FirstOrDefault(e => e.ProjectId.ToString() == splitedStrings[i]);
                                    if (project != null)
                                    {
                                        displayName = project.ProjectName;
                                    }
                                }
                            }
                            stringBuilder.Append($"/{displayName}");
                        }
                    }
                }
                else
                {
                    throw new IndustrialCloudHttpResponseException(HttpStatusCode.NotFound, false);
                }

                return stringBuilder.ToString();
            }
        }

        /// <summary>
        /// Static calls bind at compile time, so these instance methods run the versions declared
        /// in this class even on a BlobFolderPathService.
        /// </summary>
        public string GetFileName()
        {
            using (new Logger())
            {
                return GetFileName(blobPath);
            }
        }

        public Guid GetTenantId()
        {
            using (new Logger())
            {
                return GetTenantId(blobPath);
            }
        }

        public Uri GetStorageServiceUri()
        {
            using (new Logger())
            {
                return GetStorageServiceUri(blobPath);
            }
        }

        public string GetFolderFullPath()
        {
            using (new Logger())
            {
                return ConvertBlobPathToDisplayPath(blobPath);
            }
        }
    }
}
